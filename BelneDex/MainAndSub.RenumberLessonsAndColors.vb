' Renumbers registered subjects (JUGYO), special subjects (Sentaku) and lessons to 1..n by their
' position in the list, then rewrites the stored references to the old numbers through the shared
' table TranTBL, and assigns default display colors to classes, rooms, lessons and teachers. Each
' renumbering routine saves gintDAME and forces it to 1. When BackFLG is 0 it expands data first,
' then builds TranTBL(old) = new and rewrites the references. Last, it releases TranTBL, restores
' gintDAME and calls sJSSETALL(True) twice, so TranTBL is only meaningful inside one routine.
' Subject and special-subject renumbering also walk the InClass2020, InRoom2020, InLesson2020 and
' InTeach2020 cells of each day and hour and compact out entries whose number became 0. The color
' routines try an attribute-based color first and fall back to a glngColorTBL entry chosen by the
' first character of the name.
Partial Module MainAndSub

    '-----------------------------------------------------------------------------
    '       全科目番号の連番化
    '-----------------------------------------------------------------------------
    '   機能    :全科目番号の連番化
    '   変数    :
    '               TranTBL         =著変換テーブル
    '               intCnt          =科目数
    '   戻り値  :
    '   備考    :NorroNix2003とは、番号の着け方が逆
    '           :
    '   date    :01/08/28(火)
    '   Update  :02/01/07(月)
    '-----------------------------------------------------------------------------
    Public Sub ReNumJyugyo()
        ' Tracks the largest subject number seen so far; it starts at gintJyugyo + 1 because
        ' TranTBL is first sized to hold that index.
        Dim intNext As Integer = 0
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim v As Integer
        ' intARR(0) counts the surviving entries of one cell and intARR(1..10) hold their original
        ' positions; the array has 21 slots, above the cap of 10.
        Dim intARR(20) As Integer
        Dim intCnt As Integer

        ' gintDAME is kept in intCnt and restored just before sJSSETALL, so the value 1 only holds
        ' during expansion and remapping.
        intCnt = gintDAME
        gintDAME = 1                    ' HOPT<29以上参照するため
        ' With any BackFLG other than 0 the expansion is skipped and JUGYO is renumbered as it
        ' already stands.
        If BackFLG = 0 Then                  '2016/10/11() ADD
            sItteJ(0)               '内容をCSetに 展開
        End If
        ' Slots that no registered subject uses keep the default 0, which the remapping treats as
        ' "no new number".
        ReDim TranTBL(gintJyugyo + 1)   ' 科目数が最大(未使用も含む)

        intNext = gintJyugyo + 1         ' 科目番号の最大を探すため

        ' Builds TranTBL(old) = new and renumbers JUGYO in place. Example: gintJyugyo = 2,
        ' JUGYO(1).intNum = 5, JUGYO(2).intNum = 2: the table grows from 0..3 to 0..6 when 5 is
        ' seen, then TranTBL(5) = 1 and TranTBL(2) = 2, and the records become 1 and 2.
        For x = 1 To gintJyugyo
            If JUGYO(x).intNum > intNext Then               '最大発見?
                intNext = JUGYO(x).intNum                    ' 強制最大値(上書変更)
                ' Preserve keeps mappings already written while the upper bound moves one past the
                ' new maximum.
                ReDim Preserve TranTBL(intNext + 1)
            End If
            ' When two records share an old number, the later record's index is the one left in
            ' the table.
            TranTBL(JUGYO(x).intNum) = x                       ' 変換元を記録
            JUGYO(x).intNum = x
        Next

        ' For every day z and hour v, the same remap-and-compact pass runs over class, room,
        ' lesson and teacher cells; intNum(0) is a cell's entry count and entries sit at 1..count.
        For z = 1 To gintDay
            For v = 1 To gintHour
                For y = 1 To gintClass                  '2002.03.22 y to x
                    ' Cleared per cell so the previous cell's count and positions are not carried
                    ' over.
                    Array.Clear(intARR, 0, intARR.Length)
                    If InClass2020(y).DDHH(z)(v).intNum(0) > 0 Then                         '2002.03.22 (x) → (y)
                        For x = 1 To InClass2020(y).DDHH(z)(v).intNum(0)
                            ' Only entries with intHOPT below 29 are remapped here; other entries
                            ' keep their number and only pass through the compaction below.
                            If InClass2020(y).DDHH(z)(v).intHOPT(x) < 29 Then
                                ' An old number above gintJyugyo is set to 0 rather than looked
                                ' up, and an in-range number no record had maps to the 0 left in
                                ' TranTBL; both are dropped by the compaction.
                                If InClass2020(y).DDHH(z)(v).intNum(x) <= gintJyugyo Then
                                    InClass2020(y).DDHH(z)(v).intNum(x) = TranTBL(InClass2020(y).DDHH(z)(v).intNum(x))
                                Else
                                    InClass2020(y).DDHH(z)(v).intNum(x) = 0
                                End If
                            End If
                            '詰める
                            If InClass2020(y).DDHH(z)(v).intNum(x) > 0 Then
                                ' A True comparison converts to -1, so subtracting it adds 1 while
                                ' the count is below 10; at 10 it adds 0 and later survivors
                                ' overwrite position 10. Example: 12 survivors leave intARR(0) =
                                ' 10 with intARR(10) holding the 12th position.
                                intARR(0) -= CShort(intARR(0) < 10) 'MAX10
                                intARR(intARR(0)) = x
                            End If
                        Next

                        If intARR(0) > 0 Then
                            For x = 1 To intARR(0)
                                ' Survivor positions ascend and each is at least its destination,
                                ' so copying forward reads every source before it is overwritten.
                                ' Example: survivors at 2 and 4 move to 1 and 2, carrying intNum,
                                ' intKnum, intJnum and intHOPT together to keep the parallel
                                ' arrays aligned.
                                InClass2020(y).DDHH(z)(v).intNum(x) = InClass2020(y).DDHH(z)(v).intNum(intARR(x))
                                InClass2020(y).DDHH(z)(v).intKnum(x) = InClass2020(y).DDHH(z)(v).intKnum(intARR(x))
                                InClass2020(y).DDHH(z)(v).intJnum(x) = InClass2020(y).DDHH(z)(v).intJnum(intARR(x))
                                InClass2020(y).DDHH(z)(v).intHOPT(x) = InClass2020(y).DDHH(z)(v).intHOPT(intARR(x))
                            Next
                        End If
                    End If
                Next

                ' Room cells follow the same remap, cap of 10 and compaction as the class cells.
                For y = 1 To gintRoom
                    Array.Clear(intARR, 0, intARR.Length)
                    If InRoom2020(y).DDHH(z)(v).intNum(0) > 0 Then                          '2002.03.22 (x) → (y)
                        For x = 1 To InRoom2020(y).DDHH(z)(v).intNum(0)
                            If InRoom2020(y).DDHH(z)(v).intHOPT(x) < 29 Then
                                If InRoom2020(y).DDHH(z)(v).intNum(x) <= gintJyugyo Then
                                    InRoom2020(y).DDHH(z)(v).intNum(x) = TranTBL(InRoom2020(y).DDHH(z)(v).intNum(x))
                                Else
                                    InRoom2020(y).DDHH(z)(v).intNum(x) = 0
                                End If
                            End If
                            '詰める
                            If InRoom2020(y).DDHH(z)(v).intNum(x) > 0 Then
                                intARR(0) -= CShort(intARR(0) < 10) 'MAX10
                                intARR(intARR(0)) = x
                            End If
                        Next

                        If intARR(0) > 0 Then
                            For x = 1 To intARR(0)
                                InRoom2020(y).DDHH(z)(v).intNum(x) = InRoom2020(y).DDHH(z)(v).intNum(intARR(x))
                                InRoom2020(y).DDHH(z)(v).intKnum(x) = InRoom2020(y).DDHH(z)(v).intKnum(intARR(x))
                                InRoom2020(y).DDHH(z)(v).intJnum(x) = InRoom2020(y).DDHH(z)(v).intJnum(intARR(x))
                                InRoom2020(y).DDHH(z)(v).intHOPT(x) = InRoom2020(y).DDHH(z)(v).intHOPT(intARR(x))
                            Next
                        End If
                    End If
                Next

                ' Lesson cells follow the same rules as the class cells.
                For y = 1 To gintLesson
                    Array.Clear(intARR, 0, intARR.Length)
                    If InLesson2020(y).DDHH(z)(v).intNum(0) > 0 Then                        '2002.03.22 (x) → (y)
                        For x = 1 To InLesson2020(y).DDHH(z)(v).intNum(0)
                            If InLesson2020(y).DDHH(z)(v).intHOPT(x) < 29 Then
                                If InLesson2020(y).DDHH(z)(v).intNum(x) <= gintJyugyo Then
                                    InLesson2020(y).DDHH(z)(v).intNum(x) = TranTBL(InLesson2020(y).DDHH(z)(v).intNum(x))
                                Else
                                    InLesson2020(y).DDHH(z)(v).intNum(x) = 0
                                End If
                            End If
                            '詰める
                            If InLesson2020(y).DDHH(z)(v).intNum(x) > 0 Then
                                intARR(0) -= CShort(intARR(0) < 10) 'MAX10
                                intARR(intARR(0)) = x
                            End If
                        Next

                        If intARR(0) > 0 Then
                            For x = 1 To intARR(0)
                                InLesson2020(y).DDHH(z)(v).intNum(x) = InLesson2020(y).DDHH(z)(v).intNum(intARR(x))
                                InLesson2020(y).DDHH(z)(v).intKnum(x) = InLesson2020(y).DDHH(z)(v).intKnum(intARR(x))
                                InLesson2020(y).DDHH(z)(v).intJnum(x) = InLesson2020(y).DDHH(z)(v).intJnum(intARR(x))
                                InLesson2020(y).DDHH(z)(v).intHOPT(x) = InLesson2020(y).DDHH(z)(v).intHOPT(intARR(x))
                            Next
                        End If
                    End If
                Next

                ' Teacher cells follow the same rules as the class cells.
                For y = 1 To gintTeach
                    Array.Clear(intARR, 0, intARR.Length)
                    If InTeach2020(y).DDHH(z)(v).intNum(0) > 0 Then                     '2002.03.22 (x) → (y)
                        For x = 1 To InTeach2020(y).DDHH(z)(v).intNum(0)
                            If InTeach2020(y).DDHH(z)(v).intHOPT(x) < 29 Then
                                If InTeach2020(y).DDHH(z)(v).intNum(x) <= gintJyugyo Then
                                    InTeach2020(y).DDHH(z)(v).intNum(x) = TranTBL(InTeach2020(y).DDHH(z)(v).intNum(x))
                                Else
                                    InTeach2020(y).DDHH(z)(v).intNum(x) = 0
                                End If
                            End If
                            '詰める
                            If InTeach2020(y).DDHH(z)(v).intNum(x) > 0 Then
                                intARR(0) -= CShort(intARR(0) < 10) 'MAX10
                                intARR(intARR(0)) = x
                            End If
                        Next

                        If intARR(0) > 0 Then
                            For x = 1 To intARR(0)
                                InTeach2020(y).DDHH(z)(v).intNum(x) = InTeach2020(y).DDHH(z)(v).intNum(intARR(x))
                                InTeach2020(y).DDHH(z)(v).intKnum(x) = InTeach2020(y).DDHH(z)(v).intKnum(intARR(x))
                                InTeach2020(y).DDHH(z)(v).intJnum(x) = InTeach2020(y).DDHH(z)(v).intJnum(intARR(x))
                                InTeach2020(y).DDHH(z)(v).intHOPT(x) = InTeach2020(y).DDHH(z)(v).intHOPT(intARR(x))
                            Next
                        End If
                    End If
                Next
            Next
        Next
        ' Released here; the other renumbering routines allocate it afresh with ReDim.
        TranTBL = Nothing                   ' 変換元テーブル
        gintDAME = intCnt
        ' Runs after gintDAME is restored, so it sees the caller's value.
        sJSSETALL(True)
        sJSSETALL(True)
    End Sub
    '-----------------------------------------------------------------------------
    '       特科目番号の連番化
    '-----------------------------------------------------------------------------
    '   機能    :全科目番号の連番化
    '   変数    :
    '               TranTBL         =著変換テーブル
    '               intCnt          =科目数
    '   戻り値  :
    '   備考    :NorroNix2003とは、番号の着け方が逆
    '           :
    '   date    :01/08/28(火)
    '   Update  :02/01/07(月)
    '-----------------------------------------------------------------------------
    Public Sub ReNumSJyugyo(ByRef BintSjyugyo As Integer)
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim v As Integer
        Dim intARR(20) As Integer
        Dim intCnt As Integer

        ' Renumbers Sentaku(1..BintSjyugyo) and remaps timetable entries whose intHOPT is above
        ' 29; the argument is only read. gintDAME is saved and forced to 1 as in ReNumJyugyo.
        intCnt = gintDAME
        gintDAME = 1                    ' HOPT<29以上参照するため

        If BackFLG = 0 Then                  '2016/10/11() ADD
            sItteS(0)       '内容をCSetに 展開
        End If
        ' The size follows the argument, so the caller decides how many Sentaku records are
        ' renumbered.
        ReDim TranTBL(BintSjyugyo + 1)      ' 科目数が最大(未使用も含む)
        ' 特科目番号の 最大=gintSJyugyo  ＊パラメータ値ではない

        For x = 1 To BintSjyugyo                                        ' 登録件数
            ' Growth is tested against the current upper bound. Example: BintSjyugyo = 3 gives
            ' 0..4; a record numbered 7 extends it to 0..8 before TranTBL(7) is set.
            If Sentaku(x).intNum > UBound(TranTBL) Then               '最大発見?
                ReDim Preserve TranTBL(Sentaku(x).intNum + 1)           '拡張
            End If
            TranTBL(Sentaku(x).intNum) = x                       ' 変換元を記録
            Sentaku(x).intNum = x
        Next

        For z = 1 To gintDay
            For v = 1 To gintHour
                For y = 1 To gintClass                  '2002.03.22 y to x
                    Array.Clear(intARR, 0, intARR.Length)
                    If InClass2020(y).DDHH(z)(v).intNum(0) > 0 Then                         '2002.03.22 (x) → (y)
                        For x = 1 To InClass2020(y).DDHH(z)(v).intNum(0)
                            ' Entries above 29 are looked up with no range check against the
                            ' record count; a number no Sentaku record had maps to 0 and is
                            ' dropped by the compaction.
                            If InClass2020(y).DDHH(z)(v).intHOPT(x) > 29 Then
                                InClass2020(y).DDHH(z)(v).intNum(x) = TranTBL(InClass2020(y).DDHH(z)(v).intNum(x))
                            End If
                            '詰める
                            If InClass2020(y).DDHH(z)(v).intNum(x) > 0 Then
                                ' Same count-and-cap-at-10 step as in ReNumJyugyo: True converts
                                ' to -1, so the count rises by 1 until it reaches 10.
                                intARR(0) -= CShort(intARR(0) < 10) 'MAX10
                                intARR(intARR(0)) = x
                            End If
                        Next
                        If intARR(0) > 0 Then
                            For x = 1 To intARR(0)
                                InClass2020(y).DDHH(z)(v).intNum(x) = InClass2020(y).DDHH(z)(v).intNum(intARR(x))
                                InClass2020(y).DDHH(z)(v).intKnum(x) = InClass2020(y).DDHH(z)(v).intKnum(intARR(x))
                                InClass2020(y).DDHH(z)(v).intJnum(x) = InClass2020(y).DDHH(z)(v).intJnum(intARR(x))
                                InClass2020(y).DDHH(z)(v).intHOPT(x) = InClass2020(y).DDHH(z)(v).intHOPT(intARR(x))
                            Next
                        End If
                    End If
                Next

                ' Room cells use the same lookup for intHOPT above 29 and the same compaction.
                For y = 1 To gintRoom
                    Array.Clear(intARR, 0, intARR.Length)
                    If InRoom2020(y).DDHH(z)(v).intNum(0) > 0 Then
                        For x = 1 To InRoom2020(y).DDHH(z)(v).intNum(0)
                            If InRoom2020(y).DDHH(z)(v).intHOPT(x) > 29 Then
                                InRoom2020(y).DDHH(z)(v).intNum(x) = TranTBL(InRoom2020(y).DDHH(z)(v).intNum(x))
                            End If
                            '詰める
                            If InRoom2020(y).DDHH(z)(v).intNum(x) > 0 Then
                                intARR(0) -= CShort(intARR(0) < 10) 'MAX10
                                intARR(intARR(0)) = x
                            End If
                        Next

                        If intARR(0) > 0 Then
                            For x = 1 To intARR(0)
                                InRoom2020(y).DDHH(z)(v).intNum(x) = InRoom2020(y).DDHH(z)(v).intNum(intARR(x))
                                InRoom2020(y).DDHH(z)(v).intKnum(x) = InRoom2020(y).DDHH(z)(v).intKnum(intARR(x))
                                InRoom2020(y).DDHH(z)(v).intJnum(x) = InRoom2020(y).DDHH(z)(v).intJnum(intARR(x))
                                InRoom2020(y).DDHH(z)(v).intHOPT(x) = InRoom2020(y).DDHH(z)(v).intHOPT(intARR(x))
                            Next
                        End If
                    End If
                Next

                ' Lesson cells use the same lookup and compaction.
                For y = 1 To gintLesson
                    Array.Clear(intARR, 0, intARR.Length)
                    If InLesson2020(y).DDHH(z)(v).intNum(0) > 0 Then
                        For x = 1 To InLesson2020(y).DDHH(z)(v).intNum(0)
                            If InLesson2020(y).DDHH(z)(v).intHOPT(x) > 29 Then
                                InLesson2020(y).DDHH(z)(v).intNum(x) = TranTBL(InLesson2020(y).DDHH(z)(v).intNum(x))
                            End If
                            '詰める
                            If InLesson2020(y).DDHH(z)(v).intNum(x) > 0 Then
                                intARR(0) -= CShort(intARR(0) < 10) 'MAX10
                                intARR(intARR(0)) = x
                            End If
                        Next

                        If intARR(0) > 0 Then
                            For x = 1 To intARR(0)
                                InLesson2020(y).DDHH(z)(v).intNum(x) = InLesson2020(y).DDHH(z)(v).intNum(intARR(x))
                                InLesson2020(y).DDHH(z)(v).intKnum(x) = InLesson2020(y).DDHH(z)(v).intKnum(intARR(x))
                                InLesson2020(y).DDHH(z)(v).intJnum(x) = InLesson2020(y).DDHH(z)(v).intJnum(intARR(x))
                                InLesson2020(y).DDHH(z)(v).intHOPT(x) = InLesson2020(y).DDHH(z)(v).intHOPT(intARR(x))
                            Next
                        End If
                    End If
                Next

                ' Teacher cells use the same lookup and compaction.
                For y = 1 To gintTeach
                    Array.Clear(intARR, 0, intARR.Length)
                    If InTeach2020(y).DDHH(z)(v).intNum(0) > 0 Then
                        For x = 1 To InTeach2020(y).DDHH(z)(v).intNum(0)
                            If InTeach2020(y).DDHH(z)(v).intHOPT(x) > 29 Then
                                InTeach2020(y).DDHH(z)(v).intNum(x) = TranTBL(InTeach2020(y).DDHH(z)(v).intNum(x))
                            End If
                            '詰める
                            If InTeach2020(y).DDHH(z)(v).intNum(x) > 0 Then
                                intARR(0) -= CShort(intARR(0) < 10) 'MAX10
                                intARR(intARR(0)) = x
                            End If
                        Next
                        If intARR(0) > 0 Then
                            For x = 1 To intARR(0)
                                InTeach2020(y).DDHH(z)(v).intNum(x) = InTeach2020(y).DDHH(z)(v).intNum(intARR(x))
                                InTeach2020(y).DDHH(z)(v).intKnum(x) = InTeach2020(y).DDHH(z)(v).intKnum(intARR(x))
                                InTeach2020(y).DDHH(z)(v).intJnum(x) = InTeach2020(y).DDHH(z)(v).intJnum(intARR(x))
                                InTeach2020(y).DDHH(z)(v).intHOPT(x) = InTeach2020(y).DDHH(z)(v).intHOPT(intARR(x))
                            Next
                        End If
                    End If

                Next
            Next
        Next
        TranTBL = Nothing                   ' 変換元テーブル
        gintDAME = intCnt
        ' Runs after gintDAME is restored to the caller's value.
        sJSSETALL(True)
        sJSSETALL(True)
    End Sub
    '-----------------------------------------------------------------------------
    '       講座番号の連番化
    '-----------------------------------------------------------------------------
    '   機能    :講座番号の連番化
    '   変数    :
    '               TranTBL         =著変換テーブル
    '               Cnt             =退避用
    '   戻り値  :
    '   備考    :NorroNix2003とは、番号の着け方が逆
    '           :
    '   date    :01/08/28(火)
    '   Update  :02/01/07(月)
    '-----------------------------------------------------------------------------
    Public Sub ReNumLesson()
        Dim x As Integer
        Dim y As Integer
        Dim Cnt As Integer

        ' Lessons are renumbered like subjects, but instead of timetable cells this routine
        ' rewrites the lesson references in JUGYO, Sentaku, gintOPTKam and any open frmLessonS
        ' form.
        Cnt = gintDAME
        gintDAME = 1                    ' HOPT<29以上参照するため
        ' When BackFLG is 0, lesson data is expanded, then subject and special-subject data only
        ' when any are registered.
        If BackFLG = 0 Then                  '2016/10/11() ADD
            sItteL(0)                       '内容をCSetに 展開
            If gintJyugyo > 0 Then
                sItteJ(0)
            End If
            If gintSJyugyo > 0 Then
                sItteS(0)           '内容をSSetに 展開（実はFALES）
            End If
        End If
        ' Sized for gintLesson; a larger old number extends the table in the loop below.
        ReDim TranTBL(gintLesson + 1)   ' 科目数が最大(未使用も含む)

        For x = 1 To gintLesson                                     ' 登録件数
            ' Example: gintLesson = 2 with old numbers 6 and 1 grows the table from 0..3 to 0..7,
            ' giving TranTBL(6) = 1 and TranTBL(1) = 2.
            If Lesson(x).intNum > UBound(TranTBL) Then      '最大発見?
                ReDim Preserve TranTBL(Lesson(x).intNum + 1)   '拡張
            End If
            TranTBL(Lesson(x).intNum) = x                       ' 変換元を記録
            Lesson(x).intNum = x
        Next

        If gintJyugyo > 0 Then
            For x = 1 To gintJyugyo
                ' Each subject holds one lesson reference at CRLT(0).intL; a reference to a number
                ' no lesson had becomes 0.
                JUGYO(x).CRLT(0).intL = TranTBL(JUGYO(x).CRLT(0).intL)
            Next
        End If

        If gintSJyugyo > 0 Then
            For x = 1 To gintSJyugyo
                ' Special subjects hold lesson references at CRLT(1..intCRLTMAX).
                For y = 1 To Sentaku(x).intCRLTMAX
                    Sentaku(x).CRLT(y).intL = TranTBL(Sentaku(x).CRLT(y).intL)
                Next
            Next
        End If
        If gintOPTKamMAX > 0 Then
            For x = 1 To gintOPTKamMAX
                ' Row 1 may be negative; the sign is kept and the magnitude remapped. Example:
                ' with TranTBL(4) = 2, 4 becomes 2 and -4 becomes -2.
                If gintOPTKam(1, x) >= 0 Then       ' 通常
                    gintOPTKam(1, x) = TranTBL(gintOPTKam(1, x))                            '2002.03.22 020 → 200
                Else
                    gintOPTKam(1, x) = -TranTBL(Math.Abs(gintOPTKam(1, x)))                 '2002.03.22 020 → 200
                End If
                ' Rows 2 and 3 are mapped directly, so their values are used as table indexes as
                ' they stand.
                gintOPTKam(2, x) = TranTBL(gintOPTKam(2, x))                         '2002.03.22 020 → 200
                gintOPTKam(3, x) = TranTBL(gintOPTKam(3, x))                         '2002.03.22 020 → 200
            Next
        End If

        '講座選択リストの修正2003/01/07-------------------------
        Dim wObject As Object

        ' Children are handled as Object, so lblLesson and the handler are reached by late
        ' binding; only forms named frmLessonS are changed.
        For Each wObject In mdi2020.Instance.MdiChildren
            If wObject.Name = "frmLessonS" Then
                ' The label is read with Val, mapped and written back; text that Val reads as 0
                ' becomes TranTBL(0). This must run while TranTBL still exists.
                wObject.lblLesson.Text = CStr(TranTBL(CInt(Val(wObject.lblLesson.Text))))
                ' Calls the form's double-click handler directly, with a new EventArgs, after the
                ' label change.
                wObject.frmLessonS_DoubleClick(wObject, New System.EventArgs())
            End If
        Next
        '-------------------------------------------------------
        TranTBL = Nothing                   ' 変換元テーブル
        ' Restored before sJSSETALL so the rebuild runs with the caller's value.
        gintDAME = Cnt

        sJSSETALL(True)
        sJSSETALL(True)

    End Sub
    '-----------------------------------------------------------------------------
    '       文字列中の空白(半角/全角含む)を除く
    '-----------------------------------------------------------------------------
    '   機能    :文字列中の空白を除く
    '   変数    :
    '               strS    文字列
    '   戻り値  :除いた後の文字列
    '   備考    :文字列中の空白(半角/全角含む)をすべて除く
    '   date    :02/10/10
    '-----------------------------------------------------------------------------
    Public Function fsMTrim(ByVal strS As String) As String
        Dim wS As String
        Dim wP As String = ""
        Dim q As Integer
        Dim x As Integer

        ' Nothing or an empty string returns "" at once.
        q = Len(strS)
        If q = 0 Then
            fsMTrim = ""
            Exit Function
        End If

        For x = 1 To q
            wS = Mid(strS, x, 1)
            If wS <> "　" And wS <> " " And wS <> "" Then
                wP = wP & wS
            End If
        Next

        fsMTrim = wP
    End Function
    '-----------------------------------------------------------------------------
    '       クラスの色初期設定
    '-----------------------------------------------------------------------------
    Friend Sub subColCset()
        Dim x As Integer
        Dim y As Integer
        Dim strCtrl As String
        Dim intCnt As Integer

        For x = 1 To gintClass                   '2002.03.22 x to Y
            ' 0 is the "no color" marker tested in the second pass, so a matched attribute color
            ' that is itself 0 also counts as uncolored.
            Class_Renamed(x).lngColor = 0							'無色を設定
            If Trim(Class_Renamed(x).strZoku1) <> "" Then
                y = 1
                Do
                    ' The trimmed strZoku1 is compared with gstrNEN(1..19); the first match gives
                    ' glngNENColor of the same index, and no match leaves 0.
                    If Trim(Class_Renamed(x).strZoku1) = gstrNEN(y) Then
                        Class_Renamed(x).lngColor = glngNENColor(y)
                        Exit Do
                    End If
                    y = y + 1
                Loop Until y > 19
            End If
        Next
        ' strCtrl holds the first character of the previous uncolored class, and intCnt the
        ' current color index.
        strCtrl = ""
        intCnt = 0

        For x = 1 To gintClass                   '2002.03.22 x to Y
            If Class_Renamed(x).lngColor = 0 Then               '無色?
                ' Only a change from the previous uncolored name's first character moves the
                ' index, so one color per character needs names grouped by that character.
                ' Example: uncolored "A1", "A2", "B1", "A3" get indexes 1, 1, 2, 3.
                If Left(Class_Renamed(x).strName, 1) <> strCtrl Then     '頭文字異なる(新出)
                    strCtrl = Left(Class_Renamed(x).strName, 1)          ' CTRL更新
                    intCnt = intCnt + 1                                  ' 頭文字の数
                    ' Indexes run 1..32 and wrap back to 1.
                    If intCnt > 32 Then            ' 頭文字の数 = 色種類数
                        intCnt = 1
                    End If
                End If
                ' If the first uncolored name is empty, it matches the initial "" and index 0 is
                ' used.
                Class_Renamed(x).lngColor = glngColorTBL(intCnt) 'デフォルト色設定
            End If
        Next
    End Sub
    '-----------------------------------------------------------------------------
    '       教室の色初期設定
    '-----------------------------------------------------------------------------
    '	機能	：教室の色初期設定
    '	date	：01/10/17
    '-----------------------------------------------------------------------------
    Friend Sub subColRset()
        Dim x As Integer
        Dim y As Integer
        Dim strCtrl As String
        Dim intCnt As Integer

        For x = 1 To gintRoom
            ' Same two passes as the class colors, using Room.strZoku1 against gstrNEN(1..19).
            Room(x).lngColor = 0							'無色を設定
            If Trim(Room(x).strZoku1) <> "" Then
                y = 1
                Do
                    If Trim(Room(x).strZoku1) = gstrNEN(y) Then
                        Room(x).lngColor = glngNENColor(y)
                        Exit Do
                    End If
                    y = y + 1
                Loop Until y > 19
            End If
        Next
        strCtrl = ""
        intCnt = 0

        For x = 1 To gintRoom
            If Room(x).lngColor = 0 Then
                ' Advances the index only when the first character differs from the previous
                ' uncolored room's.
                If Left(Room(x).strName, 1) <> strCtrl Then
                    strCtrl = Left(Room(x).strName, 1)                   ' CTRL更新
                    intCnt = intCnt + 1
                    ' Wraps after 32 back to 1, as for classes.
                    If intCnt > 32 Then
                        intCnt = 1
                    End If
                End If
                Room(x).lngColor = glngColorTBL(intCnt) 'デフォルト色設定
            End If
        Next


    End Sub
    '-----------------------------------------------------------------------------
    '       講座の色自動設定
    '-----------------------------------------------------------------------------
    Friend Sub subColLset()
        Dim x As Integer
        Dim y As Integer
        Dim strCtrl As String
        Dim intCnt As Integer

        '色一覧を一旦削除
        intCnt = 0
        ' gstrColor is shared with subColTset, which clears it too, so after either call it holds
        ' only that routine's attribute list.
        For y = 0 To 32                                                          '色一覧
            gstrColor(y) = ""
        Next

        For x = 1 To gintLesson
            Lesson(x).lngColor = 0								'無色を設定
            If Trim(Lesson(x).strZoku2) <> "" Then
                ' Searches the attributes collected so far; gstrColor(0) stays "", so a trimmed
                ' non-empty attribute never matches slot 0.
                For y = 0 To intCnt
                    If Trim(Lesson(x).strZoku2) = gstrColor(y) Then
                        Lesson(x).lngColor = glngColorTBL(y)
                        Exit For
                    End If
                Next
                ' A new attribute takes the next index up to 32; past that each new attribute
                ' overwrites slot 32 and shares its color. Example: attributes "X", "Y", "X" get
                ' indexes 1, 2, 1.
                If Lesson(x).lngColor = 0 Then  ' 新色発見
                    If intCnt < 32 Then
                        intCnt = intCnt + 1                   ' 色一覧の数
                    End If
                    gstrColor(intCnt) = Trim(Lesson(x).strZoku2)
                    Lesson(x).lngColor = glngColorTBL(intCnt)
                End If
            End If
        Next
        ' intCnt is not reset, so first-character colors continue after the attribute colors.
        ' Example: after 3 attributes, the first uncolored lesson gets index 4.
        strCtrl = ""
        For x = 1 To gintLesson
            If Lesson(x).lngColor = 0 Then
                If Left(Lesson(x).strName, 1) <> strCtrl Then
                    strCtrl = Left(Lesson(x).strName, 1)                   ' CTRL更新
                    intCnt = intCnt + 1
                    ' Wraps from 33 back to 1, so the fallback colors may repeat attribute colors.
                    If intCnt > 32 Then
                        intCnt = 1
                    End If
                End If
                Lesson(x).lngColor = glngColorTBL(intCnt) 'デフォルト色設定
            End If
        Next
    End Sub
    '-----------------------------------------------------------------------------
    '       教師の色自動設定   2003/01/07
    '-----------------------------------------------------------------------------
    Friend Sub subColTset()
        Dim x As Integer
        Dim y As Integer
        Dim strCtrl As String
        Dim intCnt As Integer

        ' Same scheme as subColLset, applied to teachers and their strZoku2 attribute.
        intCnt = 0
        For y = 0 To 32                                                          '色一覧
            gstrColor(y) = ""
        Next

        For x = 1 To gintTeach
            Teach(x).lngColor = 0								'無色を設定
            If Trim(Teach(x).strZoku2) <> "" Then
                For y = 0 To intCnt
                    ' Matches against attributes already listed; slot 0 is "" and never matches.
                    If Trim(Teach(x).strZoku2) = gstrColor(y) Then
                        Teach(x).lngColor = glngColorTBL(y)
                        Exit For
                    End If
                Next
                If Teach(x).lngColor = 0 Then  ' 新色発見
                    ' Index stops at 32; later new attributes overwrite slot 32.
                    If intCnt < 32 Then
                        intCnt = intCnt + 1                   ' 色一覧の数
                    End If
                    gstrColor(intCnt) = Trim(Teach(x).strZoku2)
                    Teach(x).lngColor = glngColorTBL(intCnt)
                End If
            End If
        Next
        strCtrl = ""
        ' The fallback by first character continues from the attribute count and wraps after 32.
        For x = 1 To gintTeach
            If Teach(x).lngColor = 0 Then
                If Left(Teach(x).strName, 1) <> strCtrl Then
                    strCtrl = Left(Teach(x).strName, 1)                   ' CTRL更新
                    intCnt = intCnt + 1
                    If intCnt > 32 Then
                        intCnt = 1
                    End If
                End If
                Teach(x).lngColor = glngColorTBL(intCnt) 'デフォルト色設定
            End If
        Next
    End Sub
End Module

' Appends a second timetable, already loaded into the M-prefixed arrays, onto the current
' timetable held in the g-prefixed globals. The source days are placed after the existing days.
' Classes, rooms, lessons and teachers are each matched by their three names when the matching
' option allows it, and otherwise appended. The four dictionaries record where each source ID
' ended up. The selection joint lessons and the combined lessons are then merged or appended, with
' their IDs translated through MerId and their session tables shifted by the old day count. MerId
' needs the dictionaries to be fully built, so the four entity loops must run before the two
' lesson loops.
Partial Module ketugou


    ''' <summary>
    ''' Returns 0 after a full join and 1 when it is refused. It is refused when jh shows a join is
    ''' already running, or when the combined day count would exceed 12. Each source record's intNum
    ''' is overwritten with the destination index it went to.
    ''' </summary>
    Public Function FunJoinFile(ByVal FileName As String) As Integer
        ' Functionには結果に応じて以下の値を返す
        '   0   ：成功
        '   1   ：キャンセル

        Dim i, j As Integer

        Dim I_CLASS_FROM, I_CLASS_TO As Integer
        Dim I_RM_FROM, I_RM_TO As Integer
        Dim I_TEACH_FROM, I_TEACH_TO As Integer
        Dim I_LE_FROM, I_LE_TO As Integer

        ' class_cc, Room_cc, Lesson_cc and Teach_cc hold the destination index for the current
        ' source item. Zero means no match has been found yet. Teach_cc is reused later as the
        ' destination index for combined lessons.
        Dim wk_CMax, class_cc As Short
        Dim Lesson_cc As Short
        Dim Room_cc As Short
        Dim d_CMax, Teach_cc As Short
        ' id_c, id_R, id_L and id_T are used only in the combined-lesson loop. They hold that
        ' lesson's source IDs while CRLT(0) is rewritten.
        Dim id_c, id_L, id_R, id_T As Integer
        Dim I_JC, I_JT As Integer

        Dim x, y, z As Integer
        Dim day, day_t As Short
        Dim d0 As Integer
        Dim d_CI As Integer

        ' kyouto collects the log text shown in fmLOG. Each added or found item appends one line
        ' to it.
        Dim kyouto As String = ""
        ' Starts at 1, so a call made while jh is already set returns 1 without touching any data.
        Dim myFunReturn As Integer = 1

        ' jh is a re-entry guard. The join body runs only when no other join is in progress.
        If jh = True Then

        Else
            ' The flag is set before the Try block, so the Finally block below is always the one
            ' that clears it.
            jh = True
            Try


            'データ連結を行うためのDictionary
            DicMerClass = New Dictionary(Of Integer, Integer)
            ' Each dictionary maps a source index to a destination index. A source item that
            ' matches the destination item at its own index is never added. For that item MerId
            ' falls back to the same number, which is already correct.
            DicMerLesson = New Dictionary(Of Integer, Integer)
            DicMerRoom = New Dictionary(Of Integer, Integer)
            DicMerTeach = New Dictionary(Of Integer, Integer)


            'ログ
            fmLOG.Instance.Show()
            fmLOG.Instance.Text1.Text = "連結処理：" & vbCrLf & FileName & "を連結処理します" & vbCrLf

            'データ数
            If gintDay + MintDay > 12 Then
                ' The combined day count is capped at 12. For example, 8 current days plus 5
                ' source days is refused before anything is changed.
                MsgBox("連結する時間割の日数の合計が１２日をこえるため連結処理できません。", MsgBoxStyle.Critical, "日数が多くなりすぎます")
                kyouto = kyouto & "連結する時間割の日数の合計が１２日をこえるため連結処理できません" & vbCrLf
                kyouto = kyouto & "連結処理を打ち切ります" & vbCrLf
                myFunReturn = 1
                jh = False
                ' This Return sits inside Try, so the Finally block still runs. The refusal lines
                ' added to kyouto here are never written to the log box.
                Return myFunReturn
            End If


            fmLOG.Instance.Text1.Text = kyouto

            wk_CMax = gintHour
            ' The hour count becomes the larger of the two timetables. For example, with 6 current
            ' hours and 7 source hours, label 7 is copied from the source and gintHour becomes 7.
            If gintHour < MintHour Then
                For y = gintHour + 1 To MintHour
                    gstrHour(y) = MstrHour(y)
                Next y
                gintHour = MintHour
            End If

            'データセット
            day = gintDay
            ' day keeps the old day count and serves as the offset for every source day. With 5
            ' current days and 3 source days, source days 1 to 3 become days 6 to 8.
            gintDay = gintDay + MintDay
            For x = 1 To MintDay
                d0 = day + x
                gstrDay(d0) = MstrDay(x)
                ' This copy starts at hour 0, while the per-item copies below start at hour 1.
                For y = 0 To gintHour
                    gintKihon.iNM(d0, y) = MintKihon.iNM(x, y)
                Next y
            Next x

            ' Every existing item gets the base values for the new days. The counts used here are
            ' still the old ones. Items appended later receive their own values in their own
            ' loops.
            For x = 1 To MintDay
                day_t = day + x
                For y = 1 To gintHour
                    For class_cc = 0 To gintClass
                        Class_Renamed(class_cc).iOPT.iNM(day_t, y) = gintKihon.iNM(day_t, y)
                    Next class_cc
                    For Room_cc = 0 To gintRoom
                        Room(Room_cc).iOPT.iNM(day_t, y) = gintKihon.iNM(day_t, y)
                    Next Room_cc
                    For Lesson_cc = 0 To gintLesson
                        Lesson(Lesson_cc).iOPT.iNM(day_t, y) = gintKihon.iNM(day_t, y)
                    Next Lesson_cc
                    For Teach_cc = 0 To gintTeach
                        Teach(Teach_cc).iOPT.iNM(day_t, y) = gintKihon.iNM(day_t, y)
                    Next Teach_cc
                    For d_CI = 0 To gintJyugyo
                        JUGYO(d_CI).iOPT(day_t, y) = gintKihon.iNM(day_t, y)
                    Next d_CI

                    For d_CI = 0 To gintSJyugyo
                        Sentaku(d_CI).iOPT(day_t, y) = gintKihon.iNM(day_t, y)
                    Next d_CI
                Next y
            Next x


            '現状では、すでにクラスが存在する場合は追加しない。
            '列の追加処理

            For I_CLASS_FROM = 1 To MintClass
                class_cc = 0
                ' Merging is tried only when gintOPTMC is 1 and the destination has a class at the
                ' same index. Otherwise every source class is appended.
                If I_CLASS_FROM <= gintClass And gintOPTMC = 1 Then
                    ' A class matches when strName, strName1 and strName2 are all equal. The
                    ' same-index check runs first, before the full search.
                    If Class_Renamed(I_CLASS_FROM).strName = MClass(I_CLASS_FROM).strName And Class_Renamed(I_CLASS_FROM).strName1 = MClass(I_CLASS_FROM).strName1 And Class_Renamed(I_CLASS_FROM).strName2 = MClass(I_CLASS_FROM).strName2 Then
                        class_cc = I_CLASS_FROM

                    Else

                        '同じ名前のクラスを探す
                        For I_CLASS_TO = 1 To gintClass
                            If Class_Renamed(I_CLASS_TO).strName = MClass(I_CLASS_FROM).strName And Class_Renamed(I_CLASS_TO).strName1 = MClass(I_CLASS_FROM).strName1 And Class_Renamed(I_CLASS_TO).strName2 = MClass(I_CLASS_FROM).strName2 Then
                                class_cc = I_CLASS_TO
                                Exit For
                            End If
                        Next I_CLASS_TO


                        '先に最後に追加しておいて、マージできたらDictionaryの登録を上書き、できなかった場合はそのままにしておくやり方にしました
                        If class_cc = 0 Then
                            'クラスが見つからないとき
                            class_cc = gintClass + 1
                            'マージされる対象のIDを記録しておくDictionaryに追加　マージ無し
                            DicMerClass.Add(I_CLASS_FROM, gintClass + 1)
                        ElseIf class_cc = I_CLASS_TO Then
                            ' After Exit For, I_CLASS_TO still holds the found index. This branch
                            ' is therefore taken whenever the search found a match.
                            DicMerClass.Add(I_CLASS_FROM, class_cc)
                        End If

                    End If

                Else
                    'マージされることは無い
                    class_cc = gintClass + 1
                    ' The recorded value gintClass + 1 equals the index the class receives once
                    ' gintClass is incremented below.
                    DicMerClass.Add(I_CLASS_FROM, gintClass + 1)
                End If

                ' A destination index above the current count means the class is appended as a new
                ' entry.
                If class_cc > gintClass Then
                    gintClass = gintClass + 1
                    class_cc = gintClass
                    ' The class array is resized to exactly gintClass, unlike the other lists
                    ' below, which get one extra slot.
                    ReDim Preserve Class_Renamed(gintClass)
                    ReDim Preserve InClass2020(gintClass)
                    For j = gintClass To gintClass
                        Class_Renamed(j).Initialize()
                        InClass2020(j).Initialize()
                    Next j
                    Class_Renamed(class_cc) = MClass(I_CLASS_FROM).Clones
                    Class_Renamed(class_cc).intNum = gintClass


                    kyouto = kyouto & "クラス " & Trim(Class_Renamed(class_cc).strName) & "を追加しました" & vbCrLf
                    ' The appended class has no values for the original days 1 to day, so those
                    ' days are filled from the base table.
                    For x = 1 To day
                        For y = 1 To gintHour
                            Class_Renamed(class_cc).iOPT.iNM(x, y) = gintKihon.iNM(x, y)
                        Next y
                    Next x
                Else
                    kyouto = kyouto & "クラス " & Trim(Class_Renamed(class_cc).strName) & "を見つけました" & vbCrLf
                End If

                ' Source day y lands on day y + day. With day = 5, source day 2 fills day 7 for
                ' every hour up to the new gintHour.
                For y = 1 To MintDay
                    x = y + day
                    For z = 1 To gintHour
                        Class_Renamed(class_cc).iOPT.iNM(x, z) = MClass(I_CLASS_FROM).iOPT.iNM(y, z)
                    Next z
                Next y
                ' The source record now holds its destination index. This applies both when the
                ' class was merged and when it was appended.
                MClass(I_CLASS_FROM).intNum = class_cc
            Next I_CLASS_FROM

            '教室
            For I_RM_FROM = 1 To MintRoom
                Room_cc = 0
                ' Rooms use the same matching as classes, controlled by gintOPTMR. The dictionary
                ' is filled the same way.
                If I_RM_FROM <= gintRoom And gintOPTMR = 1 Then
                    If Room(I_RM_FROM).strName = MRoom(I_RM_FROM).strName And Room(I_RM_FROM).strName1 = MRoom(I_RM_FROM).strName1 And Room(I_RM_FROM).strName2 = MRoom(I_RM_FROM).strName2 Then
                        Room_cc = I_RM_FROM
                    Else

                        '同じ名前の教室を探す
                        For I_RM_TO = 1 To gintRoom
                            If Room(I_RM_TO).strName = MRoom(I_RM_FROM).strName And Room(I_RM_TO).strName1 = MRoom(I_RM_FROM).strName1 And Room(I_RM_TO).strName2 = MRoom(I_RM_FROM).strName2 Then
                                Room_cc = I_RM_TO
                                Exit For
                            End If
                        Next I_RM_TO

                        '先に最後に追加しておいて、マージできたらDictionaryの登録を上書き、できなかった場合はそのままにしておくやり方にしました
                        If Room_cc = 0 Then
                            '教室が見つからないとき
                            Room_cc = gintRoom + 1
                            'マージされる対象のIDを記録しておくDictionaryに追加　マージ無し
                            DicMerRoom.Add(I_RM_FROM, gintRoom + 1)
                        ElseIf Room_cc = I_RM_TO Then
                            DicMerRoom.Add(I_RM_FROM, Room_cc)
                        End If

                    End If

                Else
                    'マージされることは無い
                    Room_cc = gintRoom + 1
                    DicMerRoom.Add(I_RM_FROM, gintRoom + 1)
                End If

                If Room_cc > gintRoom Then
                    gintRoom = gintRoom + 1
                    ' The room array is resized to gintRoom + 1, but only slot gintRoom is
                    ' initialized before the clone is stored.
                    ReDim Preserve Room(gintRoom + 1)
                    ReDim Preserve InRoom2020(gintRoom + 1)
                    For j = gintRoom To gintRoom
                        Room(j).Initialize()
                        InRoom2020(j).Initialize()
                    Next j

                    Room_cc = gintRoom
                    Room(Room_cc) = MRoom(I_RM_FROM).Clones
                    Room(Room_cc).intNum = gintRoom
                    kyouto = kyouto & "教室 " & Trim(Room(Room_cc).strName) & "を追加しました" & vbCrLf
                    For x = 1 To day
                        For y = 1 To gintHour
                            Room(Room_cc).iOPT.iNM(x, y) = gintKihon.iNM(x, y)
                        Next y
                    Next x
                Else
                    kyouto = kyouto & "教室 " & Trim(Room(Room_cc).strName) & "を見つけました" & vbCrLf
                End If

                For y = 1 To MintDay
                    x = y + day
                    For z = 1 To gintHour
                        Room(Room_cc).iOPT.iNM(x, z) = MRoom(I_RM_FROM).iOPT.iNM(y, z)
                    Next z
                Next y
                MRoom(I_RM_FROM).intNum = Room_cc

            Next I_RM_FROM

            '科目
            For I_LE_FROM = 1 To MintLesson
                Lesson_cc = 0
                ' Lessons use the class matching rules, controlled by gintOPTML.
                If I_LE_FROM <= gintLesson And gintOPTML = 1 Then
                    If Lesson(I_LE_FROM).strName = MLesson(I_LE_FROM).strName And Lesson(I_LE_FROM).strName1 = MLesson(I_LE_FROM).strName1 And Lesson(I_LE_FROM).strName2 = MLesson(I_LE_FROM).strName2 Then
                        Lesson_cc = I_LE_FROM
                    Else

                        '同じ名前の科目を探す
                        For I_LE_TO = 1 To gintLesson
                            If Lesson(I_LE_TO).strName = MLesson(I_LE_FROM).strName And Lesson(I_LE_TO).strName1 = MLesson(I_LE_FROM).strName1 And Lesson(I_LE_TO).strName2 = MLesson(I_LE_FROM).strName2 Then
                                Lesson_cc = I_LE_TO
                                Exit For
                            End If
                        Next I_LE_TO

                        '先に最後に追加しておいて、マージできたらDictionaryの登録を上書き、できなかった場合はそのままにしておくやり方にしました
                        If Lesson_cc = 0 Then
                            '科目が見つからないとき
                            Lesson_cc = gintLesson + 1
                            'マージされる対象のIDを記録しておくDictionaryに追加　マージ無し
                            DicMerLesson.Add(I_LE_FROM, gintLesson + 1)
                        ElseIf Lesson_cc = I_LE_TO Then
                            DicMerLesson.Add(I_LE_FROM, Lesson_cc)
                        End If

                    End If

                Else
                    'マージされることは無い
                    Lesson_cc = gintLesson + 1
                    DicMerLesson.Add(I_LE_FROM, gintLesson + 1)
                End If

                If Lesson_cc > gintLesson Then
                    gintLesson = gintLesson + 1
                    ReDim Preserve Lesson(gintLesson + 1)
                    ReDim Preserve InLesson2020(gintLesson + 1)
                    ' Both the new slot and the spare slot above it are initialized before the
                    ' clone overwrites the new slot.
                    For j = gintLesson To gintLesson + 1
                        Lesson(j).Initialize()
                        InLesson2020(j).Initialize()
                    Next j
                    Lesson_cc = gintLesson
                    Lesson(Lesson_cc) = MLesson(I_LE_FROM).Clones
                    Lesson(Lesson_cc).intNum = gintLesson
                    kyouto = kyouto & "科目 " & Trim(Lesson(Lesson_cc).strName) & "を追加しました" & vbCrLf
                    For x = 1 To day
                        For y = 1 To gintHour
                            Lesson(Lesson_cc).iOPT.iNM(x, y) = gintKihon.iNM(x, y)
                        Next y
                    Next x
                Else
                    kyouto = kyouto & "科目 " & Trim(Lesson(Lesson_cc).strName) & "を見つけました" & vbCrLf
                End If

                For y = 1 To MintDay
                    x = y + day
                    For z = 1 To gintHour
                        Lesson(Lesson_cc).iOPT.iNM(x, z) = MLesson(I_LE_FROM).iOPT.iNM(y, z)
                    Next z
                Next y
                MLesson(I_LE_FROM).intNum = Lesson_cc
            Next I_LE_FROM

            '先生
            For I_TEACH_FROM = 1 To MintTeach
                Teach_cc = 0
                ' Teachers use the class matching rules, controlled by gintOPTMT.
                If I_TEACH_FROM <= gintTeach And gintOPTMT = 1 Then
                    If Teach(I_TEACH_FROM).strName = MTeach(I_TEACH_FROM).strName And Teach(I_TEACH_FROM).strName1 = MTeach(I_TEACH_FROM).strName1 And Teach(I_TEACH_FROM).strName2 = MTeach(I_TEACH_FROM).strName2 Then
                        Teach_cc = I_TEACH_FROM
                    Else
                        '同じ名前の先生を探す
                        For I_TEACH_TO = 1 To gintTeach
                            If Teach(I_TEACH_TO).strName = MTeach(I_TEACH_FROM).strName And Teach(I_TEACH_TO).strName1 = MTeach(I_TEACH_FROM).strName1 And Teach(I_TEACH_TO).strName2 = MTeach(I_TEACH_FROM).strName2 Then
                                Teach_cc = I_TEACH_TO
                                Exit For
                            End If
                        Next I_TEACH_TO

                        '先に最後に追加しておいて、マージできたらDictionaryの登録を上書き、できなかった場合はそのままにしておくやり方にしました
                        If Teach_cc = 0 Then
                            '先生が見つからないとき
                            Teach_cc = gintTeach + 1
                            'マージされる対象のIDを記録しておくDictionaryに追加　マージ無し
                            DicMerTeach.Add(I_TEACH_FROM, gintTeach + 1)
                        ElseIf Teach_cc = I_TEACH_TO Then

                            DicMerTeach.Add(I_TEACH_FROM, Teach_cc)

                        End If

                    End If

                Else
                    'マージされることは無い
                    Teach_cc = gintTeach + 1
                    DicMerTeach.Add(I_TEACH_FROM, gintTeach + 1)
                End If

                If Teach_cc > gintTeach Then
                    gintTeach = gintTeach + 1
                    ReDim Preserve Teach(gintTeach + 1)
                    ReDim Preserve InTeach2020(gintTeach + 1)
                    For j = gintTeach To gintTeach + 1
                        Teach(j).Initialize()
                        InTeach2020(j).Initialize()
                    Next j
                    Teach_cc = gintTeach
                    Teach(Teach_cc) = MTeach(I_TEACH_FROM).Clones
                    Teach(Teach_cc).intNum = gintTeach
                    kyouto = kyouto & "先生 " & Trim(Teach(Teach_cc).strName) & "を追加しました" & vbCrLf

                    For x = 1 To day
                        For y = 1 To gintHour
                            Teach(Teach_cc).iOPT.iNM(x, y) = gintKihon.iNM(x, y)
                        Next y
                    Next x
                Else
                    kyouto = kyouto & "先生 " & Trim(Teach(Teach_cc).strName) & "を見つけました" & vbCrLf
                End If

                For y = 1 To MintDay
                    x = y + day
                    For z = 1 To gintHour
                        Teach(Teach_cc).iOPT.iNM(x, z) = MTeach(I_TEACH_FROM).iOPT.iNM(y, z)
                    Next z
                Next y
                MTeach(I_TEACH_FROM).intNum = Teach_cc
            Next I_TEACH_FROM


            ' These calls are made only after all four lists have reached their final size.
            Call InitTbINand2(InClass2020)
            Call InitTbINand2(InRoom2020)
            Call InitTbINand2(InLesson2020)
            Call InitTbINand2(InTeach2020)


            '処理順序の関係で、
            '選択合同授業を先に設定します

            '選択合併展開授業
            For I_JC = 1 To MintSJyugyo
                d_CMax = 0
                ' A merge is tried only when gintOPTMSAdd is 1 and an entry exists at the same
                ' index.
                If I_JC <= gintSJyugyo And gintOPTMSAdd = 1 Then
                    '同じデータがあるなら分割せずにデータ連結（コマ制約は無視）
                    If Sentaku(I_JC).strName = MSentaku(I_JC).strName And Sentaku(I_JC).strName1 = MSentaku(I_JC).strName1 And Sentaku(I_JC).strName2 = MSentaku(I_JC).strName2 And Sentaku(I_JC).intCRLTMAX = MSentaku(I_JC).intCRLTMAX And Sentaku(I_JC).numMAX = MSentaku(I_JC).numMAX Then
                        'idが同じだと限らない。特に分割した後の連結だと数が三つ以上になることもあるので、これだけでは不完全～！
                        For i = 1 To Sentaku(I_JC).intCRLTMAX
                            ' Destination IDs are compared with source IDs after translation
                            ' through MerId. The entries must agree position by position.
                            If Sentaku(I_JC).CRLT(i).intC = MerId(DicMerClass, MSentaku(I_JC).CRLT(i).intC) And Sentaku(I_JC).CRLT(i).intR = MerId(DicMerRoom, MSentaku(I_JC).CRLT(i).intR) And Sentaku(I_JC).CRLT(i).intL = MerId(DicMerLesson, MSentaku(I_JC).CRLT(i).intL) And Sentaku(I_JC).CRLT(i).intT = MerId(DicMerTeach, MSentaku(I_JC).CRLT(i).intT) Then

                            Else
                                ' Setting i to -1 marks a mismatch. A completed loop leaves i at
                                ' intCRLTMAX + 1, or at 1 when there are no entries, so i > 0
                                ' means every entry matched.
                                i = -1
                                Exit For
                            End If
                        Next i

                        If i > 0 Then
                            d_CMax = I_JC
                        End If
                    End If

                    ' I_JC is at least 1 inside this loop, so only d_CMax decides whether the
                    ' wider search runs.
                    If d_CMax = 0 And I_JC > 0 Then
                        '同じデータを追加が設定されていて、名前とコマ数が同じデータがあるなら分割せずにデータ連結（コマ制約は無視）
                        For d_CI = 1 To gintSJyugyo
                            ' The wider search does not compare numMAX. It takes the first entry
                            ' whose names, entry count and translated IDs all agree.
                            If Sentaku(d_CI).strName = MSentaku(I_JC).strName And Sentaku(d_CI).strName1 = MSentaku(I_JC).strName1 And Sentaku(d_CI).strName2 = MSentaku(I_JC).strName2 And Sentaku(d_CI).intCRLTMAX = MSentaku(I_JC).intCRLTMAX Then

                                'idが同じでも、従属する情報が異なる可能性がある。特に結合の後の連結なら件数が異なるし、idと件数が同じでもidが非連続になることもある。
                                'この方法ではidが同じでもidの連番でないときは同じデータとは認識しないが、それを補うためにはCRLT繰り返しの比較順序を記録しないと無理( もしくはレポジトリみたいな機能を取り入れてそこにあったか見つかったか処理して勝手に働くようにする。自分で勝手にやるのはムズそう )
                                For i = 1 To Sentaku(d_CI).intCRLTMAX
                                    If Sentaku(d_CI).CRLT(i).intC = MerId(DicMerClass, MSentaku(I_JC).CRLT(i).intC) And Sentaku(d_CI).CRLT(i).intR = MerId(DicMerRoom, MSentaku(I_JC).CRLT(i).intR) And Sentaku(d_CI).CRLT(i).intL = MerId(DicMerLesson, MSentaku(I_JC).CRLT(i).intL) And Sentaku(d_CI).CRLT(i).intT = MerId(DicMerTeach, MSentaku(I_JC).CRLT(i).intT) Then

                                    Else
                                        i = -1
                                        Exit For
                                    End If
                                Next i

                                If i > 0 Then
                                    d_CMax = d_CI
                                    Exit For
                                End If

                            End If
                        Next

                        If d_CMax = 0 And I_JC > 0 Then
                            ' With no match anywhere, the source entry is appended.
                            d_CMax = gintSJyugyo + 1
                        End If

                    End If

                Else
                    '新規追加とする
                    d_CMax = gintSJyugyo + 1
                End If

                ' A match is also abandoned when the combined session count would exceed 32. For
                ' example, 20 existing plus 15 source sessions gives 35, so a new entry is made
                ' instead.
                If d_CMax > gintSJyugyo Or Sentaku(d_CMax).numMAX + MSentaku(I_JC).numMAX > 32 Then
                    '新規追加、または見つかったけど連結すると規定を超えるなら、ここに追加
                    With MSentaku(I_JC)
                        ' Every CRLT ID is replaced by its destination index where the dictionary
                        ' has one. This happens on the source record, before cloning, so the clone
                        ' carries destination IDs.
                        .CRLT = Array.ConvertAll(MSentaku(I_JC).CRLT, Function(wkinside As tblCRLT)
                                                                          If DicMerClass IsNot Nothing AndAlso DicMerClass.ContainsKey(wkinside.intC) Then
                                                                              wkinside.intC = DicMerClass.Item(wkinside.intC)
                                                                          End If

                                                                          If DicMerRoom IsNot Nothing AndAlso DicMerRoom.ContainsKey(wkinside.intR) Then
                                                                              wkinside.intR = DicMerRoom.Item(wkinside.intR)
                                                                          End If

                                                                          If DicMerLesson IsNot Nothing AndAlso DicMerLesson.ContainsKey(wkinside.intL) Then
                                                                              wkinside.intL = DicMerLesson.Item(wkinside.intL)
                                                                          End If

                                                                          If DicMerTeach IsNot Nothing AndAlso DicMerTeach.ContainsKey(wkinside.intT) Then
                                                                              wkinside.intT = DicMerTeach.Item(wkinside.intT)
                                                                          End If

                                                                          Return wkinside

                                                                      End Function)
                    End With

                    gintSJyugyo = gintSJyugyo + 1
                    ' The array keeps one spare slot above the last entry, and both slots are
                    ' initialized.
                    ReDim Preserve Sentaku(gintSJyugyo + 1)
                    For j = gintSJyugyo To gintSJyugyo + 1
                        Sentaku(j).Initialize()
                    Next j
                    d_CMax = gintSJyugyo
                    '授業データは必ず新規作成になる為クローン作成
                    Sentaku(d_CMax) = MSentaku(I_JC).Clones
                    Sentaku(d_CMax).intNum = gintSJyugyo
                    kyouto = kyouto & "選択合同展開TT授業 " & Trim(Sentaku(d_CMax).strName) & "を追加しました" & vbCrLf

                    ' numMAX is reset so the append loop below starts writing at slot 1. Without
                    ' this the clone's own sessions would be counted twice.
                    Sentaku(d_CMax).numMAX = 0

                    For x = 1 To day
                        For y = 1 To gintHour
                            Sentaku(d_CMax).iOPT(x, y) = gintKihon.iNM(x, y)
                        Next y
                    Next x
                Else
                    kyouto = kyouto & "選択合同展開TT授業 " & Trim(Sentaku(d_CMax).strName) & "を見つけて授業を連結しました" & vbCrLf

                End If

                For y = 1 To MintDay
                    x = y + day
                    For z = 1 To gintHour
                        Sentaku(d_CMax).iOPT(x, z) = MSentaku(I_JC).iOPT(y, z)
                    Next z
                Next y

                For i = 1 To MSentaku(I_JC).numMAX
                    z = i + Sentaku(d_CMax).numMAX
                    ' A Boolean converts to -1 when True, so a positive day number is shifted by
                    ' the old day count. With day = 5, day 2 becomes 7, while 0 stays 0.
                    Sentaku(d_CMax).intDnum(z) = MSentaku(I_JC).intDnum(i) - (MSentaku(I_JC).intDnum(i) > 0) * day
                    Sentaku(d_CMax).intHnum(z) = MSentaku(I_JC).intHnum(i)
                    Sentaku(d_CMax).intHOPT(z) = MSentaku(I_JC).intHOPT(i)
                    ' Session links are offset by the entry's old session count. With 4 existing
                    ' sessions, source link 1 becomes 5.
                    Sentaku(d_CMax).intJnum(z) = MSentaku(I_JC).intJnum(i) + Sentaku(d_CMax).numMAX
                    Sentaku(d_CMax).intKnum(z) = MSentaku(I_JC).intKnum(i) + Sentaku(d_CMax).numMAX
                Next i

                For i = 1 To Sentaku(d_CMax).intCRLTMAX
                    ' The Mid statement overwrites the flags starting at the first new session. It
                    ' never lengthens the string, so flags past the end of the destination's jFlg
                    ' are dropped.
                    Mid(Sentaku(d_CMax).CRLT(i).jFlg, Sentaku(d_CMax).numMAX + 1, MSentaku(I_JC).numMAX) = Left(MSentaku(I_JC).CRLT(i).jFlg, MSentaku(I_JC).numMAX)
                Next i

                ' numMAX is updated only after the two loops above, because they both need the old
                ' value as their offset.
                Sentaku(d_CMax).numMAX = Sentaku(d_CMax).numMAX + MSentaku(I_JC).numMAX

                ' The source entry now records the selection entry it was merged into or added as.
                MSentaku(I_JC).intNum = d_CMax
            Next I_JC

            '合併授業
            For I_JC = 1 To MintJyugyo
                Teach_cc = 0
                ' Combined lessons are merged only when gintOPTMAdd is 1. Unlike the selection
                ' entries, no 32-session limit is checked.
                If I_JC <= gintJyugyo And gintOPTMAdd = 1 Then
                    '同じ科目クラス先生内にある授業なら連結
                    If JUGYO(I_JC).strName = MJUGYO(I_JC).strName And JUGYO(I_JC).CRLT(0).intC = MerId(DicMerClass, MJUGYO(I_JC).CRLT(0).intC) And JUGYO(I_JC).CRLT(0).intR = MerId(DicMerRoom, MJUGYO(I_JC).CRLT(0).intR) And JUGYO(I_JC).CRLT(0).intL = MerId(DicMerLesson, MJUGYO(I_JC).CRLT(0).intL) And JUGYO(I_JC).CRLT(0).intT = MerId(DicMerTeach, MJUGYO(I_JC).CRLT(0).intT) Then
                        Teach_cc = I_JC
                    Else
                        '同じ授業を探す
                        For I_JT = 1 To gintJyugyo
                            If JUGYO(I_JT).strName = MJUGYO(I_JC).strName And JUGYO(I_JT).CRLT(0).intC = MerId(DicMerClass, MJUGYO(I_JC).CRLT(0).intC) And JUGYO(I_JT).CRLT(0).intR = MerId(DicMerRoom, MJUGYO(I_JC).CRLT(0).intR) And JUGYO(I_JT).CRLT(0).intL = MerId(DicMerLesson, MJUGYO(I_JC).CRLT(0).intL) And JUGYO(I_JT).CRLT(0).intT = MerId(DicMerTeach, MJUGYO(I_JC).CRLT(0).intT) Then
                                Teach_cc = I_JT
                                Exit For
                            End If
                        Next I_JT

                        ' No match found, so the lesson is appended after the last existing one.
                        If Teach_cc = 0 And I_JC > 0 Then
                            Teach_cc = gintJyugyo + 1
                        End If
                    End If
                Else
                    Teach_cc = gintJyugyo + 1
                End If


                ' Source IDs are kept before the remap below.
                id_c = MJUGYO(I_JC).CRLT(0).intC
                id_R = MJUGYO(I_JC).CRLT(0).intR
                id_L = MJUGYO(I_JC).CRLT(0).intL
                id_T = MJUGYO(I_JC).CRLT(0).intT
                If Teach_cc > gintJyugyo Then
                    '授業では制約IDをすべて置き換える

                    If DicMerClass IsNot Nothing AndAlso DicMerClass.ContainsKey(id_c) Then
                        ' Only CRLT(0) is rewritten. A key with no dictionary entry keeps its
                        ' source value.
                        MJUGYO(I_JC).CRLT(0).intC = DicMerClass.Item(id_c)
                    End If

                    If DicMerRoom IsNot Nothing AndAlso DicMerRoom.ContainsKey(id_R) Then
                        MJUGYO(I_JC).CRLT(0).intR = DicMerRoom.Item(id_R)
                    End If

                    If DicMerLesson IsNot Nothing AndAlso DicMerLesson.ContainsKey(id_L) Then
                        MJUGYO(I_JC).CRLT(0).intL = DicMerLesson.Item(id_L)
                    End If

                    If DicMerTeach IsNot Nothing AndAlso DicMerTeach.ContainsKey(id_T) Then
                        MJUGYO(I_JC).CRLT(0).intT = DicMerTeach.Item(id_T)
                    End If


                    gintJyugyo = gintJyugyo + 1
                    ' The array keeps a spare slot, and both slots are initialized.
                    ReDim Preserve JUGYO(gintJyugyo + 1)
                    For j = gintJyugyo To gintJyugyo + 1
                        JUGYO(j).Initialize()
                    Next j
                    Teach_cc = gintJyugyo
                    JUGYO(Teach_cc) = MJUGYO(I_JC).Clones
                    JUGYO(Teach_cc).intNum = gintJyugyo

                    ' Looking up the teacher and class names by the translated IDs needs the
                    ' entity loops above to have already placed them.
                    kyouto = kyouto & "授業 " & Trim(Teach(JUGYO(Teach_cc).CRLT(0).intT).strName) & "先生の" & Trim(Class_Renamed(JUGYO(Teach_cc).CRLT(0).intC).strName) & "クラスの" & Trim(JUGYO(Teach_cc).strName) & "を追加しました" & vbCrLf
                    ' numMAX is reset to 0, as for the selection entries, so appended sessions
                    ' start at slot 1.
                    JUGYO(Teach_cc).numMAX = 0

                    For x = 1 To day
                        For y = 1 To gintHour
                            JUGYO(Teach_cc).iOPT(x, y) = gintKihon.iNM(x, y)
                        Next y
                    Next x
                Else
                    kyouto = kyouto & "授業 " & Trim(Teach(JUGYO(Teach_cc).CRLT(0).intT).strName) & "先生の" & Trim(Class_Renamed(JUGYO(Teach_cc).CRLT(0).intC).strName) & "クラスの" & Trim(JUGYO(Teach_cc).strName) & "を見つけて授業を連結しました" & vbCrLf

                End If


                For y = 1 To MintDay
                    x = y + day
                    For z = 1 To gintHour
                        JUGYO(Teach_cc).iOPT(x, z) = MJUGYO(I_JC).iOPT(y, z)
                    Next z
                Next y

                For i = 1 To MJUGYO(I_JC).numMAX
                    z = i + JUGYO(Teach_cc).numMAX
                    ' Fixed days are shifted as in the selection loop. With day = 5, day 3 becomes
                    ' 8.
                    JUGYO(Teach_cc).intDnum(z) = MJUGYO(I_JC).intDnum(i) - (MJUGYO(I_JC).intDnum(i) > 0) * day
                    JUGYO(Teach_cc).intHnum(z) = MJUGYO(I_JC).intHnum(i)
                    JUGYO(Teach_cc).intHOPT(z) = MJUGYO(I_JC).intHOPT(i)
                    JUGYO(Teach_cc).intJnum(z) = MJUGYO(I_JC).intJnum(i) + JUGYO(Teach_cc).numMAX
                    JUGYO(Teach_cc).intKnum(z) = MJUGYO(I_JC).intKnum(i) + JUGYO(Teach_cc).numMAX
                Next i

                ' Only the CRLT(0) flag string is extended. Mid overwrites characters in place
                ' from the old session count plus 1.
                Mid(JUGYO(Teach_cc).CRLT(0).jFlg, JUGYO(Teach_cc).numMAX + 1, MJUGYO(I_JC).numMAX) = Left(MJUGYO(I_JC).CRLT(0).jFlg, MJUGYO(I_JC).numMAX)
                ' Updated after the copy, since the offsets above need the old count.
                JUGYO(Teach_cc).numMAX = JUGYO(Teach_cc).numMAX + MJUGYO(I_JC).numMAX
                MJUGYO(I_JC).intNum = Teach_cc

            Next I_JC

            kyouto = kyouto & vbCrLf & "連結の処理を終わりました。名前をつけて保存してください" & vbCrLf
            fmLOG.Instance.Text1.Text = kyouto

            ' The caret is moved to the end of the log and scrolled into view, so the final
            ' message is visible.
            fmLOG.Instance.Text1.SelectionStart = fmLOG.Instance.Text1.Text.Length
            fmLOG.Instance.Text1.ScrollToCaret()

            ' Functionに対する返戻値を設定
            myFunReturn = 0
            Finally
                ' Runs on success, on the early return and on an exception. There is no Catch, so
                ' an exception still reaches the caller.
                jh = False
            End Try
        End If
        ' Returns 0 only after the whole Try body completed. A call made while another join is
        ' running keeps the initial 1.
        Return myFunReturn
    End Function

    ''' <summary>
    ''' Translates a source ID into its destination ID. An ID that is not a key, or a missing
    ''' dictionary, returns the ID unchanged. That covers items matched at their own index, which
    ''' are never stored.
    ''' </summary>
    Private Function MerId(ByVal dic As Dictionary(Of Integer, Integer), ByVal id As Integer) As Integer
        If dic IsNot Nothing AndAlso dic.ContainsKey(id) Then
            Return dic.Item(id)
        End If
        Return id
    End Function
End Module

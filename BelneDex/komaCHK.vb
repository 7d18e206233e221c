''' <summary>
''' Checks the timetable for class and teacher period counts that do not fit within the days, and
''' moves lesson blocks onto and off the shared day-by-period grids. The check functions count
''' confirmed positions of JUGYO and Sentaku entries and append lines to fmLOG.Instance.Text1;
''' fiLCCheck ends by calling fiLCABCCheck. To place a block, sSetKakutei or sSetKakutei2 first
''' takes the block's old placement off with sOutKakutei or sOutKakutei2, then evicts an entry from
''' full cells, then hands over to sJSetKakutei or sJSetKakutei2. Each cell of InClass2020,
''' InRoom2020, InLesson2020 and InTeach2020 keeps its entry count in intNum(0) and its entries in
''' slots 1 to that count, and the removal routines keep those slots packed.
''' </summary>
Module komaCHK

    ''' <summary>
    ''' For every lesson and class pair, counts the confirmed positions of matching JUGYO entries
    ''' and of Sentaku entries, and compares those counts with gintDay, the number of days. It logs
    ''' warnings or notices when more periods must fit than there are days, which would put two
    ''' periods of one lesson on some day. Which totals are compared, and which wording is used,
    ''' depends on gintONAJIJS, gintONAJIJSEN and each lesson's int2PerDay. The return value is
    ''' never assigned, so every call yields the Integer default 0. When gintABC &gt; 0 the function
    ''' finishes by running fiLCABCCheck on the same data.
    ''' </summary>
    Public Function fiLCCheck() As Integer    ''2020時間割 Ver 1.17.2.25

        ''========================================================================================================================================================================================
        ''
        ''　クラスの授業数のチェック
        ''
        ''========================================================================================================================================================================================

        Dim ii, jj As Integer
        Dim ll, kk As Integer
        Dim gyoCNT, SgyoCNT As Integer              ''授業と選択授業の駒数
        Dim strSGyoushi As String
        Dim strGjKamoku, strSgjKamoku As String
        ' id walks the Sentaku entries, and ih walks the CRLT rows of one entry.
        Dim id, ih As Integer
        Dim jok1, jok2, jok3 As Integer
        ' GJFlg starts at 1 for each Sentaku entry. It drops to 0 when any CRLT row of that entry
        ' names lesson kk while Lesson(kk).int2PerDay is 0. The message blocks below use it to
        ' choose between the warning wording and the two-per-day wording.
        Dim GJFlg As Integer
        ' kaike is set to 3 only when a combined class-plus-Sentaku warning is logged with the
        ' warning wording. After all pairs are checked, that value adds the closing hint once,
        ' however many pairs set it.
        Dim kaike As Integer = 0

        ' gintONAJI and gintCheckCHK must both be non-zero for any check to run. If either is 0,
        ' the function returns at once, leaves the log alone and never reaches fiLCABCCheck.
        If gintONAJI = 0 Or gintCheckCHK = 0 Then Exit Function

        ' Lesson is the outer loop and class the inner one, so log lines come out grouped by
        ' lesson, in class order within each lesson.
        For kk = 1 To gintLesson
            For ii = 1 To gintClass
                ' gyoCNT, SgyoCNT and the teacher name list are reset for each class and lesson
                ' pair, so no total carries from one pair to the next.
                gyoCNT = 0
                SgyoCNT = 0
                strGjKamoku = ""
                ' JUGYO is scanned from index 0, so entry 0 takes part like any other entry.
                For jj = 0 To gintJyugyo
                    '' クラス、科目の一致するもの
                    If JUGYO(jj).CRLT(0).intC = ii Then
                        If JUGYO(jj).CRLT(0).intL = kk Then
                            ' Only entries with both a positive intR and a positive intT are
                            ' counted. The teacher name lookup through Teach(intT) relies on intT
                            ' being above zero.
                            If JUGYO(jj).CRLT(0).intR > 0 And JUGYO(jj).CRLT(0).intT > 0 Then
                                ''確定数のカウント
                                For ll = 1 To JUGYO(jj).numMAX
                                    ' A position counts as confirmed when its intJnum equals its
                                    ' intKnum. Example: with numMAX 4 and matches at positions 1
                                    ' and 3, gyoCNT grows by 2.
                                    If JUGYO(jj).intJnum(ll) = JUGYO(jj).intKnum(ll) Then gyoCNT += 1
                                Next
                                ' Names are joined with 、 in JUGYO order, and duplicates are kept,
                                ' so a teacher with two matching entries is listed twice. An empty
                                ' strGjKamoku later means that no JUGYO entry matched the pair.
                                If strGjKamoku = "" Then ''同じ先生
                                    strGjKamoku = strGjKamoku & Trim(Teach(JUGYO(jj).CRLT(0).intT).strName)
                                Else
                                    strGjKamoku = strGjKamoku & "、" & Trim(Teach(JUGYO(jj).CRLT(0).intT).strName)
                                End If
                            End If
                        End If
                    End If
                Next

                ' With gintONAJIJS > 0, the class total is judged on its own here. Example:
                ' gintDay 5 and gyoCNT 6 means six confirmed periods over five days, so one day
                ' needs two; int2PerDay then chooses between the warning and the two-per-day
                ' notice.
                If gintONAJIJS > 0 Then
                    If strGjKamoku <> "" Then
                        If gyoCNT > gintDay Then ''１日２時間
                            If Lesson(kk).int2PerDay = 0 Then
                                ' With int2PerDay at 0, the message warns that some of these
                                ' periods will be left unplaced.
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の先生（" & strGjKamoku & "）の授業の合計が" & gyoCNT & "時間あります。現在のままでは、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                            Else
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の先生（" & strGjKamoku & "）の授業の合計が" & gyoCNT & "時間あります。科目のオプションにより、一日に同じ授業を2時間まで配置します" & vbCrLf
                            End If
                        End If
                        ' This test is separate from the count test above. A lesson with
                        ' int2PerDay > 0 and gyoCNT above gintDay therefore gets both the
                        ' over-count notice and this one.
                        If Lesson(kk).int2PerDay > 0 Then
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の先生（" & strGjKamoku & "）の授業は、科目のオプションにより、一日に２時間配置される可能性があります" & vbCrLf
                        End If
                    End If
                End If

                ' strSgjKamoku collects the names of the Sentaku entries that marked at least one
                ' position for this class and lesson.
                strSgjKamoku = ""
                '' 選択合同展開TT教科授業の一致するもの
                For id = 0 To gintSJyugyo
                    ' strSGyoushi is rebuilt for each Sentaku entry as a row of full-width spaces,
                    ' one character per Sentaku position. A position is marked by overwriting its
                    ' character with ○ through the Mid$ statement, and the counting loop reads the
                    ' marks back.
                    strSGyoushi = "　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　" ''33字
                    GJFlg = 1
                    jok1 = 0
                    jok2 = 0
                    jok3 = 0
                    ' Each position ll is judged on its own. jok1, jok2 and jok3 are cleared for
                    ' every position, so a match at one position never carries over to the next.
                    For ll = 1 To Sentaku(id).numMAX                                        ''選択内の１齣に
                        jok1 = 0
                        jok2 = 0
                        jok3 = 0
                        For ih = 1 To Sentaku(id).intCRLTMAX                                ''対象クラスがあり
                            ' The GJFlg test depends only on the row's intL, not on ll, so it
                            ' gives the same result at every position. It runs for every row, not
                            ' only the rows of class ii.
                            If Sentaku(id).CRLT(ih).intL = kk AndAlso Lesson(Sentaku(id).CRLT(ih).intL).int2PerDay = 0 Then GJFlg = 0
                            ' jok1 means that some row of this Sentaku entry puts class ii at
                            ' position ll (its jFlg character there is ○) with lesson, room and
                            ' teacher all set.
                            If Sentaku(id).CRLT(ih).intC = ii AndAlso Mid(Sentaku(id).CRLT(ih).jFlg, ll, 1) = "○" AndAlso Sentaku(id).CRLT(ih).intL > 0 AndAlso Sentaku(id).CRLT(ih).intR > 0 AndAlso Sentaku(id).CRLT(ih).intT > 0 Then
                                jok1 = 1
                            End If
                        Next
                        If jok1 = 1 Then
                            For ih = 1 To Sentaku(id).intCRLTMAX                            ''対象の科目があれば
                                ' jok2 looks for lesson kk at the same position in any row that
                                ' has class, room and teacher set. That row need not be the one
                                ' that matched class ii, so the two conditions may be met by
                                ' different rows of the entry.
                                If Sentaku(id).CRLT(ih).intL = kk AndAlso Mid(Sentaku(id).CRLT(ih).jFlg, ll, 1) = "○" AndAlso Sentaku(id).CRLT(ih).intC > 0 AndAlso Sentaku(id).CRLT(ih).intR > 0 AndAlso Sentaku(id).CRLT(ih).intT > 0 Then
                                    jok2 = 1
                                    Exit For
                                End If
                            Next
                            ' The position is marked only when both matches hold and the Sentaku
                            ' entry's own intJnum and intKnum agree at ll. This is the same
                            ' confirmed test used for JUGYO positions.
                            If jok2 = 1 AndAlso Sentaku(id).intJnum(ll) = Sentaku(id).intKnum(ll) Then ''対象の科目は確定教科数がすでにある
                                Mid$(strSGyoushi, ll, 1) = "○"
                            End If
                        End If
                    Next
                    '' 選択合同展開TT教科の数のカウント
                    For ll = 1 To Sentaku(id).numMAX
                        If Mid(strSGyoushi, ll, 1) = "○" Then
                            SgyoCNT += 1
                            jok3 = 1
                        End If
                    Next
                    ' A name is added only for an entry that marked at least one position, so
                    ' unrelated Sentaku entries never appear in the message.
                    If jok3 = 1 Then
                        If strSgjKamoku = "" Then
                            strSgjKamoku = strSgjKamoku & Trim(Sentaku(id).strName)
                        Else
                            strSgjKamoku = strSgjKamoku & "、" & Trim(Sentaku(id).strName)
                        End If
                    End If
                    ' While the running total stays within gintDay, it is discarded along with its
                    ' names, so after the loop SgyoCNT is either 0 or above gintDay. Example with
                    ' gintONAJIJS > 0 and gintDay 5: entries marking 3 and then 4 are each
                    ' dropped, an entry marking 6 keeps the total at 6, and a later entry marking
                    ' 1 raises it to 7.
                    If gintONAJIJSEN > 0 Then
                        If gintONAJIJS > 0 Then
                            If SgyoCNT <= gintDay Then
                                strSgjKamoku = ""
                                SgyoCNT = 0
                            End If
                        Else
                            ' With gintONAJIJS = 0, gyoCNT is added before the comparison.
                            ' Example: gyoCNT 2 plus 3 marks gives 5, which is within a gintDay of
                            ' 5, so the total is dropped.
                            If gyoCNT + SgyoCNT <= gintDay Then
                                strSgjKamoku = ""
                                SgyoCNT = 0
                            End If
                        End If
                    End If
                Next
                ' With gintONAJIJSEN > 0 and gintONAJIJS > 0, only the Sentaku total is judged
                ' here, because the class entries were judged above. With gintONAJIJS = 0, the
                ' class and Sentaku totals are judged together.
                If gintONAJIJSEN > 0 Then
                    If gintONAJIJS > 0 Then
                        If SgyoCNT > gintDay Then
                            ' GJFlg = 0 picks the warning that periods will be left unplaced. Any
                            ' other value picks the notice that up to two periods a day will be
                            ' placed.
                            If GJFlg = 0 Then ''合同授業展開なし
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業の合計が" & SgyoCNT & "時間あります。現在のままでは、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                            Else
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業の合計が" & SgyoCNT & "時間あります。科目のオプション設定があるので一日に２時間まで配置します" & vbCrLf
                            End If
                        Else
                            If GJFlg = 1 Then  ''合同授業展開あり
                                If SgyoCNT > 1 Then
                                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業は、科目のオプションにより、一日に２時間配置される可能性があります" & vbCrLf
                                End If
                            End If
                        End If
                    Else
                        ' A negative gintONAJIJS matches neither branch, so no message is logged
                        ' for the pair.
                        If gintONAJIJS = 0 Then
                            If gyoCNT + SgyoCNT > gintDay Then
                                If GJFlg = 0 Then ''合同授業展開なし
                                    ' The wording follows which name list is empty. No class
                                    ' teachers gives a Sentaku-only message, no Sentaku names
                                    ' gives a class-only message, and both present gives a
                                    ' combined message whose total is SgyoCNT + gyoCNT.
                                    If strGjKamoku = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業の合計が" & SgyoCNT & "時間あります。現在のままでは、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                    ElseIf strSgjKamoku = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の先生（" & strGjKamoku & "）の授業の合計が" & gyoCNT & "時間あります。現在のままでは、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の先生（" & strGjKamoku & "）の授業と選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業の合計が" & SgyoCNT + gyoCNT & "時間あります。現在のままでは、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                        ' Only the combined warning sets kaike, so the closing
                                        ' hint appears only when class and Sentaku periods of one
                                        ' pair together exceed the days.
                                        kaike = 3
                                    End If
                                Else
                                    If strGjKamoku = "" Then
                                        ' These are the same three wordings as above, for the
                                        ' two-per-day case, and none of them sets kaike.
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業の合計が" & SgyoCNT & "時間あります。科目のオプション設定があるので一日に２時間まで配置します" & vbCrLf
                                    ElseIf strSgjKamoku = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の先生（" & strGjKamoku & "）の授業の合計が" & gyoCNT & "時間あります。科目のオプション設定があるので一日に２時間まで配置します" & vbCrLf
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の先生（" & strGjKamoku & "）の授業と選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業の合計が" & SgyoCNT + gyoCNT & "時間あります。科目のオプション設定があるので一日に２時間まで配置します" & vbCrLf
                                    End If
                                End If
                            End If
                        End If
                    End If
                    strSgjKamoku = ""
                    SgyoCNT = 0
                End If
                ' With gintONAJIJSEN = 0, the in-loop resets never ran. SgyoCNT here is therefore
                ' the total of all marked positions of every Sentaku entry for the pair, and
                ' strSgjKamoku holds every contributing name.
                If gintONAJIJSEN = 0 Then
                    If gintONAJIJS > 0 Then
                        If SgyoCNT > gintDay Then
                            If GJFlg = 0 Then ''合同授業展開なし
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業の合計が" & SgyoCNT & "時間あります。現在のままでは、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                            Else
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業の合計が" & SgyoCNT & "時間あります。科目のオプション設定があるので一日に２時間まで配置します" & vbCrLf
                            End If
                        Else
                            If GJFlg = 1 Then  ''合同授業展開あり
                                ' Unlike the gintONAJIJSEN > 0 branch, this notice also fires when
                                ' the class total alone is above 1.
                                If SgyoCNT > 1 Or gyoCNT > 1 Then
                                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業は、科目のオプションにより、一日に２時間配置される可能性があります" & vbCrLf
                                End If
                            End If
                        End If
                    Else
                        If gintONAJIJS = 0 Then
                            ' This is the same three-way choice of wording as in the gintONAJIJSEN
                            ' > 0 block, applied to totals gathered over all Sentaku entries.
                            If gyoCNT + SgyoCNT > gintDay Then
                                If GJFlg = 0 Then ''合同授業展開なし
                                    If strGjKamoku = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業の合計が" & SgyoCNT & "時間あります。現在のままでは、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                    ElseIf strSgjKamoku = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の先生（" & strGjKamoku & "）の授業の合計が" & gyoCNT & "時間あります。現在のままでは、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の先生（" & strGjKamoku & "）の授業と選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業の合計が" & SgyoCNT + gyoCNT & "時間あります。現在のままでは、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                        kaike = 3
                                    End If
                                Else
                                    If strGjKamoku = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業の合計が" & SgyoCNT & "時間あります。科目のオプション設定があるので一日に２時間まで配置します" & vbCrLf
                                    ElseIf strSgjKamoku = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の先生（" & strGjKamoku & "）の授業の合計が" & gyoCNT & "時間あります。科目のオプション設定があるので一日に２時間まで配置します" & vbCrLf
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の先生（" & strGjKamoku & "）の授業と選択合同展開ＴＴ授業（" & strSgjKamoku & "）の授業の合計が" & SgyoCNT + gyoCNT & "時間あります。科目のオプション設定があるので一日に２時間まで配置します" & vbCrLf
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Next
        ' The hint is appended once, after a blank line, when at least one combined warning was
        ' logged for any pair.
        If kaike = 3 Then
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "オプションの「一日に同じ授業を二度しない」を有効にしたまま、「同じ科目でも授業と選択授業の科目を別の科目とする」にチェックをつけることで残り駒になる授業を減らすことができます" & vbCrLf & vbCrLf
        End If

        ''========================================================================================================================================================================================
        ''
        ''　クラスの隔週授業時数のチェック
        ''
        ''========================================================================================================================================================================================

        If gintABC > 0 Then fiLCABCCheck()

    End Function

    ''' <summary>
    ''' For each lesson and class, counts the confirmed periods of the lesson groups held in
    ''' gintOPTKam. Each column yyy lists up to three lessons in rows 1 to 3, and a warning is
    ''' logged when the group's total for a class exceeds gintDay. Class entries are totalled in
    ''' KamCNT and Sentaku marks in SSjCNT. With gintONAJIJS &gt; 0 each total is judged alone; with
    ''' gintONAJIJS = 0 they are judged together. Every warning sets kaike, so the closing hint
    ''' follows any warning. The return value is never assigned, so calls yield 0.
    ''' </summary>
    Public Function fiLCABCCheck() As Integer    ''2020時間割 Ver 1.18.2.29


        Dim ii, jj As Integer
        Dim ll, kk As Integer
        Dim yyy As Integer
        Dim KamCNT As Integer               ''科目の駒数
        Dim SSjCNT As Integer               ''選択授業の駒数
        Dim strSGyoushi, strGjKamoku As String
        Dim strGSKamoku As String
        Dim id, ih, ih2 As Integer
        Dim jok1, jok2, jok3 As Integer
        ' kamide1 to kamide3 hold the group's three lesson numbers. A 0 marks an unused slot,
        ' which the > 0 tests below skip.
        Dim kamide1, kamide2, kamide3 As Integer
        Dim kaike As Integer = 0

        ' Both flags must be non-zero. fiLCCheck calls this only when gintABC > 0, but a direct
        ' call still checks both flags itself.
        If gintABC = 0 Or gintCheckCHK = 0 Then Exit Function

        For kk = 1 To gintLesson
            For ii = 1 To gintClass
                For yyy = 1 To gintOPTKamMAX
                    ' KamCNT, SSjCNT and strGjKamoku are reset for every group, so totals from two
                    ' groups never mix. strGSKamoku is reset further down, before the Sentaku
                    ' scan.
                    KamCNT = 0
                    SSjCNT = 0
                    strGjKamoku = ""
                    ' A negative first slot marks a group with no setting. Its totals stay 0, and
                    ' with gintDay at 0 or above it logs nothing.
                    If Not gintOPTKam(1, yyy) < 0 Then  ''科目のオプションが設定ある場合
                        If gintOPTKam(1, yyy) = kk Or gintOPTKam(2, yyy) = kk Or gintOPTKam(3, yyy) = kk Then
                            kamide1 = gintOPTKam(1, yyy)
                            kamide2 = gintOPTKam(2, yyy)
                            kamide3 = gintOPTKam(3, yyy)
                            ' The group is processed only when kk is its smallest non-zero lesson,
                            ' so each group is counted once per class rather than once per member.
                            ' Example: group (5, 3, 0) passes at kk 3, since 3 ≤ 5, 3 ≤ 3 and the
                            ' third slot is 0. It fails at kk 5, since 5 ≤ 3 is false.
                            If (kk <= kamide1 Or kamide1 = 0) And (kk <= kamide2 Or kamide2 = 0) And (kk <= kamide3 Or kamide3 = 0) Then
                                ' Each non-zero member is scanned separately over all JUGYO
                                ' entries. A lesson listed in two slots therefore has its entries
                                ' counted twice.
                                If gintOPTKam(1, yyy) > 0 Then  ''科目１に
                                    For jj = 0 To gintJyugyo ''クラス授業数
                                        If JUGYO(jj).CRLT(0).intC = ii And JUGYO(jj).CRLT(0).intL = kamide1 And JUGYO(jj).CRLT(0).intR > 0 And JUGYO(jj).CRLT(0).intT > 0 Then
                                            For ll = 1 To JUGYO(jj).numMAX ''確定数に
                                                If JUGYO(jj).intJnum(ll) = JUGYO(jj).intKnum(ll) Then  ''確定数のものをカウント
                                                    KamCNT += 1
                                                End If
                                            Next
                                            ' Each matching entry adds a teacher and lesson pair
                                            ' to strGjKamoku, joined with 、, so the message names
                                            ' every contributing entry.
                                            If strGjKamoku = "" Then
                                                strGjKamoku = strGjKamoku & "先生（" & Trim(Teach(JUGYO(jj).CRLT(0).intT).strName) & "）の科目（" & Trim(Lesson(JUGYO(jj).CRLT(0).intL).strName) & "）"
                                            Else
                                                strGjKamoku = strGjKamoku & "、先生（" & Trim(Teach(JUGYO(jj).CRLT(0).intT).strName) & "）の科目（" & Trim(Lesson(JUGYO(jj).CRLT(0).intL).strName) & "）"
                                            End If
                                        End If
                                    Next
                                End If
                                ' The second member repeats the same scan with kamide2 as the
                                ' lesson to match.
                                If gintOPTKam(2, yyy) > 0 Then  ''科目２に
                                    For jj = 0 To gintJyugyo
                                        If JUGYO(jj).CRLT(0).intC = ii And JUGYO(jj).CRLT(0).intL = kamide2 And JUGYO(jj).CRLT(0).intR > 0 And JUGYO(jj).CRLT(0).intT > 0 Then
                                            For ll = 1 To JUGYO(jj).numMAX
                                                If JUGYO(jj).intJnum(ll) = JUGYO(jj).intKnum(ll) Then  '確定数のものをカウント
                                                    KamCNT += 1
                                                End If
                                            Next
                                            If strGjKamoku = "" Then
                                                strGjKamoku = strGjKamoku & "先生（" & Trim(Teach(JUGYO(jj).CRLT(0).intT).strName) & "）の科目（" & Trim(Lesson(JUGYO(jj).CRLT(0).intL).strName) & "）"
                                            Else
                                                strGjKamoku = strGjKamoku & "、先生（" & Trim(Teach(JUGYO(jj).CRLT(0).intT).strName) & "）の科目（" & Trim(Lesson(JUGYO(jj).CRLT(0).intL).strName) & "）"
                                            End If
                                        End If
                                    Next
                                End If
                                If gintOPTKam(3, yyy) > 0 Then  ''科目３に
                                    For jj = 0 To gintJyugyo
                                        '' クラス、科目の一致するもの
                                        If JUGYO(jj).CRLT(0).intC = ii And JUGYO(jj).CRLT(0).intL = kamide3 And JUGYO(jj).CRLT(0).intR > 0 And JUGYO(jj).CRLT(0).intT > 0 Then
                                            For ll = 1 To JUGYO(jj).numMAX ''確定数に
                                                If JUGYO(jj).intJnum(ll) = JUGYO(jj).intKnum(ll) Then  '確定数のものをカウント
                                                    KamCNT += 1
                                                End If
                                            Next
                                            If strGjKamoku = "" Then
                                                strGjKamoku = strGjKamoku & "先生（" & Trim(Teach(JUGYO(jj).CRLT(0).intT).strName) & "）の科目（" & Trim(Lesson(JUGYO(jj).CRLT(0).intL).strName) & "）"
                                            Else
                                                strGjKamoku = strGjKamoku & "、先生（" & Trim(Teach(JUGYO(jj).CRLT(0).intT).strName) & "）の科目（" & Trim(Lesson(JUGYO(jj).CRLT(0).intL).strName) & "）"
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If

                    ' With gintONAJIJS > 0, the group's class total is judged here on its own.
                    ' Example: gintDay 5 and KamCNT 6 logs a warning and sets kaike.
                    If gintONAJIJS > 0 Then
                        If KamCNT > gintDay Then
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の" & strGjKamoku & "の授業の合計が" & KamCNT & "時間あります。現在のままでは、「同じ日に授業できない科目がある」のオプション設定があるために残り駒になる授業が出ます" & vbCrLf
                            kaike = 3
                        End If
                    End If

                    strGSKamoku = ""
                    If Not gintOPTKam(1, yyy) < 0 Then  ''科目のオプションが設定ある場合
                        If gintOPTKam(1, yyy) = kk Or gintOPTKam(2, yyy) = kk Or gintOPTKam(3, yyy) = kk Then
                            kamide1 = gintOPTKam(1, yyy)
                            kamide2 = gintOPTKam(2, yyy)
                            kamide3 = gintOPTKam(3, yyy)
                            If (kk <= kamide1 Or kamide1 = 0) And (kk <= kamide2 Or kamide2 = 0) And (kk <= kamide3 Or kamide3 = 0) Then
                                If gintOPTKam(1, yyy) > 0 Then  ''科目１の場合
                                    '' 選択合同展開TT教科授業の一致するもの
                                    For id = 0 To gintSJyugyo
                                        ' This is the same per-position mark buffer as in
                                        ' fiLCCheck, rebuilt for every Sentaku entry of every
                                        ' member.
                                        strSGyoushi = "　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　" ''33字
                                        For ll = 1 To Sentaku(id).numMAX                                        ''選択内の１齣に
                                            jok1 = 0
                                            jok2 = 0
                                            jok3 = 0
                                            For ih = 1 To Sentaku(id).intCRLTMAX                       ''対象クラスがあり
                                                ' The class search stops at the first row that
                                                ' matches class ii, because only a yes or no result
                                                ' is needed.
                                                If Sentaku(id).CRLT(ih).intC = ii And Mid(Sentaku(id).CRLT(ih).jFlg, ll, 1) = "○" And Sentaku(id).CRLT(ih).intL > 0 And Sentaku(id).CRLT(ih).intR > 0 And Sentaku(id).CRLT(ih).intT > 0 Then
                                                    jok1 = 1
                                                    Exit For
                                                End If
                                            Next
                                            If jok1 = 1 Then
                                                For ih2 = 1 To Sentaku(id).intCRLTMAX                   ''対象の科目があれば
                                                    ' The lesson match compares with the member lesson
                                                    ' kamide1 rather than kk. It may be met by a
                                                    ' different row than the one that matched the class.
                                                    If Sentaku(id).CRLT(ih2).intL = kamide1 And Mid(Sentaku(id).CRLT(ih2).jFlg, ll, 1) = "○" And Sentaku(id).CRLT(ih2).intC > 0 And Sentaku(id).CRLT(ih2).intR > 0 And Sentaku(id).CRLT(ih2).intT > 0 Then
                                                        jok2 = 1
                                                        Exit For
                                                    End If
                                                Next
                                                ' A position is marked only when the Sentaku entry's
                                                ' own intJnum and intKnum agree there.
                                                If jok2 = 1 And Sentaku(id).intJnum(ll) = Sentaku(id).intKnum(ll) Then ''対象の科目は確定教科数がすでにある
                                                    Mid$(strSGyoushi, ll, 1) = "○"
                                                End If
                                            End If
                                        Next
                                        '' 選択合同展開TT教科の数のカウント
                                        For ll = 1 To Sentaku(id).numMAX
                                            If Mid(strSGyoushi, ll, 1) = "○" Then
                                                SSjCNT += 1
                                                jok3 = 1
                                            End If
                                        Next
                                        ' Each name records both the Sentaku entry and the member
                                        ' lesson that it matched.
                                        If jok3 = 1 Then
                                            If strGSKamoku = "" Then
                                                strGSKamoku = strGSKamoku & "選択授業（" & Trim(Sentaku(id).strName) & "）の科目（" & Trim(Lesson(kamide1).strName) & "）"
                                            Else
                                                strGSKamoku = strGSKamoku & "、選択授業（" & Trim(Sentaku(id).strName) & "）の科目（" & Trim(Lesson(kamide1).strName) & "）"
                                            End If
                                        End If
                                    Next
                                End If

                                If gintOPTKam(2, yyy) > 0 Then  ''科目２の場合
                                    '' 選択合同展開TT教科授業の一致するもの
                                    For id = 0 To gintSJyugyo
                                        strSGyoushi = "　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　" ''33字
                                        For ll = 1 To Sentaku(id).numMAX                                        ''選択内の１齣に
                                            jok1 = 0
                                            jok2 = 0
                                            jok3 = 0
                                            For ih = 1 To Sentaku(id).intCRLTMAX                        ''対象クラスがあり
                                                If Sentaku(id).CRLT(ih).intC = ii And Mid(Sentaku(id).CRLT(ih).jFlg, ll, 1) = "○" And Sentaku(id).CRLT(ih).intL > 0 And Sentaku(id).CRLT(ih).intR > 0 And Sentaku(id).CRLT(ih).intT > 0 Then
                                                    jok1 = 1
                                                    Exit For
                                                End If
                                            Next
                                            If jok1 = 1 Then
                                                For ih2 = 1 To Sentaku(id).intCRLTMAX                         ''対象の科目があれば
                                                    If Sentaku(id).CRLT(ih2).intL = kamide2 And Mid(Sentaku(id).CRLT(ih2).jFlg, ll, 1) = "○" And Sentaku(id).CRLT(ih2).intC > 0 And Sentaku(id).CRLT(ih2).intR > 0 And Sentaku(id).CRLT(ih2).intT > 0 Then
                                                        jok2 = 1
                                                        Exit For
                                                    End If
                                                Next
                                                If jok2 = 1 And Sentaku(id).intJnum(ll) = Sentaku(id).intKnum(ll) Then ''対象の科目は確定教科数がすでにある
                                                    Mid$(strSGyoushi, ll, 1) = "○"
                                                End If
                                            End If
                                        Next
                                        '' 選択合同展開TT教科の数のカウント
                                        For ll = 1 To Sentaku(id).numMAX
                                            If Mid(strSGyoushi, ll, 1) = "○" Then
                                                SSjCNT += 1
                                                jok3 = 1
                                            End If
                                        Next
                                        If jok3 = 1 Then
                                            If strGSKamoku = "" Then
                                                strGSKamoku = strGSKamoku & "選択授業（" & Trim(Sentaku(id).strName) & "）の科目（" & Trim(Lesson(kamide2).strName) & "）"
                                            Else
                                                strGSKamoku = strGSKamoku & "、選択授業（" & Trim(Sentaku(id).strName) & "）の科目（" & Trim(Lesson(kamide2).strName) & "）"
                                            End If
                                        End If
                                    Next
                                End If

                                If gintOPTKam(3, yyy) > 0 Then  ''科目３の場合
                                    '' 選択合同展開TT教科授業の一致するもの
                                    For id = 0 To gintSJyugyo
                                        strSGyoushi = "　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　" ''33字
                                        For ll = 1 To Sentaku(id).numMAX                                        ''選択内の１齣に
                                            jok1 = 0
                                            jok2 = 0
                                            jok3 = 0
                                            For ih = 1 To Sentaku(id).intCRLTMAX                        ''対象クラスがあり
                                                If Sentaku(id).CRLT(ih).intC = ii And Mid(Sentaku(id).CRLT(ih).jFlg, ll, 1) = "○" And Sentaku(id).CRLT(ih).intL > 0 And Sentaku(id).CRLT(ih).intR > 0 And Sentaku(id).CRLT(ih).intT > 0 Then
                                                    jok1 = 1
                                                    Exit For
                                                End If
                                            Next
                                            If jok1 = 1 Then
                                                For ih2 = 1 To Sentaku(id).intCRLTMAX                         ''対象の科目があれば
                                                    If Sentaku(id).CRLT(ih2).intL = kamide3 And Mid(Sentaku(id).CRLT(ih2).jFlg, ll, 1) = "○" And Sentaku(id).CRLT(ih2).intC > 0 And Sentaku(id).CRLT(ih2).intR > 0 And Sentaku(id).CRLT(ih2).intT > 0 Then
                                                        jok2 = 1
                                                        Exit For
                                                    End If
                                                Next
                                                If jok2 = 1 And Sentaku(id).intJnum(ll) = Sentaku(id).intKnum(ll) Then ''対象の科目は確定教科数がすでにある
                                                    Mid$(strSGyoushi, ll, 1) = "○"
                                                End If
                                            End If
                                        Next
                                        '' 選択合同展開TT教科の数のカウント
                                        For ll = 1 To Sentaku(id).numMAX
                                            If Mid(strSGyoushi, ll, 1) = "○" Then
                                                SSjCNT += 1
                                                jok3 = 1
                                            End If
                                        Next
                                        If jok3 = 1 Then
                                            If strGSKamoku = "" Then
                                                strGSKamoku = strGSKamoku & "選択授業（" & Trim(Sentaku(id).strName) & "）の科目（" & Trim(Lesson(kamide3).strName) & "）"
                                            Else
                                                strGSKamoku = strGSKamoku & "、選択授業（" & Trim(Sentaku(id).strName) & "）の科目（" & Trim(Lesson(kamide3).strName) & "）"
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If

                ' This evaluation runs once per group inside the group loop, so one class can get
                ' one message per qualifying group.
                If gintONAJIJS > 0 Then
                    If SSjCNT > gintDay Then
                        ' This warning uses SSjCNT alone, because the class total was judged
                        ' separately above.
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の" & strGSKamoku & "の選択合同展開ＴＴ授業の合計が" & SSjCNT & "時間あります。現在のままでは、「同じ日に授業できない科目がある」のオプション設定があるために残り駒になる授業が出ます" & vbCrLf
                        kaike = 3
                    End If
                Else
                    If gintONAJIJS = 0 Then
                        ' Class and Sentaku totals are summed before the comparison. Example:
                        ' gintDay 5, KamCNT 3 and SSjCNT 3 gives 6, so a line is logged. The
                        ' wording depends on which name list is empty, and every branch sets
                        ' kaike.
                        If KamCNT + SSjCNT > gintDay Then
                            If strGjKamoku = "" Then
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の" & strGSKamoku & "の選択合同展開ＴＴ授業の合計が" & SSjCNT & "時間あります。現在のままでは、「同じ日に授業できない科目がある」のオプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                kaike = 3
                            ElseIf strGSKamoku = "" Then
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の" & strGjKamoku & "の授業の合計が" & KamCNT & "時間あります。現在のままでは、「同じ日に授業できない科目がある」のオプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                kaike = 3
                            Else
                                ' The combined wording names lesson kk, which by the gating above
                                ' is the group's smallest lesson.
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "●クラス（" & Trim(Class_Renamed(ii).strName) & "）の科目（" & Trim(Lesson(kk).strName) & "）の" & strGjKamoku & "の授業と選択合同展開ＴＴ授業" & strGSKamoku & "の授業の合計が" & SSjCNT + KamCNT & "時間あります。現在のままでは、「同じ日に授業できない科目がある」のオプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                kaike = 3
                            End If
                        End If
                    End If
                End If

                Next

                ' Application.DoEvents runs after every class, so pending window messages are
                ' processed during the long nested loops.
                System.Windows.Forms.Application.DoEvents()
            Next
        Next


        ' The hint is added once, after all lessons and classes, when any warning above was
        ' logged.
        If kaike = 3 Then
            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "オプションの「同じ日に授業できない科目がある」の科目の設定を変更したり。オプションの「一日に同じ授業を二度しない」を無効にする、「同じ科目でも授業と選択授業の科目を別の科目とする」にチェックをつけることで残り駒になる授業を減らすことができます" & vbCrLf & vbCrLf
        End If

    End Function

    ''' <summary>
    ''' For each teacher, counts the days with at least one period coded 9, 1 or 57. It compares
    ''' that day count with the confirmed periods the teacher gives each class in each lesson,
    ''' through JUGYO entries and through Sentaku entries. Lessons are scanned in parallel for each
    ''' teacher, warnings are gathered in a string, and the string is written to fmLOG in one step.
    ''' A warning is logged only for teachers with fewer such days than gintDay. The return value is
    ''' never assigned, so calls yield 0, and gintCHUDAN = 1 stops the scan between teachers.
    ''' </summary>
    Public Function fiLTCCheck() As Integer    ''2020時間割 Ver 1.18.2.26

        Dim ii As Integer
        Dim ih As Integer
        ' PerDayCnt counts the days on which the teacher has at least one counted period.
        Dim PerDayCnt As Integer              ''先生の勤務日数
        ' jigen is indexed by day and period, with row 0 and column 0 kept for totals. gintDay may
        ' not exceed 14 and gintHour may not exceed 16, or indexing fails.
        Dim jigen(14, 16) As Integer ''７日　１１時限
        Dim tcnt As Integer

        tcnt = 0
        ' Both flags must be non-zero. Otherwise nothing is logged, not even the start line.
        If gintONAJI = 0 Or gintCheckCHK = 0 Then Exit Function
        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "先生の授業時数のチェックを開始します" & vbCrLf

        For jj As Integer = 1 To gintTeach
            ' jigen and PerDayCnt are cleared for each teacher, so no counts carry over from one
            ' teacher to the next.
            Array.Clear(jigen, 0, jigen.Length)
            PerDayCnt = 0
            ' The stop flag is read once per teacher, before any work on that teacher. Lines
            ' already written for earlier teachers stay in the log, and the closing message is not
            ' appended.
            If gintCHUDAN = 1 Then
                frmMsg.Instance.lblMessage.Text = "チェックを中断しました"
                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "先生の授業時数の詳細なチェックを中断しました" & vbCrLf
                Exit Function
            End If
            ' The status label shows the current teacher's name while that teacher is scanned.
            frmMsg.Instance.lblMessage.Text = Trim(Teach(jj).strName) & "先生の授業時数のチェックをしています"
            For ii = 1 To gintDay                               ''----12/6---
                For ih = 1 To gintHour
                    ' Only periods coded 9, 1 or 57 are counted. Example: with two such periods on
                    ' day 1 and none on day 2, jigen(1, 0) becomes 2, jigen(2, 0) stays 0, and
                    ' PerDayCnt is 1 after two days.
                    If Teach(jj).iOPT.iNM(ii, ih) = 9 Or Teach(jj).iOPT.iNM(ii, ih) = 1 Or Teach(jj).iOPT.iNM(ii, ih) = 57 Then
                        jigen(ii, ih) = 1
                        ' jigen(0, ih) sums one period over all days, and jigen(ii, 0) sums one
                        ' day over all periods. Only jigen(ii, 0) is read, to count days.
                        jigen(0, ih) += 1      '' 日にち合計カウント
                        jigen(ii, 0) += 1      '' 時限合計カウント
                        jigen(0, 0) += 1       '' 日、時限合計カウント
                    End If
                Next
                ' A day counts once, however many counted periods it holds.
                If jigen(ii, 0) > 0 Then PerDayCnt += 1       ''先生の勤務日数
            Next
            ' Workers append only to this copy of the log text, under strbckLock. The TextBox
            ' itself is updated once, on the calling thread, after Parallel.For returns, so no
            ' worker thread touches the control.
            Dim strbck As String = fmLOG.Instance.Text1.Text
            Dim strbckLock As New Object
            ' Parallel.For takes an exclusive upper bound, so lessons 1 to gintLesson are covered,
            ' and it returns only after every lesson is done. Because lessons run concurrently,
            ' the order in which their lines reach strbck can differ between runs.
            Parallel.For(1, gintLesson + 1, Sub(LL)
                                                ' Variables declared inside the lambda are separate
                                                ' for each lesson call. jj and PerDayCnt are shared,
                                                ' but they are only read while the loop runs.
                                                Dim jyugyosu As Integer
                                                Dim KamCNT As Integer
                                                Dim strSjKamoku, strSGyoushi As String
                                                Dim flgC, flgL, flgT As Integer
                                                Dim jjLL, ihLL, iiLL As Integer
                                                For idLL As Integer = 1 To gintClass
                                                    ' Both counts start from 0 for each class, so every
                                                    ' class and lesson pair is judged on its own totals.
                                                    jyugyosu = 0
                                                    KamCNT = 0
                                                    For jjLL = 0 To gintJyugyo
                                                        If JUGYO(jjLL).CRLT(0).intC = idLL Then
                                                            ' A JUGYO entry counts for this teacher only when it
                                                            ' names class idLL, lesson LL and teacher jj and has
                                                            ' a room.
                                                            If JUGYO(jjLL).CRLT(0).intL = LL AndAlso JUGYO(jjLL).CRLT(0).intT = jj AndAlso JUGYO(jjLL).CRLT(0).intR > 0 Then
                                                                For ihLL = 1 To JUGYO(jjLL).numMAX
                                                                    ' Confirmed positions are counted as elsewhere, by
                                                                    ' intJnum equalling intKnum.
                                                                    If JUGYO(jjLL).intJnum(ihLL) = JUGYO(jjLL).intKnum(ihLL) Then jyugyosu += 1      ''確定した授業を数える
                                                                Next
                                                            End If
                                                        End If
                                                    Next

                                                    strSjKamoku = ""
                                                    For yyy As Integer = 0 To gintSJyugyo     ''選択クラス授業の教科数
                                                        strSGyoushi = "　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　" ''33字
                                                        flgC = 0
                                                        flgL = 0
                                                        flgT = 0
                                                        ' The three flags may be set by different rows of
                                                        ' the same Sentaku entry. Each row must have a ○ at
                                                        ' the tested jFlg position and a room.
                                                        For iK As Integer = 1 To Sentaku(yyy).intCRLTMAX           ''クラス数
                                                            If Mid(Sentaku(yyy).CRLT(iK).jFlg, ii, 1) = "○" AndAlso Sentaku(yyy).CRLT(iK).intR > 0 Then
                                                                If Sentaku(yyy).CRLT(iK).intC = idLL Then flgC = 1
                                                                If Sentaku(yyy).CRLT(iK).intT = jj Then flgT = 1
                                                                If Sentaku(yyy).CRLT(iK).intL = LL Then flgL = 1
                                                            End If
                                                        Next
                                                        ' When all three flags hold, every confirmed
                                                        ' position of the Sentaku entry is added to KamCNT,
                                                        ' not only the positions of the rows that matched.
                                                        If flgC = 1 AndAlso flgT = 1 AndAlso flgL = 1 Then
                                                            For iiLL = 1 To Sentaku(yyy).numMAX
                                                                If Sentaku(yyy).intJnum(iiLL) = Sentaku(yyy).intKnum(iiLL) Then KamCNT += 1
                                                            Next
                                                            If strSjKamoku = "" Then
                                                                strSjKamoku = strSjKamoku & Trim(Sentaku(yyy).strName)
                                                            Else
                                                                strSjKamoku = strSjKamoku & "、" & Trim(Sentaku(yyy).strName)
                                                            End If
                                                        End If
                                                    Next

                                                    ' The lock serialises the appends to strbck, so
                                                    ' lines from different lessons never interleave
                                                    ' within one line.
                                                    SyncLock strbckLock
                                                    If gintONAJIJS > 0 Then
                                                        ' gintDay > PerDayCnt limits warnings to teachers
                                                        ' with fewer counted days than there are days.
                                                        ' Example: gintDay 5, PerDayCnt 3 and jyugyosu 4
                                                        ' logs a warning. With PerDayCnt 5, nothing is
                                                        ' logged whatever the totals.
                                                        If jyugyosu > PerDayCnt AndAlso gintDay > PerDayCnt Then
                                                            strbck = strbck & "●先生（" & Trim(Teach(jj).strName) & "）の、クラス（" & Trim(Class_Renamed(idLL).strName) & "）、科目（" & Trim(Lesson(LL).strName) & "）の授業の合計が" & jyugyosu & "時間あります。先生の授業できる日数が少ないため、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                                        End If
                                                        If KamCNT > PerDayCnt AndAlso gintDay > PerDayCnt Then
                                                            strbck = strbck & "●先生（" & Trim(Teach(jj).strName) & "）の、クラス（" & Trim(Class_Renamed(idLL).strName) & "）の科目（" & Trim(Lesson(LL).strName) & "）の選択合同展開ＴＴ授業（" & strSjKamoku & "）の授業の合計が" & KamCNT & "時間あります。先生の授業できる日数が少ないため、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                                        End If
                                                    Else
                                                        If gintONAJIJS = 0 Then
                                                            ' With gintONAJIJS = 0, the two totals are judged
                                                            ' together. jyugyosu = 0 gives a Sentaku-only
                                                            ' message without the teacher's name, an empty
                                                            ' Sentaku list gives the class-only message, and
                                                            ' otherwise the combined total is reported.
                                                            If KamCNT + jyugyosu > PerDayCnt AndAlso gintDay > PerDayCnt Then
                                                                If jyugyosu = 0 Then
                                                                    strbck = strbck & "●クラス（" & Trim(Class_Renamed(idLL).strName) & "）の科目（" & Trim(Lesson(LL).strName) & "）の選択合同展開ＴＴ授業（" & strSjKamoku & "）の授業の合計が" & KamCNT & "時間あります。現在のままでは、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                                                ElseIf strSjKamoku = "" Then
                                                                    strbck = strbck & "●先生（" & Trim(Teach(jj).strName) & "）の、クラス（" & Trim(Class_Renamed(idLL).strName) & "）、科目（" & Trim(Lesson(LL).strName) & "）の授業の合計が" & jyugyosu & "時間あります。先生の授業できる日数が少ないため、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                                                Else
                                                                    strbck = strbck & "●先生（" & Trim(Teach(jj).strName) & "）の、クラス（" & Trim(Class_Renamed(idLL).strName) & "）の科目（" & Trim(Lesson(LL).strName) & "）の授業と選択合同展開ＴＴ授業（" & strSjKamoku & "）の授業の合計が" & jyugyosu + KamCNT & "時間あります。先生の授業できる日数が少ないため、「一日に同じ授業を二度しない」オプション設定があるために残り駒になる授業が出ます" & vbCrLf
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                    End SyncLock

                                                Next
                                            End Sub)
            ' The gathered text replaces the log contents. Since strbck began as a copy of that
            ' text, the earlier lines are kept.
            fmLOG.Instance.Text1.Text = strbck
            System.Windows.Forms.Application.DoEvents()
        Next

        ' Reached only when every teacher was checked without the stop flag being set.
        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & vbCrLf & "授業時数の詳細なチェックを終了しました" & vbCrLf

    End Function

    ''' <summary>
    ''' Scores a candidate placement of a block of jLen periods starting at period iH on day iD, for
    ''' the class, room, lesson and teacher of JuCRLT, and returns a boxed Integer. Each period is
    ''' tested in a fixed order, and the first code that ends the test returns at once with 30, 40,
    ''' 20 or 10. Otherwise, a base of 55 or 5 from the last matching code gets a bonus that depends
    ''' on the length of the teacher's surrounding run of periods.
    ''' </summary>
    Public Function fschkCRLT(ByRef JuCRLT As Define2.tblCRLT, jnum As Integer, jLen As Integer, iD As Integer, iH As Integer) As Object    ''' コマすキャンの表示用

        Dim i, j, c, r, l, t, slen As Integer
        Dim retstr1, retstrS, retstrE As Integer

        ' A block that runs past gintHour, has a non-positive length or has a non-positive start
        ' returns 30 before any array is read. Example: with gintHour 6, iH 5 and jLen 3, the
        ' block ends at period 7 and returns 30.
        If iH + jLen - 1 > gintHour Or jLen <= 0 Or iH <= 0 Then Return 30  ''-12/6--
        ' The four indices are used without a > 0 test, so each must be a valid index into its
        ' table.
        c = JuCRLT.intC
        r = JuCRLT.intR
        l = JuCRLT.intL
        t = JuCRLT.intT
        ' Every period of the block is tested, and a later period can overwrite the base score set
        ' by an earlier one.
        For j = 1 To jLen  ''-13.9--
            i = iH + j - 1
            ' Class codes 0, 90, 91 and 99 return 30. Codes 20 to 23 and 40 to 43 set 55, but
            ' return 40 when the class cell already holds intLEN or more entries. Codes 10 to 13
            ' and 30 to 33 set 5, and any other code leaves the score unchanged.
            Select Case Class_Renamed(c).iOPT.iNM(iD, i)
                Case 0
                    Return 30
                Case 20, 21, 22, 23, 40, 41, 42, 43
                    retstr1 = 55
                    If InClass2020(c).DDHH(iD)(i).intNum(0) >= Class_Renamed(c).intLEN Then Return 40
                Case 10, 11, 12, 13, 30, 31, 32, 33
                    retstr1 = 5
                Case 90, 91, 99
                    Return 30
            End Select
            ' The room is tested with the same codes and the same capacity rule as the class,
            ' using InRoom2020 and Room(r).intLEN.
            Select Case Room(r).iOPT.iNM(iD, i)
                Case 0
                    Return 30
                Case 20, 21, 22, 23, 40, 41, 42, 43
                    retstr1 = 55
                    If InRoom2020(r).DDHH(iD)(i).intNum(0) >= Room(r).intLEN Then Return 40
                Case 10, 11, 12, 13, 30, 31, 32, 33
                    retstr1 = 5
                Case 90, 91, 99
                    Return 30
            End Select
            ' The lesson is tested only at the block's first period, where 90, 91 or 99 returns
            ' 20.
            If j = 1 Then
                Select Case Lesson(l).iOPT.iNM(iD, i)
                    Case 90, 91, 99     ''2021/03/30 9
                        Return 20
                End Select
            End If
            ' Teacher codes 20 to 23 and 40 to 43 return 40 with no capacity test, and 90, 91 or
            ' 99 return 10. Each check overwrites retstr1, so the base is the last match. Example:
            ' class 20 (55) followed by room 10 (5) leaves 5, and a 55 from the room survives only
            ' when the teacher's code is outside the listed cases.
            Select Case Teach(t).iOPT.iNM(iD, i)
                Case 0
                    Return 30
                Case 20, 21, 22, 23, 40, 41, 42, 43
                    Return 40
                Case 10, 11, 12, 13, 30, 31, 32, 33
                    retstr1 = 5
                Case 90, 91, 99
                    Return 10
            End Select
        Next

        ' slen starts at the block length and grows by one for each teacher period with a 10s,
        ' 20s, 30s or 40s code. The walk goes back from iH - 1 and forward from iH + jLen, and stops
        ' at a 0, 1, 90, 91 or 99 code. Any other code neither stops the walk nor adds to slen.
        ' retstrS and retstrE end at the first and last period reached.
        slen = jLen
        retstrS = iH
        retstrE = iH + jLen - 1
        If iH > 1 Then
            For i = iH - 1 To 1 Step -1
                Select Case Teach(t).iOPT.iNM(iD, i)
                    Case 20, 21, 22, 23, 40, 41, 42, 43
                        slen += 1
                    Case 10, 11, 12, 13, 30, 31, 32, 33
                        slen += 1
                    Case 0, 1, 90, 91, 99
                        Exit For
                End Select
                retstrS = i
            Next
        End If
        If iH + jLen < gintHour Then
            For i = iH + jLen To gintHour
                Select Case Teach(t).iOPT.iNM(iD, i)
                    Case 20, 21, 22, 23, 40, 41, 42, 43
                        slen += 1
                    Case 10, 11, 12, 13, 30, 31, 32, 33
                        slen += 1
                    Case 0, 1, 90, 91, 99
                        Exit For
                End Select
                retstrE = i
            Next
        End If

        ' The bonus depends on run length, tested in order. Example: jLen 3 with no neighbouring
        ' periods gives slen 3 and adds 2, so a base of 5 becomes 7. jLen 1 with one neighbour
        ' gives slen 2, which is neither 3 nor jLen, and adds 1. jLen 2 with no neighbours matches
        ' jLen and adds nothing, and slen 4 or more adds 3.
        If slen >= 4 Then
            retstr1 = retstr1 + 3
            ' One more point is added when the run starts at period 1 and reaches period
            ' gintHiruyasumi. Example: slen 4, retstrS 1, retstrE 4 and gintHiruyasumi 4 turn a
            ' base of 5 into 9.
            If retstrS = 1 And gintHiruyasumi <= retstrE Then retstr1 = retstr1 + 1
        ElseIf slen = 3 Then
            retstr1 = retstr1 + 2
        ElseIf slen = jLen Then
        Else
            retstr1 = retstr1 + 1
        End If
        ' If no tested code set retstr1, it is still 0 from its declaration, so only the bonus is
        ' returned.
        Return retstr1
    End Function

    ''' <summary>
    ''' Tests a candidate placement of positions jnum to jnum + jLen - 1 of Sentaku entry SNo at day
    ''' iD, starting at period iH. It applies the same class, room, lesson and teacher checks as
    ''' fschkCRLT to every row marked at each position. The first code that ends the test returns at
    ''' once; otherwise the last base value set is returned, without a run-length bonus.
    ''' </summary>
    Public Function fschkCRLT2(SNo As Integer, jnum As Integer, jLen As Integer, iD As Integer, iH As Integer) As Object    ''' コマすキャンの表示用

        Dim MridLen As Integer
        Dim i, j As Integer
        Dim retstr1 As Integer

        ' SNo 0 returns 0 before Sentaku is read.
        If SNo = 0 Then Return 0
        ' MridLen is taken before the range test, so Sentaku(SNo) must exist even when the block
        ' is out of range.
        MridLen = Sentaku(SNo).intCRLTMAX
        If iH + jLen - 1 > gintHour Or jLen <= 0 Or iH <= 0 Then Return 30
        Dim jj, i2, c, r, t As Integer
        Dim ch1 As String

        ' Every row is checked in turn, and a returning code in any row ends the whole test.
        For jj = 1 To MridLen
            c = Sentaku(SNo).CRLT(jj).intC
            r = Sentaku(SNo).CRLT(jj).intR
            i2 = Sentaku(SNo).CRLT(jj).intL
            t = Sentaku(SNo).CRLT(jj).intT
            For j = 1 To jLen  ''-13.9--
                ' The jFlg character is taken at Sentaku position jnum + j - 1, while the period
                ' tested is iH + j - 1. A row therefore takes part only in the periods where it is
                ' marked ○.
                ch1 = Mid(Sentaku(SNo).CRLT(jj).jFlg, jnum + j - 1, 1)  ''___12.23__
                If ch1 = "○" Then ''___12.23__
                    i = iH + j - 1  ''12.23
                    Select Case Class_Renamed(c).iOPT.iNM(iD, i)
                        Case 0
                            Return 30
                        Case 20, 21, 22, 23, 40, 41, 42, 43
                            retstr1 = 55
                            ' This is the same capacity rule as in fschkCRLT: a full class cell
                            ' returns 40 even when its code alone would allow the period.
                            If InClass2020(c).DDHH(iD)(i).intNum(0) >= Class_Renamed(c).intLEN Then Return 40
                        Case 10, 11, 12, 13, 30, 31, 32, 33
                            retstr1 = 5
                        Case 90, 91, 99
                            Return 30
                    End Select
                    Select Case Room(r).iOPT.iNM(iD, i)
                        Case 0
                            Return 30
                        Case 20, 21, 22, 23, 40, 41, 42, 43
                            retstr1 = 55
                            If InRoom2020(r).DDHH(iD)(i).intNum(0) >= Room(r).intLEN Then Return 40
                        Case 10, 11, 12, 13, 30, 31, 32, 33
                            retstr1 = 5
                        Case 90, 91, 99
                            Return 30
                    End Select
                    If j = 1 Then
                        Select Case Lesson(i2).iOPT.iNM(iD, i)
                            Case 90, 91, 99
                                Return 20
                        End Select
                    End If
                    Select Case Teach(t).iOPT.iNM(iD, i)
                        Case 0
                            Return 30
                        Case 20, 21, 22, 23, 40, 41, 42, 43
                            Return 40
                        Case 10, 11, 12, 13, 30, 31, 32, 33
                            retstr1 = 5
                        Case 90, 91, 99
                            Return 10
                    End Select
                End If
            Next

        Next

        ' The result is the retstr1 left by the last marked row and period, or 0 if no marked
        ' period matched a scoring code.
        Return retstr1

    End Function

    ''' <summary>
    ''' Places positions jnum to jnum + jLen - 1 of JUGYO(JyUGYO) at day iD, starting at period iH.
    ''' It clears what sjamaOUT finds in the target periods and takes the block's old placement off
    ''' through sOutKakutei. It then marks the positions as placed, records their day and period,
    ''' evicts one entry from each full class, room or teacher cell, and finally calls sJSetKakutei.
    ''' ItteF 1 raises TesuCNT and ItteCount and calls sItteJ. Any positive ItteF calls sItteC,
    ''' sItteR, sItteL and sItteT for the indices above 0.
    ''' </summary>
    Public Sub sSetKakutei(ItteF As Integer, JyUGYO As Integer, jnum As Integer, jLen As Integer, iD As Integer, iH As Integer)      ''----12/6---

        Dim c, r, l, t, i, j As Integer
        Dim ya, y_, y2 As Integer

        ' sUpDispReg receives the row before any change is made.
        sUpDispReg(JUGYO(JyUGYO).CRLT(0))
        c = JUGYO(JyUGYO).CRLT(0).intC
        r = JUGYO(JyUGYO).CRLT(0).intR
        l = JUGYO(JyUGYO).CRLT(0).intL
        t = JUGYO(JyUGYO).CRLT(0).intT

        ' ItteF 1 counts a new move. Values above 1 skip the counters but still run the per-index
        ' calls below.
        If ItteF = 1 Then
            TesuCNT += 1
            ItteCount = ItteCount + 1
            sItteJ(JyUGYO)
        End If
        If ItteF > 0 Then
            If c > 0 Then sItteC(c)
            If r > 0 Then sItteR(r)
            If l > 0 Then sItteL(l)
            If t > 0 Then sItteT(t)
        End If

        ' sjamaOUT runs for every target period, before the old placement is taken off, using this
        ' entry's class, room, lesson and teacher indices.
        For i = iH To iH - 1 + jLen
            sjamaOUT(c, r, l, t, iD, i)
        Next
        ' sOutKakutei finds the old cells through intDnum and intHnum, so it must run before they
        ' are overwritten below. ItteF 2 makes it call sItteJ without raising TesuCNT or ItteCount
        ' again.
        sOutKakutei(2, JyUGYO, jnum, jLen, iD, iH)
        For j = 1 To jLen                                       ''-13.9--
            i = iH + j - 1                                        ''-13.9--
            y_ = jnum + j - 1                               ''-9.12--
            ' Codes 20 to 23 mark placed positions by their place in the block. Example: jLen 3 at
            ' jnum 4 gives positions 4, 5 and 6 the codes 21, 22 and 23, and a single period gets
            ' 20.
            If jLen = 1 Then
                JUGYO(JyUGYO).intHOPT(y_) = 20
            ElseIf j = 1 Then
                JUGYO(JyUGYO).intHOPT(y_) = 21
            ElseIf j = jLen Then
                JUGYO(JyUGYO).intHOPT(y_) = 23
            Else
                JUGYO(JyUGYO).intHOPT(y_) = 22
            End If
            JUGYO(JyUGYO).intDnum(y_) = iD                               ''-15.2-- _14.1.20_
            JUGYO(JyUGYO).intHnum(y_) = i                               ''-15.2-- _14.1.20_
            ' The entry's own iOPT grid mirrors the position code at the new day and period.
            JUGYO(JyUGYO).iOPT(iD, i) = JUGYO(JyUGYO).intHOPT(y_)

            ' When the class cell already holds intLEN or more entries, slots 1 to ya - 1 are
            ' scanned. The first entry coded 10 to 19 or 30 to 39 is taken off through sOutKakutei
            ' or sOutKakutei2 with length 0, which removes its whole block; codes 20 to 29 and 40
            ' to 49 are passed over. Example: ya 2 scans only slot 1, and ya 1 scans nothing.
            ya = InClass2020(c).DDHH(iD)(i).intNum(0) ''-13.9--
            If ya >= Class_Renamed(c).intLEN Then                               ''-13.9--
                For y2 = 1 To ya - 1
                    Select Case InClass2020(c).DDHH(iD)(i).intHOPT(y2)
                        Case 10 To 19
                            ' Jle 0 lets sOutKakutei work out the evicted block's length itself,
                            ' and Exit For limits each cell and period to one eviction.
                            sOutKakutei(2, InClass2020(c).DDHH(iD)(i).intNum(y2), InClass2020(c).DDHH(iD)(i).intJnum(y2), 0, iD, i)
                            Exit For
                        Case 20 To 29
                            '　何もしない
                        Case 30 To 39
                            sOutKakutei2(2, InClass2020(c).DDHH(iD)(i).intNum(y2), InClass2020(c).DDHH(iD)(i).intJnum(y2), 0, iD, i)
                            Exit For
                        Case 40 To 49
                            '　何もしない
                    End Select
                Next
            End If

            ' The room cell follows the same rule, with Room(r).intLEN as the limit.
            ya = InRoom2020(r).DDHH(iD)(i).intNum(0)                              ''-13.9--
            If ya >= Room(r).intLEN Then                               ''-13.9--
                For y2 = 1 To ya - 1
                    Select Case InRoom2020(r).DDHH(iD)(i).intHOPT(y2)
                        Case 10 To 19
                            sOutKakutei(2, InRoom2020(r).DDHH(iD)(i).intNum(y2), InRoom2020(r).DDHH(iD)(i).intJnum(y2), 0, iD, i)
                            Exit For
                        Case 20 To 29
                            '　何もしない
                        Case 30 To 39
                            sOutKakutei2(2, InRoom2020(r).DDHH(iD)(i).intNum(y2), InRoom2020(r).DDHH(iD)(i).intJnum(y2), 0, iD, i)
                            Exit For
                        Case 40 To 49
                            '　何もしない
                    End Select
                Next
            End If

            ' The teacher cell uses a limit of 1, so any occupied teacher cell is scanned.
            ya = InTeach2020(t).DDHH(iD)(i).intNum(0)      ''-13.9--
            If ya >= 1 Then                               ''-13.9--
                For y2 = 1 To ya - 1
                    Select Case InTeach2020(t).DDHH(iD)(i).intHOPT(y2)
                        Case 10 To 19
                            sOutKakutei(2, InTeach2020(t).DDHH(iD)(i).intNum(y2), InTeach2020(t).DDHH(iD)(i).intJnum(y2), 0, iD, i)
                            Exit For
                        Case 20 To 29
                            '　何もしない
                        Case 30 To 39
                            sOutKakutei2(2, InTeach2020(t).DDHH(iD)(i).intNum(y2), InTeach2020(t).DDHH(iD)(i).intJnum(y2), 0, iD, i)
                            Exit For
                        Case 40 To 49
                            '　何もしない
                    End Select
                Next
            End If
        Next
        ' sJSetKakutei is called last, after the codes, days and periods are set and the evictions
        ' are done.
        sJSetKakutei(JyUGYO, jnum, jLen, iD, iH)
    End Sub

    ''' <summary>
    ''' Places positions jnum to jnum + jLen - 1 of Sentaku entry SNo at day iD, starting at period
    ''' iH, using codes 40 to 43. Rows marked ○ at jnum get sUpDispReg first. The old placement is
    ''' then taken off through sOutKakutei2 without bookkeeping. Every row marked at each position
    ''' then has its cells checked, and one entry is evicted from each full class, room or teacher
    ''' cell, with sJSetKakutei2 running last. Only ItteF 1 triggers TesuCNT, ItteCount and the
    ''' sItte calls.
    ''' </summary>
    Public Sub sSetKakutei2(ItteF As Integer, SNo As Integer, jnum As Integer, jLen As Integer, iD As Integer, iH As Integer)      ''____12.8____

        Dim c, r, l, t, i, j As Integer
        Dim ya, y_, y2 As Integer
        Dim jj As Integer
        Dim ch1 As String

        If ItteF = 1 Then ''2016 9.17
            TesuCNT += 1
            ItteCount = ItteCount + 1
            sItteS(SNo)
        End If
        ' Only rows marked ○ at the first position jnum take part in this pass.
        For jj = 1 To Sentaku(SNo).intCRLTMAX                                       ''中ループ
            ch1 = Mid(Sentaku(SNo).CRLT(jj).jFlg, jnum, 1)  ''___12.23__
            If ch1 = "○" Then ''___12.23__
                sUpDispReg(Sentaku(SNo).CRLT(jj))

                c = Sentaku(SNo).CRLT(jj).intC
                r = Sentaku(SNo).CRLT(jj).intR
                l = Sentaku(SNo).CRLT(jj).intL
                t = Sentaku(SNo).CRLT(jj).intT
                If ItteF = 1 Then
                    If c > 0 Then sItteC(c)
                    If r > 0 Then sItteR(r)
                    If l > 0 Then sItteL(l)
                    If t > 0 Then sItteT(t)
                End If

            End If                                           ''最終チェック
        Next

        ' ItteF 0 makes sOutKakutei2 skip both the counters and sItteS. It runs before intDnum and
        ' intHnum are overwritten below, because it finds the old cells through them.
        sOutKakutei2(0, SNo, jnum, jLen, iD, iH)            ''選択授業内のコマの削除

        ' This pass looks at every row and every position, and a row that is unmarked at a
        ' position is skipped there.
        For jj = 1 To Sentaku(SNo).intCRLTMAX                   ''ㇿ中ループ

            c = Sentaku(SNo).CRLT(jj).intC
            r = Sentaku(SNo).CRLT(jj).intR
            l = Sentaku(SNo).CRLT(jj).intL
            t = Sentaku(SNo).CRLT(jj).intT
            For j = 1 To jLen                                       ''中ループ
                i = iH + j - 1                                        ''-13.9--
                y_ = jnum + j - 1                               ''-9.12--
                ch1 = Mid(Sentaku(SNo).CRLT(jj).jFlg, y_, 1)  ''___12.23__
                If ch1 = "○" Then ''___12.23__
                    ' Codes follow the place in the block, as in sSetKakutei but in the 40 range.
                    ' The code belongs to the Sentaku position, so every marked row writes the
                    ' same value.
                    If jLen = 1 Then
                        Sentaku(SNo).intHOPT(y_) = 40
                    ElseIf j = 1 Then
                        Sentaku(SNo).intHOPT(y_) = 41
                    ElseIf j = jLen Then
                        Sentaku(SNo).intHOPT(y_) = 43
                    Else
                        Sentaku(SNo).intHOPT(y_) = 42
                    End If
                    Sentaku(SNo).intDnum(y_) = iD                               ''-15.2-- _14.1.20_
                    Sentaku(SNo).intHnum(y_) = i                               ''-15.2-- _14.1.20_
                    Sentaku(SNo).iOPT(iD, i) = Sentaku(SNo).intHOPT(y_)

                    ' Here slots 1 to ya are scanned, including the last one. The first entry with
                    ' a 10s or 30s code is evicted along with its whole block.
                    ya = InClass2020(c).DDHH(iD)(i).intNum(0) ''-13.9--
                    If ya >= Class_Renamed(c).intLEN Then                               ''-13.9--
                        For y2 = 1 To ya
                            Select Case InClass2020(c).DDHH(iD)(i).intHOPT(y2)
                                Case 10 To 19
                                    sOutKakutei(2, InClass2020(c).DDHH(iD)(i).intNum(y2), InClass2020(c).DDHH(iD)(i).intJnum(y2), 0, iD, i)
                                    Exit For
                                Case 20 To 29
                                    '　何もしない
                                Case 30 To 39
                                    sOutKakutei2(2, InClass2020(c).DDHH(iD)(i).intNum(y2), InClass2020(c).DDHH(iD)(i).intJnum(y2), 0, iD, i)
                                    Exit For
                                Case 40 To 49
                                    '　何もしない
                            End Select
                        Next
                    End If
                    ya = InRoom2020(r).DDHH(iD)(i).intNum(0)                              ''-13.9--
                    If ya >= Room(r).intLEN Then                               ''-13.9--
                        For y2 = 1 To ya
                            Select Case InRoom2020(r).DDHH(iD)(i).intHOPT(y2)
                                Case 10 To 19
                                    sOutKakutei(2, InRoom2020(r).DDHH(iD)(i).intNum(y2), InRoom2020(r).DDHH(iD)(i).intJnum(y2), 0, iD, i)
                                    Exit For
                                Case 20 To 29
                                    '　何もしない
                                Case 30 To 39
                                    sOutKakutei2(2, InRoom2020(r).DDHH(iD)(i).intNum(y2), InRoom2020(r).DDHH(iD)(i).intJnum(y2), 0, iD, i)
                                    Exit For
                                Case 40 To 49
                                    '　何もしない
                            End Select
                        Next
                    End If

                    ' The teacher cell uses Teach(t).intLEN as its limit here.
                    ya = InTeach2020(t).DDHH(iD)(i).intNum(0)      ''-13.9--
                    If ya >= Teach(t).intLEN Then                               ''-13.9--
                        For y2 = 1 To ya
                            Select Case InTeach2020(t).DDHH(iD)(i).intHOPT(y2)
                                Case 10 To 19
                                    sOutKakutei(2, InTeach2020(t).DDHH(iD)(i).intNum(y2), InTeach2020(t).DDHH(iD)(i).intJnum(y2), 0, iD, i)
                                    Exit For
                                Case 20 To 29
                                    '　何もしない
                                Case 30 To 39
                                    sOutKakutei2(2, InTeach2020(t).DDHH(iD)(i).intNum(y2), InTeach2020(t).DDHH(iD)(i).intJnum(y2), 0, iD, i)
                                    Exit For
                                Case 40 To 49
                                    '　何もしない
                            End Select
                        Next
                    End If
                End If
            Next
        Next                                           ''ㇿ中ループここまで
        ' sJSetKakutei2 runs after all rows and positions are set.
        sJSetKakutei2(SNo, jnum, jLen, iD, iH)
    End Sub

    ''' <summary>
    ''' Takes positions of JUGYO(JyUGYO) off the grid, starting at jnum. For each position, the
    ''' stored day and period are read, the code goes back to the 10 range, the day and period are
    ''' cleared, and the iOPT cell is reset from gintKihon. The first matching entry is then removed
    ''' from the class, room, lesson and teacher cells at that day and period. Jle gives the block
    ''' length, or 0 to derive it. The stored day and period choose the cells; iD and iH do not.
    ''' </summary>
    Public Sub sOutKakutei(ItteF As Integer, JyUGYO As Integer, jnum As Integer, Jle As Integer, iD As Integer, iH As Integer)

        Dim c, r, l, t, i, j As Integer
        Dim Ka_, SS, kk, ya_, ya_2 As Integer
        Dim jle1, ll, jj, akinum As Integer

        c = JUGYO(JyUGYO).CRLT(0).intC
        r = JUGYO(JyUGYO).CRLT(0).intR
        l = JUGYO(JyUGYO).CRLT(0).intL
        t = JUGYO(JyUGYO).CRLT(0).intT
        jle1 = Jle

        ' ItteF 1 raises TesuCNT and ItteCount, ItteF 2 only calls sItteJ, and ItteF 0 does
        ' neither.
        If ItteF = 1 Then
            TesuCNT += 1
            ItteCount = ItteCount + 1
        End If

        If ItteF > 0 Then sItteJ(JyUGYO)

        ' With Jle 0, the length is the number of positions that share the intJnum of position
        ' jnum. Example: intJnum (1, 1, 1, 4) with jnum 1 gives 3, so positions 1 to 3 are
        ' removed.
        If jle1 = 0 Then
            akinum = JUGYO(JyUGYO).intJnum(jnum)
            For ya_2 = 1 To JUGYO(JyUGYO).numMAX
                If akinum = JUGYO(JyUGYO).intJnum(ya_2) Then
                    jle1 += 1
                End If
            Next
        End If

        For j = 1 To jle1                                       ''一連のコマを戻す      2016/08/23
            i = iH + j - 1                                        ''-13.9--
            kk = jnum + j - 1                               ''-9.12--
            ' ll and jj must be read before intDnum and intHnum are cleared a few steps below.
            ll = JUGYO(JyUGYO).intDnum(kk)                               ''-9.12-- _14.1.20_
            jj = JUGYO(JyUGYO).intHnum(kk)                               ''-9.12-- _14.1.20_
            ' Example: a 3-period block gets codes 11, 12 and 13, and a single position gets 10.
            If jle1 = 1 Then
                JUGYO(JyUGYO).intHOPT(kk) = 10
            ElseIf j = 1 Then
                JUGYO(JyUGYO).intHOPT(kk) = 11
            ElseIf j = jle1 Then
                JUGYO(JyUGYO).intHOPT(kk) = 13
            Else
                JUGYO(JyUGYO).intHOPT(kk) = 12
            End If
            JUGYO(JyUGYO).intDnum(kk) = 0
            JUGYO(JyUGYO).intHnum(kk) = 0
            ' The freed iOPT cell takes the gintKihon value for that day and period.
            JUGYO(JyUGYO).iOPT(ll, jj) = gintKihon.iNM(ll, jj)

            ' Each of the four cells is cleaned independently, and an empty cell is skipped.
            If InClass2020(c).DDHH(ll)(jj).intNum(0) > 0 Then                              ''-13.9--
                ya_ = InClass2020(c).DDHH(ll)(jj).intNum(0)                              ''-13.9--
                For Ka_ = 1 To ya_
                    ' An entry matches on its entry number, on the block's starting position jnum
                    ' (the same for every period of the block) and on a code below 29. Codes 29
                    ' and above are the range that sOutKakutei2 and sjamaOUT treat as Sentaku
                    ' entries. Only the first match is removed.
                    If InClass2020(c).DDHH(ll)(jj).intNum(Ka_) = JyUGYO And InClass2020(c).DDHH(ll)(jj).intJnum(Ka_) = jnum And InClass2020(c).DDHH(ll)(jj).intHOPT(Ka_) < 29 Then
                        ' A match in the last slot is zeroed. Otherwise the later entries shift
                        ' down one slot and the freed last slot is cleared. Example: entries (a,
                        ' b, c) with b removed become (a, c), with a count of 2.
                        If Ka_ = InClass2020(c).DDHH(ll)(jj).intNum(0) Then
                            InClass2020(c).DDHH(ll)(jj).intNum(Ka_) = 0
                            InClass2020(c).DDHH(ll)(jj).intKnum(Ka_) = 0
                            InClass2020(c).DDHH(ll)(jj).intJnum(Ka_) = 0
                            InClass2020(c).DDHH(ll)(jj).intHOPT(Ka_) = 0
                            InClass2020(c).DDHH(ll)(jj).intNum(0) -= 1
                        Else
                            For SS = Ka_ To InClass2020(c).DDHH(ll)(jj).intNum(0) - 1
                                InClass2020(c).DDHH(ll)(jj).intNum(SS) = InClass2020(c).DDHH(ll)(jj).intNum(SS + 1)
                                InClass2020(c).DDHH(ll)(jj).intKnum(SS) = InClass2020(c).DDHH(ll)(jj).intKnum(SS + 1)
                                InClass2020(c).DDHH(ll)(jj).intJnum(SS) = InClass2020(c).DDHH(ll)(jj).intJnum(SS + 1)
                                InClass2020(c).DDHH(ll)(jj).intHOPT(SS) = InClass2020(c).DDHH(ll)(jj).intHOPT(SS + 1)
                            Next
                            SS = InClass2020(c).DDHH(ll)(jj).intNum(0)
                            InClass2020(c).DDHH(ll)(jj).intNum(SS) = 0
                            InClass2020(c).DDHH(ll)(jj).intKnum(SS) = 0
                            InClass2020(c).DDHH(ll)(jj).intJnum(SS) = 0
                            ' In the class cell, the freed slot's code is reset from
                            ' Class_Renamed(c).iOPT. The room, lesson and teacher cells set it to
                            ' 0 instead.
                            InClass2020(c).DDHH(ll)(jj).intHOPT(SS) = Class_Renamed(c).iOPT.iNM(ll, jj)
                            InClass2020(c).DDHH(ll)(jj).intNum(0) -= 1
                        End If
                        Exit For
                    End If                                 ''-9.12--
                Next
            End If
            ' The room cell repeats the same match and shift with its own entries.
            If InRoom2020(r).DDHH(ll)(jj).intNum(0) > 0 Then                              ''-13.9--
                ya_ = InRoom2020(r).DDHH(ll)(jj).intNum(0)                              ''-13.9--
                For Ka_ = 1 To ya_
                    If InRoom2020(r).DDHH(ll)(jj).intNum(Ka_) = JyUGYO And InRoom2020(r).DDHH(ll)(jj).intJnum(Ka_) = jnum And InRoom2020(r).DDHH(ll)(jj).intHOPT(Ka_) < 29 Then
                        If Ka_ = InRoom2020(r).DDHH(ll)(jj).intNum(0) Then
                            InRoom2020(r).DDHH(ll)(jj).intNum(Ka_) = 0
                            InRoom2020(r).DDHH(ll)(jj).intKnum(Ka_) = 0
                            InRoom2020(r).DDHH(ll)(jj).intJnum(Ka_) = 0
                            InRoom2020(r).DDHH(ll)(jj).intHOPT(Ka_) = 0
                            InRoom2020(r).DDHH(ll)(jj).intNum(0) -= 1
                        Else
                            For SS = Ka_ To InRoom2020(r).DDHH(ll)(jj).intNum(0) - 1
                                InRoom2020(r).DDHH(ll)(jj).intNum(SS) = InRoom2020(r).DDHH(ll)(jj).intNum(SS + 1)
                                InRoom2020(r).DDHH(ll)(jj).intKnum(SS) = InRoom2020(r).DDHH(ll)(jj).intKnum(SS + 1)
                                InRoom2020(r).DDHH(ll)(jj).intJnum(SS) = InRoom2020(r).DDHH(ll)(jj).intJnum(SS + 1)
                                InRoom2020(r).DDHH(ll)(jj).intHOPT(SS) = InRoom2020(r).DDHH(ll)(jj).intHOPT(SS + 1)
                            Next
                            SS = InRoom2020(r).DDHH(ll)(jj).intNum(0)
                            InRoom2020(r).DDHH(ll)(jj).intNum(SS) = 0
                            InRoom2020(r).DDHH(ll)(jj).intKnum(SS) = 0
                            InRoom2020(r).DDHH(ll)(jj).intJnum(SS) = 0
                            InRoom2020(r).DDHH(ll)(jj).intHOPT(SS) = 0
                            InRoom2020(r).DDHH(ll)(jj).intNum(0) -= 1
                        End If
                        Exit For
                    End If                                 ''-9.12--
                Next
            End If
            ' The lesson cell repeats the same match and shift.
            If InLesson2020(l).DDHH(ll)(jj).intNum(0) > 0 Then                              ''-13.9--
                ya_ = InLesson2020(l).DDHH(ll)(jj).intNum(0)                              ''-13.9--
                For Ka_ = 1 To ya_
                    If InLesson2020(l).DDHH(ll)(jj).intNum(Ka_) = JyUGYO And InLesson2020(l).DDHH(ll)(jj).intJnum(Ka_) = jnum And InLesson2020(l).DDHH(ll)(jj).intHOPT(Ka_) < 29 Then
                        If Ka_ = InLesson2020(l).DDHH(ll)(jj).intNum(0) Then
                            InLesson2020(l).DDHH(ll)(jj).intNum(Ka_) = 0
                            InLesson2020(l).DDHH(ll)(jj).intKnum(Ka_) = 0
                            InLesson2020(l).DDHH(ll)(jj).intJnum(Ka_) = 0
                            InLesson2020(l).DDHH(ll)(jj).intHOPT(Ka_) = 0
                            InLesson2020(l).DDHH(ll)(jj).intNum(0) -= 1
                        Else
                            For SS = Ka_ To InLesson2020(l).DDHH(ll)(jj).intNum(0) - 1
                                InLesson2020(l).DDHH(ll)(jj).intNum(SS) = InLesson2020(l).DDHH(ll)(jj).intNum(SS + 1)
                                InLesson2020(l).DDHH(ll)(jj).intKnum(SS) = InLesson2020(l).DDHH(ll)(jj).intKnum(SS + 1)
                                InLesson2020(l).DDHH(ll)(jj).intJnum(SS) = InLesson2020(l).DDHH(ll)(jj).intJnum(SS + 1)
                                InLesson2020(l).DDHH(ll)(jj).intHOPT(SS) = InLesson2020(l).DDHH(ll)(jj).intHOPT(SS + 1)
                            Next
                            SS = InLesson2020(l).DDHH(ll)(jj).intNum(0)
                            InLesson2020(l).DDHH(ll)(jj).intNum(SS) = 0
                            InLesson2020(l).DDHH(ll)(jj).intKnum(SS) = 0
                            InLesson2020(l).DDHH(ll)(jj).intJnum(SS) = 0
                            InLesson2020(l).DDHH(ll)(jj).intHOPT(SS) = 0
                            ' The count is above 0 inside this branch, so Math.Sign gives 1 and
                            ' this matches the decrement used in the other cells.
                            InLesson2020(l).DDHH(ll)(jj).intNum(0) -= Math.Sign(InLesson2020(l).DDHH(ll)(jj).intNum(0))
                        End If
                        Exit For
                    End If                                 ''-9.12--
                Next
            End If
            ' The teacher cell repeats the same match and shift.
            If InTeach2020(t).DDHH(ll)(jj).intNum(0) > 0 Then                              ''-13.9--
                ya_ = InTeach2020(t).DDHH(ll)(jj).intNum(0)                              ''-13.9--
                For Ka_ = 1 To ya_
                    If InTeach2020(t).DDHH(ll)(jj).intNum(Ka_) = JyUGYO And InTeach2020(t).DDHH(ll)(jj).intJnum(Ka_) = jnum And InTeach2020(t).DDHH(ll)(jj).intHOPT(Ka_) < 29 Then
                        If Ka_ = InTeach2020(t).DDHH(ll)(jj).intNum(0) Then
                            InTeach2020(t).DDHH(ll)(jj).intNum(Ka_) = 0
                            InTeach2020(t).DDHH(ll)(jj).intKnum(Ka_) = 0
                            InTeach2020(t).DDHH(ll)(jj).intJnum(Ka_) = 0
                            InTeach2020(t).DDHH(ll)(jj).intHOPT(Ka_) = 0
                            InTeach2020(t).DDHH(ll)(jj).intNum(0) -= 1
                        Else
                            For SS = Ka_ To InTeach2020(t).DDHH(ll)(jj).intNum(0) - 1
                                InTeach2020(t).DDHH(ll)(jj).intNum(SS) = InTeach2020(t).DDHH(ll)(jj).intNum(SS + 1)
                                InTeach2020(t).DDHH(ll)(jj).intKnum(SS) = InTeach2020(t).DDHH(ll)(jj).intKnum(SS + 1)
                                InTeach2020(t).DDHH(ll)(jj).intJnum(SS) = InTeach2020(t).DDHH(ll)(jj).intJnum(SS + 1)
                                InTeach2020(t).DDHH(ll)(jj).intHOPT(SS) = InTeach2020(t).DDHH(ll)(jj).intHOPT(SS + 1)
                            Next
                            SS = InTeach2020(t).DDHH(ll)(jj).intNum(0)
                            InTeach2020(t).DDHH(ll)(jj).intNum(SS) = 0
                            InTeach2020(t).DDHH(ll)(jj).intKnum(SS) = 0
                            InTeach2020(t).DDHH(ll)(jj).intJnum(SS) = 0
                            InTeach2020(t).DDHH(ll)(jj).intHOPT(SS) = 0
                            InTeach2020(t).DDHH(ll)(jj).intNum(0) -= 1
                        End If
                        Exit For
                    End If                                 ''-9.12--
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Takes positions of Sentaku entry SNo off the grid, starting at jnum. The steps are the same
    ''' as in sOutKakutei, but codes are in the 30 range and cell entries are matched by a code
    ''' above 29. For each position, every row of the entry marked ○ there has its class, room,
    ''' lesson and teacher cells cleaned. ItteF 1 raises TesuCNT and ItteCount, any positive ItteF
    ''' calls sItteS, and Jle 0 derives the length.
    ''' </summary>
    Public Sub sOutKakutei2(ItteF As Integer, SNo As Integer, jnum As Integer, Jle As Integer, iD As Integer, iH As Integer)

        Dim c, r, l, t, i As Integer
        Dim Ka_, S_, kk, ya_, ya_2, akinum As Integer
        Dim jle1, cc, ll, tt As Integer
        Dim MridLen As Integer
        Dim jj As Integer


        jle1 = Jle

        If ItteF = 1 Then  ''___ver1.14.2.14
            TesuCNT += 1
            ItteCount = ItteCount + 1
        End If
        If ItteF > 0 Then sItteS(SNo)

        ' Example: intJnum (2, 2, 5) with jnum 2 gives a length of 2.
        If jle1 = 0 Then
            akinum = Sentaku(SNo).intJnum(jnum)
            For ya_2 = 1 To Sentaku(SNo).numMAX
                If akinum = Sentaku(SNo).intJnum(ya_2) Then
                    jle1 += 1
                End If
            Next
        End If

        MridLen = Sentaku(SNo).intCRLTMAX
        For jj = 1 To MridLen

            c = Sentaku(SNo).CRLT(jj).intC
            r = Sentaku(SNo).CRLT(jj).intR
            l = Sentaku(SNo).CRLT(jj).intL
            t = Sentaku(SNo).CRLT(jj).intT
        Next
        For cc = 1 To jle1
            i = iH + cc - 1
            kk = jnum + cc - 1
            ' ll and tt hold the stored day and period and are read before being cleared. They
            ' choose the cells, not iD and iH.
            ll = Sentaku(SNo).intDnum(kk)   '' _14.1.20_
            tt = Sentaku(SNo).intHnum(kk)   '' _14.1.20_
            If jle1 = 1 Then
                ' Example: a 2-period block gets codes 31 and 33, and a single position gets 30.
                Sentaku(SNo).intHOPT(kk) = 30
            ElseIf cc = 1 Then
                Sentaku(SNo).intHOPT(kk) = 31
            ElseIf cc = jle1 Then
                Sentaku(SNo).intHOPT(kk) = 33
            Else
                Sentaku(SNo).intHOPT(kk) = 32
            End If
            Sentaku(SNo).intDnum(kk) = 0
            Sentaku(SNo).intHnum(kk) = 0
            Sentaku(SNo).iOPT(ll, tt) = gintKihon.iNM(ll, tt)

            ' Each row marked ○ at position kk has its own class, room, lesson and teacher
            ' indices, so one position can clean the cells of several classes.
            For jj = 1 To Sentaku(SNo).intCRLTMAX                                         ''-9.12--
                If Mid(Sentaku(SNo).CRLT(jj).jFlg, kk, 1) = "○" Then
                    c = Sentaku(SNo).CRLT(jj).intC
                    r = Sentaku(SNo).CRLT(jj).intR
                    l = Sentaku(SNo).CRLT(jj).intL
                    t = Sentaku(SNo).CRLT(jj).intT
                    If InClass2020(c).DDHH(ll)(tt).intNum(0) > 0 Then                              ''-13.9--
                        ya_ = InClass2020(c).DDHH(ll)(tt).intNum(0)                              ''-13.9--
                        For Ka_ = 1 To ya_
                            ' An entry matches on SNo, on the block start jnum and on a code above
                            ' 29, which leaves JUGYO entries coded below 29 untouched. Only the
                            ' first match per cell is removed.
                            If InClass2020(c).DDHH(ll)(tt).intNum(Ka_) = SNo And InClass2020(c).DDHH(ll)(tt).intJnum(Ka_) = jnum And InClass2020(c).DDHH(ll)(tt).intHOPT(Ka_) > 29 Then
                                If Ka_ = InClass2020(c).DDHH(ll)(tt).intNum(0) Then
                                    InClass2020(c).DDHH(ll)(tt).intNum(Ka_) = 0
                                    InClass2020(c).DDHH(ll)(tt).intKnum(Ka_) = 0
                                    InClass2020(c).DDHH(ll)(tt).intJnum(Ka_) = 0
                                    InClass2020(c).DDHH(ll)(tt).intHOPT(Ka_) = 0
                                    InClass2020(c).DDHH(ll)(tt).intNum(0) -= 1
                                Else
                                    For S_ = Ka_ To InClass2020(c).DDHH(ll)(tt).intNum(0) - 1
                                        InClass2020(c).DDHH(ll)(tt).intNum(S_) = InClass2020(c).DDHH(ll)(tt).intNum(S_ + 1)
                                        InClass2020(c).DDHH(ll)(tt).intKnum(S_) = InClass2020(c).DDHH(ll)(tt).intKnum(S_ + 1)
                                        InClass2020(c).DDHH(ll)(tt).intJnum(S_) = InClass2020(c).DDHH(ll)(tt).intJnum(S_ + 1)
                                        InClass2020(c).DDHH(ll)(tt).intHOPT(S_) = InClass2020(c).DDHH(ll)(tt).intHOPT(S_ + 1)
                                    Next
                                    S_ = InClass2020(c).DDHH(ll)(tt).intNum(0)
                                    InClass2020(c).DDHH(ll)(tt).intNum(S_) = 0
                                    InClass2020(c).DDHH(ll)(tt).intKnum(S_) = 0
                                    InClass2020(c).DDHH(ll)(tt).intJnum(S_) = 0
                                    ' As in sOutKakutei, only the class cell resets the freed
                                    ' slot's code from its own iOPT.
                                    InClass2020(c).DDHH(ll)(tt).intHOPT(S_) = Class_Renamed(c).iOPT.iNM(ll, tt)
                                    InClass2020(c).DDHH(ll)(tt).intNum(0) -= 1
                                End If
                                Exit For
                            End If
                        Next
                    End If
                    ' The room cell repeats the same steps.
                    If InRoom2020(r).DDHH(ll)(tt).intNum(0) > 0 Then                              ''-13.9--
                        ya_ = InRoom2020(r).DDHH(ll)(tt).intNum(0)                              ''-13.9--
                        For Ka_ = 1 To ya_
                            If InRoom2020(r).DDHH(ll)(tt).intNum(Ka_) = SNo And InRoom2020(r).DDHH(ll)(tt).intJnum(Ka_) = jnum And InRoom2020(r).DDHH(ll)(tt).intHOPT(Ka_) > 29 Then
                                If Ka_ = InRoom2020(r).DDHH(ll)(tt).intNum(0) Then
                                    InRoom2020(r).DDHH(ll)(tt).intNum(Ka_) = 0
                                    InRoom2020(r).DDHH(ll)(tt).intKnum(Ka_) = 0
                                    InRoom2020(r).DDHH(ll)(tt).intJnum(Ka_) = 0
                                    InRoom2020(r).DDHH(ll)(tt).intHOPT(Ka_) = 0
                                    InRoom2020(r).DDHH(ll)(tt).intNum(0) -= 1
                                Else
                                    For S_ = Ka_ To InRoom2020(r).DDHH(ll)(tt).intNum(0) - 1
                                        InRoom2020(r).DDHH(ll)(tt).intNum(S_) = InRoom2020(r).DDHH(ll)(tt).intNum(S_ + 1)
                                        InRoom2020(r).DDHH(ll)(tt).intKnum(S_) = InRoom2020(r).DDHH(ll)(tt).intKnum(S_ + 1)
                                        InRoom2020(r).DDHH(ll)(tt).intJnum(S_) = InRoom2020(r).DDHH(ll)(tt).intJnum(S_ + 1)
                                        InRoom2020(r).DDHH(ll)(tt).intHOPT(S_) = InRoom2020(r).DDHH(ll)(tt).intHOPT(S_ + 1)
                                    Next
                                    S_ = InRoom2020(r).DDHH(ll)(tt).intNum(0)
                                    InRoom2020(r).DDHH(ll)(tt).intNum(S_) = 0
                                    InRoom2020(r).DDHH(ll)(tt).intKnum(S_) = 0
                                    InRoom2020(r).DDHH(ll)(tt).intJnum(S_) = 0
                                    InRoom2020(r).DDHH(ll)(tt).intHOPT(S_) = 0
                                    InRoom2020(r).DDHH(ll)(tt).intNum(0) -= 1
                                End If
                                Exit For
                            End If
                        Next
                    End If
                    ' The lesson cell repeats the same steps.
                    If InLesson2020(l).DDHH(ll)(tt).intNum(0) > 0 Then                              ''-13.9--
                        ya_ = InLesson2020(l).DDHH(ll)(tt).intNum(0)                              ''-13.9--
                        For Ka_ = 1 To ya_
                            If InLesson2020(l).DDHH(ll)(tt).intNum(Ka_) = SNo And InLesson2020(l).DDHH(ll)(tt).intJnum(Ka_) = jnum And InLesson2020(l).DDHH(ll)(tt).intHOPT(Ka_) > 29 Then
                                If Ka_ = InLesson2020(l).DDHH(ll)(tt).intNum(0) Then
                                    InLesson2020(l).DDHH(ll)(tt).intNum(Ka_) = 0
                                    InLesson2020(l).DDHH(ll)(tt).intKnum(Ka_) = 0
                                    InLesson2020(l).DDHH(ll)(tt).intJnum(Ka_) = 0
                                    InLesson2020(l).DDHH(ll)(tt).intHOPT(Ka_) = 0
                                    InLesson2020(l).DDHH(ll)(tt).intNum(0) -= 1
                                Else
                                    For S_ = Ka_ To InLesson2020(l).DDHH(ll)(tt).intNum(0) - 1
                                        InLesson2020(l).DDHH(ll)(tt).intNum(S_) = InLesson2020(l).DDHH(ll)(tt).intNum(S_ + 1)
                                        InLesson2020(l).DDHH(ll)(tt).intKnum(S_) = InLesson2020(l).DDHH(ll)(tt).intKnum(S_ + 1)
                                        InLesson2020(l).DDHH(ll)(tt).intJnum(S_) = InLesson2020(l).DDHH(ll)(tt).intJnum(S_ + 1)
                                        InLesson2020(l).DDHH(ll)(tt).intHOPT(S_) = InLesson2020(l).DDHH(ll)(tt).intHOPT(S_ + 1)
                                    Next
                                    S_ = InLesson2020(l).DDHH(ll)(tt).intNum(0)
                                    InLesson2020(l).DDHH(ll)(tt).intNum(S_) = 0
                                    InLesson2020(l).DDHH(ll)(tt).intKnum(S_) = 0
                                    InLesson2020(l).DDHH(ll)(tt).intJnum(S_) = 0
                                    InLesson2020(l).DDHH(ll)(tt).intHOPT(S_) = 0
                                    InLesson2020(l).DDHH(ll)(tt).intNum(0) -= Math.Sign(InLesson2020(l).DDHH(ll)(tt).intNum(0))
                                End If
                                Exit For
                            End If
                        Next
                    End If
                    ' The teacher cell repeats the same steps.
                    If InTeach2020(t).DDHH(ll)(tt).intNum(0) > 0 Then                              ''-13.9--
                        ya_ = InTeach2020(t).DDHH(ll)(tt).intNum(0)                              ''-13.9--
                        For Ka_ = 1 To ya_
                            If InTeach2020(t).DDHH(ll)(tt).intNum(Ka_) = SNo And InTeach2020(t).DDHH(ll)(tt).intJnum(Ka_) = jnum And InTeach2020(t).DDHH(ll)(tt).intHOPT(Ka_) > 29 Then
                                If Ka_ = InTeach2020(t).DDHH(ll)(tt).intNum(0) Then
                                    InTeach2020(t).DDHH(ll)(tt).intNum(Ka_) = 0
                                    InTeach2020(t).DDHH(ll)(tt).intKnum(Ka_) = 0
                                    InTeach2020(t).DDHH(ll)(tt).intJnum(Ka_) = 0
                                    InTeach2020(t).DDHH(ll)(tt).intHOPT(Ka_) = 0
                                    InTeach2020(t).DDHH(ll)(tt).intNum(0) -= 1
                                Else
                                    For S_ = Ka_ To InTeach2020(t).DDHH(ll)(tt).intNum(0) - 1
                                        InTeach2020(t).DDHH(ll)(tt).intNum(S_) = InTeach2020(t).DDHH(ll)(tt).intNum(S_ + 1)
                                        InTeach2020(t).DDHH(ll)(tt).intKnum(S_) = InTeach2020(t).DDHH(ll)(tt).intKnum(S_ + 1)
                                        InTeach2020(t).DDHH(ll)(tt).intJnum(S_) = InTeach2020(t).DDHH(ll)(tt).intJnum(S_ + 1)
                                        InTeach2020(t).DDHH(ll)(tt).intHOPT(S_) = InTeach2020(t).DDHH(ll)(tt).intHOPT(S_ + 1)
                                    Next
                                    S_ = InTeach2020(t).DDHH(ll)(tt).intNum(0)
                                    InTeach2020(t).DDHH(ll)(tt).intNum(S_) = 0
                                    InTeach2020(t).DDHH(ll)(tt).intKnum(S_) = 0
                                    InTeach2020(t).DDHH(ll)(tt).intJnum(S_) = 0
                                    InTeach2020(t).DDHH(ll)(tt).intHOPT(S_) = 0
                                    InTeach2020(t).DDHH(ll)(tt).intNum(0) -= 1
                                End If
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Rejoins or splits positions cSS to cEE of JUGYO(JyUGYO). Every position in the range that is
    ''' on the grid is first taken off through sOutKakutei. A range made only of single code 10, or
    ''' only of 20, is then joined into one block coded 11, 12 and 13. A position that belongs to a
    ''' block becomes a single 10, and the neighbouring parts of that block are recoded so they stay
    ''' consistent. Iflg is passed by value and raised to at most 2 before each removal call.
    ''' </summary>
    Public Sub sRenTan(JyUGYO As Integer, cSS As Integer, cEE As Integer, Iflg As Integer)  ''ver1.01.0.22
        Dim ShiteiFlg, jjj As Integer
        Dim keizoku As Integer
        Dim addr As Integer
        Dim cS, cE As Integer

        ' An entry number of 0 or below is rejected before JUGYO is read.
        If JyUGYO <= 0 Then Exit Sub

        ShiteiFlg = 1
        keizoku = 1
        cS = cSS
        cE = cEE
        ' ShiteiFlg stays 1 only when every position in the range is 10, and keizoku only when
        ' every position is 20. A mixed range is never joined.
        For jjj = cS To cE
            If Not JUGYO(JyUGYO).intHOPT(jjj) = 10 Then ShiteiFlg = 0
            If Not JUGYO(JyUGYO).intHOPT(jjj) = 20 Then keizoku = 0
        Next

        For jjj = cSS To cEE
            Select Case JUGYO(JyUGYO).intHOPT(jjj)
                Case 10
                    If JUGYO(JyUGYO).intDnum(jjj) > 0 And JUGYO(JyUGYO).intHnum(jjj) > 0 Then
                        ' Iflg rises before each removal and is capped at 2. Example: starting
                        ' from 0, the first removal gets 1, which raises TesuCNT and ItteCount,
                        ' and later removals get 2, which only calls sItteJ.
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei(Iflg, JyUGYO, JUGYO(JyUGYO).intJnum(jjj), 1, JUGYO(JyUGYO).intDnum(jjj), JUGYO(JyUGYO).intHnum(jjj))
                    End If
                    ' Joining gives the first position 11 with its own index as intJnum. Later
                    ' positions get 12 or 13, with intJnum copied from the previous position, so
                    ' all share the range start. Example: cSS 2 and cEE 4 give codes 11, 12 and
                    ' 13, each with intJnum 2.
                    If ShiteiFlg = 1 Then
                        If jjj = cSS Then
                            JUGYO(JyUGYO).intHOPT(jjj) = 11
                            JUGYO(JyUGYO).intJnum(jjj) = jjj
                        ElseIf jjj = cEE Then
                            JUGYO(JyUGYO).intHOPT(jjj) = 13
                            JUGYO(JyUGYO).intJnum(jjj) = JUGYO(JyUGYO).intJnum(jjj - 1)
                        Else
                            JUGYO(JyUGYO).intHOPT(jjj) = 12
                            JUGYO(JyUGYO).intJnum(jjj) = JUGYO(JyUGYO).intJnum(jjj - 1)
                        End If
                    End If
                ' Taking out the block's first position makes it a single 10. The removal uses
                ' length 0, so the whole block leaves the grid.
                Case 11
                    If JUGYO(JyUGYO).intDnum(jjj) > 0 And JUGYO(JyUGYO).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei(Iflg, JyUGYO, JUGYO(JyUGYO).intJnum(jjj), 0, JUGYO(JyUGYO).intDnum(jjj), JUGYO(JyUGYO).intHnum(jjj))
                    End If
                    JUGYO(JyUGYO).intHOPT(jjj) = 10
                    JUGYO(JyUGYO).intJnum(jjj) = jjj
                    ' When the split point is the range end and a next position exists, the rest
                    ' of the block becomes its own block. A following 12 becomes a new start 11,
                    ' and the codes after it are pointed at it; a following 13 becomes a single
                    ' 10.
                    If jjj < JUGYO(JyUGYO).numMAX And jjj = cEE Then
                        If JUGYO(JyUGYO).intHOPT(jjj + 1) = 12 Then
                            JUGYO(JyUGYO).intHOPT(jjj + 1) = 11
                            JUGYO(JyUGYO).intJnum(jjj + 1) = jjj + 1
                            addr = jjj + 2
                            ' The loop points every following 12 or 13 (codes 12 to 19) at the new
                            ' start. Example: codes 11, 12, 12, 13 at positions 3 to 6, split at
                            ' 3, become 10 at position 3 and 11, 12, 13 at positions 4 to 6, all
                            ' with intJnum 4.
                            Do While addr <= JUGYO(JyUGYO).numMAX And JUGYO(JyUGYO).intHOPT(addr) > 11 And JUGYO(JyUGYO).intHOPT(addr) < 20
                                JUGYO(JyUGYO).intJnum(addr) = jjj + 1
                                addr += 1
                            Loop
                        ElseIf JUGYO(JyUGYO).intHOPT(jjj + 1) = 13 Then
                            JUGYO(JyUGYO).intHOPT(jjj + 1) = 10
                            JUGYO(JyUGYO).intJnum(jjj + 1) = jjj + 1
                        End If
                    End If
                ' A middle position fixes both sides: the following part if the range ends here,
                ' and the preceding part if the range starts here.
                Case 12
                    If JUGYO(JyUGYO).intDnum(jjj) > 0 And JUGYO(JyUGYO).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei(Iflg, JyUGYO, JUGYO(JyUGYO).intJnum(jjj), 0, JUGYO(JyUGYO).intDnum(jjj), JUGYO(JyUGYO).intHnum(jjj))
                    End If
                    JUGYO(JyUGYO).intHOPT(jjj) = 10
                    JUGYO(JyUGYO).intJnum(jjj) = jjj
                    If jjj < JUGYO(JyUGYO).numMAX And jjj = cEE Then
                        If JUGYO(JyUGYO).intHOPT(jjj + 1) = 12 Then
                            JUGYO(JyUGYO).intHOPT(jjj + 1) = 11
                            JUGYO(JyUGYO).intJnum(jjj + 1) = jjj + 1
                            addr = jjj + 2
                            Do While addr <= JUGYO(JyUGYO).numMAX And JUGYO(JyUGYO).intHOPT(addr) > 11 And JUGYO(JyUGYO).intHOPT(addr) < 20
                                JUGYO(JyUGYO).intJnum(addr) = jjj + 1
                                addr += 1
                            Loop
                        ElseIf JUGYO(JyUGYO).intHOPT(jjj + 1) = 13 Then
                            JUGYO(JyUGYO).intHOPT(jjj + 1) = 10
                            JUGYO(JyUGYO).intJnum(jjj + 1) = jjj + 1
                        End If
                    End If
                    ' When the range starts inside a block, the previous position is closed off:
                    ' 11 becomes a single 10, and 12 becomes an end 13.
                    If jjj > 1 And jjj = cSS Then
                        If JUGYO(JyUGYO).intHOPT(jjj - 1) = 11 Then
                            JUGYO(JyUGYO).intHOPT(jjj - 1) = 10
                        ElseIf JUGYO(JyUGYO).intHOPT(jjj - 1) = 12 Then
                            JUGYO(JyUGYO).intHOPT(jjj - 1) = 13
                        End If
                    End If
                ' An end position only needs the preceding part fixed.
                Case 13
                    If JUGYO(JyUGYO).intDnum(jjj) > 0 And JUGYO(JyUGYO).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei(Iflg, JyUGYO, JUGYO(JyUGYO).intJnum(jjj), 0, JUGYO(JyUGYO).intDnum(jjj), JUGYO(JyUGYO).intHnum(jjj))
                    End If
                    JUGYO(JyUGYO).intHOPT(jjj) = 10
                    JUGYO(JyUGYO).intJnum(jjj) = jjj
                    If jjj > 1 And jjj = cSS Then
                        If JUGYO(JyUGYO).intHOPT(jjj - 1) = 11 Then
                            JUGYO(JyUGYO).intHOPT(jjj - 1) = 10
                        ElseIf JUGYO(JyUGYO).intHOPT(jjj - 1) = 12 Then
                            JUGYO(JyUGYO).intHOPT(jjj - 1) = 13
                        End If
                    End If
                ' Placed singles in the 20 range are first taken off with length 1. They are then
                ' joined into 11, 12 and 13 when the whole range is 20, or reset to a single 10.
                Case 20
                    If JUGYO(JyUGYO).intDnum(jjj) > 0 And JUGYO(JyUGYO).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei(Iflg, JyUGYO, JUGYO(JyUGYO).intJnum(jjj), 1, JUGYO(JyUGYO).intDnum(jjj), JUGYO(JyUGYO).intHnum(jjj))
                    End If
                    If keizoku = 1 Then
                        If jjj = cSS Then
                            JUGYO(JyUGYO).intHOPT(jjj) = 11
                            JUGYO(JyUGYO).intJnum(jjj) = jjj
                        ElseIf jjj = cEE Then
                            JUGYO(JyUGYO).intHOPT(jjj) = 13
                            JUGYO(JyUGYO).intJnum(jjj) = JUGYO(JyUGYO).intJnum(jjj - 1)
                        Else
                            JUGYO(JyUGYO).intHOPT(jjj) = 12
                            JUGYO(JyUGYO).intJnum(jjj) = JUGYO(JyUGYO).intJnum(jjj - 1)
                        End If
                    Else
                        JUGYO(JyUGYO).intHOPT(jjj) = 10
                        JUGYO(JyUGYO).intJnum(jjj) = jjj
                    End If
                ' The length 0 removal has already recoded the whole block in the 10 range, so the
                ' neighbour tests below compare with 12 and 13 rather than the 20s codes.
                Case 21
                    If JUGYO(JyUGYO).intDnum(jjj) > 0 And JUGYO(JyUGYO).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei(Iflg, JyUGYO, JUGYO(JyUGYO).intJnum(jjj), 0, JUGYO(JyUGYO).intDnum(jjj), JUGYO(JyUGYO).intHnum(jjj))
                    End If
                    JUGYO(JyUGYO).intHOPT(jjj) = 10
                    JUGYO(JyUGYO).intJnum(jjj) = jjj
                    If jjj < JUGYO(JyUGYO).numMAX And jjj = cEE Then
                        If JUGYO(JyUGYO).intHOPT(jjj + 1) = 12 Then
                            JUGYO(JyUGYO).intHOPT(jjj + 1) = 11
                            JUGYO(JyUGYO).intJnum(jjj + 1) = jjj + 1
                            addr = jjj + 2
                            Do While addr <= JUGYO(JyUGYO).numMAX And JUGYO(JyUGYO).intHOPT(addr) > 11 And JUGYO(JyUGYO).intHOPT(addr) < 20
                                JUGYO(JyUGYO).intJnum(addr) = jjj + 1
                                addr += 1
                            Loop
                        ElseIf JUGYO(JyUGYO).intHOPT(jjj + 1) = 13 Then
                            JUGYO(JyUGYO).intHOPT(jjj + 1) = 10
                            JUGYO(JyUGYO).intJnum(jjj + 1) = jjj + 1
                        End If
                    End If
                ' A placed middle position fixes both neighbours, as in the 12 case.
                Case 22
                    If JUGYO(JyUGYO).intDnum(jjj) > 0 And JUGYO(JyUGYO).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei(Iflg, JyUGYO, JUGYO(JyUGYO).intJnum(jjj), 0, JUGYO(JyUGYO).intDnum(jjj), JUGYO(JyUGYO).intHnum(jjj))
                    End If
                    JUGYO(JyUGYO).intHOPT(jjj) = 10
                    JUGYO(JyUGYO).intJnum(jjj) = jjj
                    If jjj < JUGYO(JyUGYO).numMAX And jjj = cEE Then
                        If JUGYO(JyUGYO).intHOPT(jjj + 1) = 12 Then
                            JUGYO(JyUGYO).intHOPT(jjj + 1) = 11
                            JUGYO(JyUGYO).intJnum(jjj + 1) = jjj + 1
                            addr = jjj + 2
                            Do While addr <= JUGYO(JyUGYO).numMAX And JUGYO(JyUGYO).intHOPT(addr) > 11 And JUGYO(JyUGYO).intHOPT(addr) < 20
                                JUGYO(JyUGYO).intJnum(addr) = jjj + 1
                                addr += 1
                            Loop
                        ElseIf JUGYO(JyUGYO).intHOPT(jjj + 1) = 13 Then
                            JUGYO(JyUGYO).intHOPT(jjj + 1) = 10
                            JUGYO(JyUGYO).intJnum(jjj + 1) = jjj + 1
                        End If
                    End If
                    If jjj > 1 And jjj = cSS Then
                        If JUGYO(JyUGYO).intHOPT(jjj - 1) = 11 Then
                            JUGYO(JyUGYO).intHOPT(jjj - 1) = 10
                        ElseIf JUGYO(JyUGYO).intHOPT(jjj - 1) = 12 Then
                            JUGYO(JyUGYO).intHOPT(jjj - 1) = 13
                        End If
                    End If
                ' A placed end position only fixes the preceding part.
                Case 23
                    If JUGYO(JyUGYO).intDnum(jjj) > 0 And JUGYO(JyUGYO).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei(Iflg, JyUGYO, JUGYO(JyUGYO).intJnum(jjj), 0, JUGYO(JyUGYO).intDnum(jjj), JUGYO(JyUGYO).intHnum(jjj))
                    End If
                    JUGYO(JyUGYO).intHOPT(jjj) = 10
                    JUGYO(JyUGYO).intJnum(jjj) = jjj
                    If jjj > 1 And jjj = cSS Then
                        If JUGYO(JyUGYO).intHOPT(jjj - 1) = 11 Then
                            JUGYO(JyUGYO).intHOPT(jjj - 1) = 10
                        ElseIf JUGYO(JyUGYO).intHOPT(jjj - 1) = 12 Then
                            JUGYO(JyUGYO).intHOPT(jjj - 1) = 13
                        End If
                    End If
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Does for Sentaku entry SNo what sRenTan does for JUGYO entries. It uses codes 30 to 33 for
    ''' positions off the grid, 40 to 43 for placed ones, and sOutKakutei2 for removals. Joining
    ''' requires the whole range to be 30, or the whole range to be 40. Iflg is raised to at most 2
    ''' before each removal.
    ''' </summary>
    Public Sub sRenSen(SNo As Integer, cSS As Integer, cEE As Integer, Iflg As Integer)  ''ver1.01.0.22
        Dim ShiteiFlg, jjj As Integer
        Dim keizoku As Integer
        Dim addr As Integer
        Dim cS, cE As Integer

        If SNo <= 0 Then Exit Sub

        ShiteiFlg = 1
        keizoku = 1
        cS = cSS
        cE = cEE
        ' The rule is the same as in sRenTan: a mixed range is never joined.
        For jjj = cS To cE
            If Not Sentaku(SNo).intHOPT(jjj) = 30 Then ShiteiFlg = 0
            If Not Sentaku(SNo).intHOPT(jjj) = 40 Then keizoku = 0
        Next

        For jjj = cSS To cEE
            Select Case Sentaku(SNo).intHOPT(jjj)
                ' Example: cSS 1 and cEE 3, all coded 30, become 31, 32 and 33, with intJnum 1
                ' throughout.
                Case 30
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei2(Iflg, SNo, Sentaku(SNo).intJnum(jjj), 1, Sentaku(SNo).intDnum(jjj), Sentaku(SNo).intHnum(jjj))
                    End If
                    If ShiteiFlg = 1 Then
                        If jjj = cSS Then
                            Sentaku(SNo).intHOPT(jjj) = 31
                            Sentaku(SNo).intJnum(jjj) = jjj
                        ElseIf jjj = cEE Then
                            Sentaku(SNo).intHOPT(jjj) = 33
                            Sentaku(SNo).intJnum(jjj) = Sentaku(SNo).intJnum(jjj - 1)
                        Else
                            Sentaku(SNo).intHOPT(jjj) = 32
                            Sentaku(SNo).intJnum(jjj) = Sentaku(SNo).intJnum(jjj - 1)
                        End If
                    End If
                ' Taking out a block's first position uses length 0, so the whole block comes off
                ' the grid before this position becomes a single 30.
                Case 31
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei2(Iflg, SNo, Sentaku(SNo).intJnum(jjj), 0, Sentaku(SNo).intDnum(jjj), Sentaku(SNo).intHnum(jjj))
                    End If
                    Sentaku(SNo).intHOPT(jjj) = 30
                    Sentaku(SNo).intJnum(jjj) = jjj
                    ' As in sRenTan, the rest of a split block becomes its own block. A following
                    ' 32 becomes a new start 31, with the later 32 and 33 positions pointed at it,
                    ' and a following 33 becomes a single 30.
                    If jjj < Sentaku(SNo).numMAX And jjj = cEE Then
                        If Sentaku(SNo).intHOPT(jjj + 1) = 32 Then
                            Sentaku(SNo).intHOPT(jjj + 1) = 31
                            Sentaku(SNo).intJnum(jjj + 1) = jjj + 1
                            addr = jjj + 2
                            Do While addr <= Sentaku(SNo).numMAX And Sentaku(SNo).intHOPT(addr) > 31 And Sentaku(SNo).intHOPT(addr) < 40
                                Sentaku(SNo).intJnum(addr) = jjj + 1
                                addr += 1
                            Loop
                        ElseIf Sentaku(SNo).intHOPT(jjj + 1) = 33 Then
                            Sentaku(SNo).intHOPT(jjj + 1) = 30
                            Sentaku(SNo).intJnum(jjj + 1) = jjj + 1
                        End If
                    End If
                ' A middle position fixes the following part when the range ends here, and the
                ' preceding part when the range starts here.
                Case 32
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei2(Iflg, SNo, Sentaku(SNo).intJnum(jjj), 0, Sentaku(SNo).intDnum(jjj), Sentaku(SNo).intHnum(jjj))
                    End If
                    Sentaku(SNo).intHOPT(jjj) = 30
                    Sentaku(SNo).intJnum(jjj) = jjj
                    If jjj < Sentaku(SNo).numMAX And jjj = cEE Then
                        If Sentaku(SNo).intHOPT(jjj + 1) = 32 Then
                            Sentaku(SNo).intHOPT(jjj + 1) = 31
                            Sentaku(SNo).intJnum(jjj + 1) = jjj + 1
                            addr = jjj + 2
                            Do While addr <= Sentaku(SNo).numMAX And Sentaku(SNo).intHOPT(addr) > 31 And Sentaku(SNo).intHOPT(addr) < 40
                                Sentaku(SNo).intJnum(addr) = jjj + 1
                                addr += 1
                            Loop
                        ElseIf Sentaku(SNo).intHOPT(jjj + 1) = 33 Then
                            Sentaku(SNo).intHOPT(jjj + 1) = 30
                            Sentaku(SNo).intJnum(jjj + 1) = jjj + 1
                        End If
                    End If
                    ' The previous position of a block entered in the middle is closed off: 31
                    ' becomes 30, and 32 becomes 33.
                    If jjj > 1 And jjj = cSS Then
                        If Sentaku(SNo).intHOPT(jjj - 1) = 31 Then
                            Sentaku(SNo).intHOPT(jjj - 1) = 30
                        ElseIf Sentaku(SNo).intHOPT(jjj - 1) = 32 Then
                            Sentaku(SNo).intHOPT(jjj - 1) = 33
                        End If
                    End If
                ' An end position only fixes the preceding part.
                Case 33
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei2(Iflg, SNo, Sentaku(SNo).intJnum(jjj), 0, Sentaku(SNo).intDnum(jjj), Sentaku(SNo).intHnum(jjj))
                    End If
                    Sentaku(SNo).intHOPT(jjj) = 30
                    Sentaku(SNo).intJnum(jjj) = jjj
                    If jjj > 1 And jjj = cSS Then
                        If Sentaku(SNo).intHOPT(jjj - 1) = 31 Then
                            Sentaku(SNo).intHOPT(jjj - 1) = 30
                        ElseIf Sentaku(SNo).intHOPT(jjj - 1) = 32 Then
                            Sentaku(SNo).intHOPT(jjj - 1) = 33
                        End If
                    End If
                ' Placed singles coded 40 come off with length 1. They are then joined into 31, 32
                ' and 33 when the whole range is 40, or become single 30s.
                Case 40
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei2(Iflg, SNo, Sentaku(SNo).intJnum(jjj), 1, Sentaku(SNo).intDnum(jjj), Sentaku(SNo).intHnum(jjj))
                    End If
                    If keizoku = 1 Then
                        If jjj = cSS Then
                            Sentaku(SNo).intHOPT(jjj) = 31
                            Sentaku(SNo).intJnum(jjj) = jjj
                        ElseIf jjj = cEE Then
                            Sentaku(SNo).intHOPT(jjj) = 33
                            Sentaku(SNo).intJnum(jjj) = Sentaku(SNo).intJnum(jjj - 1)
                        Else
                            Sentaku(SNo).intHOPT(jjj) = 32
                            Sentaku(SNo).intJnum(jjj) = Sentaku(SNo).intJnum(jjj - 1)
                        End If
                    Else
                        Sentaku(SNo).intHOPT(jjj) = 30
                        Sentaku(SNo).intJnum(jjj) = jjj
                    End If
                ' The length 0 removal has already put the whole block back into the 30 range,
                ' which is why the neighbour tests compare with 32 and 33.
                Case 41
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei2(Iflg, SNo, Sentaku(SNo).intJnum(jjj), 0, Sentaku(SNo).intDnum(jjj), Sentaku(SNo).intHnum(jjj))
                    End If
                    Sentaku(SNo).intHOPT(jjj) = 30
                    Sentaku(SNo).intJnum(jjj) = jjj
                    If jjj < Sentaku(SNo).numMAX And jjj = cEE Then
                        If Sentaku(SNo).intHOPT(jjj + 1) = 32 Then
                            Sentaku(SNo).intHOPT(jjj + 1) = 31
                            Sentaku(SNo).intJnum(jjj + 1) = jjj + 1
                            addr = jjj + 2
                            Do While addr <= Sentaku(SNo).numMAX And Sentaku(SNo).intHOPT(addr) > 31 And Sentaku(SNo).intHOPT(addr) < 40
                                Sentaku(SNo).intJnum(addr) = jjj + 1
                                addr += 1
                            Loop
                        ElseIf Sentaku(SNo).intHOPT(jjj + 1) = 33 Then
                            Sentaku(SNo).intHOPT(jjj + 1) = 30
                            Sentaku(SNo).intJnum(jjj + 1) = jjj + 1
                        End If
                    End If
                ' A placed middle position fixes both neighbours, as in the 32 case.
                Case 42
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei2(Iflg, SNo, Sentaku(SNo).intJnum(jjj), 0, Sentaku(SNo).intDnum(jjj), Sentaku(SNo).intHnum(jjj))
                    End If
                    Sentaku(SNo).intHOPT(jjj) = 30
                    Sentaku(SNo).intJnum(jjj) = jjj
                    If jjj < Sentaku(SNo).numMAX And jjj = cEE Then
                        If Sentaku(SNo).intHOPT(jjj + 1) = 32 Then
                            Sentaku(SNo).intHOPT(jjj + 1) = 31
                            Sentaku(SNo).intJnum(jjj + 1) = jjj + 1
                            addr = jjj + 2
                            Do While addr <= Sentaku(SNo).numMAX And Sentaku(SNo).intHOPT(addr) > 31 And Sentaku(SNo).intHOPT(addr) < 40
                                Sentaku(SNo).intJnum(addr) = jjj + 1
                                addr += 1
                            Loop
                        ElseIf Sentaku(SNo).intHOPT(jjj + 1) = 33 Then
                            Sentaku(SNo).intHOPT(jjj + 1) = 30
                            Sentaku(SNo).intJnum(jjj + 1) = jjj + 1
                        End If
                    End If
                    If jjj > 1 And jjj = cSS Then
                        If Sentaku(SNo).intHOPT(jjj - 1) = 31 Then
                            Sentaku(SNo).intHOPT(jjj - 1) = 30
                        ElseIf Sentaku(SNo).intHOPT(jjj - 1) = 32 Then
                            Sentaku(SNo).intHOPT(jjj - 1) = 33
                        End If
                    End If
                ' A placed end position only fixes the preceding part.
                Case 43
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sOutKakutei2(Iflg, SNo, Sentaku(SNo).intJnum(jjj), 0, Sentaku(SNo).intDnum(jjj), Sentaku(SNo).intHnum(jjj))
                    End If
                    Sentaku(SNo).intHOPT(jjj) = 30
                    Sentaku(SNo).intJnum(jjj) = jjj
                    If jjj > 1 And jjj = cSS Then
                        If Sentaku(SNo).intHOPT(jjj - 1) = 31 Then
                            Sentaku(SNo).intHOPT(jjj - 1) = 30
                        ElseIf Sentaku(SNo).intHOPT(jjj - 1) = 32 Then
                            Sentaku(SNo).intHOPT(jjj - 1) = 33
                        End If
                    End If
            End Select
        Next

    End Sub
    ''' <summary>
    ''' Takes positions cSS to cEE of Sentaku entry SNo off the grid through sJOutTujyo2. It sets
    ''' placed codes 40 to 43 back to 30 to 33, clears each position's day and period, and ends with
    ''' sJSSETALL(False). The entry's iOPT cells for placed positions are reset from gintKihon
    ''' before any removal.
    ''' </summary>
    Public Sub sJOutSen(SNo As Integer, cSS As Integer, cEE As Integer, Iflg As Integer)  ''ver1.01.0.22
        Dim ShiteiFlg, jjj As Integer
        Dim keizoku As Integer  ''ver1.01.0.23

        ShiteiFlg = 1
        keizoku = 1

        ' This first pass resets iOPT while intDnum and intHnum still hold the placed day and
        ' period; the second pass clears them.
        For jjj = cSS To cEE
            If Not Sentaku(SNo).intHOPT(jjj) = 30 Then ShiteiFlg = 0
            If Not Sentaku(SNo).intHOPT(jjj) = 40 Then keizoku = 0
            If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                Sentaku(SNo).iOPT(Sentaku(SNo).intDnum(jjj), Sentaku(SNo).intHnum(jjj)) = gintKihon.iNM(Sentaku(SNo).intDnum(jjj), Sentaku(SNo).intHnum(jjj))
            End If
        Next

        For jjj = cSS To cEE
            Select Case Sentaku(SNo).intHOPT(jjj)
                Case 30
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        ' The call passes the block start intJnum and the day and period stored at
                        ' that start position. The length is 1 for single codes and 0 for block
                        ' codes.
                        sJOutTujyo2(SNo, Sentaku(SNo).intJnum(jjj), 1, Sentaku(SNo).intDnum(Sentaku(SNo).intJnum(jjj)), Sentaku(SNo).intHnum(Sentaku(SNo).intJnum(jjj)))
                    End If
                ' Block codes 31 to 33 use length 0, so the whole block comes off.
                Case 31, 32, 33
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sJOutTujyo2(SNo, Sentaku(SNo).intJnum(jjj), 0, Sentaku(SNo).intDnum(Sentaku(SNo).intJnum(jjj)), Sentaku(SNo).intHnum(Sentaku(SNo).intJnum(jjj)))
                    End If
                Case 40
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sJOutTujyo2(SNo, Sentaku(SNo).intJnum(jjj), 1, Sentaku(SNo).intDnum(Sentaku(SNo).intJnum(jjj)), Sentaku(SNo).intHnum(Sentaku(SNo).intJnum(jjj)))
                    End If
                    ' Only codes 40 to 43 are lowered, and 30 to 33 keep their value.
                    Sentaku(SNo).intHOPT(jjj) = 30
                Case 41
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sJOutTujyo2(SNo, Sentaku(SNo).intJnum(jjj), 0, Sentaku(SNo).intDnum(Sentaku(SNo).intJnum(jjj)), Sentaku(SNo).intHnum(Sentaku(SNo).intJnum(jjj)))
                    End If
                    Sentaku(SNo).intHOPT(jjj) = 31
                Case 42
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sJOutTujyo2(SNo, Sentaku(SNo).intJnum(jjj), 0, Sentaku(SNo).intDnum(Sentaku(SNo).intJnum(jjj)), Sentaku(SNo).intHnum(Sentaku(SNo).intJnum(jjj)))
                    End If
                    Sentaku(SNo).intHOPT(jjj) = 32
                Case 43
                    If Sentaku(SNo).intDnum(jjj) > 0 And Sentaku(SNo).intHnum(jjj) > 0 Then
                        If Iflg < 2 Then Iflg += 1
                        sJOutTujyo2(SNo, Sentaku(SNo).intJnum(jjj), 0, Sentaku(SNo).intDnum(Sentaku(SNo).intJnum(jjj)), Sentaku(SNo).intHnum(Sentaku(SNo).intJnum(jjj)))
                    End If
                    Sentaku(SNo).intHOPT(jjj) = 33
            End Select
            ' Day and period are cleared for every position in the range, whether it was placed or
            ' not.
            Sentaku(SNo).intDnum(jjj) = 0
            Sentaku(SNo).intHnum(jjj) = 0
        Next
        ' sJSSETALL(False) runs once, after the whole range is handled.
        sJSSETALL(False)
    End Sub

    ''' <summary>
    ''' Clears the entries that occupy day iD, period iH in the class, room and teacher cells given
    ''' by CC, RR and TT. For each cell entry coded 10 to 13 (a JUGYO entry) or 30 to 33 (a Sentaku
    ''' entry), every position of that entry's block gets back its gintKihon iOPT value and has its
    ''' day and period cleared. The cell entries themselves stay in the cells, and entries coded in
    ''' the 20s or 40s are left alone. An index of 0 skips its cell, and LL only feeds sItteL.
    ''' </summary>
    Public Sub sjamaOUT(CC As Integer, RR As Integer, LL As Integer, TT As Integer, iD As Integer, iH As Integer)

        Dim i, j, jj, cH, ya As Integer

        ' The two sets make sItteJ and sItteS run once per entry per call, even when one entry
        ' sits in the class, room and teacher cells alike.
        Dim slist1 As New Collections.Generic.HashSet(Of Integer)
        Dim slist2 As New Collections.Generic.HashSet(Of Integer)

        If CC > 0 Then sItteC(CC)
        If RR > 0 Then sItteR(RR)
        If LL > 0 Then sItteL(LL)
        If TT > 0 Then sItteT(TT)

        ' Each cell is handled only for a positive index and a non-empty cell.
        If CC > 0 Then
            If InClass2020(CC).DDHH(iD)(iH).intNum(0) > 0 Then                              ''-13.9--
                ya = InClass2020(CC).DDHH(iD)(iH).intNum(0)                              ''-13.9--
                For j = 1 To ya
                    Select Case InClass2020(CC).DDHH(iD)(iH).intHOPT(j)
                        ' Entries coded 10 to 13 are looked up in JUGYO and entries coded 30 to 33
                        ' in Sentaku, using the cell's intNum as the index.
                        Case 10 To 13
                            jj = InClass2020(CC).DDHH(iD)(iH).intNum(j)                               ''-9.12--
                            If Not slist1.Contains(jj) Then
                                sItteJ(jj)
                                slist1.Add(jj)
                            End If
                            cH = InClass2020(CC).DDHH(iD)(iH).intJnum(j)                               ''-9.12--
                            If JUGYO(jj).numMAX > 0 Then
                                For i = 1 To JUGYO(jj).numMAX
                                    ' The block is found by comparing intJnum with the cell
                                    ' entry's intJnum, so every period of the block is released,
                                    ' not only the one at iD and iH.
                                    If JUGYO(jj).intJnum(i) = cH Then
                                        JUGYO(jj).iOPT(JUGYO(jj).intDnum(i), JUGYO(jj).intHnum(i)) = gintKihon.iNM(JUGYO(jj).intDnum(i), JUGYO(jj).intHnum(i))
                                        JUGYO(jj).intDnum(i) = 0
                                        JUGYO(jj).intHnum(i) = 0
                                    End If
                                Next
                            End If
                        Case 30 To 33
                            jj = InClass2020(CC).DDHH(iD)(iH).intNum(j)                               ''-9.12--
                            If Not slist2.Contains(jj) Then
                                sItteS(jj)
                                slist2.Add(jj)
                            End If
                            cH = InClass2020(CC).DDHH(iD)(iH).intJnum(j)                               ''-9.12--
                            If Sentaku(jj).numMAX > 0 Then
                                For i = 1 To Sentaku(jj).numMAX
                                    If Sentaku(jj).intJnum(i) = cH Then
                                        Sentaku(jj).iOPT(Sentaku(jj).intDnum(i), Sentaku(jj).intHnum(i)) = gintKihon.iNM(Sentaku(jj).intDnum(i), Sentaku(jj).intHnum(i))
                                        Sentaku(jj).intDnum(i) = 0
                                        Sentaku(jj).intHnum(i) = 0
                                    End If
                                Next
                            End If
                    End Select
                Next
            End If
        End If

        ' The room cell gets the same treatment as the class cell. There is no pass over a lesson
        ' cell.
        If RR > 0 Then
            If InRoom2020(RR).DDHH(iD)(iH).intNum(0) > 0 Then                              ''-13.9--
                ya = InRoom2020(RR).DDHH(iD)(iH).intNum(0)                              ''-13.9--
                For j = 1 To ya
                    Select Case InRoom2020(RR).DDHH(iD)(iH).intHOPT(j)
                        Case 10 To 13
                            jj = InRoom2020(RR).DDHH(iD)(iH).intNum(j)                               ''-9.12--
                            If Not slist1.Contains(jj) Then
                                sItteJ(jj)
                                slist1.Add(jj)
                            End If
                            cH = InRoom2020(RR).DDHH(iD)(iH).intJnum(j)                               ''-9.12--
                            If JUGYO(jj).numMAX > 0 Then
                                For i = 1 To JUGYO(jj).numMAX
                                    If JUGYO(jj).intJnum(i) = cH Then
                                        JUGYO(jj).iOPT(JUGYO(jj).intDnum(i), JUGYO(jj).intHnum(i)) = gintKihon.iNM(JUGYO(jj).intDnum(i), JUGYO(jj).intHnum(i))
                                        JUGYO(jj).intDnum(i) = 0
                                        JUGYO(jj).intHnum(i) = 0
                                    End If
                                Next
                            End If
                        Case 30 To 33
                            jj = InRoom2020(RR).DDHH(iD)(iH).intNum(j)                               ''-9.12--
                            If Not slist2.Contains(jj) Then
                                sItteS(jj)
                                slist2.Add(jj)
                            End If
                            cH = InRoom2020(RR).DDHH(iD)(iH).intJnum(j)                               ''-9.12--
                            If Sentaku(jj).numMAX > 0 Then
                                For i = 1 To Sentaku(jj).numMAX
                                    If Sentaku(jj).intJnum(i) = cH Then
                                        Sentaku(jj).iOPT(Sentaku(jj).intDnum(i), Sentaku(jj).intHnum(i)) = gintKihon.iNM(Sentaku(jj).intDnum(i), Sentaku(jj).intHnum(i))
                                        Sentaku(jj).intDnum(i) = 0
                                        Sentaku(jj).intHnum(i) = 0
                                    End If
                                Next
                            End If
                    End Select
                Next
            End If
        End If

        ' The teacher cell gets the same treatment as the class cell.
        If TT > 0 Then
            If InTeach2020(TT).DDHH(iD)(iH).intNum(0) > 0 Then                              ''-13.9--
                ya = InTeach2020(TT).DDHH(iD)(iH).intNum(0)                              ''-13.9--
                For j = 1 To ya
                    Select Case InTeach2020(TT).DDHH(iD)(iH).intHOPT(j)
                        Case 10 To 13
                            jj = InTeach2020(TT).DDHH(iD)(iH).intNum(j)                               ''-9.12--
                            If Not slist1.Contains(jj) Then
                                sItteJ(jj)
                                slist1.Add(jj)
                            End If
                            cH = InTeach2020(TT).DDHH(iD)(iH).intJnum(j)                               ''-9.12--
                            If JUGYO(jj).numMAX > 0 Then
                                For i = 1 To JUGYO(jj).numMAX
                                    If JUGYO(jj).intJnum(i) = cH Then
                                        JUGYO(jj).iOPT(JUGYO(jj).intDnum(i), JUGYO(jj).intHnum(i)) = gintKihon.iNM(JUGYO(jj).intDnum(i), JUGYO(jj).intHnum(i))
                                        JUGYO(jj).intDnum(i) = 0
                                        JUGYO(jj).intHnum(i) = 0
                                    End If
                                Next
                            End If
                        Case 30 To 33
                            jj = InTeach2020(TT).DDHH(iD)(iH).intNum(j)                               ''-9.12--
                            If Not slist2.Contains(jj) Then
                                sItteS(jj)
                                slist2.Add(jj)
                            End If
                            cH = InTeach2020(TT).DDHH(iD)(iH).intJnum(j)                               ''-9.12--
                            If Sentaku(jj).numMAX > 0 Then
                                For i = 1 To Sentaku(jj).numMAX
                                    If Sentaku(jj).intJnum(i) = cH Then
                                        Sentaku(jj).iOPT(Sentaku(jj).intDnum(i), Sentaku(jj).intHnum(i)) = gintKihon.iNM(Sentaku(jj).intDnum(i), Sentaku(jj).intHnum(i))
                                        Sentaku(jj).intDnum(i) = 0
                                        Sentaku(jj).intHnum(i) = 0
                                    End If
                                Next
                            End If
                    End Select
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Takes every position of JUGYO(JJ) off the grid at once. Each stored day and period is read
    ''' and cleared, and placed codes 20 to 23 drop to 10 to 13. In each of the four cells at that
    ''' day and period, the entries whose number matches and whose code is below 29 are zeroed. The
    ''' remaining entries are then packed to the front and the count is reset. Nothing happens when
    ''' numMAX is 0.
    ''' </summary>
    Public Sub sOutJ(JJ As Integer)  ''４種類すべてのコマを削除

        Dim i, j, jNum, y2, yaC As Integer
        Dim ya_(20) As Integer
        Dim y_ As Integer = 0
        Dim c, r, l, t As Integer

        If JUGYO(JJ).numMAX > 0 Then
            c = JUGYO(JJ).CRLT(0).intC
            r = JUGYO(JJ).CRLT(0).intR
            l = JUGYO(JJ).CRLT(0).intL
            t = JUGYO(JJ).CRLT(0).intT
            ' Cell entries are matched against JUGYO(JJ).intNum, which is read once here.
            jNum = JUGYO(JJ).intNum

            sUpDispReg(JUGYO(JJ).CRLT(0))

            If c > 0 Then sItteC(c)
            If r > 0 Then sItteR(r)
            If l > 0 Then sItteL(l)
            If t > 0 Then sItteT(t)

            ' Each position is read and cleared before its cells are cleaned, and the cells are
            ' located from the values read.
            For yaC = 1 To JUGYO(JJ).numMAX
                i = JUGYO(JJ).intDnum(yaC)                                                              '-10.1- _14.1.20_
                j = JUGYO(JJ).intHnum(yaC)                                                              '-10.1- _14.1.20_
                JUGYO(JJ).intDnum(yaC) = 0              ''2013/01/15        '-10.1- _14.1.20_
                JUGYO(JJ).intHnum(yaC) = 0              ''2013/01/15        '-10.1- _14.1.20_
                ' Subtracting 10 maps 20, 21, 22 and 23 to 10, 11, 12 and 13. Codes already below
                ' 20 are unchanged.
                If JUGYO(JJ).intHOPT(yaC) > 19 Then JUGYO(JJ).intHOPT(yaC) = JUGYO(JJ).intHOPT(yaC) - 10
                ' Positions not on the grid (day or period 0) skip the cell work, though their
                ' code has already been lowered.
                If i > 0 And j > 0 Then
                    If c > 0 Then   ''-11.11--
                        Array.Clear(ya_, 0, ya_.Length)  ''-14.1.20-
                        If InClass2020(c).DDHH(i)(j).intNum(0) > 0 Then ''-12.11- _14.1.20_
                            For y2 = 1 To InClass2020(c).DDHH(i)(j).intNum(0) ''-9.12- ''-12.11- _14.1.20_
                                If InClass2020(c).DDHH(i)(j).intNum(y2) = jNum Then ''-9.12- ''-12.11- _14.1.20_
                                    ' Every matching entry with a code below 29 is removed, not
                                    ' only the first, and its freed slot gets the cell owner's
                                    ' iOPT code.
                                    If InClass2020(c).DDHH(i)(j).intHOPT(y2) < 29 Then                              '-17.2- ''-12.11- _14.1.20_
                                        InClass2020(c).DDHH(i)(j).intNum(y2) = 0               ''-12.11---_14.1.20_
                                        InClass2020(c).DDHH(i)(j).intHOPT(y2) = Class_Renamed(c).iOPT.iNM(i, j)     ''-12.11- _14.1.20_
                                    End If
                                End If                                   ''-12.11- _14.1.20_
                                If InClass2020(c).DDHH(i)(j).intNum(y2) > 0 Then ''-12.11---_14.1.20_
                                    ' While the survivor count is below 20, Math.Sign(ya_(0) - 20)
                                    ' is -1, so this adds one. At 20 the sign is 0 and the count
                                    ' stays there. Example: 3 becomes 4, and 20 stays 20. At most
                                    ' twenty survivor positions are recorded, as many as a cell
                                    ' holds, so ya_(ya_(0)) stays inside ya_, which is sized 20.
                                    ya_(0) -= Math.Sign(ya_(0) - 20) ''-9.12- ''-12.11---_14.1.20_
                                    ya_(ya_(0)) = y2 ''2013/01/16 ''-12.11---_14.1.20_
                                End If  ''-12.11---_14.1.20_
                            Next  ''-9.12- ''-12.11- _14.1.20_
                            ' Survivors are copied down in order, using the positions stored in
                            ' ya_. Example: entries (7, 5, 9) with 5 removed record positions 1
                            ' and 3, so slot 1 keeps 7, slot 2 takes 9, and the count becomes 2.
                            If ya_(0) > 0 Then ''-13.11--_14.1.20_
                                For y2 = 1 To ya_(0) ''-13.11--_14.1.20_
                                    InClass2020(c).DDHH(i)(j).intNum(y2) = InClass2020(c).DDHH(i)(j).intNum(ya_(y2)) ''-13.11- ''-13.11- _14.1.20_
                                    InClass2020(c).DDHH(i)(j).intKnum(y2) = InClass2020(c).DDHH(i)(j).intKnum(ya_(y2)) ''-13.11- ''-13.11- _14.1.20_
                                    InClass2020(c).DDHH(i)(j).intJnum(y2) = InClass2020(c).DDHH(i)(j).intJnum(ya_(y2)) ''-13.11- ''-13.11- _14.1.20_
                                    InClass2020(c).DDHH(i)(j).intHOPT(y2) = InClass2020(c).DDHH(i)(j).intHOPT(ya_(y2)) ''-13.11- ''-13.11- _14.1.20_
                                Next  ''-13.11--_14.1.20_
                            End If ''-13.11--_14.1.20_
                            ' The count is set from the survivor total even when none survive,
                            ' which empties the cell.
                            InClass2020(c).DDHH(i)(j).intNum(0) = ya_(0)
                        End If  ''-9.12- ''-12.11- _14.1.20_
                    End If
                    ' The room cell repeats the same remove and pack steps, with ya_ cleared
                    ' first.
                    If r > 0 Then   ''-11.11--
                        Array.Clear(ya_, 0, ya_.Length)  ''-14.1.20-
                        If InRoom2020(r).DDHH(i)(j).intNum(0) > 0 Then ''-12.11---_14.1.20_
                            For y2 = 1 To InRoom2020(r).DDHH(i)(j).intNum(0) ''-9.12- ''-12.11---_14.1.20_
                                If InRoom2020(r).DDHH(i)(j).intNum(y2) = jNum Then ''-9.12- ''-12.11- _14.1.20_
                                    If InRoom2020(r).DDHH(i)(j).intHOPT(y2) < 29 Then                              '-17.2- ''-12.11---_14.1.20_
                                        InRoom2020(r).DDHH(i)(j).intNum(y2) = 0               ''-12.11- _14.1.20_
                                        InRoom2020(r).DDHH(i)(j).intHOPT(y2) = Room(r).iOPT.iNM(i, j)   ''-12.11- _14.1.20_
                                    End If
                                End If  ''-12.11---_14.1.20_
                                If InRoom2020(r).DDHH(i)(j).intNum(y2) > 0 Then ''-12.11- _14.1.20_
                                    ya_(0) -= Math.Sign(ya_(0) - 20) ''-9.12- ''-12.11- _14.1.20_
                                    ya_(ya_(0)) = y2 ''2013/01/16 ''-12.11- _14.1.20_
                                End If  ''-12.11- _14.1.20_
                            Next  ''-9.12- ''-12.11- _14.1.20_
                            If ya_(0) > 0 Then ''-13.11- _14.1.20_
                                For y2 = 1 To ya_(0) ''-13.11- _14.1.20_
                                    InRoom2020(r).DDHH(i)(j).intNum(y2) = InRoom2020(r).DDHH(i)(j).intNum(ya_(y2)) ''-13.11---_14.1.20_
                                    InRoom2020(r).DDHH(i)(j).intKnum(y2) = InRoom2020(r).DDHH(i)(j).intKnum(ya_(y2)) ''-13.11---_14.1.20_
                                    InRoom2020(r).DDHH(i)(j).intJnum(y2) = InRoom2020(r).DDHH(i)(j).intJnum(ya_(y2)) ''-13.11---_14.1.20_
                                    InRoom2020(r).DDHH(i)(j).intHOPT(y2) = InRoom2020(r).DDHH(i)(j).intHOPT(ya_(y2)) ''-13.11---_14.1.20_
                                Next  ''-13.11- _14.1.20_
                            End If  ''-13.11- _14.1.20_
                            InRoom2020(r).DDHH(i)(j).intNum(0) = ya_(0)
                        End If  ''-12.11- ''-12.11- _14.1.20_
                    End If
                    ' The lesson cell repeats the same remove and pack steps.
                    If l > 0 Then   ''-11.11--
                        Array.Clear(ya_, 0, ya_.Length)  ''-14.1.20-
                        If InLesson2020(l).DDHH(i)(j).intNum(0) > 0 Then ''-12.11- _14.1.20_
                            For y2 = 1 To InLesson2020(l).DDHH(i)(j).intNum(0) ''-9.12- ''-12.11- _14.1.20_
                                If InLesson2020(l).DDHH(i)(j).intNum(y2) = jNum Then ''-9.12- ''-12.11- _14.1.20_
                                    If InLesson2020(l).DDHH(i)(j).intHOPT(y2) < 29 Then                              '-17.2- ''-12.11- _14.1.20_
                                        InLesson2020(l).DDHH(i)(j).intNum(y2) = 0               ''-12.11- _14.1.20_
                                        InLesson2020(l).DDHH(i)(j).intHOPT(y2) = Lesson(l).iOPT.iNM(i, j)   ''-12.11- _14.1.20_
                                    End If
                                End If  '' _14.1.20_
                                If InLesson2020(l).DDHH(i)(j).intNum(y2) > 0 Then ''-12.11- _14.1.20_
                                    ya_(0) -= Math.Sign(ya_(0) - 20) ''-9.12- ''-12.11- _14.1.20_
                                    ya_(ya_(0)) = y2 ''2013/01/16 ''-13.11- _14.1.20_
                                End If  ''-12.11- _14.1.20_
                            Next  ''-9.12- ''-12.11- _14.1.20_
                            If ya_(0) > 0 Then ''-13.11- _14.1.20_
                                For y2 = 1 To ya_(0) ''-13.11- _14.1.20_
                                    InLesson2020(l).DDHH(i)(j).intNum(y2) = InLesson2020(l).DDHH(i)(j).intNum(ya_(y2)) ''-13.11- _14.1.20_
                                    InLesson2020(l).DDHH(i)(j).intKnum(y2) = InLesson2020(l).DDHH(i)(j).intKnum(ya_(y2)) ''-13.11- _14.1.20_
                                    InLesson2020(l).DDHH(i)(j).intJnum(y2) = InLesson2020(l).DDHH(i)(j).intJnum(ya_(y2)) ''-13.11- _14.1.20_
                                    InLesson2020(l).DDHH(i)(j).intHOPT(y2) = InLesson2020(l).DDHH(i)(j).intHOPT(ya_(y2)) ''-13.11- _14.1.20_
                                Next  ''-13.11- _14.1.20_
                            End If  ''-13.11- _14.1.20_
                            InLesson2020(l).DDHH(i)(j).intNum(0) = ya_(0)
                        End If  ''-12.11- _14.1.20_
                    End If
                    ' The teacher cell repeats the same remove and pack steps.
                    If t > 0 Then   ''-11.11--
                        Array.Clear(ya_, 0, ya_.Length)  ''-14.1.20-
                        If InTeach2020(t).DDHH(i)(j).intNum(0) > 0 Then ''-12.11- _14.1.20_
                            For y2 = 1 To InTeach2020(t).DDHH(i)(j).intNum(0) ''-9.12- ''-12.11- _14.1.20_
                                If InTeach2020(t).DDHH(i)(j).intNum(y2) = jNum Then ''-9.12- ''-12.11- _14.1.20_
                                    If InTeach2020(t).DDHH(i)(j).intHOPT(y2) < 29 Then                              '-17.2- ''-12.11- _14.1.20_
                                        InTeach2020(t).DDHH(i)(j).intNum(y2) = 0               ''-12.11- _14.1.20_
                                        InTeach2020(t).DDHH(i)(j).intHOPT(y2) = Teach(t).iOPT.iNM(i, j)   ''-12.11- _14.1.20_
                                    End If
                                End If  '' _14.1.20_
                                If InTeach2020(t).DDHH(i)(j).intNum(y2) > 0 Then ''-12.11---_14.1.20_
                                    ya_(0) -= Math.Sign(ya_(0) - 20) ''-9.12- ''-12.11- _14.1.20_
                                    ya_(ya_(0)) = y2 ''2013/01/16 ''-13.11- _14.1.20_
                                End If  ''-12.11- _14.1.20_
                            Next  ''-9.12- ''-12.11- _14.1.20_
                            If ya_(0) > 0 Then ''-13.11- _14.1.20_
                                For y2 = 1 To ya_(0) ''-13.11- _14.1.20_
                                    InTeach2020(t).DDHH(i)(j).intNum(y2) = InTeach2020(t).DDHH(i)(j).intNum(ya_(y2)) ''-13.11- _14.1.20_
                                    InTeach2020(t).DDHH(i)(j).intKnum(y2) = InTeach2020(t).DDHH(i)(j).intKnum(ya_(y2)) ''-13.11- _14.1.20_
                                    InTeach2020(t).DDHH(i)(j).intJnum(y2) = InTeach2020(t).DDHH(i)(j).intJnum(ya_(y2)) ''-13.11- _14.1.20_
                                    InTeach2020(t).DDHH(i)(j).intHOPT(y2) = InTeach2020(t).DDHH(i)(j).intHOPT(ya_(y2)) ''-13.11- _14.1.20_
                                Next  ''-13.11- _14.1.20_
                            End If  ''-13.11- _14.1.20_
                            InTeach2020(t).DDHH(i)(j).intNum(0) = ya_(0)
                        End If  ''-12.11- _14.1.20_
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Takes Sentaku entry SS off the grid, for all rows, or for row J1 only when J1 is above 0.
    ''' For each chosen row and each position, matching entries coded above 29 are zeroed in the
    ''' row's class, room, lesson and teacher cells, and those cells are packed. Codes 40 to 43 drop
    ''' to 30 to 33. At the end, the day and period of every position are cleared, whatever J1 is.
    ''' </summary>
    Public Sub sOutS(SS As Integer, J1 As Integer)  ''４種類すべてのコマを削除

        Dim i, j, ii, jjj, y2, yaC As Integer
        Dim ya_(20) As Integer
        Dim yc As Integer = 0
        Dim yS, yE As Integer
        Dim jj, c, r, l, t As Integer

        ' J1 0 selects rows 1 to intCRLTMAX, and any other value selects that row alone.
        yS = J1
        If J1 = 0 Then
            yS = 1
            yE = Sentaku(SS).intCRLTMAX
        Else
            yE = J1
        End If

        ' Nothing happens when the entry has no positions.
        If Sentaku(SS).numMAX > 0 Then

            For ii = yS To yE                                   ''クラスが複数の場合

                c = Sentaku(SS).CRLT(ii).intC
                r = Sentaku(SS).CRLT(ii).intR
                l = Sentaku(SS).CRLT(ii).intL
                t = Sentaku(SS).CRLT(ii).intT
                ' Cell entries are matched against Sentaku(SS).intNum.
                jj = Sentaku(SS).intNum

                sUpDispReg(Sentaku(SS).CRLT(ii))
                If c > 0 Then sItteC(c)
                If r > 0 Then sItteR(r)
                If l > 0 Then sItteL(l)
                If t > 0 Then sItteT(t)

                For yaC = 1 To Sentaku(SS).numMAX
                    i = Sentaku(SS).intDnum(yaC)                                                              '-10.1- _14.1.20_
                    j = Sentaku(SS).intHnum(yaC)                                                              '-10.1- _14.1.20_
                    ' The first chosen row lowers 40s codes to 30s. Later rows find them already
                    ' below 40 and leave them as they are.
                    If Sentaku(SS).intHOPT(yaC) > 39 Then Sentaku(SS).intHOPT(yaC) = Sentaku(SS).intHOPT(yaC) - 10
                    ' Positions not on the grid are skipped for this row's cells.
                    If i > 0 And j > 0 Then
                        If c > 0 Then   ''-11.11--
                            Array.Clear(ya_, 0, ya_.Length)  ''-14.1.20-
                            If InClass2020(c).DDHH(i)(j).intNum(0) > 0 Then ''-12.11- _14.1.20_
                                For y2 = 1 To InClass2020(c).DDHH(i)(j).intNum(0) ''-9.12- ''-12.11- _14.1.20_
                                    If InClass2020(c).DDHH(i)(j).intNum(y2) = jj Then ''-9.12- ''-12.11- _14.1.20_
                                        ' Only entries coded above 29 are removed, so JUGYO
                                        ' entries that share the number are kept.
                                        If InClass2020(c).DDHH(i)(j).intHOPT(y2) > 29 Then                              '-17.2- ''-12.11- _14.1.20_
                                            InClass2020(c).DDHH(i)(j).intNum(y2) = 0               ''-12.11- _14.1.20_
                                            InClass2020(c).DDHH(i)(j).intHOPT(y2) = Class_Renamed(c).iOPT.iNM(i, j)     ''-12.11- _14.1.20_
                                        End If
                                    End If  '' _14.1.20_
                                    If InClass2020(c).DDHH(i)(j).intNum(y2) > 0 Then ''-12.11- _14.1.20_
                                        ya_(0) -= Math.Sign(ya_(0) - 20) ''-9.12- ''-12.11- _14.1.20_
                                        ya_(ya_(0)) = y2 ''2013/01/16 ''-13.11- _14.1.20_
                                    End If  ''-12.11- _14.1.20_
                                Next  ''-9.12- ''-12.11- _14.1.20_
                                If ya_(0) > 0 Then ''-13.11- _14.1.20_
                                    For y2 = 1 To ya_(0) ''-13.11- _14.1.20_
                                        InClass2020(c).DDHH(i)(j).intNum(y2) = InClass2020(c).DDHH(i)(j).intNum(ya_(y2)) ''-13.11- ''-13.11- _14.1.20_
                                        InClass2020(c).DDHH(i)(j).intKnum(y2) = InClass2020(c).DDHH(i)(j).intKnum(ya_(y2)) ''-13.11- ''-13.11- _14.1.20_
                                        InClass2020(c).DDHH(i)(j).intJnum(y2) = InClass2020(c).DDHH(i)(j).intJnum(ya_(y2)) ''-13.11- ''-13.11- _14.1.20_
                                        InClass2020(c).DDHH(i)(j).intHOPT(y2) = InClass2020(c).DDHH(i)(j).intHOPT(ya_(y2)) ''-13.11- ''-13.11- _14.1.20_
                                    Next  ''-13.11--_14.1.20_
                                End If  ''-13.11- _14.1.20_
                                InClass2020(c).DDHH(i)(j).intNum(0) = ya_(0)
                            End If  ''-9.12- ''-12.11- _14.1.20_
                        End If
                        If r > 0 Then   ''-11.11--
                            Array.Clear(ya_, 0, ya_.Length)  ''-14.1.20-
                            If InRoom2020(r).DDHH(i)(j).intNum(0) > 0 Then ''-12.11- _14.1.20_
                                For y2 = 1 To InRoom2020(r).DDHH(i)(j).intNum(0) ''-9.12- ''-12.11- _14.1.20_
                                    If InRoom2020(r).DDHH(i)(j).intNum(y2) = jj Then ''-9.12- ''-12.11- _14.1.20_
                                        If InRoom2020(r).DDHH(i)(j).intHOPT(y2) > 29 Then '-17.2- ''-12.11- _14.1.20_
                                            InRoom2020(r).DDHH(i)(j).intNum(y2) = 0               ''-12.11- _14.1.20_
                                            InRoom2020(r).DDHH(i)(j).intHOPT(y2) = Room(r).iOPT.iNM(i, j)   ''-12.11- _14.1.20_
                                        End If
                                    End If  ''-12.11---_14.1.20_
                                    If InRoom2020(r).DDHH(i)(j).intNum(y2) > 0 Then ''-12.11- _14.1.20_
                                        ya_(0) -= Math.Sign(ya_(0) - 20) ''-9.12- ''-12.11- _14.1.20_
                                        ya_(ya_(0)) = y2 ''2013/01/16 ''-12.11- _14.1.20_
                                    End If  ''-12.11- _14.1.20_
                                Next  ''-9.12- ''-12.11- _14.1.20_
                                If ya_(0) > 0 Then ''-13.11- _14.1.20_
                                    For y2 = 1 To ya_(0) ''-13.11- _14.1.20_
                                        InRoom2020(r).DDHH(i)(j).intNum(y2) = InRoom2020(r).DDHH(i)(j).intNum(ya_(y2)) ''-13.11---_14.1.20_
                                        InRoom2020(r).DDHH(i)(j).intKnum(y2) = InRoom2020(r).DDHH(i)(j).intKnum(ya_(y2)) ''-13.11---_14.1.20_
                                        InRoom2020(r).DDHH(i)(j).intJnum(y2) = InRoom2020(r).DDHH(i)(j).intJnum(ya_(y2)) ''-13.11---_14.1.20_
                                        InRoom2020(r).DDHH(i)(j).intHOPT(y2) = InRoom2020(r).DDHH(i)(j).intHOPT(ya_(y2)) ''-13.11---_14.1.20_
                                    Next  ''-13.11- _14.1.20_
                                End If  ''-13.11- _14.1.20_
                                InRoom2020(r).DDHH(i)(j).intNum(0) = ya_(0)
                            End If  ''-12.11- ''-12.11- _14.1.20_
                        End If
                        If l > 0 Then   ''-11.11--
                            Array.Clear(ya_, 0, ya_.Length)  ''-14.1.20-
                            If InLesson2020(l).DDHH(i)(j).intNum(0) > 0 Then ''-12.11- _14.1.20_
                                For y2 = 1 To InLesson2020(l).DDHH(i)(j).intNum(0) ''-9.12- ''-12.11- _14.1.20_
                                    If InLesson2020(l).DDHH(i)(j).intNum(y2) = jj Then ''-9.12- ''-12.11- _14.1.20_
                                        If InLesson2020(l).DDHH(i)(j).intHOPT(y2) > 29 Then '-17.2- ''-12.11- _14.1.20_
                                            InLesson2020(l).DDHH(i)(j).intNum(y2) = 0               ''-12.11- _14.1.20_
                                            InLesson2020(l).DDHH(i)(j).intHOPT(y2) = Lesson(l).iOPT.iNM(i, j)   ''-12.11- _14.1.20_
                                        End If
                                    End If  '' _14.1.20_
                                    If InLesson2020(l).DDHH(i)(j).intNum(y2) > 0 Then ''-12.11- _14.1.20_
                                        ya_(0) -= Math.Sign(ya_(0) - 20) ''-9.12- ''-12.11- _14.1.20_
                                        ya_(ya_(0)) = y2 ''2013/01/16 ''-13.11- _14.1.20_
                                    End If  ''-12.11- _14.1.20_
                                Next  ''-9.12- ''-12.11- _14.1.20_
                                If ya_(0) > 0 Then ''-13.11- _14.1.20_
                                    For y2 = 1 To ya_(0) ''-13.11- _14.1.20_
                                        InLesson2020(l).DDHH(i)(j).intNum(y2) = InLesson2020(l).DDHH(i)(j).intNum(ya_(y2)) ''-13.11- _14.1.20_
                                        InLesson2020(l).DDHH(i)(j).intKnum(y2) = InLesson2020(l).DDHH(i)(j).intKnum(ya_(y2)) ''-13.11- _14.1.20_
                                        InLesson2020(l).DDHH(i)(j).intJnum(y2) = InLesson2020(l).DDHH(i)(j).intJnum(ya_(y2)) ''-13.11- _14.1.20_
                                        InLesson2020(l).DDHH(i)(j).intHOPT(y2) = InLesson2020(l).DDHH(i)(j).intHOPT(ya_(y2)) ''-13.11- _14.1.20_
                                    Next  ''-13.11- _14.1.20_
                                End If  ''-13.11- _14.1.20_
                                InLesson2020(l).DDHH(i)(j).intNum(0) = ya_(0)
                            End If  ''-12.11- _14.1.20_
                        End If
                        If t > 0 Then   ''-11.11--
                            Array.Clear(ya_, 0, ya_.Length)  ''-14.1.20-
                            If InTeach2020(t).DDHH(i)(j).intNum(0) > 0 Then ''-12.11- _14.1.20_
                                For y2 = 1 To InTeach2020(t).DDHH(i)(j).intNum(0) ''-9.12- ''-12.11- _14.1.20_
                                    If InTeach2020(t).DDHH(i)(j).intNum(y2) = jj Then ''-9.12- ''-12.11- _14.1.20_
                                        If InTeach2020(t).DDHH(i)(j).intHOPT(y2) > 29 Then '-17.2- ''-12.11- _14.1.20_
                                            InTeach2020(t).DDHH(i)(j).intNum(y2) = 0               ''-12.11- _14.1.20_
                                            InTeach2020(t).DDHH(i)(j).intHOPT(y2) = Teach(t).iOPT.iNM(i, j)   ''-12.11- _14.1.20_
                                        End If
                                    End If  '' _14.1.20_
                                    If InTeach2020(t).DDHH(i)(j).intNum(y2) > 0 Then ''-12.11- _14.1.20_
                                        ya_(0) -= Math.Sign(ya_(0) - 20) ''-9.12- ''-12.11- _14.1.20_
                                        ya_(ya_(0)) = y2 ''2013/01/16 ''-13.11- _14.1.20_
                                    End If  ''-12.11- _14.1.20_
                                Next  ''-9.12- ''-12.11- _14.1.20_
                                If ya_(0) > 0 Then ''-13.11- _14.1.20_
                                    For y2 = 1 To ya_(0) ''-13.11- _14.1.20_
                                        InTeach2020(t).DDHH(i)(j).intNum(y2) = InTeach2020(t).DDHH(i)(j).intNum(ya_(y2)) ''-13.11- _14.1.20_
                                        InTeach2020(t).DDHH(i)(j).intKnum(y2) = InTeach2020(t).DDHH(i)(j).intKnum(ya_(y2)) ''-13.11- _14.1.20_
                                        InTeach2020(t).DDHH(i)(j).intJnum(y2) = InTeach2020(t).DDHH(i)(j).intJnum(ya_(y2)) ''-13.11- _14.1.20_
                                        InTeach2020(t).DDHH(i)(j).intHOPT(y2) = InTeach2020(t).DDHH(i)(j).intHOPT(ya_(y2)) ''-13.11- _14.1.20_
                                    Next  ''-13.11- _14.1.20_
                                End If  ''-13.11- _14.1.20_
                                InTeach2020(t).DDHH(i)(j).intNum(0) = ya_(0)
                            End If  ''-12.11- _14.1.20_
                        End If
                    End If
                Next

            Next


            ' Days and periods are cleared only after every chosen row has been handled, because
            ' each row's pass finds its cells through them. Clearing them inside the first pass
            ' would leave later rows' cells untouched.
            For jjj = 1 To Sentaku(SS).numMAX
                i = Sentaku(SS).intDnum(jjj)                                                              '-10.1- _14.1.20_
                j = Sentaku(SS).intHnum(jjj)                                                              '-10.1- _14.1.20_
                Sentaku(SS).intDnum(jjj) = 0                '-10.1- _14.1.20_
                Sentaku(SS).intHnum(jjj) = 0                '-10.1- _14.1.20_
            Next

        End If


    End Sub

    ''' <summary>
    ''' Sets the ones and tens digits of iLock for classes, rooms, lessons and teachers from the two
    ''' digits of Lockflg. A digit of 0 or 1 is written, and any other digit leaves that part of
    ''' iLock alone. strSW "" covers all four kinds, "C", "R", "L" or "T" covers one kind, and any
    ''' other value changes nothing. gintUpdateFlg is set to 1 in every case.
    ''' </summary>
    Public Sub sAllFlgSET(Lockflg As Integer, ByRef strSW As String)                           '             -11.11-- ___12.1____

        Dim y, i As Integer
        Dim LMode1, LMode10 As Integer

        ' Example: Lockflg 1 gives LMode1 1 and LMode10 0, and Lockflg 10 gives 0 and 10. Lockflg
        ' 91 gives 1 and 9, which leaves the tens digit as it was. A negative Lockflg yields 9 for
        ' both parts.
        y = Lockflg Mod 10
        LMode1 = If(y = 0 Or y = 1, y, 9)

        ' Int rounds Lockflg / 10 down, so 15 gives 1 and a tens part of 10.
        y = Int(Lockflg / 10)
        LMode10 = If(y = 0 Or y = 1, y * 10, 9)

        gintUpdateFlg = 1

        If strSW = "" Or strSW = "C" Then
            If gintClass > 0 Then
                For i = 1 To gintClass
                    ' The ones update keeps the tens part, and the tens update keeps the ones
                    ' part. Example: iLock 10 with Lockflg 1 first becomes 11 and then 1, since
                    ' the tens digit 0 is also written.
                    If Not LMode1 = 9 Then Class_Renamed(i).iLock = (Int(Class_Renamed(i).iLock / 10) * 10) + LMode1
                    If Not LMode10 = 9 Then Class_Renamed(i).iLock = LMode10 + (Class_Renamed(i).iLock Mod 10)
                Next
            End If
        End If
        If strSW = "" Or strSW = "R" Then
            If gintRoom > 0 Then
                For i = 1 To gintRoom
                    If Not LMode1 = 9 Then Room(i).iLock = (Int(Room(i).iLock / 10) * 10) + LMode1
                    If Not LMode10 = 9 Then Room(i).iLock = LMode10 + (Room(i).iLock Mod 10)
                Next
            End If
        End If
        If strSW = "" Or strSW = "L" Then
            If gintLesson > 0 Then
                For i = 1 To gintLesson
                    If Not LMode1 = 9 Then Lesson(i).iLock = (Int(Lesson(i).iLock / 10) * 10) + LMode1
                    If Not LMode10 = 9 Then Lesson(i).iLock = LMode10 + (Lesson(i).iLock Mod 10)
                Next
            End If
        End If
        If strSW = "" Or strSW = "T" Then
            If gintTeach > 0 Then
                For i = 1 To gintTeach
                    If Not LMode1 = 9 Then Teach(i).iLock = (Int(Teach(i).iLock / 10) * 10) + LMode1
                    If Not LMode10 = 9 Then Teach(i).iLock = LMode10 + (Teach(i).iLock Mod 10)
                Next
            End If
        End If


    End Sub

    ''' <summary>
    ''' Writes the tens part of iLock from Lockflg for every class, room, lesson and teacher. A ones
    ''' digit of 1 is kept, and any other ones digit becomes 0. Only Lockflg 0 or 10 changes
    ''' anything, though gintUpdateFlg is set to 1 either way. Example: Lockflg 10 turns iLock 1
    ''' into 11 and 12 into 10, and Lockflg 0 turns 11 into 1.
    ''' </summary>
    Public Sub sAllFlgSET2(Lockflg As Integer)  ''ver1.18.2.0

        Dim i As Integer

        gintUpdateFlg = 1

        If Lockflg = 0 Or Lockflg = 10 Then
            If gintClass > 0 Then
                For i = 1 To gintClass
                    ' Mod 10 reads the ones digit, so 21 keeps its 1 and becomes Lockflg + 1.
                    If Class_Renamed(i).iLock Mod 10 = 1 Then
                        Class_Renamed(i).iLock = Lockflg + 1
                    Else
                        Class_Renamed(i).iLock = Lockflg
                    End If
                Next
            End If
            If gintRoom > 0 Then
                For i = 1 To gintRoom
                    If Room(i).iLock Mod 10 = 1 Then
                        Room(i).iLock = Lockflg + 1
                    Else
                        Room(i).iLock = Lockflg
                    End If
                Next
            End If
            If gintLesson > 0 Then
                For i = 1 To gintLesson
                    If Lesson(i).iLock Mod 10 = 1 Then
                        Lesson(i).iLock = Lockflg + 1
                    Else
                        Lesson(i).iLock = Lockflg
                    End If
                Next
            End If
            If gintTeach > 0 Then
                For i = 1 To gintTeach
                    If Teach(i).iLock Mod 10 = 1 Then
                        Teach(i).iLock = Lockflg + 1
                    Else
                        Teach(i).iLock = Lockflg
                    End If
                Next
            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes the ones digit of iLock from Lockflg for every class, room, lesson and teacher. Any
    ''' iLock of 10 or more becomes 10 plus Lockflg, and anything lower becomes Lockflg. Only
    ''' Lockflg 0 or 1 changes anything, though gintUpdateFlg is set to 1 either way. Example:
    ''' Lockflg 1 turns 10 into 11, 25 into 11, and 0 into 1.
    ''' </summary>
    Public Sub sAllFlgSET3(Lockflg As Integer)  ''ver1.18.2.0

        Dim i As Integer

        gintUpdateFlg = 1

        If Lockflg = 0 Or Lockflg = 1 Then
            If gintClass > 0 Then
                For i = 1 To gintClass
                    ' Any value of 10 or more counts as having the tens digit set, so 25 is
                    ' rewritten to 10 plus Lockflg.
                    If Class_Renamed(i).iLock >= 10 Then
                        Class_Renamed(i).iLock = Lockflg + 10
                    Else
                        Class_Renamed(i).iLock = Lockflg
                    End If
                Next
            End If
            If gintRoom > 0 Then
                For i = 1 To gintRoom
                    If Room(i).iLock >= 10 Then
                        Room(i).iLock = Lockflg + 10
                    Else
                        Room(i).iLock = Lockflg
                    End If
                Next
            End If
            If gintLesson > 0 Then
                For i = 1 To gintLesson
                    If Lesson(i).iLock >= 10 Then
                        Lesson(i).iLock = Lockflg + 10
                    Else
                        Lesson(i).iLock = Lockflg
                    End If
                Next
            End If
            If gintTeach > 0 Then
                For i = 1 To gintTeach
                    If Teach(i).iLock >= 10 Then
                        Teach(i).iLock = Lockflg + 10
                    Else
                        Teach(i).iLock = Lockflg
                    End If
                Next
            End If
        End If

    End Sub


End Module

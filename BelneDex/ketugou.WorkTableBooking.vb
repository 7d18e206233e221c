' Writes timetable bookings into four day-by-hour grids (class, room, lesson, teacher) and sizes
' or resets the arrays those bookings and their source records live in. MsJSetKakutei2 and
' MsJSetTujyo2 take an MSentaku record and book it once for each of its class/room/lesson/teacher
' sets, while MsJSetTujyo books an MJUGYO record through its one set at CRLT(0). Each booking
' routine stamps a position code into the record's intHOPT and iOPT, then appends an entry to the
' matching cell of every grid. MinitWork sizes the source tables from the gint counts, MinitWork2
' sizes the grids from the Mint counts, and subInitTBLM sets the Mint counts to zero and shrinks
' every table. The booking routines index MInClass2020, MInRoom2020, MInLesson2020 and
' MInTeach2020 directly, so those grids must already be sized to cover every class, room, lesson
' and teacher index they are given.
Option Explicit On


Partial Module ketugou

    'INフォルダに書き込まれた情報

    'sentakuを更にmjugyoに入れる
    Public Sub MsJSetKakutei2(ByVal SNo As Short, ByVal Jnum As Short, _
        ByVal jLen As Short, ByVal iD As Short, ByVal iH As Short)

        ' Books MSentaku record SNo for jLen consecutive hours starting at hour iH on day iD,
        ' taking its hour numbers from Jnum onward. Within each hour it does this separately for
        ' every class/room/lesson/teacher set of the record. Unlike the other two booking routines
        ' it does not exit early on a zero or negative day or hour.
        Dim wkc As Short, wkr As Short, wkl As Short, wkt As Short
        Dim i As Short, wkinum As Short, j As Short, wkhh As Short
        Dim ss As Short              'wjugyo(sentaku)のc,r,l,tの数
        Dim wkJnum As Short

        '1日に2セット以上はない　　既に確定したかどうか再度確認
        If jLen = 0 Then
            '時数チェック
            wkJnum = MSentaku(SNo).intJnum(Jnum)
            ' When the caller passes jLen = 0, the run length is the number of hour slots sharing
            ' intJnum(Jnum). For example, intJnum = (1,1,2,2,2) with Jnum = 3 gives wkJnum = 2 and
            ' jLen = 3. The hours booked are then Jnum..Jnum+jLen-1, so Jnum is taken as the first
            ' slot of that run.
            For j = 1 To MSentaku(SNo).numMAX
                If wkJnum = MSentaku(SNo).intJnum(j) Then jLen = jLen + 1
            Next
        End If
        '.....END

        '1-1　   配列の時数を探す

        For ss = 1 To MSentaku(SNo).intCRLTMAX
            ' Indices into the four grids for this set. A zero index books into element 0 of that
            ' grid.
            wkc = MSentaku(SNo).CRLT(ss).intC
            wkr = MSentaku(SNo).CRLT(ss).intR
            wkl = MSentaku(SNo).CRLT(ss).intL
            wkt = MSentaku(SNo).CRLT(ss).intT

            '1-2 時数を仮確定（この時間は使われている

            For i = 1 To jLen
                ' Hour and slot move forward together: with iH = 2, Jnum = 5 and jLen = 3, hours
                ' 2, 3 and 4 take slots 5, 6 and 7.
                wkhh = iH + i - 1
                wkinum = Jnum + i - 1

                ' Mid is 1-based, so character wkinum of jFlg marks whether this set takes part in
                ' that slot. Slots without "○" are skipped, and no grid gets an entry for them.
                If Mid(MSentaku(SNo).CRLT(ss).jFlg, wkinum, 1) = "○" Then

                    ' Position code within the run. A single hour gets 40. Otherwise the first
                    ' hour gets 41, the last gets 43 and any hours between get 42, so a 3-hour run
                    ' stores 41, 42, 43.
                    If jLen = 1 Then
                        MSentaku(SNo).intHOPT(wkinum) = 40       '時数の指定なし（但し１時間
                    Else
                        If i = 1 Then
                            MSentaku(SNo).intHOPT(wkinum) = 41         '開始のセット
                        Else

                            If i = jLen Then
                                MSentaku(SNo).intHOPT(wkinum) = 43   '時数の後ろ方を指定
                            Else
                                MSentaku(SNo).intHOPT(wkinum) = 42   '途中のセット
                            End If
                        End If
                    End If

                    '全体の時数 設定

                    MSentaku(SNo).iOPT(iD, wkhh) = MSentaku(SNo).intHOPT(wkinum)

                    'クラス　授業
                    j = MInClass2020(wkc).DDHH(iD)(wkhh).intNum(0) + 1  'データ数を+1
                    ' intNum(0) holds the cell's entry count and slots 1 to 10 hold entries, so
                    ' each cell's arrays are indexed 0..10.
                    If j > 10 Then   'データー数が10を越えている   エラー
                        j = 10
                    Else
                        MInClass2020(wkc).DDHH(iD)(wkhh).intNum(0) = j  'データ数を記録
                    End If

                    ' One entry is the four values written at the same slot j of intNum, intKnum,
                    ' intJnum and intHOPT. Readers must take them together by slot.
                    MInClass2020(wkc).DDHH(iD)(wkhh).intNum(j) = SNo                'jyugyoをwjugyoに
                    MInClass2020(wkc).DDHH(iD)(wkhh).intKnum(j) = MSentaku(SNo).intKnum(wkinum)
                    MInClass2020(wkc).DDHH(iD)(wkhh).intJnum(j) = Jnum                               '何時間目か

                    MInClass2020(wkc).DDHH(iD)(wkhh).intHOPT(j) = MSentaku(SNo).iOPT(iD, wkhh)       '1

                    ' The same append is repeated for the room, lesson and teacher grids. j is
                    ' reused and recomputed from each grid's own count, so the same booking can
                    ' land in a different slot number in each grid.
                    j = MInRoom2020(wkr).DDHH(iD)(wkhh).intNum(0) + 1  'データ数を+1
                    If j > 10 Then   'データー数が10を越えている   エラー
                        j = 10
                    Else
                        MInRoom2020(wkr).DDHH(iD)(wkhh).intNum(0) = j  'データ数を記録
                    End If

                    MInRoom2020(wkr).DDHH(iD)(wkhh).intNum(j) = SNo         'jyugyoをwjugyoに
                    MInRoom2020(wkr).DDHH(iD)(wkhh).intKnum(j) = MSentaku(SNo).intKnum(wkinum)
                    MInRoom2020(wkr).DDHH(iD)(wkhh).intJnum(j) = Jnum       '何時間目か
                    MInRoom2020(wkr).DDHH(iD)(wkhh).intHOPT(j) = MSentaku(SNo).iOPT(iD, wkhh)       '1

                    'Lesson
                    j = MInLesson2020(wkl).DDHH(iD)(wkhh).intNum(0) + 1 'データ数を+1
                    If j > 10 Then   'データー数が10を越えている   エラー
                        j = 10
                    Else
                        MInLesson2020(wkl).DDHH(iD)(wkhh).intNum(0) = j 'データ数を記録
                    End If

                    MInLesson2020(wkl).DDHH(iD)(wkhh).intNum(j) = SNo
                    MInLesson2020(wkl).DDHH(iD)(wkhh).intKnum(j) = MSentaku(SNo).intKnum(wkinum)
                    MInLesson2020(wkl).DDHH(iD)(wkhh).intJnum(j) = Jnum
                    MInLesson2020(wkl).DDHH(iD)(wkhh).intHOPT(j) = MSentaku(SNo).iOPT(iD, wkhh)

                    'TEACH
                    j = MInTeach2020(wkt).DDHH(iD)(wkhh).intNum(0) + 1 'データ数を+1
                    If j > 10 Then   'データー数が10を越えている   エラー
                        j = 10
                    Else
                        MInTeach2020(wkt).DDHH(iD)(wkhh).intNum(0) = j 'データ数を記録
                    End If

                    MInTeach2020(wkt).DDHH(iD)(wkhh).intNum(j) = SNo
                    MInTeach2020(wkt).DDHH(iD)(wkhh).intKnum(j) = MSentaku(SNo).intKnum(wkinum)
                    MInTeach2020(wkt).DDHH(iD)(wkhh).intJnum(j) = Jnum
                    MInTeach2020(wkt).DDHH(iD)(wkhh).intHOPT(j) = MSentaku(SNo).iOPT(iD, wkhh)

                End If
            Next i
        Next ss
    End Sub


    '＊ＪＵＧＹOをmjugyoに入れる
    Public Sub MsJSetTujyo(ByVal JyUGYO As Short, ByVal Jnum As Short, _
        ByVal jLen As Short, ByVal iD As Short, ByVal iH As Short, ByVal knum As Short)

        ' A zero or negative day or hour books nothing, and the record's intHOPT and iOPT are left
        ' unchanged.
        If iD <= 0 Or iH <= 0 Then Exit Sub

        Dim wkc As Short, wkr As Short, wkl As Short, wkt As Short
        Dim i As Short
        Dim wkinum As Short, j As Short, wkhh As Short
        Dim wkJnum As Short

        '確定時点　モンダイあり？
        If Jnum = knum Then

        Else
            Jnum = Jnum
        End If

        '合計　パターン
        '空き時間表に反映（仮）

        'c,r,l,tの分析
        wkc = MJUGYO(JyUGYO).CRLT(0).intC
        ' Only set 0 of an MJUGYO record is used, so one class, room, lesson and teacher receive
        ' the booking.
        wkr = MJUGYO(JyUGYO).CRLT(0).intR
        wkl = MJUGYO(JyUGYO).CRLT(0).intL
        wkt = MJUGYO(JyUGYO).CRLT(0).intT

        '再度仮確定
        '1日に2セット以上はない　　既に確定したかどうか再度確認
        If jLen = 0 Then
            '時数チェック
            wkJnum = MJUGYO(JyUGYO).intJnum(Jnum)
            ' The run length is derived from intJnum exactly as in MsJSetKakutei2, here over the
            ' MJUGYO record.
            For j = 1 To MJUGYO(JyUGYO).numMAX
                If wkJnum = MJUGYO(JyUGYO).intJnum(j) Then jLen = jLen + 1
            Next
        End If
        '.....END
        If jLen > 1 Then
            jLen = jLen
        End If


        ' There is no jFlg test here, so every hour of the run is booked. The codes are 10
        ' (single), 11 (first), 13 (last) and 12 (between).
        For i = 1 To jLen
            wkhh = iH + i - 1
            wkinum = Jnum + i - 1

            If jLen = 1 Then
                MJUGYO(JyUGYO).intHOPT(wkinum) = 10       '時数の指定なし（但し１時間
            Else
                If i = 1 Then
                    MJUGYO(JyUGYO).intHOPT(wkinum) = 11         '開始

                Else
                    If i = jLen Then
                        MJUGYO(JyUGYO).intHOPT(wkinum) = 13   '時数の指定
                    Else
                        MJUGYO(JyUGYO).intHOPT(wkinum) = 12   'kaitenの中
                    End If
                End If
            End If


            '全体の時数　設定

            MJUGYO(JyUGYO).iOPT(iD, wkhh) = MJUGYO(JyUGYO).intHOPT(wkinum)

            '各Class　の設定
            'クラス　授業
            j = MInClass2020(wkc).DDHH(iD)(wkhh).intNum(0) + 1 'データ数を+1
            ' The cap here is 10, as in MsJSetKakutei2. When a cell already holds 10 entries,
            ' the count stays at 10 and entry 10 is overwritten on every later booking.
            If j > 10 Then   'データー数が10を越えている   エラー
                j = 10
            Else
                MInClass2020(wkc).DDHH(iD)(wkhh).intNum(0) = j 'データ数を記録
            End If

            ' The entry records an MJUGYO index, whereas the other two routines store an MSentaku
            ' index in the same field. Among the four stored values, the intHOPT code range (10s
            ' here, 30s or 40s there) is what tells the source apart.
            MInClass2020(wkc).DDHH(iD)(wkhh).intNum(j) = JyUGYO
            'MsJとkakuteiで利用している
            MInClass2020(wkc).DDHH(iD)(wkhh).intKnum(j) = MJUGYO(JyUGYO).intKnum(wkinum)
            MInClass2020(wkc).DDHH(iD)(wkhh).intJnum(j) = Jnum                '何時間目か
            MInClass2020(wkc).DDHH(iD)(wkhh).intHOPT(j) = MJUGYO(JyUGYO).iOPT(iD, wkhh)       '1
            j = MInRoom2020(wkr).DDHH(iD)(wkhh).intNum(0) + 1 'データ数を+1
            If j > 10 Then   'データー数が10を越えている   エラー
                j = 10
            Else
                MInRoom2020(wkr).DDHH(iD)(wkhh).intNum(0) = j 'データ数を記録
            End If

            MInRoom2020(wkr).DDHH(iD)(wkhh).intNum(j) = JyUGYO
            MInRoom2020(wkr).DDHH(iD)(wkhh).intKnum(j) = MJUGYO(JyUGYO).intKnum(wkinum)
            MInRoom2020(wkr).DDHH(iD)(wkhh).intJnum(j) = Jnum                '何時間目か
            MInRoom2020(wkr).DDHH(iD)(wkhh).intHOPT(j) = MJUGYO(JyUGYO).iOPT(iD, wkhh)       '1
            'Lesson
            j = MInLesson2020(wkl).DDHH(iD)(wkhh).intNum(0) + 1 'データ数を+1
            If j > 10 Then   'データー数が10を越えている   エラー
                j = 10
            Else
                MInLesson2020(wkl).DDHH(iD)(wkhh).intNum(0) = j 'データ数を記録
            End If

            MInLesson2020(wkl).DDHH(iD)(wkhh).intNum(j) = JyUGYO
            MInLesson2020(wkl).DDHH(iD)(wkhh).intKnum(j) = MJUGYO(JyUGYO).intKnum(wkinum)
            MInLesson2020(wkl).DDHH(iD)(wkhh).intJnum(j) = Jnum                '何時間目か
            MInLesson2020(wkl).DDHH(iD)(wkhh).intHOPT(j) = MJUGYO(JyUGYO).iOPT(iD, wkhh)

            'TEACH
            j = MInTeach2020(wkt).DDHH(iD)(wkhh).intNum(0) + 1 'データ数を+1
            If j > 10 Then   'データー数が10を越えている   エラー
                j = 10
            Else
                MInTeach2020(wkt).DDHH(iD)(wkhh).intNum(0) = j 'データ数を記録
            End If

            MInTeach2020(wkt).DDHH(iD)(wkhh).intNum(j) = JyUGYO
            MInTeach2020(wkt).DDHH(iD)(wkhh).intKnum(j) = MJUGYO(JyUGYO).intKnum(wkinum)
            MInTeach2020(wkt).DDHH(iD)(wkhh).intJnum(j) = Jnum                '何時間目か
            MInTeach2020(wkt).DDHH(iD)(wkhh).intHOPT(j) = MJUGYO(JyUGYO).iOPT(iD, wkhh)

        Next

    End Sub

    ''' <summary>
    ''' Same booking as MsJSetKakutei2 for MSentaku record SNo, but it exits on a zero or negative
    ''' day or hour, clamps out-of-range grid indices and uses codes 30 to 33.
    ''' </summary>
    Public Sub MsJSetTujyo2(ByVal SNo As Short, ByVal Jnum As Short, _
        ByVal jLen As Short, ByVal iD As Short, ByVal iH As Short)

        '合計　パターン
        '空き時間表に反映（仮）
        'エラーチェック
        'じゅぎょう配列を作成しなおす

        If iD <= 0 Or iH <= 0 Then Exit Sub

        Dim wkc As Short, wkr As Short, wkl As Short, wkt As Short
        Dim i As Short
        Dim wkinum As Short, j As Short, wkhh As Short
        Dim ss As Short              'wjugyo(sentaku)のc,r,l,tの数
        Dim wkJnum As Short

        '1日に2セット以上はない　　既に確定したかどうか再度確認
        If jLen = 0 Then
            '時数チェック
            wkJnum = MSentaku(SNo).intJnum(Jnum)
            For j = 1 To MSentaku(SNo).numMAX
                If wkJnum = MSentaku(SNo).intJnum(j) Then jLen = jLen + 1
            Next
        End If
        '.....END

        'c,r,l,tの分析
        For ss = 1 To MSentaku(SNo).intCRLTMAX

            wkc = MSentaku(SNo).CRLT(ss).intC
            ' An index above the current grid bound is set to 0 both locally and in the record
            ' itself. Later calls for this record therefore also book into element 0. Only the
            ' upper bound is checked, so a negative index is passed through unchanged.
            If wkc > MintClass Then
                wkc = 0
                MSentaku(SNo).CRLT(ss).intC = 0
            End If
            wkr = MSentaku(SNo).CRLT(ss).intR
            If wkr > MintRoom Then
                wkr = 0
                MSentaku(SNo).CRLT(ss).intR = 0
            End If
            wkl = MSentaku(SNo).CRLT(ss).intL
            If wkl > MintLesson Then
                wkl = 0
                MSentaku(SNo).CRLT(ss).intL = 0
            End If
            wkt = MSentaku(SNo).CRLT(ss).intT
            If wkt > MintTeach Then
                wkt = 0
                MSentaku(SNo).CRLT(ss).intT = 0
            End If

            '再度仮確定
            For i = 1 To jLen
                wkhh = iH + i - 1
                wkinum = Jnum + i - 1

                ' As in MsJSetKakutei2, only slots marked "○" in this set's jFlg are booked.
                If Mid(MSentaku(SNo).CRLT(ss).jFlg, wkinum, 1) = "○" Then

                    ' Same position rule with a 30 base: 30 for a single hour, then 31, 32..., 33
                    ' across a longer run.
                    If jLen = 1 Then
                        MSentaku(SNo).intHOPT(wkinum) = 30       '時数の指定なし（但し１時間
                    Else
                        If i = 1 Then
                            MSentaku(SNo).intHOPT(wkinum) = 31         '数の
                        Else
                            If i = jLen Then
                                MSentaku(SNo).intHOPT(wkinum) = 33   '時数の指定
                            Else
                                MSentaku(SNo).intHOPT(wkinum) = 32   'kaitenの中
                            End If
                        End If
                    End If

                    ' iOPT is keyed by day and actual hour, while intHOPT is keyed by slot. The
                    ' grid entries copy the day/hour value.
                    MSentaku(SNo).iOPT(iD, wkhh) = MSentaku(SNo).intHOPT(wkinum)

                    'クラス　授業
                    j = MInClass2020(wkc).DDHH(iD)(wkhh).intNum(0) + 1 'データ数を+1
                    If j > 10 Then   'データー数が10を越えている   エラー
                        j = 10
                    Else
                        MInClass2020(wkc).DDHH(iD)(wkhh).intNum(0) = j 'データ数を記録
                    End If

                    MInClass2020(wkc).DDHH(iD)(wkhh).intNum(j) = SNo
                    MInClass2020(wkc).DDHH(iD)(wkhh).intKnum(j) = MSentaku(SNo).intKnum(wkinum)
                    MInClass2020(wkc).DDHH(iD)(wkhh).intJnum(j) = Jnum          '何時間目か
                    MInClass2020(wkc).DDHH(iD)(wkhh).intHOPT(j) = MSentaku(SNo).iOPT(iD, wkhh)       '2

                    j = MInRoom2020(wkr).DDHH(iD)(wkhh).intNum(0) + 1  'データ数を+1
                    If j > 10 Then   'データー数が10を越えている   エラー
                        j = 10
                    Else
                        MInRoom2020(wkr).DDHH(iD)(wkhh).intNum(0) = j  'データ数を記録
                    End If

                    MInRoom2020(wkr).DDHH(iD)(wkhh).intNum(j) = SNo
                    MInRoom2020(wkr).DDHH(iD)(wkhh).intKnum(j) = MSentaku(SNo).intKnum(wkinum)
                    MInRoom2020(wkr).DDHH(iD)(wkhh).intJnum(j) = Jnum       '何時間目か
                    MInRoom2020(wkr).DDHH(iD)(wkhh).intHOPT(j) = MSentaku(SNo).iOPT(iD, wkhh)       '2

                    'Lesson
                    j = MInLesson2020(wkl).DDHH(iD)(wkhh).intNum(0) + 1 'データ数を+1
                    If j > 10 Then   'データー数が10を越えている   エラー
                        j = 10
                    Else
                        MInLesson2020(wkl).DDHH(iD)(wkhh).intNum(0) = j 'データ数を記録
                    End If

                    MInLesson2020(wkl).DDHH(iD)(wkhh).intNum(j) = SNo
                    MInLesson2020(wkl).DDHH(iD)(wkhh).intKnum(j) = MSentaku(SNo).intKnum(wkinum)
                    MInLesson2020(wkl).DDHH(iD)(wkhh).intJnum(j) = Jnum                '何時間目か
                    MInLesson2020(wkl).DDHH(iD)(wkhh).intHOPT(j) = MSentaku(SNo).iOPT(iD, wkhh)

                    'TEACH
                    j = MInTeach2020(wkt).DDHH(iD)(wkhh).intNum(0) + 1 'データ数を+1
                    If j > 10 Then   'データー数が10を越えている   エラー
                        j = 10
                    Else
                        MInTeach2020(wkt).DDHH(iD)(wkhh).intNum(0) = j 'データ数を記録
                    End If

                    MInTeach2020(wkt).DDHH(iD)(wkhh).intNum(j) = SNo
                    MInTeach2020(wkt).DDHH(iD)(wkhh).intKnum(j) = MSentaku(SNo).intKnum(wkinum)
                    MInTeach2020(wkt).DDHH(iD)(wkhh).intJnum(j) = Jnum                '何時間目か
                    MInTeach2020(wkt).DDHH(iD)(wkhh).intHOPT(j) = MSentaku(SNo).iOPT(iD, wkhh)
                End If
            Next
        Next

    End Sub


    ''' <summary>
    ''' Rebuilds the four grids with bounds MintClass, MintRoom, MintLesson and MintTeach. These are
    ''' the bounds MsJSetTujyo2 clamps against. Any earlier bookings are discarded, because ReDim
    ''' without Preserve creates fresh elements.
    ''' </summary>
    Public Sub MinitWork2()

        '開始　初期設定
        '入れ物の入れ替え
        'ＩＮフォルダの取り込み

        '初期設定
        Dim i As Integer

        '追加1  INフォルダの初期設定
        '256枠（配列数を作る
        ReDim MInClass2020(MintClass)
        ' Initialize is called on each element, from 0 up to the count, so index 0 is a usable
        ' grid element as well.
        For i = 0 To MintClass
            MInClass2020(i).Initialize()
        Next

        '関数の中で入れ物を再設定　　取り込まないのがBIG
        ReDim MInClass2020(MintClass)
        For i = 0 To MintClass
            MInClass2020(i).Initialize()
        Next

        ReDim MInRoom2020(MintRoom)
        For i = 0 To MintRoom
            MInRoom2020(i).Initialize()
        Next
        ReDim MInRoom2020(MintRoom)
        For i = 0 To MintRoom
            MInRoom2020(i).Initialize()
        Next

        ReDim MInLesson2020(MintLesson)
        For i = 0 To MintLesson
            MInLesson2020(i).Initialize()
        Next
        ReDim MInLesson2020(MintLesson)
        For i = 0 To MintLesson
            MInLesson2020(i).Initialize()
        Next

        ' The teacher grid is allocated one element beyond MintTeach, while the loop initializes
        ' elements 0..MintTeach.
        ReDim MInTeach2020(MintTeach + 1)
        For i = 0 To MintTeach
            MInTeach2020(i).Initialize()
        Next
        ReDim MInTeach2020(MintTeach + 1)
        For i = 0 To MintTeach
            MInTeach2020(i).Initialize()
        Next

    End Sub

  
    ''' <summary>
    ''' Rebuilds the class, room, lesson, teacher, MJUGYO and MSentaku tables from the gint counts,
    ''' giving each table count+2 elements. Existing contents are discarded.
    ''' </summary>
    Public Sub MinitWork()

        '開始　初期設定
        '入れ物の入れ替え
        'Bﾌｫﾙﾀﾞの取り込み

        '初期設定
        'Bフォルダから取り込んだ情報を一旦対比し
        'by 更新する MFilearr
        Dim i As Integer
        '1
        ReDim MClass(gintClass + 1)
        ' The loop runs to gintClass + 1, so every allocated element, including index 0 and the
        ' extra last one, is initialized.
        For i = 0 To gintClass + 1
            MClass(i).Initialize()
        Next

        ReDim MRoom(gintRoom + 1)
        For i = 0 To gintRoom + 1
            MRoom(i).Initialize()
        Next
        ReDim MLesson(gintLesson + 1)
        For i = 0 To gintLesson + 1
            MLesson(i).Initialize()
        Next

        ReDim MTeach(gintTeach + 1)
        For i = 0 To gintTeach + 1
            MTeach(i).Initialize()
        Next

        ReDim MJUGYO(gintJyugyo + 1)
        For i = 0 To gintJyugyo + 1
            MJUGYO(i).Initialize()
        Next

        ReDim MSentaku(gintSJyugyo + 1)
        For i = 0 To gintSJyugyo + 1
            MSentaku(i).Initialize()
        Next


    End Sub

    ''' <summary>
    ''' Sets all Mint counts to zero and shrinks every table and grid to elements 0 and 1, blanking
    ''' the three names of element 0 in each table.
    ''' </summary>
    Public Sub subInitTBLM()

        MintClass = 0
        ReDim MClass(1)
        ' Only element 0 gets its names set, and Initialize is not called on any table here.
        MClass(0).strName = "" : MClass(0).strName1 = "" : MClass(0).strName2 = ""

        MintLesson = 0
        ReDim MLesson(1)
        MLesson(0).strName = "" : MLesson(0).strName1 = "" : MLesson(0).strName2 = ""

        MintRoom = 0
        ReDim MRoom(1)
        MRoom(0).strName = "" : MRoom(0).strName1 = "" : MRoom(0).strName2 = ""

        MintTeach = 0
        ReDim MTeach(1)
        MTeach(0).strName = "" : MTeach(0).strName1 = "" : MTeach(0).strName2 = ""

        MintJyugyo = 0
        ReDim MJUGYO(1)
        MJUGYO(0).strName = "" : MJUGYO(0).strName1 = "" : MJUGYO(0).strName2 = ""

        MintSJyugyo = 0
        ReDim MSentaku(1)
        MSentaku(0).strName = "" : MSentaku(0).strName1 = "" : MSentaku(0).strName2 = ""


        ' MmNOKORI is shrunk here along with the other tables.
        ReDim MmNOKORI(1)

        ' The grids are shrunk without Initialize, unlike in MinitWork2. MinitWork2 has to run
        ' again before any MsJSet routine writes into them.
        ReDim MInClass2020(1)
        ReDim MInRoom2020(1)
        ReDim MInLesson2020(1)
        ReDim MInTeach2020(1)
        ReDim MInClass2020(1)
        ReDim MInRoom2020(1)
        ReDim MInLesson2020(1)
        ReDim MInTeach2020(1)

    End Sub

    ''' <summary>
    ''' Fills gaps in gintKihon from MintKihon over days 1..gintDay and hours 1..gintHour. A
    ''' non-zero value already present is kept.
    ''' </summary>
    Private Sub KihonMerge()
        Dim i As Int32, j As Int32

        For i = 1 To gintDay
            For j = 1 To gintHour
                ' The Try wraps each cell separately. An index past either array's bounds, or any
                ' other exception, skips just that cell and the loops carry on.
                Try
                    ' Zero counts as empty. A cell holding 0 in both tables stays 0.
                    If gintKihon.iNM(i, j) = 0 Then
                        gintKihon.iNM(i, j) = MintKihon.iNM(i, j)
                    End If
                Catch ex As Exception

                End Try
            Next
        Next

    End Sub


End Module

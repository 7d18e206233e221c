' Loads a timetable data file into the shared module-level tables, handing files with the ".idex"
' extension to funGetIdexFileM and reading every other file as Shift-JIS text with one
' comma-separated record per CR-terminated line. A single cursor, aCount, walks the line array
' through fixed sections: title, HEAD, OPTION, CLASS, ROOM, LESSON, TEACH, SJYUGYO and JUGYO. Each
' section starts with a marker line that also carries the highest record index, and the following
' records are read from index 0 up to that value. Indexes that point outside the loaded class,
' room, lesson or teacher ranges are reset to 0, and a record with such an index has its
' placements cleared. The jg flag blocks a second load while one is running, and it is cleared on
' every path that leaves the text branch.
Imports BelneDex.Define2

Partial Module ketugou
    ''' <summary>
    ''' Returns 0 on success, 1 when jg was already set, 55 when the user declines a retry, or the
    ''' VB error number of the failure; FileName is only read.
    ''' </summary>
    Public Function funGetIdeFileM(ByRef FileName As String) As Integer

        '2020.01.05 全面書換(低学年メンバー・抽出クラス含む)
        '2020.04.06 SPFlgの読込追加
        '2020.04.23 全配列のRESIZE、INITを行う

        If System.IO.Path.GetExtension(FileName) = ".idex" Then
            ' The .idex path bypasses the jg guard and all parsing below.
            funGetIdeFileM = funGetIdexFileM(FileName)
        Else

            ' Holds the packed name text of each selection record's group rows; it is replaced by
            ' assignment before each use.
            Dim cc(48) As Char

            ' Line cursor into astrTBL, shared by all sections so each one starts right after the
            ' previous one.
            Dim aCount As Integer = 0      '配列の添え字

            ' Runs before the jg guard, so even a call rejected with 1 has already cleared this
            ' state.
            AI2020.LearningClear()         '2020.06.22

            Dim TBLs As String = ""
            Dim astrTBL() As String = Nothing
            funGetIdeFileM = 1
            ' Returns 1 without reading while a previous load still has jg set.
            If jg = True Then Exit Function
            jg = True

            ' The result is 0 during the read loop; every failure path below overwrites it.
            funGetIdeFileM = 0
            '2021.04.30A
            While True
                Try

                    ' Encoding detection is off, so a byte order mark is not used and the bytes
                    ' are always decoded as Shift-JIS.
                    Using sr As System.IO.StreamReader = New System.IO.StreamReader(FileName, System.Text.Encoding.GetEncoding("shift_jis"), False, 1)
                        TBLs = sr.ReadToEnd
                        sr.Close()
                        sr.Dispose()
                    End Using
                    ' Quotes are stripped and LF is removed so that CRLF and CR endings both split
                    ' into one array element per line; a trailing line break leaves an empty last
                    ' element.
                    TBLs = TBLs.Replace("""", "")
                    TBLs = TBLs.Replace(vbLf, "")

                    astrTBL = TBLs.Split(New String() {vbCr}, StringSplitOptions.None)
                    GC.Collect()
                    '# 例外: "指定されたファイルが見つかりません。"
                    '# 例外: "パスが見つかりません。"
                Catch ex As Exception
                    ' jg is cleared first so every exit path leaves it False; each retry branch
                    ' sets it back to True before looping to re-read the file.
                    jg = False
                    '2019.06.18 フォルダが見つからない場合の処理
                    If TypeOf ex Is System.IO.FileNotFoundException Then
                        MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
                        funGetIdeFileM = Err.Number
                        Exit Function
                    ElseIf TypeOf ex Is System.IO.DirectoryNotFoundException Then
                        '# 例外: "パスが見つかりません。"
                        If MsgBox("フォルダが見つかりません。" & vbCrLf & "再試行しますか？",
                                  MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical,
                                  "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                            ' Both outcomes of the reconnect attempt loop back and read the file
                            ' again.
                            If TryNETDrive(FileName) Then
                                '再接続成功時
                                jg = True
                                Continue While
                            Else
                                '再接続失敗時
                                jg = True
                                Continue While
                            End If
                        Else
                            MsgBox("パスまたはフォルダが無効です。", MsgBoxStyle.Exclamation, "エラー")
                            ' Declining the retry returns 55 instead of the mapped error number.
                            funGetIdeFileM = 55
                            Exit Function
                        End If
                    ElseIf TypeOf ex Is System.IO.IOException Then
                        ' Any other IOException, such as a sharing violation, shows its own
                        ' message and lets the user retry or stop.
                        If MsgBox(ex.Message.ToString & vbCrLf & "再試行しますか？",
                                  MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical,
                                  "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                            '再試行
                            jg = True
                            Continue While
                        Else
                            '中止
                            funGetIdeFileM = 55
                            Exit Function
                        End If
                    ElseIf TypeOf ex Is System.UnauthorizedAccessException Then
                        'アクセス権違反
                        MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                        '　　"ファイルアクセスが認められていません。ファイルへの権限があるアカウントで実行してください。"
                    Else

                        ' In a Catch block, Err holds the number mapped from the exception. Retry
                        ' re-reads the file; the other cases show a message and return the error number.
                        Select Case Err.Number
                            ' Cases 61 and 62 and the Case Else branch only show a message and
                            ' then fall through to return Err.Number.
                            Case 61         ' ディスクがいっぱいです。
                                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")
                            Case 62         ' INput よりも多くのデータを入力しようとしました。
                                MsgBox("時間割データが壊れています。正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                            Case 70         ' この記録へのアクセスは拒絶されました。
                                '  ' 要求しているアクションは、現在のパーミッション設定では実行できません。
                                If MsgBox("ディスクが準備されていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") =
                                                       MsgBoxResult.Retry Then
                                    ' Retry resets the result and re-reads the file; Cancel drops
                                    ' out of the Select and returns Err.Number.
                                    funGetIdeFileM = 0
                                    jg = True
                                    Continue While
                                End If
                            Case 68, 71         ' デバイスが開いていないか、準備ができていません。
                                'ディスクがドライブに入っていません。
                                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") =
                                                       MsgBoxResult.Retry Then
                                    funGetIdeFileM = 0
                                    jg = True
                                    Continue While
                                End If
                            Case Else
                                MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")

                        End Select

                    End If
                    ' Reached by the access-denied branch and by every Err case that does not
                    ' retry.
                    funGetIdeFileM = Err.Number
                    Exit Function
                End Try
                ' Leaves the retry loop once the file has been read and split without an
                ' exception.
                Exit While
            End While
            '----2019.08.04
            Try
                ' Title line: field 0 must equal 2000 and fields 3 and 4 hold the saved date and
                ' time; a non-numeric field 0 throws a conversion error, which the Catch below
                ' reports as a general read error.
                Dim title As String() = Split(astrTBL(0), ",")
                If CDbl(title(0)) <> 2000 Then Err.Raise(1098)

                gSavedDate = CDate(title(3))
                gSavedTime = CDate(title(4))

                Dim head As String() = Split(astrTBL(1), ",")
                If head(0) <> "HEAD:" Then Err.Raise(1099)

                '2020.07.30
                head = Split(astrTBL(2), ",")
                MstrGName = head(6)
                For i = 0 To 5
                    MintGakko(i + 1) = CInt(head(i))
                Next

                head = Split(astrTBL(3), ",")
                MstrJName = head(0)
                MintHiruyasumi = CInt(head(1))

                head = Split(astrTBL(4), ",")
                MintDay = CInt(head(0))
                ' Copies day names from fields 1 to 14 into MstrDay(1..14); a line with fewer than
                ' 15 fields throws, which sends control to the Catch below.
                Array.Copy(head, 1, MstrDay, 1, 14)

                head = Split(astrTBL(5), ",")
                MintHour = CInt(head(0))
                ' Hour names come from fields 1 to 16 and follow the same rule as the day names.
                Array.Copy(head, 1, MstrHour, 1, 16)

                MintKihon = fstrMiNMExpand(astrTBL(6))

                head = Split(astrTBL(7), ",")
                Dim Opt As String = head(0)
                If Opt <> "OPTION:" Then Err.Raise(1099)


                head = Split(astrTBL(8), ",")
                ' MintOPTKamMAX is the highest row index, not a count: with a value of 2, rows 9,
                ' 10 and 11 are read, each into four Short entries of column i.
                MintOPTKamMAX = CInt(head(0))
                Dim astr() As Object
                For i = 0 To MintOPTKamMAX
                    aCount = i + 9
                    astr = astrTBL(aCount).Split(",")                          '2019.02.28
                    For j = 0 To 3
                        MintOPTKam(j, i) = CShort(astr(j))
                    Next j
                Next i
                aCount += 1
                astr = astrTBL(aCount).Split(",")                   '2019.02.28
                '2019.03.18
                aCount += 1
                '季節変動
                head = astrTBL(aCount).Split(",")
                Dim HR As Integer = CInt(head(0))
                aCount += 1
                '季節変動 END

                head = astrTBL(aCount).Split(",")
                Opt = head(0)
                ' The marker line's field 1 is the highest class index; the marker text is checked
                ' only after the count has been converted.
                MintClass = CShort(head(1))
                If Opt <> "CLASS:" Then Err.Raise(1099)

                ' Sized one past the highest index; with MintClass = 3, records 0 to 3 are read
                ' from 12 lines (three per record) and MClass(4) stays as FixClass leaves it.
                ReDim Preserve MClass(MintClass + 1)                              '2019.11.26
                FixClass(MClass)
                For i = 0 To MintClass                                                           '2019.03.20
                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MClass(i).intNum = CInt(astr(0))
                    MClass(i).strName = CStr(astr(1))
                    MClass(i).strName1 = CStr(astr(2))
                    MClass(i).strName2 = CStr(astr(3))
                    MClass(i).strsCHOOL = CStr(astr(4))
                    aCount += 1
                    astr = astrTBL(aCount).Split(",")                                      '2019.02.28
                    MClass(i).intRoom = CInt(astr(0))
                    MClass(i).intLEN = CInt(astr(1))
                    MClass(i).strZoku1 = CStr(astr(2))
                    MClass(i).strZoku2 = CStr(astr(3))
                    MClass(i).strZoku3 = CStr(astr(4))
                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MClass(i).iLock = CInt(astr(0))
                    MClass(i).strZoku4 = ""             '2019.04.03
                    ' The second field of the third line is a packed option string, expanded into
                    ' the record's iOPT.
                    MClass(i).iOPT = fstrMiNMExpand(CStr(astr(1)))

                    '----2018.02.09
                    colorSet.ilColorJunCONV(MClass(i).iOPT, MClass(i).lngColor, MClass(i).intPRTJun)      '2018.11.17

                    '----2018.09.01
                    If MClass(i).iOPT.iNM(0, 7) = 2 Then
                        MClass(i).optMASK = 1
                    Else
                        MClass(i).optMASK = 0
                    End If
                Next

                ' Record 0 is read like the others, but its names are blanked afterwards.
                MClass(0).strName = ""      '予備的なクラス
                MClass(0).strName1 = ""
                MClass(0).strName2 = ""


                aCount += 1
                head = astrTBL(aCount).Split(",")
                ' The room count is taken before the marker is checked; a non-numeric count throws
                ' before the marker test runs.
                MintRoom = head(1)
                If head(0) <> "ROOM:" Then Err.Raise(1099)
                ReDim Preserve MRoom(MintRoom + 1)                              '2019.11.26
                FixClass(MRoom)         '2019.10.02

                For i = 0 To MintRoom                                                           '2019.03.20
                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MRoom(i).intNum = CInt(astr(0))
                    MRoom(i).strName = CStr(astr(1))
                    MRoom(i).strName1 = CStr(astr(2))
                    MRoom(i).strName2 = CStr(astr(3))
                    MRoom(i).strsCHOOL = CStr(astr(4))
                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MRoom(i).intRoom = CInt(astr(0))
                    MRoom(i).intLEN = CInt(astr(1))
                    MRoom(i).strZoku1 = CStr(astr(2))
                    MRoom(i).strZoku2 = CStr(astr(3))
                    MRoom(i).strZoku3 = CStr(astr(4))

                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MRoom(i).iLock = CInt(astr(0))
                    MRoom(i).strZoku4 = ""             '2019.04.03        '2019.04.06
                    MRoom(i).iOPT = fstrMiNMExpand(CStr(astr(1)))

                    colorSet.ilColorJunCONV(MRoom(i).iOPT, MRoom(i).lngColor, MRoom(i).intPRTJun)        '2018.11.19
                Next
                MRoom(0).strName = ""      '予備的なクラス
                MRoom(0).strName1 = ""
                MRoom(0).strName2 = ""
                ' With gSPFlg2 set, room 0 gets length 20; this pairs with the group checks below,
                ' which accept a missing room index without flagging the record.
                If gSPFlg2 > 0 Then MRoom(0).intLEN = 20 Else MRoom(0).intLEN = 1


                aCount += 1
                astr = astrTBL(aCount).Split(",")
                MintLesson = CShort(astr(1))
                If (astr(0) <> "LESSON:") Then Err.Raise(1099)

                ' Unlike the other sections, this ReDim has no Preserve, so the lesson array is
                ' rebuilt from scratch before FixLesson runs on it.
                ReDim MLesson(MintLesson + 1)                 '2019.04.16                   '2019.11.26
                FixLesson(MLesson)          '2019.10.02

                For i = 0 To MintLesson
                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MLesson(i).intNum = CInt(astr(0))
                    MLesson(i).strName = CStr(astr(1))
                    MLesson(i).strName1 = CStr(astr(2))
                    MLesson(i).strName2 = CStr(astr(3))
                    MLesson(i).strsCHOOL = CStr(astr(4))
                    aCount += 1
                    astr = astrTBL(aCount).Split(",")                                      '2019.02.28
                    MLesson(i).intRoom = CInt(astr(0))
                    MLesson(i).intLEN = CInt(astr(1))
                    MLesson(i).strZoku1 = CStr(astr(2))
                    MLesson(i).strZoku2 = CStr(astr(3))
                    MLesson(i).strZoku3 = CStr(astr(4))
                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MLesson(i).iLock = CInt(astr(0))
                    ' Only the upper bound of the room index is checked here; a value above
                    ' MintRoom becomes 0.
                    If MLesson(i).intRoom > MintRoom Then MLesson(i).intRoom = 0
                    MLesson(i).iOPT = fstrMiNMExpand(CStr(astr(1)))

                    colorSet.ilColorJunCONV(MLesson(i).iOPT, MLesson(i).lngColor, MLesson(i).intPRTJun)        '2018.11.19

                    '----2019.05.28
                    MLesson(i).intNOCount = MLesson(i).iOPT.iNM(0, 8)
                    ' Each stored option is shifted down by one and kept only if it lands in 0..1:
                    ' a stored 2 gives 1, a stored 1 gives 0, and a stored 0 or 3 gives an
                    ' out-of-range value that is reset to 0.
                    MLesson(i).int2PerDay = MLesson(i).iOPT.iNM(0, 7) - 1
                    If MLesson(i).int2PerDay < 0 Or MLesson(i).int2PerDay > 1 Then MLesson(i).int2PerDay = 0
                    MLesson(i).int2DayRun = MLesson(i).iOPT.iNM(0, 6) - 1
                    If MLesson(i).int2DayRun < 0 Or MLesson(i).int2DayRun > 1 Then MLesson(i).int2DayRun = 0

                    '----2018.09.01
                    If MLesson(i).iOPT.iNM(0, 5) = 2 Then
                        ' For lessons the mask option sits at iNM(0, 5), not at iNM(0, 7) as it
                        ' does for classes.
                        MLesson(i).optMASK = 1
                    Else
                        MLesson(i).optMASK = 0
                    End If


                    '----2019.10.16
                    MLesson(i).int2NoAFTN = MLesson(i).iOPT.iNM(0, 4) - 1
                    ' Same shift-and-clamp rule as above, applied to iNM(0, 4).
                    If MLesson(i).int2NoAFTN < 0 Or MLesson(i).int2NoAFTN > 1 Then MLesson(i).int2NoAFTN = 0

                Next
                MLesson(0).strName = ""      '予備的なクラス
                MLesson(0).strName1 = ""
                MLesson(0).strName2 = ""

                aCount += 1
                astr = astrTBL(aCount).Split(",")
                MintTeach = CShort(astr(1))
                If astr(0) <> "TEACH:" Then Err.Raise(1099)
                ' Each teacher record spans three lines, and the second line carries eight fields.
                ReDim Preserve MTeach(MintTeach + 1)
                FixTeach(MTeach)          '2019.10.02
                For i = 0 To MintTeach                                                   '2019.03.20
                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MTeach(i).intNum = CInt(astr(0))
                    MTeach(i).strName = CStr(astr(1))
                    MTeach(i).strName1 = CStr(astr(2))
                    MTeach(i).strName2 = CStr(astr(3))
                    MTeach(i).strsCHOOL = CStr(astr(4))
                    aCount += 1
                    astr = astrTBL(aCount).Split(",")                                      '2019.02.28
                    MTeach(i).intRoom = CInt(astr(0))
                    MTeach(i).intLEN = CInt(astr(1))
                    MTeach(i).strZoku1 = CStr(astr(2))
                    MTeach(i).strZoku2 = CStr(astr(3))
                    MTeach(i).strZoku3 = CStr(astr(4))
                    MTeach(i).strZoku4 = CStr(astr(5))             '2019.04.06
                    MTeach(i).strZoku5 = CStr(astr(6))             '2019.04.06

                    '職種情報の読み替え
                    Opt = CStr(astr(7))
                    MTeach(i).opt1JKN = 0               '初期化
                    MTeach(i).strZoku6 = ""
                    If Opt <> "" Then
                        ' Field 7 is parsed by position, for example "1215xyz": the first
                        ' character gives opt1JKN = 1; with at least four characters, the second
                        ' gives optONAJ = 2 (a "-" gives 0) and characters 3 to 4 give optNJKN =
                        ' 15; anything after character 4 becomes strZoku6 = "xyz".
                        MTeach(i).opt1JKN = CInt(Val(Left(Opt, 1)))
                        If Len(Opt) >= 4 Then
                            If Mid(Opt, 2, 1) <> "-" Then
                                MTeach(i).optONAJ = CShort(Mid(Opt, 2, 1))
                            Else
                                MTeach(i).optONAJ = 0
                            End If
                        End If
                        If Len(Opt) >= 4 Then MTeach(i).optNJKN = CShort(Mid(Opt, 3, 2))
                        If Len(Opt) > 4 Then MTeach(i).strZoku6 = Mid(Opt, 5)
                    End If

                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    ' Third line: consecutive-period option, maximum, mask, lock and a packed
                    ' option string; optRENBRK is set to 1 on every load whatever the file holds.
                    MTeach(i).optRENZOK = CInt((astr(0)))          '2019.11.14
                    MTeach(i).optMAX = CInt((astr(1)))             '2019.11.14
                    MTeach(i).optMASK = CInt((astr(2)))             '2019.11.14
                    MTeach(i).iLock = CInt(astr(3))
                    MTeach(i).optRENBRK = 1     '2019.11.25
                    MTeach(i).iOPT = fstrMiNMExpand(CStr(astr(4)))

                    ' A length of 0 is raised to 1.
                    If MTeach(i).intLEN = 0 Then MTeach(i).intLEN = 1
                    ' For teachers intRoom is checked against the class range, not the room range;
                    ' values out of 1..MintClass become 0 and strZoku3 is cleared with them.
                    If MTeach(i).intRoom > MintClass Or MTeach(i).intRoom <= 0 Then
                        MTeach(i).intRoom = 0
                        MTeach(i).strZoku3 = ""                 '2019.04.06
                    End If

                    colorSet.ilColorJunCONV(MTeach(i).iOPT, MTeach(i).lngColor, MTeach(i).intPRTJun)        '2018.11.19
                Next
                MTeach(0).strName = ""      '予備的なクラス
                MTeach(0).strName1 = ""
                MTeach(0).strName2 = ""

                ' Teacher 0 gets length 10 when gSPFlg is set; this pairs with the group checks,
                ' which accept a missing teacher index without flagging the record when gSPFlg is
                ' set.
                If gSPFlg > 0 Then MTeach(0).intLEN = 10 Else MTeach(0).intLEN = 1

                aCount += 1
                astr = astrTBL(aCount).Split(",")
                MintSJyugyo = CShort(astr(1))
                If (astr(0) <> "SJYUGYO:") Then Err.Raise(1099)

                ReDim Preserve MSentaku(MintSJyugyo + 1)
                ' Selection records are sized the same way and set up through InitTbGOUDO before
                ' they are filled.
                InitTbGOUDO(MSentaku)          '2019.10.02

                '選択授業の部分は　結合・展開の処理を後で行う

                For i = 0 To MintSJyugyo
                    '2019.09.27
                    Dim chkerr As Integer = 0       '1:エラー発生


                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MSentaku(i).intNum = CInt(astr(0))
                    MSentaku(i).strName = CStr(astr(1))
                    MSentaku(i).strName1 = CStr(astr(2))
                    MSentaku(i).strName2 = CStr(astr(3))

                    ' A blank short name falls back to the full name.
                    If Trim(MSentaku(i).strName1) = "" Then MSentaku(i).strName1 = MSentaku(i).strName
                    If Trim(MSentaku(i).strName2) = "" Then MSentaku(i).strName2 = MSentaku(i).strName

                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MSentaku(i).iLock = CInt(astr(0))
                    ' The expanded option array is cloned, so each selection record holds its own
                    ' Integer(,) rather than the expanded object.
                    MSentaku(i).iOPT = CType(fstrMiNMExpand(CStr(astr(1))).iNM.Clone(), Integer(,))       '2019.03.24

                    aCount += 1
                    ' This line is a single integer with no comma fields: the highest group row
                    ' index, so rows 0 to intCRLTMAX follow.
                    MSentaku(i).intCRLTMAX = CInt(astrTBL(aCount))

                    For j = 0 To MSentaku(i).intCRLTMAX
                        ' JName(0) is blanked on every pass, so after the loop it is empty
                        ' whenever at least one group row was read, and the default label below is
                        ' then applied.
                        MSentaku(i).JName(0) = ""                                                                                           '2019.02.06
                        '----この場所に以下を入れないと2つ目の crltが正しく読み込めない
                        'fstrSetIDtoils の中で、cc()で初期化しているためと考える
                        cc = CType("                 ", Char())
                        aCount += 1
                        astr = astrTBL(aCount).Split(",")
                        MSentaku(i).CRLT(j).intC = CInt(astr(0))
                        MSentaku(i).CRLT(j).intL = CInt(astr(1))
                        MSentaku(i).CRLT(j).intR = CInt(astr(2))
                        MSentaku(i).CRLT(j).intT = CInt(astr(3))
                        ' The flag text is padded to 33 characters with NUL replaced by spaces;
                        ' longer text is cut to 33 elements by the ReDim Preserve below.
                        MSentaku(i).CRLT(j).jFlg = CStr(astr(4)).PadRight(33).Replace(Chr(0), " ").ToCharArray
                        If MSentaku(i).CRLT(j).jFlg Is Nothing Then         '2018.11.16
                            ReDim MSentaku(i).CRLT(j).jFlg(32)
                        ElseIf MSentaku(i).CRLT(j).jFlg.Length <> 33 Then
                            ReDim Preserve MSentaku(i).CRLT(j).jFlg(32)           '2018.06.05
                        End If
                        cc = CType(astr(5), Char())
                        ' Row 0 is stored but never range-checked or named; only rows 1 and up are
                        ' validated.
                        If j > 0 Then
                            '----2019.09.27
                            If MSentaku(i).CRLT(j).intC > MintClass Or MSentaku(i).CRLT(j).intC <= 0 Then
                                MSentaku(i).CRLT(j).intC = 0
                                chkerr = 1
                            End If
                            If MSentaku(i).CRLT(j).intR > MintRoom Or MSentaku(i).CRLT(j).intR <= 0 Then
                                MSentaku(i).CRLT(j).intR = 0
                                If gSPFlg2 <= 0 Then chkerr = 1
                            End If
                            If MSentaku(i).CRLT(j).intL > MintLesson Or MSentaku(i).CRLT(j).intL <= 0 Then
                                MSentaku(i).CRLT(j).intL = 0
                                chkerr = 1
                            End If
                            If MSentaku(i).CRLT(j).intT > MintTeach Or MSentaku(i).CRLT(j).intT <= 0 Then
                                MSentaku(i).CRLT(j).intT = 0
                                If gSPFlg <= 0 Then chkerr = 1
                            End If

                            ' Long name text is split by position: for 40 characters, characters 1
                            ' to 16 give JName, 17 to 32 give JName1 and 33 to 40 give JName2; the
                            ' last two fall back to JName when blank.
                            If Len(Trim((cc))) > 16 Then       '2018.09.09
                                MSentaku(i).JName(j) = fileinout.fstrCRcut(Trim(Mid(cc, 1, 16)), 0)        '2.0183でラインいる
                                MSentaku(i).JName1(j) = fileinout.fstrCRcut(Trim(Mid(cc, 17, 16)), 0)        '2.0183でラインいる
                                If Trim(MSentaku(i).JName1(j)) = "" Then MSentaku(i).JName1(j) = MSentaku(i).JName(j)
                                MSentaku(i).JName2(j) = fileinout.fstrCRcut(Trim(Mid(cc, 33)), 0)        '2.0183でラインいる
                                If Trim(MSentaku(i).JName2(j)) = "" Then MSentaku(i).JName2(j) = MSentaku(i).JName(j)
                            Else
                                ' Text of 16 characters or fewer is used as all three names.
                                MSentaku(i).JName(j) = fileinout.fstrCRcut(Trim((cc)), 0)        '2.0183でラインいる
                                MSentaku(i).JName1(j) = fileinout.fstrCRcut(Trim((cc)), 0)        '2.0183でラインいる
                                MSentaku(i).JName2(j) = fileinout.fstrCRcut(Trim((cc)), 0)        '2.0183でラインいる
                            End If
                        End If
                        ' Every group row is put in group 1, matching intGroupMax = 1 below.
                        MSentaku(i).CRLT(j).intG = 1
                    Next j


                    MSentaku(i).intGroupMax = 1
                    If Trim(MSentaku(i).JName(0)) = "" Then
                        ' The name is left-padded so that Right works on short names; for example
                        ' "職員会議" ends in "会議" and gets that label, while a name with no matching
                        ' suffix or prefix gets "同時展開".
                        If Right("  " & Trim(MSentaku(i).strName), 2) = "会議" Or Right("  " & Trim(MSentaku(i).strName), 2) = "科会" Or Right("  " & Trim(MSentaku(i).strName), 2) = "年会" Or Right("  " & Trim(MSentaku(i).strName), 2) = "部会" Or Right("  　" & Trim(MSentaku(i).strName), 3) = "委員会" Then
                            MSentaku(i).JName(0) = "会議"
                            MSentaku(i).JName1(0) = "会議"
                            MSentaku(i).JName2(0) = "会議"
                        ElseIf Right("  " & Trim(MSentaku(i).strName), 2) = "実習" Then
                            MSentaku(i).JName(0) = "実習"
                            MSentaku(i).JName1(0) = "実習"
                            MSentaku(i).JName2(0) = "実習"
                        ElseIf Left(Trim(MSentaku(i).strName) & "  ", 2) = "総合" Then
                            MSentaku(i).JName(0) = "総合"
                            MSentaku(i).JName1(0) = "総合"
                            MSentaku(i).JName2(0) = "総合"
                        Else
                            MSentaku(i).JName(0) = "同時展開"
                            MSentaku(i).JName1(0) = "同時展開"
                            MSentaku(i).JName2(0) = "同時展開"
                        End If
                    End If


                    aCount += 1
                    ' Another bare integer line: the number of placement rows, read from 1 to
                    ' numMAX.
                    MSentaku(i).numMAX = CInt(astrTBL(aCount))
                    For j = 1 To MSentaku(i).numMAX
                        aCount += 1
                        astr = astrTBL(aCount).Split(",")
                        MSentaku(i).intDnum(j) = CShort(astr(0))
                        MSentaku(i).intHnum(j) = CShort(astr(1))
                        MSentaku(i).intHOPT(j) = CShort(astr(2))
                        MSentaku(i).intJnum(j) = CShort(astr(3))         '2018.07.24
                        MSentaku(i).intKnum(j) = CShort(astr(4))         '2018.07.24
                        ' A flagged record keeps its placement rows but with day and hour set to
                        ' 0.
                        If chkerr > 0 Then
                            MSentaku(i).intDnum(j) = 0
                            MSentaku(i).intHnum(j) = 0
                        End If
                        '----2018.07.24
                        If MSentaku(i).intKnum(j) > j Then               'JとKが逆なら、
                            ' When K exceeds the row number, both are shifted down by K - j: with
                            ' j = 2, J = 5, K = 4 the result is J = 3, K = 2; with J = 1 the shift
                            ' gives J = -1, so both are reset to 2.
                            MSentaku(i).intJnum(j) = j + MSentaku(i).intJnum(j) - MSentaku(i).intKnum(j)
                            MSentaku(i).intKnum(j) = j
                            '補正済なら、
                            If MSentaku(i).intJnum(j) <= 0 Or MSentaku(i).intKnum(j) <= 0 Then
                                MSentaku(i).intJnum(j) = j
                                MSentaku(i).intKnum(j) = j
                            End If
                        End If
                    Next
                    ' Selection records use the CONV2 color routine, which takes the cloned option
                    ' array.
                    colorSet.ilColorJunCONV2(MSentaku(i).iOPT, MSentaku(i).lngColor, MSentaku(i).intPRTJun)        '2018.11.19
                Next

                MSentaku(0).strName = ""      '予備的なクラス
                MSentaku(0).strName1 = ""
                MSentaku(0).strName2 = ""

                '----2018.07.31 一般授業の結合・展開も読み込む
                '--   一般授業の結合・展開は後で行う
                aCount += 1
                astr = astrTBL(aCount).Split(",")
                ' Regular class records span four lines, with exactly one CRLT row at index 0 and
                ' no name splitting.
                MintJyugyo = CShort(astr(1))
                If (astr(0) <> "JUGYO:") Then Err.Raise(1099)
                '2019.04.16
                ReDim Preserve MJUGYO(MintJyugyo + 1)
                InitTbJYUGYO(MJUGYO)          '2019.10.02


                For i = 0 To MintJyugyo
                    '2019.09.27
                    Dim chkerr As Integer = 0

                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MJUGYO(i).intNum = CInt(astr(0))
                    MJUGYO(i).strName = CStr(astr(1))
                    MJUGYO(i).strName1 = CStr(astr(2))
                    MJUGYO(i).strName2 = CStr(astr(3))

                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MJUGYO(i).iLock = CInt(astr(0))
                    MJUGYO(i).iOPT = CType(fstrMiNMExpand(CStr(astr(1))).iNM.Clone, Integer(,))       '2019.03.24


                    aCount += 1
                    astr = astrTBL(aCount).Split(",")
                    MJUGYO(i).CRLT(0).intC = CInt(astr(0))
                    MJUGYO(i).CRLT(0).intL = CInt(astr(1))
                    MJUGYO(i).CRLT(0).intR = CInt(astr(2))
                    MJUGYO(i).CRLT(0).intT = CInt(astr(3))
                    ' PadRight guarantees at least 33 characters, so the check below only trims
                    ' longer flag text.
                    MJUGYO(i).CRLT(0).jFlg = CStr(astr(4)).PadRight(33).Replace(Chr(0), " ").ToCharArray
                    If MJUGYO(i).CRLT(0).jFlg.Length <> 33 Then
                        ReDim Preserve MJUGYO(i).CRLT(0).jFlg(32)
                    End If
                    '2018.06.20
                    MJUGYO(i).strName = fileinout.fstrCRcut(MJUGYO(i).strName, 0)
                    MJUGYO(i).strName1 = fileinout.fstrCRcut(MJUGYO(i).strName1, 0)
                    MJUGYO(i).strName2 = fileinout.fstrCRcut(MJUGYO(i).strName2, 0)
                    '----2019.09.27
                    If MJUGYO(i).CRLT(0).intC > MintClass Or MJUGYO(i).CRLT(0).intC <= 0 Then
                        MJUGYO(i).CRLT(0).intC = 0
                        chkerr = 1
                    End If
                    If MJUGYO(i).CRLT(0).intR > MintRoom Or MJUGYO(i).CRLT(0).intR <= 0 Then
                        MJUGYO(i).CRLT(0).intR = 0
                        If gSPFlg2 <= 0 Then chkerr = 1
                    End If
                    If MJUGYO(i).CRLT(0).intL > MintLesson Or MJUGYO(i).CRLT(0).intL <= 0 Then
                        MJUGYO(i).CRLT(0).intL = 0
                        chkerr = 1
                    End If
                    If MJUGYO(i).CRLT(0).intT > MintTeach Or MJUGYO(i).CRLT(0).intT <= 0 Then
                        MJUGYO(i).CRLT(0).intT = 0
                        If gSPFlg <= 0 Then chkerr = 1
                    End If

                    aCount += 1
                    MJUGYO(i).numMAX = CInt(astrTBL(aCount))
                    For j = 1 To MJUGYO(i).numMAX
                        aCount += 1
                        astr = astrTBL(aCount).Split(",")
                        MJUGYO(i).intDnum(j) = CShort(astr(0))
                        MJUGYO(i).intHnum(j) = CShort(astr(1))
                        MJUGYO(i).intHOPT(j) = CShort(astr(2))
                        MJUGYO(i).intJnum(j) = CShort(astr(3))         '2018.07.24
                        MJUGYO(i).intKnum(j) = CShort(astr(4))         '2018.07.24
                        ' Negative day or hour values are clamped to 0 before the chkerr and J/K
                        ' adjustments, which follow the same rules as in the selection section.
                        If MJUGYO(i).intDnum(j) < 0 Then
                            MJUGYO(i).intDnum(j) = 0
                        End If
                        If MJUGYO(i).intHnum(j) < 0 Then
                            MJUGYO(i).intHnum(j) = 0
                        End If
                        If chkerr > 0 Then
                            MJUGYO(i).intDnum(j) = 0
                            MJUGYO(i).intHnum(j) = 0
                        End If
                        '----2018.07.24
                        If MJUGYO(i).intKnum(j) > j Then
                            MJUGYO(i).intJnum(j) = j + MJUGYO(i).intJnum(j) - MJUGYO(i).intKnum(j)
                            MJUGYO(i).intKnum(j) = j
                            '補正済なら、
                            If MJUGYO(i).intJnum(j) <= 0 Or MJUGYO(i).intKnum(j) <= 0 Then
                                MJUGYO(i).intJnum(j) = j
                                MJUGYO(i).intKnum(j) = j
                            End If
                        End If
                    Next
                Next
                MJUGYO(0).strName = ""      '予備的なクラス
                MJUGYO(0).strName1 = ""
                MJUGYO(0).strName2 = ""
                ' Record 0 also has its CRLT indexes cleared, in addition to its names.
                MJUGYO(0).CRLT(0).intC = 0
                MJUGYO(0).CRLT(0).intR = 0
                MJUGYO(0).CRLT(0).intL = 0
                MJUGYO(0).CRLT(0).intT = 0

                aCount += 1
                ' The cursor moves one line past the JUGYO section; the split result is not read.
                astr = astrTBL(aCount).Split(",")
                '2019.09.26
                '普遍担任を再計算
                If MintClass > 0 And MintTeach > 0 Then
                    ' MsTanninSet runs for each class index from 1 to MintClass, only when both
                    ' classes and teachers exist and after all tables are loaded.
                    For ii As Integer = 1 To MintClass
                        MsTanninSet(ii)
                    Next
                End If


                ' ＜自動バックアップ＞
                If FileName = GetSetting("belneDexT", "OPTION", "SAVEPATH", GetSetting("belneDexT", "USER", "AplPath", ".\") & "自動バックアップ.ide") Then
                    MsgBox("バックアップファイルからデータを読み込みました。この後、すぐに「名前を変えて保存」を行って下さい。", MsgBoxStyle.Exclamation, "注意")
                End If
                ' jg is cleared before the early exit because the final reset after the Try block
                ' is skipped on success; the result stays 0.
                jg = False      ' 2021/03/02

                GC.Collect()
                Exit Function
            Catch ex As Exception
                jg = False
                ' Err.Number is taken from the exception; a line or field index past the end of
                ' the data surfaces as 9.
                funGetIdeFileM = Err.Number
                Select Case Err.Number
                    Case 9
                        MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                    ' 1098 comes from the title check and 1099 from a section marker mismatch;
                    ' both were raised with Err.Raise above.
                    Case 1098
                        MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                    Case 1099
                        MsgBox("指定されたファイルは、データが壊れているか、イデアのＡＩ時間割 のファイルではありません。読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                    Case Else
                        MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                End Select
            End Try
            ' Reached only after the parse Catch has run.
            jg = False
        End If
    End Function

End Module

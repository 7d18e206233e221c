' Loads a timetable data file into the program's global tables. Files with the .idex extension go
' to a separate loader; all other files are parsed as Shift_JIS text, one comma-separated record
' per line. funGetIdeFile first reads the whole file, offering retries for folder, drive and I/O
' failures. It then walks the lines in a fixed section order: header, school settings, options,
' CLASS, ROOM, LESSON, TEACH, SJYUGYO, JUGYO and four per-slot grids. Later sections check
' references against counts set by earlier ones. A static flag turns away calls made during a
' load, and follow-up routines rebuild derived data once parsing is done.
Imports System.IO
Imports System.Text

Imports BelneDex.Define
Imports BelneDex.Define2
Imports BelneDex.ColorSet
Imports BelneDex.AI2020

Partial Module fileinout
    '************************************
    '       ファイル読み込み
    '************************************
    Public Function funGetIdeFile(ByRef FileName As String) As Integer

        ' The file is read with one running line index, iBufPtr, and each count read from the
        ' file decides how many of the following lines belong to a section. One wrong count
        ' therefore shifts every later section and usually ends in error 1099 at the next
        ' header check.
        ' A file that is not there has no date; the loaders below say it is not found.
        If File.Exists(FileName) Then CheckFileDate(FileName)

        ' A file with the .idex extension is handed to funGetIdexFile and its result is returned
        ' unchanged. That path runs before LearningClear and before the re-entrancy flag, so
        ' neither applies to it.
        If Path.GetExtension(FileName) = ".idex" Then
            funGetIdeFile = funGetIdexFile(FileName)
            Exit Function
        End If

        '　ファイルオープン

        Static bFlg As Boolean
        ' LearningClear runs for every call that reaches here, including a call that the
        ' re-entrancy check below then turns away with result 1.
        Call LearningClear()
        Dim strh() As String
        Dim strStr As String, strs() As String
        Dim string1 As String = ""
        Dim i As Integer, j As Integer, iBufPtr As Integer
        Dim s As Integer, x As Integer, y As Integer
        ' ii holds the split fields as Object, so they can be assigned to both numeric and string
        ' members through implicit conversion. A non-numeric field in a numeric slot throws and
        ' ends the load in the outer Catch.
        Dim ii() As Object
        Dim ival As Integer
        Dim strOptReg As String
        ' Lin receives the name field of a CRLT line as a character array. Its declared size does
        ' not matter, because each assignment from a field replaces the whole array.
        Dim Lin(48) As Char
        Dim ss As Integer
        ' FLG1 marks a SJYUGYO or JUGYO record that holds an invalid reference. It is reset for
        ' each record and, when set, zeroes the day and hour of all that record's placements.
        Dim FLG1 As Integer
        Dim str1 As String
        Dim strDef As String            ' '09.06.20
        '2016.06.06 ide.idev 読込みの度に画面上に登録した自動バックアップ名が出る問題修正
        ' Optionの設定を実行する前に設定しなおす必要がある。
        ' strOptRegの保存は、Optionの設定を実行する前に行い、戻す。

        funGetIdeFile = 1
        '2013.10.08　チェック中に呼び込みしないようにする。
        If bFlg = False Then
            ' bFlg is Static, so it survives between calls and is shared by every caller. It stays
            ' True for the whole load and is cleared again before a result is returned, which is
            ' what lets the check above reject a nested call.
            bFlg = True

            ' subSetOptReg runs before gstrOptReg is captured, so strOptReg holds the value as it
            ' stands after that call. That value is put back after the file's own options have
            ' been applied further down.
            Call subSetOptReg()

            strOptReg = gstrOptReg

        Else
            ' A call made while a load is in progress leaves with result 1 and changes nothing
            ' beyond what LearningClear did.
            Exit Function
        End If
        ' Return values are 0 for success, 1 for a re-entrant call, 53 for a missing file, 55 when
        ' the user declines a retry, and otherwise the error number of a parse failure.
        funGetIdeFile = 0

        ' The Do loop exists so that a retry answer in the Catch can re-run the read with Continue
        ' Do. A successful read, and any failure that does not retry, leaves through Exit Do at
        ' the bottom or through a GoTo.
        Do
            Try
                ' Shift_JIS is fixed and byte-order-mark detection is off. A file in another
                ' encoding is therefore read as Shift_JIS text and is only caught, if at all, by
                ' the header checks that follow.
                Using SR As New StreamReader(FileName, Encoding.GetEncoding("shift_jis"), False, 1)
                    string1 = SR.ReadToEnd()
                    SR.Close()
                    SR.Dispose()
                End Using

                '2019v19SP16 改行コードをCRに統一
                string1 = string1.Replace(Chr(34), "")
                ' Double quotes are stripped everywhere and LF is dropped, so CRLF and CR endings
                ' both become a single CR separator. Example: A,"B" CRLF C becomes A,B CR C and
                ' splits into A,B and C. A file using bare LF endings collapses into one line.
                string1 = string1.Replace(vbLf, "")
                strs = string1.Split(New String() {vbCr}, StringSplitOptions.None)

                GC.Collect()
            Catch ex As Exception
                ' The guard flag is cleared first, so a non-retry exit leaves it released. The
                ' retry branches that set it back to True restore the guard for the repeated read.
                bFlg = False

                ' FileNotFoundException and DirectoryNotFoundException are tested before
                ' IOException because both derive from it. In the other order, their specific
                ' messages and result 53 would never be reached.
                If TypeOf ex Is FileNotFoundException Then
                    gstrDESTPATH = gstrDataFileName
                    MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
                    funGetIdeFile = 53
                    GoTo ExitFunction
                ElseIf TypeOf ex Is DirectoryNotFoundException Then
                    ' Answering Yes retries the read. TryNETDrive gets a chance to make the path
                    ' reachable first, and the loop retries whether or not it succeeds.
                    If MsgBox("フォルダが見つかりません。" & vbCrLf &
                               "再試行しますか？", vbYesNo + MsgBoxStyle.Critical, "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                        If TryNETDrive(FileName) Then
                            Continue Do
                        End If
                        bFlg = True
                        Continue Do
                    Else
                        gstrDESTPATH = gstrDataFileName
                        MsgBox("パスまたはフォルダが無効です。", vbOKOnly + MsgBoxStyle.Exclamation, "エラー")
                        funGetIdeFile = 55
                        GoTo ExitFunction
                    End If
                ElseIf TypeOf ex Is IOException Then
                    ' Any other I/O failure, such as a sharing violation, shows the exception's
                    ' own message and offers a retry; No returns 55.
                    If MsgBox(ex.Message.ToString & vbCrLf &
                               "再試行しますか？", vbYesNo + MsgBoxStyle.Critical, "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                        bFlg = True
                        Continue Do
                    Else
                        funGetIdeFile = 55
                        GoTo ExitFunction
                    End If
                ElseIf TypeOf ex Is UnauthorizedAccessException Then
                Else
                    ' Remaining exceptions are classified by the VB error number that the runtime
                    ' assigns to the caught exception.
                    Select Case Err.Number
                        Case 61
                            gstrDESTPATH = gstrDataFileName
                            MsgBox("ディスクの空き容量が不足しています。", vbOKOnly + MsgBoxStyle.Exclamation, "エラー")
                        Case 62
                            gstrDESTPATH = gstrDataFileName
                            MsgBox("時間割データが壊れています。正しく読み込めませんでした。", vbOKOnly + MsgBoxStyle.Exclamation, "エラー")
                        Case 68, 71
                            gstrDESTPATH = gstrDataFileName
                            ' Retry resets the result to 0 and re-enters the read loop with the
                            ' guard set again; the drive-not-ready case below works the same way.
                            If MsgBox("ディスクの準備ができていません。", vbRetryCancel + vbQuestion + MsgBoxStyle.Critical, "エラー") = vbRetry Then
                                funGetIdeFile = 0
                                bFlg = True
                                Continue Do
                            End If
                        Case 70
                            gstrDESTPATH = gstrDataFileName
                            If MsgBox("ディスクが準備されていません。", vbRetryCancel + vbQuestion + MsgBoxStyle.Critical, "エラー") = vbRetry Then
                                funGetIdeFile = 0
                                bFlg = True
                                Continue Do
                            Else
                                GoTo ExitFunction
                            End If
                        Case Else
                            MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                            gstrDESTPATH = gstrDataFileName
                    End Select
                End If
            End Try
            ' Reached when the read succeeded, or after a failure branch that neither retried nor
            ' jumped to ExitFunction.
            Exit Do
        Loop

        ' Everything from here to ExitFunction shares one Catch. Any out-of-range index, failed
        ' conversion or raised header error stops the load midway, with the global tables already
        ' partly overwritten.
        Try
            Call subInitTBL()

            strh = Split(strs(0), ",")
            ' The first text line is the signature. Field 0 is compared numerically with 2000, so
            ' 2000.0 also passes. A non-numeric field fails the conversion itself and ends in the
            ' generic message rather than 1098.
            If strh(0) <> 2000 Then Err.Raise(1098)
            ' Fields 3 and 4 are parsed with CDate under the current culture. A date written in a
            ' format that culture does not accept throws and aborts the load.
            gSavedDate = CDate(strh(3))
            gSavedTime = CDate(strh(4))


            strh = Split(strs(1), ",")
            ' The second text line carries only the HEAD: marker; the school data starts in
            ' strs(2).
            If strh(0) <> "HEAD:" Then Err.Raise(1099)

            strh = Split(strs(2), ",")
            ' Field 6 is a name. Fields 0 to 5 are numeric and go into gintGakko(1) to
            ' gintGakko(6), shifted by one, so index 0 of that array is not filled from the file.
            gstrGName = strh(6)


            '	 get gIntGokko()
            For i = 0 To 5
                gintGakko(i + 1) = CInt(strh(i))
            Next i

            strh = Split(strs(3), ",")       '4
            gstrJName = strh(0)
            gintHiruyasumi = CInt(strh(1))

            strh = Split(strs(4), ",")       '5
            ' gintDay comes from field 0 of strs(4). It later bounds the day loop of every J-
            ' grid, which runs from 0 to gintDay inclusive.
            gintDay = CInt(strh(0))

            ' Day labels are fields 1 to 14, copied to gstrDay(1..14). A line with fewer than 15
            ' fields makes Array.Copy throw and aborts the load, whatever gintDay says.
            Array.Copy(strh, 1, gstrDay, 1, 14)

            strh = Split(strs(5), ",")       '6
            gintHour = CInt(strh(0))

            ' Hour labels work the same way: fields 1 to 16 go into gstrHour(1..16). The line
            ' needs at least 17 fields, independent of gintHour.
            Array.Copy(strh, 1, gstrHour, 1, 16)

            ' The whole of strs(6), commas included, is handed to fstriNMExpand rather than a
            ' single field.
            gintKihon = (MainAndSub.fstriNMExpand(strs(6)))  '7

            strh = Split(strs(7), ",")       '7
            strStr = strh(0)
            ' Only the first field is checked against OPTION:, so extra fields on the header line
            ' are ignored.
            If strStr <> "OPTION:" Then Err.Raise(1099)

            strh = Split(strs(8), ",")       '8

            ' gintOPTKamMAX is the last index, not a count, so the loop reads gintOPTKamMAX + 1
            ' lines starting at strs(9). Example: 2 reads strs(9), strs(10) and strs(11), leaving
            ' iBufPtr at 11.
            gintOPTKamMAX = CInt(strh(0))

            For i = 0 To gintOPTKamMAX
                iBufPtr = i + 9
                ii = strs(iBufPtr).Split(",")
                For j = 0 To 3
                    ' Only the first four fields of each line are used; they fill column i of
                    ' gintOPTKam.
                    gintOPTKam(j, i) = ii(j)
                Next j
            Next i
            ' From here on, positions are relative to iBufPtr. The line after the option table
            ' carries seven numeric settings in fixed order.
            iBufPtr = iBufPtr + 1
            ii = strs(iBufPtr).Split(",")
            gintSIKO = CInt(ii(0))
            gintABC = CInt(ii(1))
            gintONAJI = CInt(ii(2))
            gintOPTMAX = CInt(ii(3))
            gintOPTREN = CInt(ii(4))
            gintOPTGOZEN = CInt(ii(5))
            gintOPTYOKO = CInt(ii(6))

            iBufPtr = iBufPtr + 1
            ' This line carries six fields. Field 0 goes to ival and decides gintOBIFLG below,
            ' field 3 is expanded into gintMASK, and fields 4 and 5 are packed digit strings that
            ' are unpacked below.
            strh = strs(iBufPtr).Split(",")       '9
            ival = CInt(strh(0))
            gintOPTRENBRK = CInt(strh(1))
            gintTeachMASK = CInt(strh(2))
            str1 = strh(4)
            strDef = strh(5)

            ' A gintOPTYOKO above 1 is read as carrying an extra 100 that sets gintTCLSRen.
            ' Example: 101 gives gintTCLSRen 1 and gintOPTYOKO 1. A value of 0 or 1 is kept as is,
            ' with gintTCLSRen 0.
            If gintOPTYOKO > 1 Then
                gintTCLSRen = 1
                gintOPTYOKO = gintOPTYOKO - 100
            Else
                gintTCLSRen = 0
            End If

            gintMASK = MainAndSub.fstriNMExpand(strh(3))
            ' str1 is left-padded with zeros and its last four characters are taken. AutoNUM is
            ' the first two of these, LCNT the third and TEIANColor the fourth. Example: 1234
            ' gives 12, 3 and 4; a short 5 becomes 0005 and gives 0, 0 and 5. Val gives 0 for a
            ' letter instead of throwing.
            gintAutoNUM = Val(Left(Right("0000" & str1, 4), 2))
            gintTEIANColor = Val(Right("0000" & str1, 1))
            gintLCNT = Val(Left(Right("0000" & str1, 2), 1))
            '2020.01.09HS16 dummyとする　既存の色番号と食い違いがある場合の修正
            If strDef = "dummy" Then
                ' The literal dummy in field 5 forces gintJColorFlg to 0. Otherwise the flag is
                ' the first of the last four characters, as with str1. Example: 7000 gives 7,
                ' while 12 becomes 0012 and gives 0.
                gintJColorFlg = 0
            Else
                gintJColorFlg = Val(Left(Right("0000" & strDef, 4), 1))
            End If
            ' A 0 in field 0 keeps the earlier magnitude of gintOBIFLG but makes it non-positive,
            ' so the value carried over from before this load decides the result. Example: 3
            ' becomes -3, and -3 stays -3. Any other field value replaces it outright.
            If ival = 0 Then
                gintOBIFLG = -Math.Abs(gintOBIFLG)
            Else
                gintOBIFLG = ival
            End If

            '2020.02.05 ide.idev 読込みの度に画面上に登録した自動バックアップ名が出る問題修正
            ' gstrOPTREGの設定をOption設定の後から前に移動。
            ' strOptRegの保存は、Optionの設定を実行する前に行い、戻す。

            gstrOptReg = "0"
            ' Optionの設定を実行する前に設定しなおす必要がある。
            Call subSetOptReg()
            ' gstrOptReg was forced to 0 only for the subSetOptReg call just above. The value
            ' saved at entry is put back before subGetOptReg, so that call runs with the original
            ' value in place rather than 0.
            gstrOptReg = strOptReg

            Call subGetOptReg()

            ' <CLASS>
            iBufPtr = iBufPtr + 1
            strh = strs(iBufPtr).Split(",")       '10
            strStr = strh(0)
            ' The count is converted before the header text is checked. A line whose second field
            ' is not numeric therefore throws a conversion error and reports the generic message
            ' instead of 1099.
            gintClass = CInt(strh(1))

            If strStr <> "CLASS:" Then Err.Raise(1099)
            ' The table keeps one spare slot past gintClass, and slots 0 to gintClass are filled
            ' from the file. Entries kept by ReDim Preserve hold their old values until they are
            ' overwritten.
            ReDim Preserve Class_Renamed(gintClass + 1)

            '　クラスゼロ　確認
            FixClass(Class_Renamed)

            ' Each class takes three lines. Record 0 is read like any other, and intNum comes from
            ' the loop index; field 0 of the first line is skipped.
            For i = 0 To gintClass
                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",")       '11
                Class_Renamed(i).intNum = i
                Class_Renamed(i).strName = ii(1)               '6
                Class_Renamed(i).strName1 = ii(2)
                Class_Renamed(i).strName2 = ii(3)
                Class_Renamed(i).strsCHOOL = ii(4)

                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",")       '12
                Class_Renamed(i).intRoom = ii(0)
                Class_Renamed(i).intLEN = ii(1)
                Class_Renamed(i).strZoku1 = ii(2)
                Class_Renamed(i).strZoku2 = ii(3)
                Class_Renamed(i).strZoku3 = ii(4)

                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",")       '11
                Class_Renamed(i).iLock = ii(0)
                Class_Renamed(i).strZoku4 = ""
                ' The option field is expanded once. The result feeds ilColorJunCONV, which fills
                ' lngColor and intPRTJun by reference, and also the mask check below.
                Class_Renamed(i).iOPT = MainAndSub.fstriNMExpand(ii(1))   '7
                ilColorJunCONV(Class_Renamed(i).iOPT, Class_Renamed(i).lngColor,
                                     Class_Renamed(i).intPRTJun)
                ' optMASK is 1 only when element (0,7) of the expanded options is exactly 2; every
                ' other value gives 0.
                If Class_Renamed(i).iOPT.iNM(0, 7) = 2 Then
                    Class_Renamed(i).optMASK = 1
                Else
                    Class_Renamed(i).optMASK = 0
                End If

            Next i
            ' 2018.10.30　色番号フラグを追加
            If Class_Renamed(0).lngColor > 0 Then
                gintCColorFlg = 1
            Else
                gintCColorFlg = 0
            End If

            ' Record 0's names are blanked after the loop. Whatever the file stores there is
            ' discarded, while its other fields, such as color, stay loaded.
            Class_Renamed(0).strName = ""
            Class_Renamed(0).strName1 = ""
            Class_Renamed(0).strName2 = ""
            ' <ROOM>
            iBufPtr = iBufPtr + 1
            strh = strs(iBufPtr).Split(",")    '11
            ' ROOM mirrors CLASS: three lines per record from index 0 to gintRoom, with the count
            ' converted before the header is checked.
            gintRoom = CInt(strh(1))

            If strh(0) <> "ROOM:" Then Err.Raise(1099)

            ReDim Preserve Room(gintRoom + 1)

            '　クラスゼロ　確認
            FixClass(Room)

            For i = 0 To gintRoom
                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",")   '12
                Room(i).intNum = i
                Room(i).strName = ii(1)           '6
                Room(i).strName1 = ii(2)
                Room(i).strName2 = ii(3)
                Room(i).strsCHOOL = ii(4)

                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",")   '14
                Room(i).intRoom = ii(0)
                Room(i).intLEN = CInt(ii(1))
                Room(i).strZoku1 = ii(2)
                Room(i).strZoku2 = ii(3)
                Room(i).strZoku3 = ii(4)

                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",")  '17
                Room(i).iLock = ii(0)
                Room(i).strZoku4 = ""
                Room(i).iOPT = MainAndSub.fstriNMExpand(ii(1))  '7
                ilColorJunCONV(Room(i).iOPT, Room(i).lngColor, Room(i).intPRTJun)
            Next i
            ' 2018.10.30　色番号フラグを追加
            If Room(0).lngColor > 0 Then
                gintRColorFlg = 1
            Else
                gintRColorFlg = 0
            End If

            Room(0).strName = ""
            Room(0).strName1 = ""
            Room(0).strName2 = ""
            ' Record 0's intLEN is not taken from the file. It is set to 20 when gSPFlg2 is
            ' positive and to 1 otherwise.
            If gSPFlg2 > 0 Then Room(0).intLEN = 20 Else Room(0).intLEN = 1

            ' <LESSON>

            iBufPtr = iBufPtr + 1
            ii = strs(iBufPtr).Split(",")  '18
            gintLesson = CInt(ii(1))

            If ii(0) <> "LESSON:" Then Err.Raise(1099)

            ' Unlike the other tables, Lesson is reallocated without Preserve, so no entry from a
            ' previous load survives into the new array.
            ReDim Lesson(0 To gintLesson + 1)

            '　クラスゼロ　確認
            FixLesson(Lesson)

            For i = 0 To gintLesson
                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",") '15
                Lesson(i).intNum = i
                Lesson(i).strName = ii(1)
                Lesson(i).strName1 = ii(2)
                Lesson(i).strName2 = ii(3)
                Lesson(i).strsCHOOL = ii(4)

                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",") '14
                Lesson(i).intRoom = ii(0)
                Lesson(i).intLEN = ii(1)
                Lesson(i).strZoku1 = ii(2)
                Lesson(i).strZoku2 = ii(3)
                Lesson(i).strZoku3 = ii(4)

                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",") '17
                Lesson(i).iLock = ii(0)
                '2018.09.29 科目数追加　教室番号がないにもかかわらず、256以上に設定されている場合の対応
                If Lesson(i).intRoom > gintRoom Then
                    Lesson(i).intRoom = 0
                End If

                Lesson(i).iOPT = MainAndSub.fstriNMExpand(ii(1))
                ilColorJunCONV(Lesson(i).iOPT, Lesson(i).lngColor, Lesson(i).intPRTJun)
                ' Several lesson flags are unpacked from the expanded options: (0,8) is taken
                ' directly, while (0,7), (0,6) and (0,4) are shifted down by one and clamped.
                ' Example: a stored 2 gives 1 and a 1 gives 0, while 0 or 3 falls outside 0..1 and
                ' also becomes 0.
                Lesson(i).intNOCount = Lesson(i).iOPT.iNM(0, 8)

                Lesson(i).int2PerDay = Lesson(i).iOPT.iNM(0, 7) - 1

                If Lesson(i).int2PerDay < 0 Or Lesson(i).int2PerDay > 1 Then Lesson(i).int2PerDay = 0 ' v16.11.28
                Lesson(i).int2DayRun = Lesson(i).iOPT.iNM(0, 6) - 1

                If Lesson(i).int2DayRun < 0 Or Lesson(i).int2DayRun > 1 Then Lesson(i).int2DayRun = 0 ' v16.11.28
                ' For lessons, optMASK depends on element (0,5), not (0,7) as for classes.
                If Lesson(i).iOPT.iNM(0, 5) = 2 Then
                    Lesson(i).optMASK = 1
                Else
                    Lesson(i).optMASK = 0
                End If
                Lesson(i).int2NoAFTN = Lesson(i).iOPT.iNM(0, 4) - 1

                If Lesson(i).int2NoAFTN < 0 Or Lesson(i).int2NoAFTN > 1 Then Lesson(i).int2NoAFTN = 0 ' v16.11.28
                ' intCareAFTN starts equal to the clamped int2NoAFTN.
                Lesson(i).intCareAFTN = Lesson(i).int2NoAFTN
            Next i

            ' 2018.10.30　色番号フラグを追加
            If Lesson(0).lngColor > 0 Then
                gintLColorFlg = 1
            Else
                gintLColorFlg = 0
            End If

            Lesson(0).strName = ""
            Lesson(0).strName1 = ""
            Lesson(0).strName2 = ""
            ' <TEACH>

            iBufPtr = iBufPtr + 1
            ii = strs(iBufPtr).Split(",")   '22
            ' TEACH records are also three lines, but the second line has eight fields, the last
            ' of them packed.
            gintTeach = CInt(ii(1))

            If ii(0) <> "TEACH:" Then Err.Raise(1099)
            ReDim Preserve Teach(gintTeach + 1)

            '　クラスゼロ　確認
            FixTeach(Teach)

            For i = 0 To gintTeach
                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",")  '23
                Teach(i).intNum = i
                Teach(i).strName = ii(1)
                Teach(i).strName1 = ii(2)
                Teach(i).strName2 = ii(3)
                Teach(i).strsCHOOL = ii(4)

                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",")  '24
                Teach(i).intRoom = ii(0)
                Teach(i).intLEN = ii(1)
                Teach(i).strZoku1 = ii(2)
                Teach(i).strZoku2 = ii(3)
                Teach(i).strZoku3 = ii(4)
                Teach(i).strZoku4 = ii(5)
                Teach(i).strZoku5 = ii(6)

                ' Field 7 packs several settings by character position. Example: 1203ab gives
                ' opt1JKN 1, optONAJ 2, optNJKN 03 and strZoku6 ab, and 1-05 gives optONAJ 0
                ' because a dash stands for zero. A string shorter than four characters sets only
                ' opt1JKN and leaves optONAJ and optNJKN as they were.
                str1 = ii(7)
                Teach(i).opt1JKN = 0
                Teach(i).strZoku6 = ""
                If str1 <> "" Then
                    Teach(i).opt1JKN = Val(Left(str1, 1))
                    If Len(str1) >= 4 Then
                        If Mid(str1, 2, 1) <> "-" Then
                            Teach(i).optONAJ = Mid(str1, 2, 1) ' v16.10.04
                        Else
                            Teach(i).optONAJ = 0
                        End If
                    End If
                    If Len(str1) >= 4 Then Teach(i).optNJKN = Mid(str1, 3, 2)
                    If Len(str1) > 4 Then Teach(i).strZoku6 = Mid(str1, 5)
                End If

                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",") '25
                Teach(i).optRENZOK = ii(0)
                Teach(i).optMAX = ii(1)
                Teach(i).optMASK = ii(2)
                Teach(i).iLock = ii(3)
                ' optRENBRK is always 1 after a load; no field of the file sets it.
                Teach(i).optRENBRK = 1                 'v16.05.09

                Teach(i).iOPT = MainAndSub.fstriNMExpand(ii(4))
                ' A zero intLEN is raised to 1. A negative value read from the file is left
                ' unchanged.
                If Teach(i).intLEN = 0 Then Teach(i).intLEN = 1
                ' This teacher field is checked against gintClass, not gintRoom. Only values from
                ' 1 to gintClass are kept; anything else clears both intRoom and strZoku3.
                If Teach(i).intRoom > gintClass Or Teach(i).intRoom <= 0 Then
                    Teach(i).intRoom = 0 'v21.03.29
                    Teach(i).strZoku3 = ""
                End If

                ilColorJunCONV(Teach(i).iOPT, Teach(i).lngColor, Teach(i).intPRTJun)
            Next i

            ' 2018.10.30　色番号フラグを追加
            If Teach(0).lngColor > 0 Then
                gintTColorFlg = 1
            Else
                gintTColorFlg = 0
            End If

            Teach(0).strName = ""
            Teach(0).strName1 = ""
            Teach(0).strName2 = ""
            ' As with rooms, Teach(0).intLEN is fixed here: 10 when gSPFlg is positive, otherwise
            ' 1.
            If gSPFlg > 0 Then Teach(0).intLEN = 10 Else Teach(0).intLEN = 1

            '<SENTAKU>

            iBufPtr = iBufPtr + 1
            ii = strs(iBufPtr).Split(",")  '26
            ' SJYUGYO records have a variable length: a name line, a lock/option line, a line
            ' holding intCRLTMAX, intCRLTMAX + 1 CRLT lines, a line holding numMAX, then numMAX
            ' placement lines. Example: intCRLTMAX 2 and numMAX 3 take 1 + 1 + 1 + 3 + 1 + 3 = 10
            ' lines.
            gintSJyugyo = CInt(ii(1))

            If ii(0) <> "SJYUGYO:" Then Err.Raise(1099)
            ReDim Preserve Sentaku(gintSJyugyo + 1)

            '　クラスゼロ　確認
            InitTbGOUDO(Sentaku)

            For i = 0 To gintSJyugyo
                FLG1 = 0
                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",")   '2019v19 '28

                Sentaku(i).intNum = i
                Sentaku(i).strName = ii(1)
                Sentaku(i).strName1 = ii(2)
                Sentaku(i).strName2 = ii(3)

                ' A blank short name falls back to strName, so both short names hold text whenever
                ' strName does.
                If Trim(Sentaku(i).strName1) = "" Then Sentaku(i).strName1 = Sentaku(i).strName
                If Trim(Sentaku(i).strName2) = "" Then Sentaku(i).strName2 = Sentaku(i).strName
                '2013.01.13

                iBufPtr = iBufPtr + 1
                ii = strs(iBufPtr).Split(",") '29
                Sentaku(i).iLock = ii(0)
                ' Only the iNM array of the expanded options is kept, and it is cloned, so it does
                ' not share storage with the array inside the structure that fstriNMExpand
                ' returned.
                Sentaku(i).iOPT = MainAndSub.fstriNMExpand(ii(1)).iNM.Clone ' 7
                '---------------------------------------------------
                iBufPtr = iBufPtr + 1
                Sentaku(i).intCRLTMAX = CInt(strs(iBufPtr))
                ' ss runs from 0 to intCRLTMAX inclusive. CRLT entry 0 is also read from the file,
                ' but its name is handled differently below.
                For ss = 0 To Sentaku(i).intCRLTMAX
                    Lin = "                 ".ToCharArray
                    iBufPtr = iBufPtr + 1
                    ii = strs(iBufPtr).Split(",")         '31
                    Sentaku(i).CRLT(ss).intC = CInt(ii(0))
                    Sentaku(i).CRLT(ss).intL = CInt(ii(1))
                    Sentaku(i).CRLT(ss).intR = CInt(ii(2))
                    Sentaku(i).CRLT(ss).intT = CInt(ii(3))

                    'リソース有無ビット
                    Sentaku(i).CRLT(ss).jFlg = CType(ii(4), String).PadRight(33).Replace(vbNullChar, " "c).ToCharArray '30
                    ' The resource-flag string is padded with spaces to at least 33 characters,
                    ' and NUL characters become spaces. A longer field is cut to its first 33
                    ' characters, so jFlg always ends with indices 0 to 32.
                    If Sentaku(i).CRLT(ss).jFlg Is Nothing Then
                        Sentaku(i).CRLT(ss).jFlg = New Char(32) {}
                    ElseIf Sentaku(i).CRLT(ss).jFlg.Length <> 33 Then
                        ReDim Preserve Sentaku(i).CRLT(ss).jFlg(32)
                    End If

                    Lin = ii(5)                  '32

                    ' Entries after the first are checked against the counts of the tables already
                    ' loaded. A class or lesson outside 1 to its count is zeroed and marks the
                    ' record invalid. A room or teacher outside range is also zeroed, but marks
                    ' the record invalid only when gSPFlg2 or gSPFlg respectively is 0 or less.
                    If ss > 0 Then
                        If Sentaku(i).CRLT(ss).intC > gintClass Or Sentaku(i).CRLT(ss).intC <= 0 Then
                            Sentaku(i).CRLT(ss).intC = 0
                            FLG1 = 1
                        End If
                        If Sentaku(i).CRLT(ss).intR > gintRoom Or Sentaku(i).CRLT(ss).intR <= 0 Then
                            Sentaku(i).CRLT(ss).intR = 0           'v17.10
                            If gSPFlg2 <= 0 Then FLG1 = 1       'v17.10
                        End If
                        If Sentaku(i).CRLT(ss).intL > gintLesson Or Sentaku(i).CRLT(ss).intL <= 0 Then
                            Sentaku(i).CRLT(ss).intL = 0
                            FLG1 = 1
                        End If
                        '           2018.09.14 SP=1の場合は教師がゼロでも有効
                        If Sentaku(i).CRLT(ss).intT > gintTeach Or Sentaku(i).CRLT(ss).intT <= 0 Then
                            Sentaku(i).CRLT(ss).intT = 0
                            If gSPFlg <= 0 Then FLG1 = 1  'v17.10
                        End If
                        ' A name longer than 16 characters after trimming is split by position in
                        ' the untrimmed field: characters 1 to 16 go to JName, 17 to 32 to JName1
                        ' and 33 onward to JName2. Example: a 40-character field gives 16, 16 and
                        ' 8 characters. An empty JName1 or JName2 falls back to JName, and a
                        ' shorter name is used for all three.
                        If Len(Trim(New String(Lin))) > 16 Then
                            Sentaku(i).JName(ss) = fstrCRcut(Trim(Mid(New String(Lin), 1, 16)), 0)
                            Sentaku(i).JName1(ss) = fstrCRcut(Trim(Mid(New String(Lin), 17, 16)), 0)
                            If Trim(Sentaku(i).JName1(ss)) = "" Then Sentaku(i).JName1(ss) = Sentaku(i).JName(ss)
                            '2013.01.13
                            Sentaku(i).JName2(ss) = fstrCRcut(Trim(Mid(New String(Lin), 33)), 0)

                            If Trim(Sentaku(i).JName2(ss)) = "" Then Sentaku(i).JName2(ss) = Sentaku(i).JName(ss)
                        Else
                            Sentaku(i).JName(ss) = fstrCRcut(Trim(New String(Lin)), 0)
                            Sentaku(i).JName1(ss) = fstrCRcut(Trim(New String(Lin)), 0)
                            '2013.01.13
                            Sentaku(i).JName2(ss) = fstrCRcut(Trim(New String(Lin)), 0)
                        End If
                    ElseIf ss = 0 Then
                        ' Entry 0 takes its name only when the line split into exactly six fields,
                        ' and only its first 16 characters are used. ReDim Preserve pads a shorter
                        ' name with null characters. When the field count differs, the names of
                        ' entry 0 keep their earlier values.
                        If Not ii Is Nothing Then
                            If ii.Length = 6 Then
                                Lin = ii(5)          '32
                                ReDim Preserve Lin(15)
                                Sentaku(i).JName(ss) = fstrCRcut(Trim(New String(Lin)), 0)

                                Sentaku(i).JName1(ss) = fstrCRcut(Trim(New String(Lin)), 0)
                                '2013.01.13
                                Sentaku(i).JName2(ss) = fstrCRcut(Trim(New String(Lin)), 0)
                            End If
                        End If
                    End If
                    ' Every CRLT entry, valid or not, gets intG 1.
                    Sentaku(i).CRLT(ss).intG = 1
                Next ss

                '   詳細クラスが空白だった場合には、会議・実習を付ける。
                Sentaku(i).intGroupMax = 1
                ' A blank entry-0 name gets a default derived from strName, tested in this order.
                ' Names ending in 会議, 科会, 年会 or 部会, or with 委員会 as the last three characters, give
                ' 会議. Names ending in 実習 give 実習, names starting with 総合 give 総合, and anything
                ' else gives 同時展開. Example: a name starting with 総合 and ending with 会議 gets 会議,
                ' because that test comes first.
                If Trim(Sentaku(i).JName(0)) = "" Then
                    If Right("  " &
                    Trim(Sentaku(i).strName), 2) = "会議" Or
                       Right("  " &
                    Trim(Sentaku(i).strName), 2) = "科会" Or
                       Right("  " &
                    Trim(Sentaku(i).strName), 2) = "年会" Or
                       Right("  " &
                    Trim(Sentaku(i).strName), 2) = "部会" Or
                       Right("  　" &
                    Trim(Sentaku(i).strName), 3) = "委員会" Then
                        Sentaku(i).JName(0) = "会議"
                        Sentaku(i).JName1(0) = "会議"
                        Sentaku(i).JName2(0) = "会議"
                    ElseIf Right("  " &
            Trim(Sentaku(i).strName), 2) = "実習" Then
                        Sentaku(i).JName(0) = "実習"
                        Sentaku(i).JName1(0) = "実習"
                        Sentaku(i).JName2(0) = "実習"
                    ElseIf Left(Trim(Sentaku(i).strName) & "  ", 2) = "総合" Then
                        Sentaku(i).JName(0) = "総合"
                        Sentaku(i).JName1(0) = "総合"
                        Sentaku(i).JName2(0) = "総合"
                    Else
                        Sentaku(i).JName(0) = "同時展開"
                        Sentaku(i).JName1(0) = "同時展開"
                        Sentaku(i).JName2(0) = "同時展開"
                    End If
                End If

                iBufPtr = iBufPtr + 1
                ' Placements are numbered from 1, so this loop never fills index 0 of the
                ' placement arrays.
                Sentaku(i).numMAX = CInt(strs(iBufPtr))
                For j = 1 To Sentaku(i).numMAX
                    iBufPtr = iBufPtr + 1
                    ii = strs(iBufPtr).Split(",")  '35
                    Sentaku(i).intDnum(j) = ii(0)
                    Sentaku(i).intHnum(j) = ii(1)
                    Sentaku(i).intHOPT(j) = ii(2)
                    Sentaku(i).intJnum(j) = ii(3)
                    Sentaku(i).intKnum(j) = ii(4)

                    ' In this single-line If, both assignments after Then are conditional. Day and
                    ' hour are zeroed together when the record was marked invalid or when either
                    ' of them is negative.
                    If FLG1 > 0 Or Sentaku(i).intDnum(j) < 0 Or Sentaku(i).intHnum(j) < 0 Then Sentaku(i).intDnum(j) = 0 : Sentaku(i).intHnum(j) = 0
                    ' A placement whose intKnum is larger than its own index j is rebased: intKnum
                    ' becomes j and intJnum moves by the same amount. If that leaves either value
                    ' at 0 or below, both are set to j. Example: j 2, intKnum 4, intJnum 5 gives
                    ' intJnum 3 and intKnum 2. With j 1, intKnum 3, intJnum 2, intJnum would
                    ' become 0, so both become 1.
                    If Sentaku(i).intKnum(j) > j Then
                        Sentaku(i).intJnum(j) = j + Sentaku(i).intJnum(j) - Sentaku(i).intKnum(j)
                        Sentaku(i).intKnum(j) = j
                        If Sentaku(i).intJnum(j) <= 0 Or Sentaku(i).intKnum(j) <= 0 Then
                            Sentaku(i).intJnum(j) = j
                            Sentaku(i).intKnum(j) = j
                        End If
                    End If
                Next j
                ' Colors are converted only after all of the record's placements are read, using
                ' ilColorJunCONV2 on the cloned option array.
                ilColorJunCONV2(Sentaku(i).iOPT, Sentaku(i).lngColor, Sentaku(i).intPRTJun)        'OK v2.02
            Next i

            ' 2018.10.30　色番号フラグを追加
            If Sentaku(0).lngColor > 0 Then
                gintSColorFlg = 1
            Else
                gintSColorFlg = 0
            End If

            Sentaku(0).strName = ""
            Sentaku(0).strName1 = ""
            Sentaku(0).strName2 = ""
            ' <JUGYO>
            iBufPtr = iBufPtr + 1       '36
            ii = strs(iBufPtr).Split(",")
            ' JUGYO records have exactly one CRLT line: a name line, a lock/option line, the CRLT
            ' line, a line holding numMAX, then numMAX placement lines. So numMAX 2 takes 6 lines.
            gintJyugyo = CInt(ii(1))

            If ii(0) <> "JUGYO:" Then Err.Raise(1099)
            ReDim Preserve JUGYO(gintJyugyo + 1)

            '　クラスゼロ　確認
            InitTbJYUGYO(JUGYO)

            For i = 0 To gintJyugyo
                FLG1 = 0
                iBufPtr = iBufPtr + 1   '37
                ii = strs(iBufPtr).Split(",")

                JUGYO(i).intNum = i
                JUGYO(i).strName = ii(1)
                JUGYO(i).strName1 = ii(2)
                JUGYO(i).strName2 = ii(3)

                iBufPtr = iBufPtr + 1   '38
                ii = strs(iBufPtr).Split(",")

                JUGYO(i).iLock = ii(0)
                ' As for SJYUGYO, only a clone of the iNM array is stored.
                JUGYO(i).iOPT = MainAndSub.fstriNMExpand(ii(1)).iNM.Clone ' 7

                iBufPtr = iBufPtr + 1 '42 39
                ii = strs(iBufPtr).Split(",")

                JUGYO(i).CRLT(0).intC = ii(0)
                JUGYO(i).CRLT(0).intL = ii(1)
                JUGYO(i).CRLT(0).intR = ii(2)
                JUGYO(i).CRLT(0).intT = ii(3)
                ' The resource flags get the same 33-character normalisation as in SJYUGYO. The
                ' padding makes the length at least 33, so the ReDim can only shorten it.
                JUGYO(i).CRLT(0).jFlg = CType(ii(4), String).PadRight(33).Replace(vbNullChar, " "c).ToCharArray '30
                If JUGYO(i).CRLT(0).jFlg.Length <> 33 Then ReDim Preserve JUGYO(i).CRLT(0).jFlg(32)

                '2019.11.01 trim処理
                JUGYO(i).strName = fstrCRcut(JUGYO(i).strName, 0)

                JUGYO(i).strName1 = fstrCRcut(JUGYO(i).strName1, 0)
                JUGYO(i).strName2 = fstrCRcut(JUGYO(i).strName2, 0)

                ' The CRLT of every record, record 0 included, goes through the range checks, with
                ' the same gSPFlg2 and gSPFlg exceptions for room and teacher as in SJYUGYO.
                ' Record 0's references are zeroed again after the loop.
                If JUGYO(i).CRLT(0).intC > gintClass Or JUGYO(i).CRLT(0).intC <= 0 Then JUGYO(i).CRLT(0).intC = 0 : FLG1 = 1
                If JUGYO(i).CRLT(0).intR > gintRoom Or JUGYO(i).CRLT(0).intR <= 0 Then
                    JUGYO(i).CRLT(0).intR = 0
                    '2019.01.06
                    If gSPFlg2 <= 0 Then FLG1 = 1
                End If
                If JUGYO(i).CRLT(0).intL > gintLesson Or JUGYO(i).CRLT(0).intL <= 0 Then
                    JUGYO(i).CRLT(0).intL = 0 : FLG1 = 1
                End If
                If JUGYO(i).CRLT(0).intT > gintTeach Or JUGYO(i).CRLT(0).intT <= 0 Then
                    JUGYO(i).CRLT(0).intT = 0
                    '2019.01.06
                    If gSPFlg <= 0 Then FLG1 = 1
                End If

                iBufPtr = iBufPtr + 1   '論理マップ数
                JUGYO(i).numMAX = CInt(strs(iBufPtr))

                For j = 1 To JUGYO(i).numMAX
                    iBufPtr = iBufPtr + 1
                    ii = strs(iBufPtr).Split(",") '45
                    JUGYO(i).intDnum(j) = ii(0)
                    JUGYO(i).intHnum(j) = ii(1)
                    JUGYO(i).intHOPT(j) = ii(2)
                    JUGYO(i).intJnum(j) = ii(3)
                    JUGYO(i).intKnum(j) = ii(4)
                    ' Unlike SJYUGYO, a negative day or hour is zeroed on its own here, and only
                    ' the invalid-record mark clears both together.
                    If JUGYO(i).intDnum(j) < 0 Then JUGYO(i).intDnum(j) = 0
                    If JUGYO(i).intHnum(j) < 0 Then JUGYO(i).intHnum(j) = 0

                    If FLG1 > 0 Then JUGYO(i).intDnum(j) = 0 : JUGYO(i).intHnum(j) = 0
                    ' intKnum and intJnum are rebased the same way as in SJYUGYO.
                    If JUGYO(i).intKnum(j) > j Then
                        JUGYO(i).intJnum(j) = j + JUGYO(i).intJnum(j) - JUGYO(i).intKnum(j)
                        JUGYO(i).intKnum(j) = j
                        If JUGYO(i).intJnum(j) <= 0 Or JUGYO(i).intKnum(j) <= 0 Then JUGYO(i).intJnum(j) = j : JUGYO(i).intKnum(j) = j
                    End If
                Next j
            Next i
            JUGYO(0).strName = ""
            JUGYO(0).strName1 = ""
            JUGYO(0).strName2 = ""
            JUGYO(0).CRLT(0).intC = 0
            JUGYO(0).CRLT(0).intR = 0
            JUGYO(0).CRLT(0).intL = 0
            JUGYO(0).CRLT(0).intT = 0

            ' <J-CLASS>
            iBufPtr = iBufPtr + 1
            ' The J- sections hold one cell per record, day and hour, with all three indices
            ' starting at 0. Each cell is a count line, count + 1 entry lines and one line of six
            ' fields, so even an empty cell takes three lines. Example: gintDay 5 and gintHour 6
            ' give 42 cells per class.
            ii = strs(iBufPtr).Split(",") '98
            If ii(0) <> "J-CLASS:" Then Err.Raise(1099)

            ReDim Preserve InClass2020(gintClass + 1)
            InitTbINand2(InClass2020)

            ReDim Preserve HnClass2020(gintClass + 1)
            InitTbINand2(HnClass2020)
            intHnClass = gintClass

            For i = 0 To gintClass
                For s = 0 To gintDay
                    For x = 0 To gintHour
                        iBufPtr = iBufPtr + 1
                        InClass2020(i).DDHH(s)(x).intNum(0) = CShort(strs(iBufPtr))
                        ' The entry loop runs from 0 to the count, reading count + 1 lines. The j
                        ' = 0 line overwrites intNum(0) with its own first field, but the For
                        ' bound was fixed when the loop started, so the count line alone decides
                        ' how many lines are read.
                        For j = 0 To InClass2020(i).DDHH(s)(x).intNum(0)
                            iBufPtr = iBufPtr + 1
                            ii = strs(iBufPtr).Split(",") '89
                            InClass2020(i).DDHH(s)(x).intNum(j) = ii(0)
                            InClass2020(i).DDHH(s)(x).intKnum(j) = ii(1)
                            InClass2020(i).DDHH(s)(x).intJnum(j) = ii(2)
                            InClass2020(i).DDHH(s)(x).intHOPT(j) = ii(3)
                        Next j
                        iBufPtr = iBufPtr + 1
                        ii = strs(iBufPtr).Split(",") '89
                        InClass2020(i).DDHH(s)(x).iBADCount = ii(0)
                        InClass2020(i).DDHH(s)(x).iBadFLG1 = ii(1)
                        InClass2020(i).DDHH(s)(x).iBadFLG2 = ii(2)
                        InClass2020(i).DDHH(s)(x).iBadFLG3 = ii(3)
                        InClass2020(i).DDHH(s)(x).iBadFLG4 = ii(4)
                        InClass2020(i).DDHH(s)(x).iBadFLG5 = ii(5)
                    Next x
                Next s
                ' HnClass2020 receives a copy of each class's finished grid through tINClones.
                HnClass2020(i) = tINClones(InClass2020(i))
            Next i
            ' <J-ROOM>
            iBufPtr = iBufPtr + 1
            ii = strs(iBufPtr).Split(",") '98
            ' The remaining grid headers use mixed case, J-Room:, J-Lesson: and J-Teach:, and must
            ' match exactly as written.
            If ii(0) <> "J-Room:" Then Err.Raise(1099)

            ReDim Preserve InRoom2020(gintRoom + 1)
            ReDim Preserve HnRoom2020(gintRoom + 1)
            InitTbINand2(InRoom2020)
            InitTbINand2(HnRoom2020)
            intHnRoom = gintRoom
            For i = 0 To gintRoom
                For s = 0 To gintDay
                    For x = 0 To gintHour
                        iBufPtr = iBufPtr + 1
                        InRoom2020(i).DDHH(s)(x).intNum(0) = CInt(strs(iBufPtr))
                        For j = 0 To InRoom2020(i).DDHH(s)(x).intNum(0)
                            iBufPtr = iBufPtr + 1
                            ii = strs(iBufPtr).Split(",") '89
                            InRoom2020(i).DDHH(s)(x).intNum(j) = ii(0)
                            InRoom2020(i).DDHH(s)(x).intKnum(j) = ii(1)
                            InRoom2020(i).DDHH(s)(x).intJnum(j) = ii(2)
                            InRoom2020(i).DDHH(s)(x).intHOPT(j) = ii(3)
                        Next j
                        iBufPtr = iBufPtr + 1
                        ii = strs(iBufPtr).Split(",") '89
                        InRoom2020(i).DDHH(s)(x).iBADCount = ii(0)
                        InRoom2020(i).DDHH(s)(x).iBadFLG1 = ii(1)
                        InRoom2020(i).DDHH(s)(x).iBadFLG2 = ii(2)
                        InRoom2020(i).DDHH(s)(x).iBadFLG3 = ii(3)
                        InRoom2020(i).DDHH(s)(x).iBadFLG4 = ii(4)
                        InRoom2020(i).DDHH(s)(x).iBadFLG5 = ii(5)
                    Next x
                Next s
                HnRoom2020(i) = tINClones(InRoom2020(i))
            Next i
            ' <J-LESSON>
            iBufPtr = iBufPtr + 1
            ii = strs(iBufPtr).Split(",") '98
            If ii(0) <> "J-Lesson:" Then Err.Raise(1099)

            ' Lessons get no copy table; only InLesson2020 is filled.
            ReDim Preserve InLesson2020(gintLesson + 1)
            InitTbINand2(InLesson2020)
            For i = 0 To gintLesson
                For s = 0 To gintDay
                    For x = 0 To gintHour
                        iBufPtr = iBufPtr + 1
                        InLesson2020(i).DDHH(s)(x).intNum(0) = CInt(strs(iBufPtr))
                        For j = 0 To InLesson2020(i).DDHH(s)(x).intNum(0)
                            iBufPtr = iBufPtr + 1
                            ii = strs(iBufPtr).Split(",") '89
                            InLesson2020(i).DDHH(s)(x).intNum(j) = ii(0)
                            InLesson2020(i).DDHH(s)(x).intKnum(j) = ii(1)
                            InLesson2020(i).DDHH(s)(x).intJnum(j) = ii(2)
                            InLesson2020(i).DDHH(s)(x).intHOPT(j) = ii(3)
                        Next j
                        iBufPtr = iBufPtr + 1
                        ii = strs(iBufPtr).Split(",") '89
                        InLesson2020(i).DDHH(s)(x).iBADCount = ii(0)
                        InLesson2020(i).DDHH(s)(x).iBadFLG1 = ii(1)
                        InLesson2020(i).DDHH(s)(x).iBadFLG2 = ii(2)
                        InLesson2020(i).DDHH(s)(x).iBadFLG3 = ii(3)
                        InLesson2020(i).DDHH(s)(x).iBadFLG4 = ii(4)
                        InLesson2020(i).DDHH(s)(x).iBadFLG5 = ii(5)
                    Next x
                Next s
            Next i
            ' <J-TEACH>
            iBufPtr = iBufPtr + 1
            ii = strs(iBufPtr).Split(",") '98
            If ii(0) <> "J-Teach:" Then Err.Raise(1099)

            ReDim Preserve InTeach2020(gintTeach + 1)
            ReDim Preserve HnTeach2020(gintTeach + 1)
            InitTbINand2(InTeach2020)
            InitTbINand2(HnTeach2020)
            intHnTeach = gintTeach
            For i = 0 To gintTeach
                For s = 0 To gintDay
                    For x = 0 To gintHour
                        iBufPtr = iBufPtr + 1
                        InTeach2020(i).DDHH(s)(x).intNum(0) = CInt(strs(iBufPtr))
                        For j = 0 To InTeach2020(i).DDHH(s)(x).intNum(0)
                            iBufPtr = iBufPtr + 1
                            ii = strs(iBufPtr).Split(",") '89
                            InTeach2020(i).DDHH(s)(x).intNum(j) = ii(0)
                            InTeach2020(i).DDHH(s)(x).intKnum(j) = ii(1)
                            InTeach2020(i).DDHH(s)(x).intJnum(j) = ii(2)
                            InTeach2020(i).DDHH(s)(x).intHOPT(j) = ii(3)
                        Next j
                        iBufPtr = iBufPtr + 1
                        ii = strs(iBufPtr).Split(",") '89
                        InTeach2020(i).DDHH(s)(x).iBADCount = ii(0)
                        InTeach2020(i).DDHH(s)(x).iBadFLG1 = ii(1)
                        InTeach2020(i).DDHH(s)(x).iBadFLG2 = ii(2)
                        InTeach2020(i).DDHH(s)(x).iBadFLG3 = ii(3)
                        InTeach2020(i).DDHH(s)(x).iBadFLG4 = ii(4)
                        InTeach2020(i).DDHH(s)(x).iBadFLG5 = ii(5)
                    Next x
                Next s
                HnTeach2020(i) = tINClones(InTeach2020(i))
            Next i


            Call SentakuPrepareAI()

            ' The four selection arrays are resized to the new counts, keeping their existing
            ' entries, with one slot past each count.
            ReDim Preserve gintSELClass(gintClass + 1)
            ReDim Preserve gintSELRoom(gintRoom + 1)
            ReDim Preserve gintSELLesson(gintLesson + 1)
            ReDim Preserve gintSELTeach(gintTeach + 1)

            ' <担任クラス>
            If gintClass > 0 And gintTeach > 0 Then
                ' sTanninSet runs only for classes 1 to gintClass, and only when both classes and
                ' teachers exist; class 0 is never passed.
                For y = 1 To gintClass
                    Call sTanninSet(y)
                Next y
            End If

            ' 2018.09.18
            If FileName = GetSetting("belneDexT", "OPTION", "SAVEPATH", GetSetting("belneDexT", "USER", "AplPath", ".\") & "自動バックアップ.ide") Then
                ' The file name is compared as a plain string with the saved backup path, or, when
                ' none is saved, with the application path plus the default backup name. The same
                ' file reached through a different spelling of its path gets no warning.
                MsgBox("バックアップファイルからデータを読み込みました。この後、すぐに「名前を変えて保存」を行って下さい。", MsgBoxStyle.Exclamation, "注意")
            End If

            ' The guard is released before sJSSETALL runs. Any exception from sJSSETALL is
            ' swallowed, so the load still returns 0.
            bFlg = False

            Try
                Call sJSSETALL(True)
            Catch tE As Exception
            End Try
            GC.Collect()
            ' Success jumps past the final release of the guard, which has already been done.
            GoTo ExitFunction

        Catch ex As Exception
            bFlg = False
            ' The VB error number of the failure becomes the result. Error 9 comes from an index
            ' past the end of strs or of a field array, typically a truncated file or a wrong
            ' count. 1098 and 1099 are the raised header errors.
            funGetIdeFile = Err.Number
            Select Case Err.Number
                Case 9
                    MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                Case 1098
                    MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                Case 1099
                    MsgBox("指定されたファイルは、データが壊れているか、イデアのＡＩ時間割 のファイルではありません。読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                Case Else
                    MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                    gstrDESTPATH = gstrDataFileName
            End Select
        End Try
        ' Reached after the parse Catch, where the guard was already cleared; this assignment
        ' keeps it released.
        bFlg = False
ExitFunction:
    End Function

End Module

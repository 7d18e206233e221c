' Loads a saved timetable data file into the program's global tables. The file is read as
' comma-delimited sequential fields, section by section, in a fixed order: header and settings,
' options, then classes, rooms, lessons, teachers, combined groups, class sessions, and per-class,
' per-room, per-lesson and per-teacher day-by-hour analysis tables. Each section starts with a tag
' string that must match, or loading stops. Out-of-range references are cleared as records are
' read, and all work arrays are resized to the new counts. A shared busy flag blocks a second load
' while one is running, and is cleared on every exit path.
Partial Module fileinout

    ''' <summary>
    ''' Re-entrancy guard: set on entry and cleared on both the success path and the error handler,
    ''' so a nested call returns at once with result 1.
    ''' </summary>
    Private fibusy As Boolean

    Function funGetIdeFile3(ByRef FileName As String) As Integer

        Dim Msg As String
        Dim i, j, x, y, gl, gk, gm, gn, gp As Integer
        Dim nok As Integer
        Dim pd, pm, ps, pt, pc, pr As Integer
        Dim Dummyline As String
        Dim jName As String, strBUF0 As String, strBUF10 As String, strBUF20 As String
        Dim gsAVEDATE As String, gsAVETIME As String
        Dim fileP As Integer
        Dim flg As Integer
        Dim intREGOptOld As String
        Dim intDOWmax As Integer, intHOURmax As Integer, intMOJImax As Integer
        Dim i1 As Integer, i2 As Integer, i3 As Integer, DailyMAX As Integer
        Dim int_OBIFLG As Integer
        Dim jBUF0(48) As Char
        Dim funGetIdeFile3_20 As Integer

        On Error GoTo ErrorHandler

        ' A non-zero result means failure; a call refused because a load is already running
        ' returns this 1 unchanged.
        funGetIdeFile3 = 1 'エラー初期設定

        If fibusy = True Then
            '読み込み処理中 へのポインタが入っていたら抜ける
            Exit Function
        Else
            'フラグセット
            fibusy = True
        End If

        Call subSetOptReg()

        ' Saved after the first subSetOptReg so the user's current region option can be put back
        ' once the file's options are loaded.
        intREGOptOld = gstrOptReg
        ' From here a clean run returns 0, and any runtime error returns its Err.Number through
        ' the handler.
        funGetIdeFile3 = 0
        fileP = FreeFile()
        ' Every Input below reads the next delimited field, so their order must match the order
        ' the file was written in exactly; one missing or extra read shifts every later field and
        ' usually ends in a 1099 tag mismatch.
        FileOpen(fileP, FileName, OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)

        Call subInitTBL()
        '一般基本データ 000
        Input(fileP, intDOWmax)
        Input(fileP, DailyMAX)
        Input(fileP, intMOJImax)
        Input(fileP, gsAVEDATE)
        Input(fileP, gsAVETIME)
        Input(fileP, int_OBIFLG)
        ' The first field acts as a format marker: any value other than 2000 raises 1098, which
        ' the handler reports as an unreadable or wrongly encoded file.
        If intDOWmax <> 2000 Then Err.Raise(1098)
        gSavedDate = gsAVEDATE
        gSavedTime = gsAVETIME
        Input(fileP, Dummyline)
        Input(fileP, nok)
        ' The tag is checked only after the count after it has been read, so both fields are
        ' consumed first; the same read-then-check pattern is used at every section tag.
        If Dummyline <> "HEAD:" Then
            Err.Raise(1099)
        End If
        Input(fileP, gintGakko(1))
        Input(fileP, gintGakko(2))
        Input(fileP, gintGakko(3))
        Input(fileP, gintGakko(4))
        Input(fileP, gintGakko(5))
        Input(fileP, gintGakko(6))
        Input(fileP, gstrGName)
        Input(fileP, gstrJName)
        Input(fileP, gintHiruyasumi)

        Input(fileP, gintDay)
        Input(fileP, gstrDay(1))
        Input(fileP, gstrDay(2))
        Input(fileP, gstrDay(3))
        Input(fileP, gstrDay(4))
        Input(fileP, gstrDay(5))
        Input(fileP, gstrDay(6))
        Input(fileP, gstrDay(7))
        Input(fileP, gstrDay(8))
        Input(fileP, gstrDay(9))
        Input(fileP, gstrDay(10))
        Input(fileP, gstrDay(11))
        Input(fileP, gstrDay(12))
        Input(fileP, gstrDay(13))
        Input(fileP, gstrDay(14))

        Input(fileP, gintHour)
        Input(fileP, gstrHour(1))
        Input(fileP, gstrHour(2))
        Input(fileP, gstrHour(3))
        Input(fileP, gstrHour(4))
        Input(fileP, gstrHour(5))
        Input(fileP, gstrHour(6))
        Input(fileP, gstrHour(7))
        Input(fileP, gstrHour(8))
        Input(fileP, gstrHour(9))
        Input(fileP, gstrHour(10))
        Input(fileP, gstrHour(11))
        Input(fileP, gstrHour(12))
        Input(fileP, gstrHour(13))
        Input(fileP, gstrHour(14))
        Input(fileP, gstrHour(15))
        Input(fileP, gstrHour(16))

        Input(fileP, Dummyline)
        ' The expansion result is kept whole in gintKihon; later records keep either the whole
        ' result or only its iNM array.
        gintKihon = MainAndSub.fstriNMExpand(Dummyline)
        Input(fileP, Dummyline)
        Input(fileP, nok)
        If Dummyline <> "OPTION:" Then
            Err.Raise(1099)
        End If
        Input(fileP, gintOPTKamMAX)
        ' The bound is inclusive, so gintOPTKamMAX + 1 rows of four values are read.
        For j = 0 To gintOPTKamMAX
            Input(fileP, gintOPTKam(0, j))
            Input(fileP, gintOPTKam(1, j))
            Input(fileP, gintOPTKam(2, j))
            Input(fileP, gintOPTKam(3, j))
        Next j

        Input(fileP, gintSIKO)
        Input(fileP, gintABC)
        Input(fileP, gintONAJI)
        Input(fileP, gintOPTMAX)
        Input(fileP, gintOPTREN)
        Input(fileP, gintOPTGOZEN)
        Input(fileP, gintOPTYOKO)
        ' This third read into nok is the value used at the later gintOBIFLG decision; earlier
        ' reads into nok are overwritten.
        Input(fileP, nok)
        Input(fileP, gintOPTRENBRK)
        Input(fileP, gintTeachMASK)
        Input(fileP, Dummyline)
        Input(fileP, strBUF10)
        Input(fileP, strBUF20)
        ' Values above 1 carry an extra 100 that sets gintTCLSRen: 101 gives gintTCLSRen = 1 and
        ' gintOPTYOKO = 1, while 0 or 1 leave the value and give gintTCLSRen = 0.
        If gintOPTYOKO > 1 Then
            gintTCLSRen = 1
            gintOPTYOKO = gintOPTYOKO - 100
        Else
            gintTCLSRen = 0
        End If
        gintMASK = MainAndSub.fstriNMExpand(Dummyline)

        ' strBUF10 is left-padded with four zeros and read by position from the right, so short
        ' values still parse: for "1234" the padded text is "00001234", giving gintAutoNUM = 12
        ' from characters 5–6, gintLCNT = 3 from the second-to-last, and gintTEIANColor = 4 from
        ' the last.
        gintAutoNUM = Val(Mid(("0000" & strBUF10), Len(("0000" & strBUF10)) - 3, 2))
        gintTEIANColor = Val(Right("0000" & strBUF10, 1))
        gintLCNT = Val(Mid(("0000" & strBUF10), Len(("0000" & strBUF10)) - 1, 1))

        If strBUF20 <> "dummy" Then
            ' Takes the fourth character from the right after zero padding: "5678" gives 5, while
            ' "56" pads to "0056" and gives 0.
            gintJColorFlg = Val(Left(Right("0000" & strBUF20, 4), 1))
        Else
            gintJColorFlg = 0
        End If

        ' A zero keeps the current gintOBIFLG magnitude but forces it non-positive, e.g. 3 becomes
        ' -3 and -3 stays -3; any other value replaces it.
        If nok = 0 Then
            prin.gintOBIFLG = -Math.Abs(prin.gintOBIFLG)
        Else
            prin.gintOBIFLG = nok
        End If

        'まず 都道府県番号をセットし、その通りOptReg,OptSekiを再構成し、一度読みこんだ後
        '再度この県でのデータを保存する
        gstrOptReg = "0"
        ' Order matters: options are first rebuilt for region "0", then the saved region is
        ' restored and its settings fetched again.
        Call subSetOptReg()
        gstrOptReg = intREGOptOld
        Call subGetOptReg()

        '学級データ 010～
        Input(fileP, Dummyline)
        Input(fileP, gintClass)
        If Dummyline <> "CLASS:" Then
            Err.Raise(1099)
        End If

        ' Arrays get one spare slot past the count; the loop reads entries 0 through gintClass, so
        ' the file holds gintClass + 1 records including slot 0.
        ReDim Class_Renamed(gintClass + 1)
        Call FixClass(Class_Renamed)

        For j = 0 To gintClass
            Input(fileP, Class_Renamed(j).intNum)
            Input(fileP, Class_Renamed(j).strName)
            Input(fileP, Class_Renamed(j).strName1)
            Input(fileP, Class_Renamed(j).strName2)
            Input(fileP, Class_Renamed(j).strsCHOOL)
            Input(fileP, Class_Renamed(j).intRoom)
            Input(fileP, Class_Renamed(j).intLEN)
            Input(fileP, Class_Renamed(j).strZoku1)
            Input(fileP, Class_Renamed(j).strZoku2)
            Input(fileP, Class_Renamed(j).strZoku3)
            Input(fileP, Class_Renamed(j).iLock)
            Input(fileP, Dummyline)

            Class_Renamed(j).strZoku4 = ""
            Class_Renamed(j).iOPT = MainAndSub.fstriNMExpand(Dummyline)
            Call ilColorJunCONV(Class_Renamed(j).iOPT, Class_Renamed(j).lngColor, Class_Renamed(j).intPRTJun)
            ' Option cell (0, 7) equal to 2 turns the mask on; any other value leaves it off.
            If Class_Renamed(j).iOPT.iNM(0, 7) = 2 Then
                Class_Renamed(j).optMASK = 1
            Else
                Class_Renamed(j).optMASK = 0
            End If
        Next j

        ' The colour flag for the whole category is taken from slot 0 alone.
        If Class_Renamed(0).lngColor > 0 Then
            gintCColorFlg = 1
        Else
            gintCColorFlg = 0
        End If

        ' Slot 0 keeps its read options and colour but has its names blanked, so references set to
        ' 0 below display no name.
        Class_Renamed(0).strName = ""
        Class_Renamed(0).strName1 = ""
        Class_Renamed(0).strName2 = ""

        '教室データ 020～
        Input(fileP, Dummyline)
        Input(fileP, gintRoom)
        If Dummyline <> "ROOM:" Then
            Err.Raise(1099)
        End If

        ReDim Room(gintRoom + 1)
        Call FixClass(Room)

        For j = 0 To gintRoom
            Input(fileP, Room(j).intNum)
            Input(fileP, Room(j).strName)
            Input(fileP, Room(j).strName1)
            Input(fileP, Room(j).strName2)
            Input(fileP, Room(j).strsCHOOL)
            Input(fileP, Room(j).intRoom)
            Input(fileP, Room(j).intLEN)
            Input(fileP, Room(j).strZoku1)
            Input(fileP, Room(j).strZoku2)
            Input(fileP, Room(j).strZoku3)
            Input(fileP, Room(j).iLock)
            Input(fileP, Dummyline)
            Room(j).strZoku4 = ""
            Room(j).iOPT = MainAndSub.fstriNMExpand(Dummyline)
            Call ilColorJunCONV(Room(j).iOPT, Room(j).lngColor, Room(j).intPRTJun)
        Next j

        If Room(0).lngColor > 0 Then
            gintRColorFlg = 1
        Else
            gintRColorFlg = 0
        End If

        Room(0).strName = ""
        Room(0).strName1 = ""
        Room(0).strName2 = ""
        ' Slot 0's length depends on gSPFlg2, the same flag that later lets a missing room pass
        ' without invalidating a placement.
        If gSPFlg2 > 0 Then
            Room(0).intLEN = 20
        Else
            Room(0).intLEN = 1
        End If

        '講座データ 030～
        Input(fileP, Dummyline)
        Input(fileP, gintLesson)
        If Dummyline <> "LESSON:" Then
            Err.Raise(1099)
        End If

        ReDim Lesson(gintLesson + 1)
        Call FixLesson(Lesson)

        For j = 0 To gintLesson
            Input(fileP, Lesson(j).intNum)
            Input(fileP, Lesson(j).strName)
            Input(fileP, Lesson(j).strName1)
            Input(fileP, Lesson(j).strName2)
            Input(fileP, Lesson(j).strsCHOOL)
            Input(fileP, Lesson(j).intRoom)
            Input(fileP, Lesson(j).intLEN)
            Input(fileP, Lesson(j).strZoku1)
            Input(fileP, Lesson(j).strZoku2)
            Input(fileP, Lesson(j).strZoku3)
            Input(fileP, Lesson(j).iLock)
            Input(fileP, Dummyline)
            ' A room number above the room count becomes 0; zero and negative numbers are kept as
            ' read.
            If Lesson(j).intRoom > gintRoom Then
                Lesson(j).intRoom = 0
            End If

            Lesson(j).iOPT = MainAndSub.fstriNMExpand(Dummyline)
            Call ilColorJunCONV(Lesson(j).iOPT, Lesson(j).lngColor, Lesson(j).intPRTJun)

            Lesson(j).intNOCount = Lesson(j).iOPT.iNM(0, 8)
            ' Stored options are 1-based switches: cell value 2 gives 1 and 1 gives 0, and
            ' anything that lands outside 0–1 (e.g. 0 gives -1, 5 gives 4) is forced to 0; the
            ' same rule is used for int2DayRun and int2NoAFTN.
            Lesson(j).int2PerDay = Lesson(j).iOPT.iNM(0, 7) - 1
            If Lesson(j).int2PerDay < 0 Or Lesson(j).int2PerDay > 1 Then Lesson(j).int2PerDay = 0
            Lesson(j).int2DayRun = Lesson(j).iOPT.iNM(0, 6) - 1
            If Lesson(j).int2DayRun < 0 Or Lesson(j).int2DayRun > 1 Then Lesson(j).int2DayRun = 0
            If Lesson(j).iOPT.iNM(0, 5) = 2 Then
                Lesson(j).optMASK = 1
            Else
                Lesson(j).optMASK = 0
            End If
            Lesson(j).int2NoAFTN = Lesson(j).iOPT.iNM(0, 4) - 1
            If Lesson(j).int2NoAFTN < 0 Or Lesson(j).int2NoAFTN > 1 Then Lesson(j).int2NoAFTN = 0

        Next j

        If Lesson(0).lngColor > 0 Then
            gintLColorFlg = 1
        Else
            gintLColorFlg = 0
        End If

        Lesson(0).strName = ""
        Lesson(0).strName1 = ""
        Lesson(0).strName2 = ""

        '教員データ 040～
        Input(fileP, Dummyline)
        Input(fileP, gintTeach)
        If Dummyline <> "TEACH:" Then
            Err.Raise(1099)
        End If

        ReDim Teach(gintTeach + 1)
        Call FixTeach(Teach)

        '教員
        For j = 0 To gintTeach
            Input(fileP, Teach(j).intNum)
            Input(fileP, Teach(j).strName)
            Input(fileP, Teach(j).strName1)
            Input(fileP, Teach(j).strName2)
            Input(fileP, Teach(j).strsCHOOL)
            Input(fileP, Teach(j).intRoom)
            Input(fileP, Teach(j).intLEN)
            Input(fileP, Teach(j).strZoku1)
            Input(fileP, Teach(j).strZoku2)
            Input(fileP, Teach(j).strZoku3)
            Input(fileP, Teach(j).strZoku4)
            Input(fileP, Teach(j).strZoku5)
            Input(fileP, Dummyline)
            Teach(j).opt1JKN = 0
            Teach(j).strZoku6 = ""
            ' The packed line is split by position: "1-05abc" gives opt1JKN = 1, optONAJ = 0
            ' because the second character is "-", optNJKN = "05" and strZoku6 = "abc"; lines
            ' shorter than four characters set only opt1JKN and leave the other fields at their
            ' initialised values.
            If Dummyline <> "" Then
                Teach(j).opt1JKN = Val(Left(Dummyline, 1))
                If Len(Dummyline) >= 4 Then
                    If Mid(Dummyline, 2, 1) <> "-" Then
                        Teach(j).optONAJ = Mid(Dummyline, 2, 1)
                    Else
                        Teach(j).optONAJ = 0
                    End If
                End If
                If Len(Dummyline) >= 4 Then Teach(j).optNJKN = Mid(Dummyline, 3, 2)
                If Len(Dummyline) > 4 Then Teach(j).strZoku6 = Mid(Dummyline, 5)
            End If
            Input(fileP, Teach(j).optRENZOK)
            Input(fileP, Teach(j).optMAX)
            Input(fileP, Teach(j).optMASK)
            Input(fileP, Teach(j).iLock)
            Input(fileP, Dummyline)
            Teach(j).iOPT = MainAndSub.fstriNMExpand(Dummyline)

            ' A zero length is raised to 1.
            If Teach(j).intLEN = 0 Then Teach(j).intLEN = 1
            ' This number is checked against the class count, not the room count; values above it
            ' or not above 0 clear both it and strZoku3.
            If Teach(j).intRoom > gintClass Or Teach(j).intRoom <= 0 Then
                Teach(j).intRoom = 0
                Teach(j).strZoku3 = ""
            End If
            Call ilColorJunCONV(Teach(j).iOPT, Teach(j).lngColor, Teach(j).intPRTJun)
        Next j

        If Teach(0).lngColor > 0 Then
            gintTColorFlg = 1
        Else
            gintTColorFlg = 0
        End If

        Teach(0).strName = ""
        Teach(0).strName1 = ""
        Teach(0).strName2 = ""
        ' Slot 0's length follows gSPFlg, the same flag that lets a missing teacher pass without
        ' invalidating a placement.
        If gSPFlg > 0 Then
            Teach(0).intLEN = 10
        Else
            Teach(0).intLEN = 1
        End If

        '選択数データ 050～
        Input(fileP, Dummyline)
        Input(fileP, gintSJyugyo)
        If Dummyline <> "SJYUGYO:" Then
            Err.Raise(1099)
        End If

        ' Unlike the other tables this resize keeps existing entries, which InitTbGOUDO then
        ' receives.
        ReDim Preserve Sentaku(gintSJyugyo + 1)
        Call InitTbGOUDO(Sentaku)

        For j = 0 To gintSJyugyo
            ' pd marks the record as having a bad reference; when set, every placement read
            ' further down for this record is reset to day 0 and hour 0.
            pd = 0
            Input(fileP, Sentaku(j).intNum)
            Input(fileP, Sentaku(j).strName)
            Input(fileP, Sentaku(j).strName1)
            Input(fileP, Sentaku(j).strName2)
            ' A blank alternate name falls back to the main name.
            If Trim(Sentaku(j).strName1) = "" Then Sentaku(j).strName1 = Sentaku(j).strName
            If Trim(Sentaku(j).strName2) = "" Then Sentaku(j).strName2 = Sentaku(j).strName
            Input(fileP, Sentaku(j).iLock)
            Input(fileP, Dummyline)

            ' Only the iNM array of the expanded result is stored, as a Clone copy of that array.
            Sentaku(j).iOPT = MainAndSub.fstriNMExpand(Dummyline).iNM.Clone
            Input(fileP, Sentaku(j).intCRLTMAX)
            For i = 0 To Sentaku(j).intCRLTMAX
                ' Because this runs on every pass and only rows above 0 fill names, JName(0) is
                ' blank after the loop whenever it ran at least once, so the default label block
                ' below is then applied.
                Sentaku(j).JName(0) = "" 'push 1.17.5.3  2020/10/25
                'gsJyugyoNameCRLTCLEAR語に、講座名を設定した場合、講座名が担任名の頭に表現されるバグの解決
                jBUF0 = "                 "
                Input(fileP, Sentaku(j).CRLT(i).intC)
                Input(fileP, Sentaku(j).CRLT(i).intL)
                Input(fileP, Sentaku(j).CRLT(i).intR)
                Input(fileP, Sentaku(j).CRLT(i).intT)
                Input(fileP, Sentaku(j).CRLT(i).jFlg)
                '2019/05/18 追記
                If Sentaku(j).CRLT(i).jFlg Is Nothing Then
                    'push 1.17.3.5  2020/09/03
                    ReDim Sentaku(j).CRLT(i).jFlg(32)
                Else
                    ' jFlg always ends with upper bound 32; a read array keeps its leading values,
                    ' and a missing one is created empty.
                    ReDim Preserve Sentaku(j).CRLT(i).jFlg(32)
                End If
                Input(fileP, jBUF0) 'push 2020/07/19  1.17.2.2  "                 "
                ' Row 0 is skipped for checks and names; each later row must point at an existing
                ' class and lesson, while an invalid room or teacher only invalidates the record
                ' when the matching special flag is 0 or below.
                If i > 0 Then
                    If Sentaku(j).CRLT(i).intC > gintClass Or Sentaku(j).CRLT(i).intC <= 0 Then
                        Sentaku(j).CRLT(i).intC = 0
                        pd = 1
                    End If
                    If Sentaku(j).CRLT(i).intR > gintRoom Or Sentaku(j).CRLT(i).intR <= 0 Then
                        Sentaku(j).CRLT(i).intR = 0
                        If gSPFlg2 <= 0 Then
                            pd = 1
                        End If
                    End If
                    If Sentaku(j).CRLT(i).intL > gintLesson Or Sentaku(j).CRLT(i).intL <= 0 Then
                        Sentaku(j).CRLT(i).intL = 0
                        pd = 1
                    End If
                    If Sentaku(j).CRLT(i).intT > gintTeach Or Sentaku(j).CRLT(i).intT <= 0 Then
                        Sentaku(j).CRLT(i).intT = 0
                        If gSPFlg <= 0 Then
                            pd = 1
                        End If
                    End If

                    ' A trimmed buffer longer than 16 characters is three 16-character fields:
                    ' positions 1–16 are the main name, 17–32 the first alternate and 33 onward
                    ' the second, with blank alternates falling back to the main name; a shorter
                    ' buffer is used for all three.
                    If Len(Trim(jBUF0)) > 16 Then    'push 2020/06/24
                        Sentaku(j).JName(i) = fstrCRcut(Trim(Mid(jBUF0, 1, 16)))
                        Sentaku(j).JName1(i) = fstrCRcut(Trim(Mid(jBUF0, 17, 16)))
                        If Trim(Sentaku(j).JName1(i)) = "" Then Sentaku(j).JName1(i) = Sentaku(j).JName(i)
                        Sentaku(j).JName2(i) = fstrCRcut(Trim(Mid(jBUF0, 33)))
                        If Trim(Sentaku(j).JName2(i)) = "" Then Sentaku(j).JName2(i) = Sentaku(j).JName(i)
                    Else
                        Sentaku(j).JName(i) = fstrCRcut(Trim(jBUF0))
                        Sentaku(j).JName1(i) = fstrCRcut(Trim(jBUF0))
                        Sentaku(j).JName2(i) = fstrCRcut(Trim(jBUF0))
                    End If
                End If
            Next i

            'シリアル連結講座の場合の名前設定
            'push 2020/06/23
            If Trim(Sentaku(j).JName(0)) = "" Then
                ' Padding with spaces makes Right and Left return full-length text even for
                ' one-character or empty names, so the comparison never fails on length; the
                ' three-character check pads with one extra character for the same reason.
                If Right("  " + Trim(Sentaku(j).strName), 2) = "会議" Or
                   Right("  " + Trim(Sentaku(j).strName), 2) = "科会" Or
                   Right("  " + Trim(Sentaku(j).strName), 2) = "年会" Or
                   Right("  " + Trim(Sentaku(j).strName), 2) = "部会" Or
                   Right("  　" + Trim(Sentaku(j).strName), 3) = "委員会" Then
                    Sentaku(j).JName(0) = "会議"
                    Sentaku(j).JName1(0) = "会議"
                    Sentaku(j).JName2(0) = "会議"
                ElseIf Right("  " + Trim(Sentaku(j).strName), 2) = "実習" Then
                    Sentaku(j).JName(0) = "実習"
                    Sentaku(j).JName1(0) = "実習"
                    Sentaku(j).JName2(0) = "実習"
                ElseIf Left(Trim(Sentaku(j).strName) + "  ", 2) = "総合" Then
                    Sentaku(j).JName(0) = "総合"
                    Sentaku(j).JName1(0) = "総合"
                    Sentaku(j).JName2(0) = "総合"
                Else
                    Sentaku(j).JName(0) = "同時展開"
                    Sentaku(j).JName1(0) = "同時展開"
                    Sentaku(j).JName2(0) = "同時展開"
                End If
            End If

            Input(fileP, Sentaku(j).numMAX)
            For i = 1 To Sentaku(j).numMAX
                Input(fileP, Sentaku(j).intDnum(i))
                Input(fileP, Sentaku(j).intHnum(i))
                Input(fileP, Sentaku(j).intHOPT(i))
                Input(fileP, Sentaku(j).intJnum(i))
                Input(fileP, Sentaku(j).intKnum(i))
                ' Any bad reference found above clears day and hour for every placement of this
                ' record, while the other three numbers are still checked.
                If pd > 0 Then
                    Sentaku(j).intDnum(i) = 0
                    Sentaku(j).intHnum(i) = 0
                End If
                ' A Knum above its index is shifted down to the index, keeping its distance to
                ' Jnum: i = 2, Knum = 5, Jnum = 6 gives Jnum = 3 and Knum = 2; if the shift makes
                ' either value 0 or less (i = 1, Knum = 4, Jnum = 2 gives -1), both are set to i.
                If Sentaku(j).intKnum(i) > i Then
                    Sentaku(j).intJnum(i) = CType(i + (Sentaku(j).intJnum(i) - Sentaku(j).intKnum(i)), Short)
                    Sentaku(j).intKnum(i) = CType(i, Short)
                    If Sentaku(j).intJnum(i) <= 0 Or Sentaku(j).intKnum(i) <= 0 Then
                        Sentaku(j).intJnum(i) = CType(i, Short)
                        Sentaku(j).intKnum(i) = CType(i, Short)
                    End If
                End If

            Next i
            Call ilColorJunCONV2(Sentaku(j).iOPT, Sentaku(j).lngColor, Sentaku(j).intPRTJun)
        Next j

        If Sentaku(0).lngColor > 0 Then
            gintSColorFlg = 1
        Else
            gintSColorFlg = 0
        End If

        Sentaku(0).strName = ""
        Sentaku(0).strName1 = ""
        Sentaku(0).strName2 = ""
        '授業クラスデータ 060～
        Input(fileP, Dummyline)
        Input(fileP, gintJyugyo)
        If Dummyline <> "JUGYO:" Then
            Err.Raise(1099)
        End If

        ReDim JUGYO(gintJyugyo + 1)
        Call InitTbJYUGYO(JUGYO)

        For j = 0 To gintJyugyo
            ' Reset per record, so one bad session does not clear the placements of later ones.
            pd = 0 'push 2020/06/12
            Input(fileP, JUGYO(j).intNum)
            Input(fileP, JUGYO(j).strName)
            Input(fileP, JUGYO(j).strName1)
            Input(fileP, JUGYO(j).strName2)
            Input(fileP, JUGYO(j).iLock)
            Input(fileP, Dummyline)

            JUGYO(j).iOPT = MainAndSub.fstriNMExpand(Dummyline).iNM.Clone
            Input(fileP, JUGYO(j).CRLT(0).intC)
            Input(fileP, JUGYO(j).CRLT(0).intL)
            Input(fileP, JUGYO(j).CRLT(0).intR)
            Input(fileP, JUGYO(j).CRLT(0).intT)
            Input(fileP, JUGYO(j).CRLT(0).jFlg)

            ' Names are passed through fstrCRcut before use, as was done for the combined-group
            ' names above.
            JUGYO(j).strName = fstrCRcut(JUGYO(j).strName)
            JUGYO(j).strName1 = fstrCRcut(JUGYO(j).strName1)
            JUGYO(j).strName2 = fstrCRcut(JUGYO(j).strName2)
            ' Same reference rules as the combined groups, applied to the single row 0 that each
            ' session has.
            If JUGYO(j).CRLT(0).intC > gintClass Or JUGYO(j).CRLT(0).intC <= 0 Then
                JUGYO(j).CRLT(0).intC = 0
                pd = 1
            End If
            If JUGYO(j).CRLT(0).intR > gintRoom Or JUGYO(j).CRLT(0).intR <= 0 Then
                JUGYO(j).CRLT(0).intR = 0
                If gSPFlg2 <= 0 Then
                    pd = 1
                End If
            End If
            If JUGYO(j).CRLT(0).intL > gintLesson Or JUGYO(j).CRLT(0).intL <= 0 Then
                JUGYO(j).CRLT(0).intL = 0
                pd = 1
            End If
            If JUGYO(j).CRLT(0).intT > gintTeach Or JUGYO(j).CRLT(0).intT <= 0 Then
                JUGYO(j).CRLT(0).intT = 0
                If gSPFlg <= 0 Then
                    pd = 1
                End If
            End If


            Input(fileP, JUGYO(j).numMAX)
            For i = 1 To JUGYO(j).numMAX
                Input(fileP, JUGYO(j).intDnum(i))
                Input(fileP, JUGYO(j).intHnum(i))
                Input(fileP, JUGYO(j).intHOPT(i))
                Input(fileP, JUGYO(j).intJnum(i))
                Input(fileP, JUGYO(j).intKnum(i))
                ' Negative day and hour values are raised to 0 before the bad-reference reset and
                ' the Knum shift.
                If JUGYO(j).intDnum(i) < 0 Then
                    JUGYO(j).intDnum(i) = 0
                End If
                If JUGYO(j).intHnum(i) < 0 Then
                    JUGYO(j).intHnum(i) = 0
                End If
                If pd > 0 Then
                    JUGYO(j).intDnum(i) = 0
                    JUGYO(j).intHnum(i) = 0
                End If
                If JUGYO(j).intKnum(i) > i Then
                    JUGYO(j).intJnum(i) = CType(i + (JUGYO(j).intJnum(i) - JUGYO(j).intKnum(i)), Short)
                    JUGYO(j).intKnum(i) = CType(i, Short)
                    If JUGYO(j).intJnum(i) <= 0 Or JUGYO(j).intKnum(i) <= 0 Then
                        JUGYO(j).intJnum(i) = CType(i, Short)
                        JUGYO(j).intKnum(i) = CType(i, Short)
                    End If
                End If
            Next i
        Next j
        ' ConvertAll builds a new array from fstrJUGYONMConvert2's result for each element and
        ' replaces JUGYO with it; slot 0 is blanked only after that.
        JUGYO = Array.ConvertAll(JUGYO, Function(data) fstrJUGYONMConvert2(data))
        JUGYO(0).strName = ""
        JUGYO(0).strName1 = ""
        JUGYO(0).strName2 = ""
        ' Slot 0's references are zeroed after conversion, so it never points at a class, lesson,
        ' room or teacher.
        JUGYO(0).CRLT(0).intC = 0
        JUGYO(0).CRLT(0).intR = 0
        JUGYO(0).CRLT(0).intL = 0
        JUGYO(0).CRLT(0).intT = 0

        'PUSH 2019/10/14
        '2020事前アルゴリズム整備準備・・自動最適化の前段階準備アルゴリズム
        Input(fileP, Dummyline)
        Input(fileP, nok)
        If Dummyline <> "J-CLASS:" Then
            Err.Raise(1099)
        End If

        '事前整備アルゴリズムにおける 学級の分析テーブル
        ReDim InClass2020(gintClass + 1) 'PUSH 2022/05/02    ver 1.20.8
        ReDim HnClass2020(gintClass + 1) 'PUSH 2022/05/02    ver 1.20.8
        Call InitTbINand2(InClass2020)
        Call InitTbINand2(HnClass2020)
        intHnClass = gintClass
        For j = 0 To gintClass
            For x = 0 To gintDay
                For y = 0 To gintHour
                    ' The count is read into slot 0 first; VB fixes the loop bound when the For
                    ' starts, so the read at i = 0 replaces slot 0 without changing that count + 1
                    ' groups of four are read.
                    Input(fileP, InClass2020(j).DDHH(x)(y).intNum(0))
                    For i = 0 To InClass2020(j).DDHH(x)(y).intNum(0)
                        Input(fileP, InClass2020(j).DDHH(x)(y).intNum(i))
                        Input(fileP, InClass2020(j).DDHH(x)(y).intKnum(i))
                        Input(fileP, InClass2020(j).DDHH(x)(y).intJnum(i))
                        Input(fileP, InClass2020(j).DDHH(x)(y).intHOPT(i))
                    Next i
                    Input(fileP, InClass2020(j).DDHH(x)(y).iBADCount)
                    Input(fileP, InClass2020(j).DDHH(x)(y).iBadFLG1)
                    Input(fileP, InClass2020(j).DDHH(x)(y).iBadFLG2)
                    Input(fileP, InClass2020(j).DDHH(x)(y).iBadFLG3)
                    Input(fileP, InClass2020(j).DDHH(x)(y).iBadFLG4)
                    Input(fileP, InClass2020(j).DDHH(x)(y).iBadFLG5)
                Next y
            Next x
            ' The copy table receives its entry through tINClones after all days and hours of that
            ' class are read.
            HnClass2020(j) = tINClones(InClass2020(j))
        Next j

        Input(fileP, Dummyline)
        Input(fileP, nok)
        If Dummyline <> "J-Room:" Then
            Err.Raise(1099)
        End If

        '事前整備アルゴリズムにおける 教室の分析テーブル
        ReDim InRoom2020(gintRoom + 1) 'PUSH 2022/05/02    ver 1.20.8
        ReDim HnRoom2020(gintRoom + 1) 'PUSH 2022/05/02    ver 1.20.8
        Call InitTbINand2(InRoom2020)
        Call InitTbINand2(HnRoom2020)
        ' Room tables follow the same layout and copy rule as the class tables.
        intHnRoom = gintRoom
        For j = 0 To gintRoom
            For x = 0 To gintDay
                For y = 0 To gintHour
                    Input(fileP, InRoom2020(j).DDHH(x)(y).intNum(0))
                    For i = 0 To InRoom2020(j).DDHH(x)(y).intNum(0)
                        Input(fileP, InRoom2020(j).DDHH(x)(y).intNum(i))
                        Input(fileP, InRoom2020(j).DDHH(x)(y).intKnum(i))
                        Input(fileP, InRoom2020(j).DDHH(x)(y).intJnum(i))
                        Input(fileP, InRoom2020(j).DDHH(x)(y).intHOPT(i))
                    Next i
                    Input(fileP, InRoom2020(j).DDHH(x)(y).iBADCount)
                    Input(fileP, InRoom2020(j).DDHH(x)(y).iBadFLG1)
                    Input(fileP, InRoom2020(j).DDHH(x)(y).iBadFLG2)
                    Input(fileP, InRoom2020(j).DDHH(x)(y).iBadFLG3)
                    Input(fileP, InRoom2020(j).DDHH(x)(y).iBadFLG4)
                    Input(fileP, InRoom2020(j).DDHH(x)(y).iBadFLG5)
                Next y
            Next x
            HnRoom2020(j) = tINClones(InRoom2020(j))
        Next j

        Input(fileP, Dummyline)
        Input(fileP, nok)
        If Dummyline <> "J-Lesson:" Then
            Err.Raise(1099)
        End If


        '事前整備アルゴリズムにおける 講座の分析テーブル
        ReDim InLesson2020(gintLesson + 1) 'PUSH 2022/05/02    ver 1.20.8
        ' Lessons have only the working table; no copy table or Hn count is kept for them.
        Call InitTbINand2(InLesson2020)
        For j = 0 To gintLesson
            For x = 0 To gintDay
                For y = 0 To gintHour
                    Input(fileP, InLesson2020(j).DDHH(x)(y).intNum(0))
                    For i = 0 To InLesson2020(j).DDHH(x)(y).intNum(0)
                        Input(fileP, InLesson2020(j).DDHH(x)(y).intNum(i))
                        Input(fileP, InLesson2020(j).DDHH(x)(y).intKnum(i))
                        Input(fileP, InLesson2020(j).DDHH(x)(y).intJnum(i))
                        Input(fileP, InLesson2020(j).DDHH(x)(y).intHOPT(i))
                    Next i
                    Input(fileP, InLesson2020(j).DDHH(x)(y).iBADCount)
                    Input(fileP, InLesson2020(j).DDHH(x)(y).iBadFLG1)
                    Input(fileP, InLesson2020(j).DDHH(x)(y).iBadFLG2)
                    Input(fileP, InLesson2020(j).DDHH(x)(y).iBadFLG3)
                    Input(fileP, InLesson2020(j).DDHH(x)(y).iBadFLG4)
                    Input(fileP, InLesson2020(j).DDHH(x)(y).iBadFLG5)
                Next y
            Next x
        Next j

        Input(fileP, Dummyline)
        Input(fileP, nok)
        If Dummyline <> "J-Teach:" Then
            Err.Raise(1099)
        End If


        '事前整備アルゴリズムにおける 教員の分析テーブル
        ReDim InTeach2020(gintTeach + 1) 'PUSH 2022/05/02    ver 1.20.8
        ReDim HnTeach2020(gintTeach + 1) 'PUSH 2022/05/02    ver 1.20.8
        Call InitTbINand2(InTeach2020)
        Call InitTbINand2(HnTeach2020)
        ' Run on every session here, after the teacher tables are initialised and before their
        ' contents are read.
        Call Array.ForEach(JUGYO, Sub(s) fstrJUGYONMConvert0(s))
        intHnTeach = gintTeach
        For j = 0 To gintTeach
            For x = 0 To gintDay
                For y = 0 To gintHour
                    Input(fileP, InTeach2020(j).DDHH(x)(y).intNum(0))
                    For i = 0 To InTeach2020(j).DDHH(x)(y).intNum(0)
                        Input(fileP, InTeach2020(j).DDHH(x)(y).intNum(i))
                        Input(fileP, InTeach2020(j).DDHH(x)(y).intKnum(i))
                        Input(fileP, InTeach2020(j).DDHH(x)(y).intJnum(i))
                        Input(fileP, InTeach2020(j).DDHH(x)(y).intHOPT(i))
                    Next i
                    Input(fileP, InTeach2020(j).DDHH(x)(y).iBADCount)
                    Input(fileP, InTeach2020(j).DDHH(x)(y).iBadFLG1)
                    Input(fileP, InTeach2020(j).DDHH(x)(y).iBadFLG2)
                    Input(fileP, InTeach2020(j).DDHH(x)(y).iBadFLG3)
                    Input(fileP, InTeach2020(j).DDHH(x)(y).iBadFLG4)
                    Input(fileP, InTeach2020(j).DDHH(x)(y).iBadFLG5)
                Next y
            Next x
            ' Teachers are copied with tIN2Clones rather than the tINClones used for classes and
            ' rooms.
            HnTeach2020(j) = tIN2Clones(InTeach2020(j))
        Next j

        ' The file is closed before the arrays below are resized.
        FileClose(fileP)

        ' These arrays are re-created without Preserve, so previous print and selection settings
        ' are cleared to defaults and sized one past each new count.
        ReDim WKintPrnOptTeach(gintTeach + 1)
        ReDim WKintPrnOptClass(gintClass + 1)
        ReDim WKintPrnOptRoom(gintRoom + 1)
        ReDim WKintPrnOptLesson(gintLesson + 1)
        ReDim gintPrnOptTeach(gintTeach + 1)
        ReDim gintPrnOptTeach2(gintTeach + 1)
        ReDim gintPrnOptClass(gintClass + 1)
        ReDim gintPrnOptRoom(gintRoom + 1)
        ReDim gintPrnOptLesson(gintLesson + 1)
        ReDim gintPrnOptSentaku(gintSJyugyo + 1)
        ReDim gintSELClass(gintClass + 1)
        ReDim gintSELRoom(gintRoom + 1)
        ReDim gintSELLesson(gintLesson + 1)
        ReDim gintSELTeach(gintTeach + 1)  'push 4.18

        'ファイルを読み込んだ時点での担任マザーの設定
        If gintClass > 0 And gintTeach > 0 Then
            'PUSH 2019/10/14
            For i = 1 To gintClass
                sTanninSet(i)
            Next i
        End If

        ' If the loaded path equals the saved-path setting (default: application path plus the
        ' auto-backup file name), the user is warned to save under a new name at once.
        If FileName = GetSetting("belneDexT", "OPTION", "SAVEPATH", GetSetting("belneDexT", "USER", "AplPath", ".\") + "自動バックアップ.ide") Then MsgBox(("バックアップファイルからデータを読み込みました。この後、すぐに「名前を変えて保存」を行って下さい。"), MsgBoxStyle.Exclamation, "注意")

        fibusy = False
        Exit Function

ErrorHandler:
        fibusy = False
        ' The error number is the return value unless a Retry below resets it to 0 before
        ' resuming.
        funGetIdeFile3 = Err.Number

        ' Enter Error Handling Routine.
        Select Case Err.Number
            Case 53 ' ファイルがありません
                ' Most file errors reset gstrDESTPATH to gstrDataFileName; the 1098 and 1099
                ' format errors leave it as it is.
                gstrDESTPATH = gstrDataFileName
                Msg = MsgBox(("指定されたファイルが見つかりません。"), MsgBoxStyle.Exclamation, "エラー")
            Case 55 ' ファイルが開かれています
                gstrDESTPATH = gstrDataFileName
                Msg = MsgBox(("指定されたファイルが使用中か、指定したフォルダが見つかりません。保存をやり直してください。"), MsgBoxStyle.Exclamation, "エラー")
            Case 57 ' デバイス I/O エラー
                gstrDESTPATH = gstrDataFileName
                Msg = MsgBox(("デバイス I/O エラーが起きました。他のディスクを指定して、やり直してください。"), MsgBoxStyle.Exclamation, "エラー")
            Case 61 ' ディスク容量不足
                gstrDESTPATH = gstrDataFileName
                Msg = MsgBox(("ディスクの空き容量が不足しています。"), MsgBoxStyle.Exclamation, "エラー")
            Case 62 ' 読み込みデータ壊れ
                gstrDESTPATH = gstrDataFileName
                Msg = MsgBox(("時間割データが壊れています。正しく読み込めませんでした。"), MsgBoxStyle.Exclamation, "エラー")
            Case 68, 71 ' ドライブの準備ができてません。
                gstrDESTPATH = gstrDataFileName
                ' OkCancel Or YesNo is style value 5, the Retry/Cancel button set, so Retry can be
                ' chosen and Resume re-runs the statement that failed.
                If MsgBox(("ディスクの準備ができていません。"),
                 MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    funGetIdeFile3 = 0
                    Resume
                End If
            Case 70 ' ドライブの準備ができていません
                gstrDESTPATH = gstrDataFileName
                If MsgBox(("ディスクが準備されていません。"),
                 MsgBoxStyle.OkCancel Or MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    funGetIdeFile3 = 0
                    Resume
                End If
            ' Raised when a section tag does not match what is expected at that point in the file.
            Case 1099
                Msg = MsgBox(("指定されたファイルは、データが壊れているか、イデアのＡＩ時間割 のファイルではありません。読み込むことができません。"), MsgBoxStyle.Exclamation, "エラー")
            ' Raised when the first field is not the format marker.
            Case 1098
                Msg = MsgBox(("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。"), MsgBoxStyle.Exclamation, "エラー")
            Case 75, 76 ' パスの指定が無効です。
                gstrDESTPATH = gstrDataFileName
                Msg = MsgBox(("パスまたはフォルダが無効です。"), MsgBoxStyle.Exclamation, "エラー")
            Case Else
                Msg = MsgBox(("読み込み中にエラーが起きました。データを正しく読み込めませんでした。"), MsgBoxStyle.Exclamation, "エラー")
                gstrDESTPATH = gstrDataFileName
        End Select

        ' fileP stays 0 when the error came before FreeFile, for example in subSetOptReg, so no
        ' close is tried then.
        If fileP > 0 Then FileClose(fileP)
        fibusy = False
        Exit Function

    End Function

End Module

' Saves the timetable project, held in module-level arrays, as a positional Shift-JIS text file.
' It writes a header and option block first, then record sections for classes, rooms, lessons,
' teachers, SJYUGYO entries and JUGYO entries, and last the per-day, per-hour grids for class,
' room, lesson and teacher. Each section opens with a quoted tag and its upper index, and its loop
' runs from 0 up to that index inclusive. Before each record is written, some values are pushed
' into its iOPT block, so saving also changes memory. The jd flag blocks re-entry, and PROC_ERR
' handles denied access, silent retries and error messages.
#Region "Imports"
Imports System.IO
Imports System.Text
#End Region
Partial Module ketugou
#Region " funBunIdexFile - Indexファイル書き込み処理"
    '************************************************************************************************
    '機能      :Indexファイルを書き込む
    '返り値    :0=正常終了 0以外=異常終了
    '機能説明  :
    '備考      :
    '************************************************************************************************
    Public Function funBunIdexFile(ByRef FileName As String, Optional ByVal Backup As Boolean = False) As Integer
        ' Writes the whole project as Shift-JIS text. It returns 1 when it is skipped by the busy
        ' flag or a missing folder or cancelled, 0 on success, and Err.Number after a reported error.
        Dim lngID As Integer, lngOPTID As Integer, jj As Integer, ii As Integer, j As Integer, i As Integer, k As Integer
        ' juIdxReWr is the record index reused by every section loop; js walks sub-entries such as
        ' CRLT rows, assignments and grid rows.
        Dim juIdxCal As Integer, juIdxReWr As Integer, js As Integer
        Dim strxTemp As String
        Dim streamSAVE As StreamWriter
        Dim strMirai As String = ""
        ' Counts silent retries in PROC_ERR. It is local, so each call starts again at zero.
        Dim ErrCount As Short = 0
        ' Set to 1 before the busy check so that both early exits report a skipped save.
        funBunIdexFile = 1


        '======================================================================
        '排他処理
        '======================================================================
        '---v32---
        If jd = True Then
            '終了
            Exit Function
        End If
        ' Set only after the check passes. Every later exit path clears it again, including cancel
        ' and error exits.
        jd = True

        ' The folder is checked before the file is opened, so a missing folder ends here with a
        ' message and 1, without going through PROC_ERR.
        If Not Directory.Exists(Path.GetDirectoryName(FileName)) Then
            MsgBox("保存先のフォルダを参照できません。指定しなおしてください。")
            jd = False
            Exit Function
        End If

        ' From here on, errors go to PROC_ERR. The result is set to 0 and only changes if an error
        ' ends in a cancel or in the error report below.
        On Error GoTo PROC_ERR
        funBunIdexFile = 0
        lngOPTID = FreeFile()
        ' Append is False, so an existing file is overwritten from the start.
        streamSAVE = New StreamWriter(FileName, False, System.Text.Encoding.GetEncoding("shift_jis"))
        ' Lines end in CR LF whatever the system's own line end: the readers split on it.
        streamSAVE.NewLine = vbCrLf
        '====================================================== ヘッダー部分

        streamSAVE.WriteLine("2021," & gintFileState)
        '２行目
        streamSAVE.WriteLine("")
        '３行目
        streamSAVE.WriteLine("2000,0,0,""" & String.Format("{0:yyyy/MM/dd}", Today) & """,""" & String.Format("{0:HH:mm:ss}", Now) & """," & 0) '2014-09-20

        ' The HEAD: and OPTION: tags each carry a trailing 0 in the place where the later section
        ' tags carry their upper index.
        streamSAVE.WriteLine("""HEAD:""," & 0)


        ' Writes school values 1 to 6 and then the quoted name; index 0 of MintGakko is not saved.
        streamSAVE.WriteLine(CStr(MintGakko(1)) _
          & "," & MintGakko(2) & "," & MintGakko(3) _
          & "," & MintGakko(4) & "," & MintGakko(5) _
          & "," & MintGakko(6) & "," & """" & MstrGName & """")
        streamSAVE.WriteLine("""" & MstrJName & """," & CStr(MintHiruyasumi))
        '月曜の名前⌒～(空白か文字)
        strxTemp = MintDay.ToString
        ' Writes the count first and then quoted names for days 1..MintDay. For example, MintDay=5
        ' gives 5 followed by five quoted names, and day 0 has no name here.
        For i = 1 To MintDay
            strxTemp = strxTemp & ",""" & MstrDay(i) & """"
        Next i
        streamSAVE.WriteLine(strxTemp)
        '１限の名前
        strxTemp = MintHour.ToString
        ' Writes hour names in the same count-then-names form, for hours 1..MintHour.
        For i = 1 To MintHour
            strxTemp = strxTemp & ",""" & MstrHour(i) & """"
        Next i
        streamSAVE.WriteLine(strxTemp)
        'クラスの名前範囲
        streamSAVE.WriteLine("""" & fstrMiNMComp(MintKihon) & """")
        streamSAVE.WriteLine("""OPTION:""," & 0)
        streamSAVE.WriteLine("")
        streamSAVE.WriteLine("")

        'インデックス数
        streamSAVE.WriteLine(MintOPTKamMAX)
        ' The upper index is written first, then MintOPTKamMAX+1 rows of four values. For example,
        ' a value of 2 gives rows 0, 1 and 2.
        For juIdxCal = 0 To MintOPTKamMAX
            streamSAVE.WriteLine(CStr(MintOPTKam(0, juIdxCal)) & "," & CStr(MintOPTKam(1, juIdxCal)) & "," & CStr(MintOPTKam(2, juIdxCal)) & "," & CStr(MintOPTKam(3, juIdxCal)))
        Next juIdxCal
        '「差合」「ABC」「同時登録」「最大可能数」「連続授業上限」「午前６限指定」「総連続」「１日時間数」「１週時間数」
        streamSAVE.WriteLine(CStr(gintSIKO) & "," & CStr(gintABC) & "," & CStr(gintONAJI) _
        & "," & CStr(gintOPTMAX) & "," & CStr(gintOPTREN) & "," & CStr(gintOPTGOZEN) & "," & CStr(gintOPTYOKO + (gintTCLSRen * 100)) & "," & CStr(gintOPT1JKN) & "," & CStr(gintOPT1JKI))
        '「空き時間有り？」「連続の間の空き可能」「担当クラスの単独コマにするか」「そのままロック」NOT EDITABLE「講座の整合」「転入生可」「転入生受入クラス検査するか」
        streamSAVE.WriteLine(CStr(prin.gintOBIFLG) _
        & "," & gintOPTRENBRK & "," & gintTeachMASK _
        & "," & """" & fstrMiNMComp(gintMASK))
        '----------------
        '「学年、クラス自動マスク作成時に、何年生を登録するか」「H.A系部活の時、ＣのＣの名前特別取扱いをするか」
        '「講座の場合、担任クラス以外の自校生徒数をいいかげん計算にするか」「教科担任重複担任は、コマ数を１としてカウントする」
        streamSAVE.WriteLine(CStr(gintAutoNUM) _
         & "," & gintLCNT & "," & gintTEIANColor & "," & gintJColorFlg)

        'クラス データ not EDITABLE-------------------------------
        streamSAVE.WriteLine("""CLASS:""," & MintClass)
        ' Element 0 holds the global class colour flag, so the flag is saved through the same
        ' record path as real classes.
        MClass(0).lngColor = gintCColorFlg
        ' Each class takes exactly five lines: names, room/length/attributes, lock plus option
        ' string, and two blanks. The layout is positional, so this count must not change.
        For juIdxReWr = 0 To MintClass
            '----v18.02---
            If MClass(juIdxReWr).optMASK = 1 Then
                ' optMASK 1 is stored as 2 in slot (0,7) of the option block and any other value
                ' as 0. This must happen before the block is turned into text below.
                MClass(juIdxReWr).iOPT.iNM(0, 7) = 2
            Else
                MClass(juIdxReWr).iOPT.iNM(0, 7) = 0
            End If
            ' Called before fstrMiNMComp on the same iOPT, so anything it stores there is part of
            ' the saved option string.
            olColorJunCONV(MClass(juIdxReWr).iOPT, MClass(juIdxReWr).lngColor, MClass(juIdxReWr).intPRTJun)
            ' Names use fstrCRcut with 0 and the school field uses 6. The same argument pairs
            ' appear in every section that writes these fields.
            streamSAVE.WriteLine(MClass(juIdxReWr).intNum & ",""" & fstrCRcut(MClass(juIdxReWr).strName, 0) & """,""" _
                    & fstrCRcut(MClass(juIdxReWr).strName1, 0) & """,""" & fstrCRcut(MClass(juIdxReWr).strName2, 0) _
                    & """,""" & fstrCRcut(MClass(juIdxReWr).strsCHOOL, 6) & """")
            streamSAVE.WriteLine(MClass(juIdxReWr).intRoom & "," & MClass(juIdxReWr).intLEN _
                    & ",""" & MClass(juIdxReWr).strZoku1 & """,""" & MClass(juIdxReWr).strZoku2 _
                    & """,""" & MClass(juIdxReWr).strZoku3 & """")
            streamSAVE.WriteLine(CStr(MClass(juIdxReWr).iLock) & ",""" & fstrMiNMComp(MClass(juIdxReWr).iOPT) & """")
            streamSAVE.WriteLine("")
            streamSAVE.WriteLine("")
        Next juIdxReWr
        'クラス データ not EDITABLE End --------------------

        'ROOM データ not EDITABLE-------------------------------
        streamSAVE.WriteLine("""ROOM:""," & MintRoom)
        ' Element 0 carries the room colour flag. Rooms use the class record layout but have no
        ' mask step.
        MRoom(0).lngColor = gintRColorFlg
        For juIdxReWr = 0 To MintRoom
            olColorJunCONV(MRoom(juIdxReWr).iOPT, MRoom(juIdxReWr).lngColor, MRoom(juIdxReWr).intPRTJun)
            streamSAVE.WriteLine(MRoom(juIdxReWr).intNum & ",""" & fstrCRcut(MRoom(juIdxReWr).strName, 0) & """,""" _
                    & fstrCRcut(MRoom(juIdxReWr).strName1, 0) & """,""" & fstrCRcut(MRoom(juIdxReWr).strName2, 0) _
                    & """,""" & fstrCRcut(MRoom(juIdxReWr).strsCHOOL, 6) & """")
            streamSAVE.WriteLine(MRoom(juIdxReWr).intRoom & "," & MRoom(juIdxReWr).intLEN _
                    & ",""" & MRoom(juIdxReWr).strZoku1 & """,""" & MRoom(juIdxReWr).strZoku2 _
                    & """,""" & MRoom(juIdxReWr).strZoku3 & """")
            streamSAVE.WriteLine(CStr(MRoom(juIdxReWr).iLock) & ",""" & fstrMiNMComp(MRoom(juIdxReWr).iOPT) & """")
            streamSAVE.WriteLine("")
            streamSAVE.WriteLine("")
        Next juIdxReWr
        'ROOM データ not EDITABLE End --------------------

        'Lesson データ not EDITABLE start------------------------------------
        streamSAVE.WriteLine("""LESSON:""," & MintLesson)
        ' Element 0 carries the lesson colour flag.
        MLesson(0).lngColor = gintLColorFlg
        ' Each lesson takes five lines: the three class-style lines, one extra line of three
        ' values, and one blank.
        For juIdxReWr = 0 To MintLesson
            olColorJunCONV(MLesson(juIdxReWr).iOPT, MLesson(juIdxReWr).lngColor, MLesson(juIdxReWr).intPRTJun)
            ' Slots (0,4) to (0,8) of row 0 are overwritten from lesson fields. They are written
            ' as part of the option string, so they must be set before fstrMiNMComp runs.
            MLesson(juIdxReWr).iOPT.iNM(0, 8) = CShort(MLesson(juIdxReWr).intNOCount)       '1行目
            ' The +1 offsets shift the stored values up by one. For example, int2PerDay 0 is
            ' stored as 1 and 1 as 2; int2DayRun and int2NoAFTN are handled the same way.
            MLesson(juIdxReWr).iOPT.iNM(0, 7) = CShort(MLesson(juIdxReWr).int2PerDay + 1)   '1行目 v8.0.1->8.15.01
            MLesson(juIdxReWr).iOPT.iNM(0, 6) = CShort(MLesson(juIdxReWr).int2DayRun + 1)   '1行目 v8.0.1->8.15.01
            ' optMASK is added to itself, so 1 becomes 2 and 0 stays 0, matching the class mask
            ' mapping.
            MLesson(juIdxReWr).iOPT.iNM(0, 5) = CShort(MLesson(juIdxReWr).optMASK + MLesson(juIdxReWr).optMASK)  '1行目 v8.15.03
            MLesson(juIdxReWr).iOPT.iNM(0, 4) = CShort(MLesson(juIdxReWr).int2NoAFTN + 1)   '1行目
            streamSAVE.WriteLine(MLesson(juIdxReWr).intNum & ",""" & fstrCRcut(MLesson(juIdxReWr).strName, 0) & """,""" _
                    & fstrCRcut(MLesson(juIdxReWr).strName1, 0) & """,""" & fstrCRcut(MLesson(juIdxReWr).strName2, 0) _
                    & """,""" & fstrCRcut(MLesson(juIdxReWr).strsCHOOL, 6) & """")
            streamSAVE.WriteLine(MLesson(juIdxReWr).intRoom & "," & MLesson(juIdxReWr).intLEN _
                    & ",""" & MLesson(juIdxReWr).strZoku1 & """,""" & MLesson(juIdxReWr).strZoku2 _
                    & """,""" & MLesson(juIdxReWr).strZoku3 & """")
            streamSAVE.WriteLine(CStr(MLesson(juIdxReWr).iLock) & ",""" & fstrMiNMComp(MLesson(juIdxReWr).iOPT) & """")
            streamSAVE.WriteLine(CStr(MLesson(juIdxReWr).int2DayWKEND) & "," & MLesson(juIdxReWr).intCareAFTN & "," & MLesson(juIdxReWr).int2PDEach)
            streamSAVE.WriteLine("")
        Next juIdxReWr
        'Lesson データ not EDITABLE END------------------

        'teach データ not EDITABLE start------------------------------------
        streamSAVE.WriteLine("""TEACH:""," & MintTeach)
        ' Element 0 carries the teacher colour flag.
        MTeach(0).lngColor = gintTColorFlg
        ' Each teacher takes five lines. The second line is longer than for the other sections: it
        ' adds Zoku4 to Zoku6 and three option values, with optONAJ written as its raw value.
        For juIdxReWr = 0 To MintTeach
            olColorJunCONV(MTeach(juIdxReWr).iOPT, MTeach(juIdxReWr).lngColor, MTeach(juIdxReWr).intPRTJun)
            'これで行う
            streamSAVE.WriteLine(MTeach(juIdxReWr).intNum & ",""" & fstrCRcut(MTeach(juIdxReWr).strName, 0) & """,""" _
                    & fstrCRcut(MTeach(juIdxReWr).strName1, 0) & """,""" & fstrCRcut(MTeach(juIdxReWr).strName2, 0) _
                    & """,""" & fstrCRcut(MTeach(juIdxReWr).strsCHOOL, 6) & """")
            strMirai = "0"
            If MTeach(juIdxReWr).optONAJ = 1 Then strMirai = "1"    'v21.1.19
            streamSAVE.WriteLine(MTeach(juIdxReWr).intRoom & "," & MTeach(juIdxReWr).intLEN _
                    & ",""" & MTeach(juIdxReWr).strZoku1 & """,""" & MTeach(juIdxReWr).strZoku2 _
                    & """,""" & MTeach(juIdxReWr).strZoku3 & """,""" & MTeach(juIdxReWr).strZoku4 _
                    & """,""" & MTeach(juIdxReWr).strZoku5 & """," & MTeach(juIdxReWr).opt1JKN & "," & MTeach(juIdxReWr).optONAJ & "," & MTeach(juIdxReWr).optNJKN _
                    & ",""" & MTeach(juIdxReWr).strZoku6 & """")    'v21.1.19
            ' Holds the teacher options, then the lock and the option string. The next line adds
            ' six more option values.
            streamSAVE.WriteLine(MTeach(juIdxReWr).optRENZOK & "," & MTeach(juIdxReWr).optMAX & "," & MTeach(juIdxReWr).optMASK _
                               & "," & MTeach(juIdxReWr).iLock & ",""" & fstrMiNMComp(MTeach(juIdxReWr).iOPT) & """")
            streamSAVE.WriteLine(MTeach(juIdxReWr).optRENs & "," & MTeach(juIdxReWr).optRENBRK & "," & MTeach(juIdxReWr).opt1JKin & "," & MTeach(juIdxReWr).optGOZEN & "," & MTeach(juIdxReWr).optTCLSRen & "," & MTeach(juIdxReWr).optGakunen)
            streamSAVE.WriteLine("")
        Next juIdxReWr
        'teach データ not EDITABLE END------------------
        'SENTAKU データ not EDITABLE start------------------------------------
        streamSAVE.WriteLine("""SJYUGYO:""," & MintSJyugyo)
        ' Element 0 carries the SJYUGYO colour flag.
        MSentaku(0).lngColor = gintSColorFlg
        For juIdxReWr = 0 To MintSJyugyo
            olColorJunCONV(MSentaku(juIdxReWr).iOPT, MSentaku(juIdxReWr).lngColor, MSentaku(juIdxReWr).intPRTJun)
            streamSAVE.WriteLine(MSentaku(juIdxReWr).intNum & ",""" & fstrCRcut(MSentaku(juIdxReWr).strName, 0) & """,""" _
                    & fstrCRcut(MSentaku(juIdxReWr).strName1, 0) & """,""" & fstrCRcut(MSentaku(juIdxReWr).strName2, 0) & """")
            streamSAVE.WriteLine(CStr(MSentaku(juIdxReWr).iLock) & ",""" & fstrMiNMComp(MSentaku(juIdxReWr).iOPT) & """")
            ' Writes the CRLT upper index, then intCRLTMAX+1 groups of three lines: numbers, flag
            ' string and padded names.
            streamSAVE.WriteLine(MSentaku(juIdxReWr).intCRLTMAX)    'Ver28.0 Class13

            For js = 0 To MSentaku(juIdxReWr).intCRLTMAX
                ' Pads jFlg with spaces to at least 33 characters (indexes 0..32) and stores the
                ' result back in memory. PadRight only lengthens, so longer flags are kept whole.
                MSentaku(juIdxReWr).CRLT(js).jFlg = New String(MSentaku(juIdxReWr).CRLT(js).jFlg).PadRight(33).ToCharArray    'v25.2
                'v25.2 sub change
                streamSAVE.WriteLine(CStr(MSentaku(juIdxReWr).CRLT(js).intC) & "," & CStr(MSentaku(juIdxReWr).CRLT(js).intL) _
                   & "," & CStr(MSentaku(juIdxReWr).CRLT(js).intR) & "," & CStr(MSentaku(juIdxReWr).CRLT(js).intT) & "," & CStr(MSentaku(juIdxReWr).CRLT(js).intG))
                streamSAVE.WriteLine(New String(MSentaku(juIdxReWr).CRLT(js).jFlg))
                ' Each name is padded to at least 16 characters inside its quotes.
                streamSAVE.WriteLine("""" & MSentaku(juIdxReWr).JName(js).PadRight(16) & """,""" & MSentaku(juIdxReWr).JName1(js).PadRight(16) & """,""" & MSentaku(juIdxReWr).JName2(js).PadRight(16) & """")
                '---v29.0.2---
            Next js
            ' The group flag comes from the Sentaku array. CInt(True) is -1 in VB, so multiplying
            ' by -1 writes 1 for True and 0 for False.
            streamSAVE.WriteLine(CStr(MSentaku(juIdxReWr).numMAX) & "," & CStr(MSentaku(juIdxReWr).intGroupMax) & "," & CStr(CInt(Sentaku(juIdxReWr).bolGroupEnabled) * -1))
            streamSAVE.WriteLine(MSentaku(juIdxReWr).FileState)

            ' Marks the start of the assignment rows for this entry.
            streamSAVE.WriteLine("")
            ' Assignments run from 1 to numMAX, so numMAX 0 writes no rows and index 0 is never
            ' saved.
            For js = 1 To MSentaku(juIdxReWr).numMAX
                streamSAVE.WriteLine(CStr(MSentaku(juIdxReWr).intDnum(js)) & "," & CStr(MSentaku(juIdxReWr).intHnum(js)) _
                & "," & CStr(MSentaku(juIdxReWr).intHOPT(js)) & "," & CStr(MSentaku(juIdxReWr).intJnum(js)) _
                & "," & CStr(MSentaku(juIdxReWr).intKnum(js)))
            Next js
        Next juIdxReWr
        'SENTAKU データ not EDITABLE END------------------

        '固定専用
        'JYUGYO データ not EDITABLE start------------------------------------
        streamSAVE.WriteLine("""JUGYO:""," & MintJyugyo)
        ' JUGYO records save only CRLT(0). Its flag is written quoted on the numbers line, not on
        ' a line of its own as in SJYUGYO.
        For juIdxReWr = 0 To MintJyugyo
            streamSAVE.WriteLine(MJUGYO(juIdxReWr).intNum & ",""" & fstrCRcut(MJUGYO(juIdxReWr).strName, 0) & """,""" _
                    & fstrCRcut(MJUGYO(juIdxReWr).strName1, 0) & """,""" & fstrCRcut(MJUGYO(juIdxReWr).strName2, 0) & """")
            streamSAVE.WriteLine(CStr(MJUGYO(juIdxReWr).iLock) & ",""" & fstrMiNMComp(MJUGYO(juIdxReWr).iOPT) & """")
            ' Makes jFlg exactly 33 elements. ReDim Preserve cuts longer arrays, and slots it adds
            ' hold the default Char ChrW(0), not spaces.
            ReDim Preserve MJUGYO(juIdxReWr).CRLT(0).jFlg(32)
            'v25.2 sub change()
            streamSAVE.WriteLine(CStr(MJUGYO(juIdxReWr).CRLT(0).intC) & "," & CStr(MJUGYO(juIdxReWr).CRLT(0).intL) _
               & "," & CStr(MJUGYO(juIdxReWr).CRLT(0).intR) & "," & CStr(MJUGYO(juIdxReWr).CRLT(0).intT) & ",""" & New String(MJUGYO(juIdxReWr).CRLT(0).jFlg) & """")
            ' numMAX controls the assignment rows below, which, as for SJYUGYO, run from 1 to
            ' numMAX.
            streamSAVE.WriteLine(MJUGYO(juIdxReWr).numMAX)
            streamSAVE.WriteLine(MJUGYO(juIdxReWr).FileState)
            streamSAVE.WriteLine("")
            For js = 1 To MJUGYO(juIdxReWr).numMAX
                streamSAVE.WriteLine(CStr(MJUGYO(juIdxReWr).intDnum(js)) & "," & CStr(MJUGYO(juIdxReWr).intHnum(js)) _
                & "," & CStr(MJUGYO(juIdxReWr).intHOPT(js)) & "," & CStr(MJUGYO(juIdxReWr).intJnum(js)) _
                & "," & CStr(MJUGYO(juIdxReWr).intKnum(js)))
            Next js
        Next juIdxReWr
        'JYUGYO データ not EDITABLE END------------------
        'J-CLASS----------------------
        streamSAVE.WriteLine("""J-CLASS:""," & MintClass)
        ' Each class writes (MintDay+1)*(MintHour+1) cells, day 0 and hour 0 included. For
        ' example, 5 days and 6 hours give 6*7=42 cells.
        For juIdxReWr = 0 To MintClass
            For jj = 0 To MintDay
                For ii = 0 To MintHour
                    ' The count line is intNum(0). The loop below starts at js=0, so it writes
                    ' count+1 rows, and the first row repeats the count. For example, count 2
                    ' writes rows 0, 1 and 2.
                    streamSAVE.WriteLine(MInClass2020(juIdxReWr).DDHH(jj)(ii).intNum(0))

                    For js = 0 To MInClass2020(juIdxReWr).DDHH(jj)(ii).intNum(0)
                        streamSAVE.WriteLine(CStr(MInClass2020(juIdxReWr).DDHH(jj)(ii).intNum(js)) & "," & CStr(MInClass2020(juIdxReWr).DDHH(jj)(ii).intKnum(js)) & "," & CStr(MInClass2020(juIdxReWr).DDHH(jj)(ii).intJnum(js)) & "," & CStr(MInClass2020(juIdxReWr).DDHH(jj)(ii).intHOPT(js)))
                    Next js

                    ' Each cell ends with one line of six values: the bad count and five flags.
                    streamSAVE.WriteLine(MInClass2020(juIdxReWr).DDHH(jj)(ii).iBADCount & "," & MInClass2020(juIdxReWr).DDHH(jj)(ii).iBadFLG1 & "," & MInClass2020(juIdxReWr).DDHH(jj)(ii).iBadFLG2 & "," & MInClass2020(juIdxReWr).DDHH(jj)(ii).iBadFLG3 & "," & MInClass2020(juIdxReWr).DDHH(jj)(ii).iBadFLG4 & "," & MInClass2020(juIdxReWr).DDHH(jj)(ii).iBadFLG5)
                Next ii
            Next jj
        Next juIdxReWr
        'J-Room-----------------------
        streamSAVE.WriteLine("""J-Room:""," & MintRoom)
        ' Room grids use the same cell layout as the class grids.
        For juIdxReWr = 0 To MintRoom
            For jj = 0 To MintDay
                For ii = 0 To MintHour
                    streamSAVE.WriteLine(MInRoom2020(juIdxReWr).DDHH(jj)(ii).intNum(0))
                    For js = 0 To MInRoom2020(juIdxReWr).DDHH(jj)(ii).intNum(0)
                        streamSAVE.WriteLine(CStr(MInRoom2020(juIdxReWr).DDHH(jj)(ii).intNum(js)) & "," & CStr(MInRoom2020(juIdxReWr).DDHH(jj)(ii).intKnum(js)) & "," & CStr(MInRoom2020(juIdxReWr).DDHH(jj)(ii).intJnum(js)) & "," & CStr(MInRoom2020(juIdxReWr).DDHH(jj)(ii).intHOPT(js)))
                    Next js
                    streamSAVE.WriteLine(MInRoom2020(juIdxReWr).DDHH(jj)(ii).iBADCount & "," & MInRoom2020(juIdxReWr).DDHH(jj)(ii).iBadFLG1 & "," & MInRoom2020(juIdxReWr).DDHH(jj)(ii).iBadFLG2 & "," & MInRoom2020(juIdxReWr).DDHH(jj)(ii).iBadFLG3 & "," & MInRoom2020(juIdxReWr).DDHH(jj)(ii).iBadFLG4 & "," & MInRoom2020(juIdxReWr).DDHH(jj)(ii).iBadFLG5)
                Next ii
            Next jj
        Next juIdxReWr
        'lesson----------------------
        streamSAVE.WriteLine("""J-Lesson:""," & MintLesson)
        ' Lesson grids use the same cell layout.
        For juIdxReWr = 0 To MintLesson
            For jj = 0 To MintDay
                For ii = 0 To MintHour
                    streamSAVE.WriteLine(MInLesson2020(juIdxReWr).DDHH(jj)(ii).intNum(0))
                    For js = 0 To MInLesson2020(juIdxReWr).DDHH(jj)(ii).intNum(0)
                        streamSAVE.WriteLine(CStr(MInLesson2020(juIdxReWr).DDHH(jj)(ii).intNum(js)) & "," & CStr(MInLesson2020(juIdxReWr).DDHH(jj)(ii).intKnum(js)) & "," & CStr(MInLesson2020(juIdxReWr).DDHH(jj)(ii).intJnum(js)) & "," & CStr(MInLesson2020(juIdxReWr).DDHH(jj)(ii).intHOPT(js)))
                    Next js
                    streamSAVE.WriteLine(MInLesson2020(juIdxReWr).DDHH(jj)(ii).iBADCount & "," & MInLesson2020(juIdxReWr).DDHH(jj)(ii).iBadFLG1 & "," & MInLesson2020(juIdxReWr).DDHH(jj)(ii).iBadFLG2 & "," & MInLesson2020(juIdxReWr).DDHH(jj)(ii).iBadFLG3 & "," & MInLesson2020(juIdxReWr).DDHH(jj)(ii).iBadFLG4 & "," & MInLesson2020(juIdxReWr).DDHH(jj)(ii).iBadFLG5)
                Next ii
            Next jj
        Next juIdxReWr
        'Teach----------------------
        streamSAVE.WriteLine("""J-Teach:""," & MintTeach)
        ' Teacher grids use the same cell layout, and they are the last data in the file.
        For juIdxReWr = 0 To MintTeach
            For jj = 0 To MintDay
                For ii = 0 To MintHour
                    streamSAVE.WriteLine(MInTeach2020(juIdxReWr).DDHH(jj)(ii).intNum(0))
                    For js = 0 To MInTeach2020(juIdxReWr).DDHH(jj)(ii).intNum(0)
                        streamSAVE.WriteLine(CStr(MInTeach2020(juIdxReWr).DDHH(jj)(ii).intNum(js)) & "," & CStr(MInTeach2020(juIdxReWr).DDHH(jj)(ii).intKnum(js)) & "," & CStr(MInTeach2020(juIdxReWr).DDHH(jj)(ii).intJnum(js)) & "," & CStr(MInTeach2020(juIdxReWr).DDHH(jj)(ii).intHOPT(js)))
                    Next js
                    streamSAVE.WriteLine(MInTeach2020(juIdxReWr).DDHH(jj)(ii).iBADCount & "," & MInTeach2020(juIdxReWr).DDHH(jj)(ii).iBadFLG1 & "," & MInTeach2020(juIdxReWr).DDHH(jj)(ii).iBadFLG2 & "," & MInTeach2020(juIdxReWr).DDHH(jj)(ii).iBadFLG3 & "," & MInTeach2020(juIdxReWr).DDHH(jj)(ii).iBadFLG4 & "," & MInTeach2020(juIdxReWr).DDHH(jj)(ii).iBadFLG5)

                Next ii
            Next jj
        Next juIdxReWr

        '後始末
        streamSAVE.Close()
        '内部専用 
        gSavedDate = Today
        ' The save time is recorded only after Close has flushed the file.
        gSavedTime = Now
        ' The update flag is reset only when the written path differs from gstrSavePath; saving to
        ' that same path leaves it as it is.
        If FileName <> gstrSavePath Then
            gintUpdateFlg = 0
        End If
        jd = False
        Exit Function
PROC_ERR:
        ' Access denial is handled apart from the numbered runtime errors and never goes through
        ' the silent retries below.
        If TypeOf Err.GetException() Is UnauthorizedAccessException Then
            ' Access denied.
            If FileName <> gstrSavePath Then
                ' A new folder is offered only when FileName differs from gstrSavePath. Otherwise,
                ' or if the user picks Cancel, the save ends with 1.
                If MsgBox("このフォルダにアクセス権限がありません。" + vbCrLf + "保存先を変更しますか？", MsgBoxStyle.OkCancel, "ミナトのＡＩ時間割 2021 Pro 体験版　") = MsgBoxResult.Ok Then
                    gstrDataFileName = Path.GetFileName(FileName)
                    ' The chosen file's name is kept, and the desktop is offered as the starting
                    ' folder in the path prompt.
                    gstrDataPathName = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\"
                    FileName = fstrGetPathName(-2, Path.Combine(gstrDataPathName, gstrDataFileName))
                    ' A blank result from the prompt ends the save with 1, and jd is released.
                    If FileName = "" Then
                        MsgBox("保存がキャンセルされました。", MsgBoxStyle.OkOnly, "ミナトのＡＩ時間割 2021 Pro 体験版　")
                        funBunIdexFile = 1
                        jd = False
                        Exit Function
                    End If
                    ' Splits the chosen path and combines it again, so the globals hold its folder
                    ' and name. FileName is ByRef, so the caller also sees the new path.
                    gstrDataFileName = Path.GetFileName(FileName)
                    gstrDataPathName = Path.GetDirectoryName(FileName)
                    FileName = Path.Combine(gstrDataPathName, gstrDataFileName)
                    ' Resume repeats the statement that failed. When the constructor above was the
                    ' denied call, it opens the new file, and a new file that is denied too comes
                    ' back here.
                    Resume
                End If
            End If
            ' Reached when the redirect is declined or not offered.
            MsgBox("保存がキャンセルされました。", MsgBoxStyle.OkOnly, "ミナトのＡＩ時間割 2021 Pro 体験版　")
            funBunIdexFile = 1
            jd = False
            Exit Function
        End If
        ' Display error.
        funBunIdexFile = Err.Number
        '-----v1.0付近-----
        If ErrCount < 5 Then
            ' Up to five errors per call resume silently. The count is not reset after a retry
            ' that works, so the sixth error in the call reaches the messages.
            ErrCount = ErrCount + 1
            Resume
        End If
        ' Each case stores gstrDataFileName in gstrDESTPATH and shows its own message. The result
        ' keeps Err.Number unless a retry is chosen.
        Select Case Err.Number
            Case 53
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが見つかりません。保存をやり直してください。", vbExclamation + vbOKOnly, "エラー")
            Case 55
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。保存をやり直してください。", vbExclamation + vbOKOnly, "エラー")
            Case 57
                gstrDESTPATH = gstrDataFileName
                MsgBox("デバイス I/O エラーが起きました。他のディスクを指定して、保存をやり直してください。", vbExclamation + vbOKOnly, "エラー")
            Case 61
                gstrDESTPATH = gstrDataFileName
                MsgBox("ディスクの空き容量が不足しています。保存をやり直してください。", vbExclamation + vbOKOnly, "エラー")
            Case 70
                gstrDESTPATH = gstrDataFileName
                Select Case MsgBox("ディスクに書き込みできません。", vbRetryCancel + vbExclamation, "エラー")
                    ' Retry sets the result back to 0 and repeats the failed statement. Cancel
                    ' falls through to the shared close-and-exit code below.
                    Case vbRetry
                        funBunIdexFile = 0
                        Resume
                End Select
            Case 71, 68
                gstrDESTPATH = gstrDataFileName
                Select Case MsgBox("ディスクの準備ができていません。", vbRetryCancel + vbExclamation, "エラー")
                    ' Retry works the same way as the case above.
                    Case vbRetry
                        funBunIdexFile = 0
                        Resume
                End Select
            Case 75, 76
                gstrDESTPATH = gstrDataFileName
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。保存をやり直してください。", vbExclamation + vbOKOnly, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、保存をやり直してください。", vbExclamation + vbOKOnly, "エラー")
                gstrDESTPATH = gstrDataFileName
                If Not streamSAVE Is Nothing Then streamSAVE.Close()
        End Select
        ' The stream is released before returning. If the constructor failed, streamSAVE is
        ' Nothing and nothing is closed.
        If Not streamSAVE Is Nothing Then streamSAVE.Close()
        ' Clears the busy flag so the next save can run.
        jd = False
        Exit Function
    End Function
#End Region


End Module

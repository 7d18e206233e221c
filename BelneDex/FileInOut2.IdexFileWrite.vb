' Saves the whole in-memory timetable to one Shift_JIS text file as comma-separated lines, grouped
' under quoted section tags: HEAD, OPTION, CLASS, ROOM, LESSON, TEACH, SJYUGYO and JUGYO, then the
' J-CLASS, J-Room, J-Lesson and J-Teach grids. The single function reads module-level settings and
' record arrays and writes them in a fixed order. Just before writing some records, it packs
' fields into their option arrays, so saving also changes that state. A busy flag blocks re-entry.
' One On Error handler either moves the save to a new path when access is denied, retries the
' failing statement, or reports the error and stops.
Imports System.IO
Imports System.Text

Partial Public Module FileInOut2
    ''' <summary>
    ''' Returns 1 when another save is running or the target folder is missing, 0 on success, and
    ''' otherwise the error number of a failure that outlasted the retries; choosing Retry resets it
    ''' to 0. FileName is ByRef, so when the user picks a new folder after an access error, the
    ''' caller sees the new path.
    ''' </summary>
    Public Function funPutIdexFile(ByRef FileName As String,
                              Optional Backup As Boolean = False) As Integer
        Dim strA As String
        Dim strB As String = ""
        Dim i, j, k As Integer
        Dim s As Integer
        Dim x, y As Integer
        Dim Counter2 As Short = 0

        ' Starts as 1 so the early exits below report that nothing was written.
        funPutIdexFile = 1

        ' PutIdexFileBusy blocks overlapping saves. Every exit path must set it back to False, or each later
        ' call returns 1 without saving.
        If PutIdexFileBusy = True Then
            Return funPutIdexFile
        End If
        PutIdexFileBusy = True

        ' Checked before the error handler is armed, so a missing folder shows a message and
        ' returns 1 without entering the retry logic.
        If Directory.Exists(Path.GetDirectoryName(FileName)) = False Then
            MsgBox("保存先のフォルダを参照できません。指定しなおしてください。")
            PutIdexFileBusy = False
            Exit Function
        End If

        On Error GoTo On_Err_Kakunin

        ' From here the result stays 0 unless the error handler stores an error number.
        funPutIdexFile = 0

        y = FreeFile()
        ' Opened with append set to False, so an existing file is truncated and rewritten; the
        ' text is Shift_JIS and must be decoded as such.
        Dim srite As New StreamWriter(FileName, False, Encoding.GetEncoding("shift_jis")) '上書き
        ' Lines end in CR LF whatever the system's own line end: funGetIdexFile splits on CR LF.
        srite.NewLine = vbCrLf

        ' The first line holds a fixed format tag and the current file state; the blank line after
        ' it is part of the layout.
        srite.WriteLine("2021," & GintFileState)
        srite.WriteLine("")

        ' "HH" is the 24-hour clock, so 15:00 is written as 15:00:00.
        srite.WriteLine("2000,0,0,""" & String.Format("{0:yyyy/MM/dd}", Today) & """,""" &
        String.Format("{0:HH:mm:ss}", Now) & """," & 0)
        ' Each section opens with a quoted tag and a number; for the record sections below that
        ' number is the highest index, not the count.
        srite.WriteLine("""HEAD:""," & 0)
        srite.WriteLine(gintGakko(1) & "," & gintGakko(2) & "," & gintGakko(3) & "," &
                         gintGakko(4) & "," & gintGakko(5) & "," & gintGakko(6) & ",""" & gstrGName & """")
        srite.WriteLine("""" & gstrJName & """," & gintHiruyasumi)
        ' The day line is the day count followed by each quoted day name from index 1, so gintDay
        ' 5 writes 5 and then five names; index 0 is not saved.
        strB = gintDay.ToString()
        For j = 1 To gintDay
            strB &= ",""" & gstrDay(j) & """"
        Next
        srite.WriteLine(strB)

        ' The hour line has the same shape as the day line, starting from index 1.
        strB = gintHour.ToString()
        For x = 1 To gintHour
            strB &= ",""" & gstrHour(x) & """"
        Next
        srite.WriteLine(strB)

        srite.WriteLine("""" & fstriNMComp(gintKihon) & """")


        ''オプションファイルの書き出し

        srite.WriteLine("""OPTION:""," & 0)
        srite.WriteLine(GSTRLHRname & "," & Gint_OPT_DAYS_ONOFF & "," & CLOPT_DAYS_ONOFF.GENERATE_SAVESTRING())
        srite.WriteLine("")

        ' Writes the upper bound, then gintOPTKamMAX+1 rows of four values, because the loop
        ' starts at 0.
        srite.WriteLine(gintOPTKamMAX)
        For x = 0 To gintOPTKamMAX
            srite.WriteLine(gintOPTKam(0, x) & "," & gintOPTKam(1, x) & "," & gintOPTKam(2, x) & "," &
                             gintOPTKam(3, x))
        Next
        ' Two settings share one field: gintOPTYOKO plus gintTCLSRen times 100, so YOKO 3 with
        ' TCLSRen 1 is written as 103. Splitting it back by division and remainder by 100 holds
        ' only while gintOPTYOKO stays below 100.
        srite.WriteLine(gintSIKO & "," & gintABC & "," & gintONAJI & "," & gintOPTMAX & "," & gintOPTREN & "," &
                       gintOPTGOZEN & "," & gintOPTYOKO + (gintTCLSRen * (100)) & "," & gintOPT1JKN & "," &
                       gintOPT1JKI & "," & gintONAJIJS & "," & gintONAJIJSEN & "," & gintNoTndm)
        srite.WriteLine(prin.gintOBIFLG & "," & gintOPTRENBRK & "," & gintTeachMASK & "," & """" & fstriNMComp(gintMASK))
        srite.WriteLine(gintAutoNUM & "," & gintLCNT & "," & gintTEIANColor & "," & gintJColorFlg)

        ''クラスファイルの書き出し

        srite.WriteLine("""CLASS:""," & gintClass)
        ' Record 0 carries the global color flag in lngColor, so the flag is copied into the array
        ' before each save and written with the records. The loop runs from 0 to gintClass, so
        ' gintClass 3 writes four records.
        Class_Renamed(0).lngColor = gintCColorFlg
        For i = 0 To gintClass
            ' optMASK is folded into iOPT.iNM(0,7) as 2 or 0 before fstriNMComp serializes iOPT,
            ' so the saved option string carries the mask.
            If Class_Renamed(i).optMASK = 1 Then
                Class_Renamed(i).iOPT.iNM(0, 7) = 2
            Else
                Class_Renamed(i).iOPT.iNM(0, 7) = 0
            End If
            ' olColorJunCONV gets the option array, color and print order before the option array
            ' is written; it runs for every record type except JUGYO.
            olColorJunCONV(Class_Renamed(i).iOPT, Class_Renamed(i).lngColor, Class_Renamed(i).intPRTJun)
            srite.WriteLine(Class_Renamed(i).intNum & ",""" & fstrCRcut(Class_Renamed(i).strName) & """,""" & fstrCRcut(Class_Renamed(i).strName1) & """,""" & fstrCRcut(Class_Renamed(i).strName2) & """,""" & fstrCRcut(Class_Renamed(i).strsCHOOL, 6) & """")
            srite.WriteLine(Class_Renamed(i).intRoom & "," & Class_Renamed(i).intLEN & ",""" & Class_Renamed(i).strZoku1 & """,""" & Class_Renamed(i).strZoku2 & """,""" & Class_Renamed(i).strZoku3 & """")
            srite.WriteLine(Class_Renamed(i).iLock & ",""" & fstriNMComp(Class_Renamed(i).iOPT) & """")
            ' Two blank lines close each class and room record; lesson and teacher records end
            ' with one.
            srite.WriteLine("")
            srite.WriteLine("")
        Next

        ''部屋ファイルの書き出し

        srite.WriteLine("""ROOM:""," & gintRoom)
        Room(0).lngColor = gintRColorFlg
        For i = 0 To gintRoom
            olColorJunCONV(Room(i).iOPT, Room(i).lngColor, Room(i).intPRTJun)
            srite.WriteLine(Room(i).intNum & ",""" & fstrCRcut(Room(i).strName) & """,""" & fstrCRcut(Room(i).strName1) & """,""" & fstrCRcut(Room(i).strName2) & """,""" & fstrCRcut(Room(i).strsCHOOL, 6) & """")
            srite.WriteLine(Room(i).intRoom & "," & Room(i).intLEN & ",""" & Room(i).strZoku1 & """,""" & Room(i).strZoku2 & """,""" & Room(i).strZoku3 & """")
            srite.WriteLine(Room(i).iLock & ",""" & fstriNMComp(Room(i).iOPT) & """")
            srite.WriteLine("")
            srite.WriteLine("")
        Next

        ''レッスンファイルの書き出し

        srite.WriteLine("""LESSON:""," & gintLesson)

        Lesson(0).lngColor = gintLColorFlg
        For i = 0 To gintLesson
            olColorJunCONV(Lesson(i).iOPT, Lesson(i).lngColor, Lesson(i).intPRTJun)
            ' Lesson settings are packed into iNM(0,4) to iNM(0,8) before the option array is
            ' written. The +1 offsets store 0 as 1, and optMASK is doubled, so a mask of 1 is
            ' stored as 2, the same value the class mask uses.
            Lesson(i).iOPT.iNM(0, 8) = Lesson(i).intNOCount
            Lesson(i).iOPT.iNM(0, 7) = Lesson(i).int2PerDay + 1
            Lesson(i).iOPT.iNM(0, 6) = Lesson(i).int2DayRun + 1
            Lesson(i).iOPT.iNM(0, 5) = Lesson(i).optMASK + Lesson(i).optMASK

            Lesson(i).iOPT.iNM(0, 4) = Lesson(i).int2NoAFTN + 1

            srite.WriteLine(Lesson(i).intNum & ",""" & fstrCRcut(Lesson(i).strName) & """,""" & fstrCRcut(Lesson(i).strName1) & """,""" & fstrCRcut(Lesson(i).strName2) & """,""" & fstrCRcut(Lesson(i).strsCHOOL, 6) & """")
            srite.WriteLine(Lesson(i).intRoom & "," & Lesson(i).intLEN & ",""" & Lesson(i).strZoku1 & """,""" & Lesson(i).strZoku2 & """,""" & Lesson(i).strZoku3 & """")
            srite.WriteLine(Lesson(i).iLock & ",""" & fstriNMComp(Lesson(i).iOPT) & """")
            ' Lessons have a fourth line of three values that classes and rooms lack.
            srite.WriteLine(Lesson(i).int2DayWKEND & "," & Lesson(i).intCareAFTN & "," & Lesson(i).int2PDEach)
            srite.WriteLine("")
        Next


        ''教師ファイルの書き出し

        srite.WriteLine("""TEACH:""," & gintTeach)
        Teach(0).lngColor = gintTColorFlg
        For i = 0 To gintTeach
            olColorJunCONV(Teach(i).iOPT, Teach(i).lngColor, Teach(i).intPRTJun)
            srite.WriteLine(Teach(i).intNum & ",""" & fstrCRcut(Teach(i).strName) & """,""" & fstrCRcut(Teach(i).strName1) & """,""" & fstrCRcut(Teach(i).strName2) & """,""" & fstrCRcut(Teach(i).strsCHOOL, 6) & """")
            strA = "0"
            If Teach(i).optONAJ = 1 Then
                strA = "1"
            End If

            ' Teacher records differ from the others: this line adds three more attribute strings
            ' and three option values, and two further lines follow.
            srite.WriteLine(Teach(i).intRoom & "," & Teach(i).intLEN & ",""" & Teach(i).strZoku1 & """,""" & Teach(i).strZoku2 & """,""" & Teach(i).strZoku3 & """,""" & Teach(i).strZoku4 & """,""" & Teach(i).strZoku5 & """," & Teach(i).opt1JKN & "," & Teach(i).optONAJ & "," & Teach(i).optNJKN & ",""" & Teach(i).strZoku6 & """")


            srite.WriteLine(Teach(i).optRENZOK & "," & Teach(i).optMAX & "," & Teach(i).optMASK & "," & Teach(i).iLock & ",""" & fstriNMComp(Teach(i).iOPT) & """")

            srite.WriteLine(CInt(Teach(i).optRENs) & "," & CInt(Teach(i).optRENBRK) & "," & CInt(Teach(i).opt1JKin) & "," & CInt(Teach(i).optGOZEN) & "," & CInt(Teach(i).optTCLSRen) & "," & CInt(Teach(i).optGakunen))
            srite.WriteLine("")
        Next

        ' When the file state is 2, sJSreverse runs between the teacher and elective sections, and
        ' sJSswappFileOnly(True) runs only after the file is closed.
        If GintFileState = 2 Then
            sJSreverse()
        End If

        ''選択授業ファイルの書き出し

        srite.WriteLine("""SJYUGYO:""," & gintSJyugyo)
        Sentaku(0).lngColor = gintSColorFlg
        For i = 0 To gintSJyugyo
            olColorJunCONV(Sentaku(i).iOPT, Sentaku(i).lngColor, Sentaku(i).intPRTJun)
            srite.WriteLine(Sentaku(i).intNum & ",""" & fstrCRcut(Sentaku(i).strName) & """,""" & fstrCRcut(Sentaku(i).strName1) & """,""" & fstrCRcut(Sentaku(i).strName2) & """")
            srite.WriteLine(Sentaku(i).iLock & ",""" & fstriNMComp(Sentaku(i).iOPT) & """")
            ' The subgroup upper bound comes first, then intCRLTMAX+1 groups of three lines;
            ' intCRLTMAX 1 gives six lines.
            srite.WriteLine(Sentaku(i).intCRLTMAX)
            For s = 0 To Sentaku(i).intCRLTMAX
                ' jFlg is padded with spaces to at least 33 characters and stored back, so each
                ' flag line is at least 33 wide; longer arrays keep their length.
                Sentaku(i).CRLT(s).jFlg = New String(Sentaku(i).CRLT(s).jFlg).PadRight(33).ToCharArray
                srite.WriteLine(Sentaku(i).CRLT(s).intC & "," & Sentaku(i).CRLT(s).intL & "," & Sentaku(i).CRLT(s).intR & "," & Sentaku(i).CRLT(s).intT & "," & Sentaku(i).CRLT(s).intG)
                srite.WriteLine(New String(Sentaku(i).CRLT(s).jFlg))
                ' Each name is space-padded to 16 characters inside its quotes; longer names are
                ' kept whole.
                srite.WriteLine("""" & Sentaku(i).JName(s).PadRight(16) & """,""" & Sentaku(i).JName1(s).PadRight(16) & """,""" & Sentaku(i).JName2(s).PadRight(16) & """")
            Next
            ' True converts to -1, so multiplying by -1 writes 1 for True and 0 for False.
            srite.WriteLine(Sentaku(i).numMAX & "," & Sentaku(i).intGroupMax & "," & (Sentaku(i).bolGroupEnabled * -1))
            srite.WriteLine(Sentaku(i).FileState)
            srite.WriteLine("")
            ' Slot rows start at 1, so numMAX 0 writes no rows.
            For s = 1 To Sentaku(i).numMAX
                srite.WriteLine(Sentaku(i).intDnum(s) & "," & Sentaku(i).intHnum(s) & "," & Sentaku(i).intHOPT(s) & "," & Sentaku(i).intJnum(s) & "," & Sentaku(i).intKnum(s))
            Next
        Next

        ''授業ファイルの書き出し

        srite.WriteLine("""JUGYO:""," & gintJyugyo)
        For i = 0 To gintJyugyo
            srite.WriteLine(JUGYO(i).intNum & ",""" & fstrCRcut(JUGYO(i).strName) & """,""" & fstrCRcut(JUGYO(i).strName1) & """,""" & fstrCRcut(JUGYO(i).strName2) & """")
            srite.WriteLine(JUGYO(i).iLock & ",""" & fstriNMComp(JUGYO(i).iOPT) & """")
            ' ReDim Preserve fixes jFlg at exactly 33 elements. It cuts longer arrays and fills
            ' new slots with the Nul character, not spaces, unlike the elective records.
            ReDim Preserve JUGYO(i).CRLT(0).jFlg(32)
            srite.WriteLine(JUGYO(i).CRLT(0).intC & "," & JUGYO(i).CRLT(0).intL & "," & JUGYO(i).CRLT(0).intR & "," & JUGYO(i).CRLT(0).intT & ",""" & New String(JUGYO(i).CRLT(0).jFlg) & """")
            srite.WriteLine(JUGYO(i).numMAX)
            srite.WriteLine(JUGYO(i).FileState)
            srite.WriteLine("")
            For s = 1 To JUGYO(i).numMAX
                srite.WriteLine(JUGYO(i).intDnum(s) & "," & JUGYO(i).intHnum(s) & "," & JUGYO(i).intHOPT(s) & "," & JUGYO(i).intJnum(s) & "," & JUGYO(i).intKnum(s))
            Next
        Next

        '''ここから時間割データの書き出し

        ' クラス別

        srite.WriteLine("""J-CLASS:""," & gintClass)
        For i = 0 To gintClass
            For k = 0 To gintDay
                For j = 0 To gintHour
                    ' Each cell writes intNum(0) as its count, then rows 0 through that count, so
                    ' a count of 2 gives three rows including row 0. One line with the bad count
                    ' and five flags follows.
                    srite.WriteLine(InClass2020(i).DDHH(k)(j).intNum(0))
                    For s = 0 To InClass2020(i).DDHH(k)(j).intNum(0)
                        srite.WriteLine(InClass2020(i).DDHH(k)(j).intNum(s) & "," & InClass2020(i).DDHH(k)(j).intKnum(s) & "," & InClass2020(i).DDHH(k)(j).intJnum(s) & "," & InClass2020(i).DDHH(k)(j).intHOPT(s))
                    Next
                    srite.WriteLine(InClass2020(i).DDHH(k)(j).iBADCount & "," & InClass2020(i).DDHH(k)(j).iBadFLG1 & "," & InClass2020(i).DDHH(k)(j).iBadFLG2 & "," & InClass2020(i).DDHH(k)(j).iBadFLG3 & "," & InClass2020(i).DDHH(k)(j).iBadFLG4 & "," & InClass2020(i).DDHH(k)(j).iBadFLG5)
                Next
            Next
        Next


        'In・Out部屋割データの書き出し

        srite.WriteLine("""J-Room:""," & gintRoom)
        For i = 0 To gintRoom
            For k = 0 To gintDay
                For j = 0 To gintHour
                    srite.WriteLine(InRoom2020(i).DDHH(k)(j).intNum(0))
                    For s = 0 To InRoom2020(i).DDHH(k)(j).intNum(0)
                        srite.WriteLine(InRoom2020(i).DDHH(k)(j).intNum(s) & "," & InRoom2020(i).DDHH(k)(j).intKnum(s) & "," & InRoom2020(i).DDHH(k)(j).intJnum(s) & "," & InRoom2020(i).DDHH(k)(j).intHOPT(s))
                    Next
                    srite.WriteLine(InRoom2020(i).DDHH(k)(j).iBADCount & "," & InRoom2020(i).DDHH(k)(j).iBadFLG1 & "," & InRoom2020(i).DDHH(k)(j).iBadFLG2 & "," & InRoom2020(i).DDHH(k)(j).iBadFLG3 & "," & InRoom2020(i).DDHH(k)(j).iBadFLG4 & "," & InRoom2020(i).DDHH(k)(j).iBadFLG5)
                Next
            Next
        Next


        ' 講座（レッスン）
        srite.WriteLine("""J-Lesson:""," & gintLesson)
        For i = 0 To gintLesson
            For k = 0 To gintDay
                For j = 0 To gintHour
                    srite.WriteLine(InLesson2020(i).DDHH(k)(j).intNum(0))
                    For s = 0 To InLesson2020(i).DDHH(k)(j).intNum(0)
                        srite.WriteLine(InLesson2020(i).DDHH(k)(j).intNum(s) & "," & InLesson2020(i).DDHH(k)(j).intKnum(s) & "," & InLesson2020(i).DDHH(k)(j).intJnum(s) & "," & InLesson2020(i).DDHH(k)(j).intHOPT(s))
                    Next
                    srite.WriteLine(InLesson2020(i).DDHH(k)(j).iBADCount & "," & InLesson2020(i).DDHH(k)(j).iBadFLG1 & "," & InLesson2020(i).DDHH(k)(j).iBadFLG2 & "," & InLesson2020(i).DDHH(k)(j).iBadFLG3 & "," & InLesson2020(i).DDHH(k)(j).iBadFLG4 & "," & InLesson2020(i).DDHH(k)(j).iBadFLG5)
                Next
            Next
        Next


        ' 教師
        srite.WriteLine("""J-Teach:""," & gintTeach)
        For i = 0 To gintTeach
            For k = 0 To gintDay
                For j = 0 To gintHour
                    srite.WriteLine(InTeach2020(i).DDHH(k)(j).intNum(0))
                    For s = 0 To InTeach2020(i).DDHH(k)(j).intNum(0)
                        srite.WriteLine(InTeach2020(i).DDHH(k)(j).intNum(s) & "," & InTeach2020(i).DDHH(k)(j).intKnum(s) & "," & InTeach2020(i).DDHH(k)(j).intJnum(s) & "," & InTeach2020(i).DDHH(k)(j).intHOPT(s))
                    Next

                    srite.WriteLine(InTeach2020(i).DDHH(k)(j).iBADCount & "," & InTeach2020(i).DDHH(k)(j).iBadFLG1 & "," & InTeach2020(i).DDHH(k)(j).iBadFLG2 & "," & InTeach2020(i).DDHH(k)(j).iBadFLG3 & "," & InTeach2020(i).DDHH(k)(j).iBadFLG4 & "," & InTeach2020(i).DDHH(k)(j).iBadFLG5)

                Next
            Next
        Next


        ' Close flushes the buffered text, and only then is the file complete on disk.
        srite.Close()
        ' The saved date and time are recorded only after every section has been written.
        gSavedDate = Today
        gSavedTime = Now

        If GintFileState = 2 Then sJSswappFileOnly(True)

        ' Only base names without extension are compared, so a file with the same name in another
        ' folder counts as the auto-save path. A save under any other name sets gintUpdateFlg to
        ' 0; a save under the auto-save name records success and its time.
        If Path.GetFileNameWithoutExtension(FileName) <> Path.GetFileNameWithoutExtension(gstrSavePath) Then
            gintUpdateFlg = 0
        Else
            GIntSaveAutoSuccessful = 1
            GDaySaveAutoSuccessful = Now
        End If

        ' Releases the guard on the success path; each handler branch that ends the save also
        ' releases it.
        PutIdexFileBusy = False

        Exit Function

On_Err_Kakunin:

        ' Any runtime error after the handler is armed lands here; a failure on the auto-save path
        ' is first recorded with its time.
        If Path.GetFileNameWithoutExtension(FileName) = Path.GetFileNameWithoutExtension(gstrSavePath) Then
            GIntSaveAutoSuccessful = 0
            GDaySaveAutoFailed = DateTime.Now
        End If

        ' Access-denied errors are handled separately: the user is offered a new location starting
        ' at the desktop, and writing carries on there.
        If TypeOf Err.GetException Is UnauthorizedAccessException Then

            Counter2 = Counter2 + 1

            ' The branch is chosen by whether FileName has the auto-save base name.
            If Counter2 > 0 AndAlso Path.GetFileNameWithoutExtension(FileName) = Path.GetFileNameWithoutExtension(gstrSavePath) Then


                Dim ii As String
                ii = gstrSavePath

                MsgBox("自動バックアップが正常に機能していません。保存先" & vbCrLf &
                        gstrSavePath & vbCrLf &
                        "はフォルダにアクセス権限がありません。保存先をデスクトップなどに変更してください。", MsgBoxStyle.Critical, "ソラネのＡＩ時間割 2021 Pro 体験版　")

                ' fstrGetPathName is asked for a path that starts at the desktop with the same
                ' file name; an empty result is treated as a cancel.
                gstrSavePath = fstrGetPathName(-20, Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\", Path.GetFileName(FileName)))

                If gstrSavePath <> "" Then
                    ' The new auto-save path is stored in the application settings under
                    ' OPTION/SAVEPATH and a new writer is opened there. Resume Next then continues
                    ' after the statement that failed, so the remaining lines go to the new file.
                    SaveSetting(gconstRegName, "OPTION", "SAVEPATH", gstrSavePath)
                    srite = New StreamWriter(gstrSavePath, False, Encoding.GetEncoding("shift_jis"))
                    Resume Next
                End If

                ' On cancel the previous auto-save path is put back.
                gstrSavePath = ii

                MsgBox("保存がキャンセルされました。", MsgBoxStyle.OkOnly, "ソラネのＡＩ時間割 2021 Pro 体験版　")

                PutIdexFileBusy = False

            Else

                ' For a manual save the user may choose another folder. The chosen path is written
                ' back to FileName, gstrDataFileName and gstrDataPathName before writing resumes
                ' on a new writer.
                If Path.GetFileNameWithoutExtension(FileName) <> Path.GetFileNameWithoutExtension(gstrSavePath) Then
                    If MsgBox("このフォルダにアクセス権限がありません。" & vbCrLf &
                              "保存先を変更しますか？", MsgBoxStyle.OkCancel, "ソラネのＡＩ時間割 2021 Pro 体験版　") = vbOK Then
                        gstrDataFileName = Path.GetFileName(FileName)
                        gstrDataPathName = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\"

                        FileName = fstrGetPathName(-20, Path.Combine(gstrDataPathName, gstrDataFileName))

                        If FileName = "" Then
                            MsgBox("保存がキャンセルされました。", MsgBoxStyle.OkOnly, "ソラネのＡＩ時間割 2021 Pro 体験版　")
                            PutIdexFileBusy = False
                            Exit Function
                        End If

                        gstrDataFileName = Path.GetFileName(FileName)
                        gstrDataPathName = Path.GetDirectoryName(FileName)

                        FileName = Path.Combine(gstrDataPathName, gstrDataFileName)

                        srite = New StreamWriter(FileName, False, Encoding.GetEncoding("shift_jis"))
                        Resume Next
                    End If
                End If

                ' Declining the prompt ends the save here with a cancel message.
                MsgBox("保存がキャンセルされました。", MsgBoxStyle.OkOnly, "ソラネのＡＩ時間割 2021 Pro 体験版　")

                PutIdexFileBusy = False
            End If
        Else
            ' Other errors store their number as the result. Resume retries the failing statement
            ' while Counter2 is below 5; Counter2 counts across the whole save, so after five
            ' retries the next error falls through.
            funPutIdexFile = Err.Number

            If Counter2 < 5 Then
                Counter2 += 1
                Resume
            End If

            ' Each known error number gets its own message and copies gstrDataFileName into
            ' gstrDESTPATH. Codes 70, 68 and 71 offer Retry, which resets the result to 0 and
            ' reruns the failing statement.
            Select Case Err.Number
                Case 53
                    gstrDESTPATH = gstrDataFileName
                    MsgBox("指定されたファイルが見つかりません。保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Case 55
                    gstrDESTPATH = gstrDataFileName
                    MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Case 57
                    gstrDESTPATH = gstrDataFileName
                    MsgBox("デバイス I/O エラーが起きました。他のディスクを指定して、保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Case 61
                    gstrDESTPATH = gstrDataFileName
                    MsgBox("ディスクの空き容量が不足しています。保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Case 70
                    gstrDESTPATH = gstrDataFileName
                    If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                        funPutIdexFile = 0
                        Resume
                    End If
                Case 68, 71
                    gstrDESTPATH = gstrDataFileName
                    If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                        funPutIdexFile = 0
                        Resume
                    End If
                Case 75, 76
                    gstrDESTPATH = gstrDataFileName
                    MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Case Else
                    MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、保存をやり直してください。", MsgBoxStyle.Exclamation, "エラー")
                    gstrDESTPATH = gstrDataFileName
                    If srite IsNot Nothing Then
                        srite.Close()
                    End If
            End Select

            ' The writer is closed and the guard released before the error number is returned.
            If srite IsNot Nothing Then
                srite.Close()
            End If

            PutIdexFileBusy = False
        End If


    End Function


End Module

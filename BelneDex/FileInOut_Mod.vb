' Loads a sequential text timetable file, read field by field with VB's Input, into the
' module-wide tables Class_Renamed, Room, Lesson, Teach, Sentaku and JUGYO, appending new records
' after those already in memory. The file is a fixed chain of tagged sections, each tag followed
' by an integer, and a flag string decides which sections are kept. Sections that are not wanted
' are still read into scratch variables, so the stream stays aligned for the next tag.
' Cross-references in loaded records are shifted by the table sizes that existed before the load,
' so they point at the appended rows. After the file closes, teachers are matched to classes by
' name, the JUGYO lock option is applied, SentakuPrepareAI runs and the selection arrays are
' resized to the new counts. EvtLock stops a second call from starting while one is running.
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Math
#Disable Warning BC42016 ' 暗黙的な変換 'Long' から 'Integer' です。
#Disable Warning BC42016 ' 暗黙的な変換 'Long' から 'Integer' です。
#Disable Warning BC42016 ' 暗黙的な変換 'Long' から 'Integer' です。
#Disable Warning BC42016
Partial Module fileinout

    ''' <summary>
    ''' Re-entrancy flag, set for the whole of a non-.idex load and cleared on both the normal exit
    ''' and the error path. A call that arrives while it is True returns 1 without reading anything.
    ''' </summary>
    Private EvtLock As Boolean

    ''' <summary>
    ''' Sanity check on a section's record count before any table is resized. A count below zero, or
    ''' above the file's length in bytes as given by LOF, cannot be genuine because every record
    ''' takes at least one byte. Such a count raises 1099, which the caller's handler reports as a
    ''' damaged or foreign file.
    ''' </summary>
    Private Sub ChkIdeRecordCount(ByVal intFILE As Integer, ByVal intCount As Integer)
        ' For example, a 300-byte file whose CLASS: section claims 5000 records fails here, before
        ' ReDim Preserve is asked to make room for them.
        If intCount < 0 OrElse intCount > LOF(intFILE) Then Err.Raise(1099)
    End Sub

    ''' <summary>
    ''' sReadFLG is read by position: character 1 'H' loads the head and option settings, 2 'C'
    ''' classes, 3 'R' rooms, 4 'L' lessons, 5 'T' teachers and 6 'J' the Sentaku and JUGYO
    ''' sections. Any other character, or a flag string too short to reach that position, skips the
    ''' matching section. Returns 0 on success, 1 when another load holds EvtLock, or the VB error
    ''' number when loading fails.
    ''' </summary>
    Public Function funGetIdeFile2(ByRef FileName As String, ByVal sReadFLG As String) As Integer
        ' Files with the .idex extension go to a different reader and bypass EvtLock and the error
        ' handler below entirely.
        If Path.GetExtension(FileName) = ".idex" Then
            Return funGetIdexFileSetting(FileName, sReadFLG)
        End If

        ' The result is 1 until the lock is taken, so a call made while EvtLock is already set
        ' returns 1 and leaves all tables untouched.
        funGetIdeFile2 = 1
        If EvtLock Then
            Exit Function
        End If
        EvtLock = True
        ' From here on, every runtime error jumps to Err_Renamed, including the 1098 and 1099
        ' raised for a bad format. That handler shows a message, closes the file and releases
        ' EvtLock.
        On Error GoTo Err_Renamed

        Dim intCntTch2 As Integer
        ' Table sizes before the load. Records in the file carry numbers relative to the file
        ' itself, and these bases are added so numbers and cross-references land on the appended
        ' rows. They must be captured before any section updates gintClass and the other counts.
        Dim intAllCls As Integer = gintClass
        Dim intAllRoom As Integer = gintRoom
        Dim intAllLes As Integer = gintLesson
        Dim intAllTch As Integer = gintTeach
        Dim intAllSJyu As Integer = gintSJyugyo
        Dim intAllJyu As Integer = gintJyugyo
        Dim strzzz As String
        Dim strYYY As String
        Dim intCN As Integer
        Dim intLN As Integer
        Dim intRN As Integer
        Dim intTN As Integer
        Dim tblExp As tbl1416

        ' Success value; it stays 0 unless the error handler replaces it with Err.Number.
        funGetIdeFile2 = 0

        Dim intFILE As Integer = FreeFile()
        FileOpen(intFILE, FileName, OpenMode.Input)
        Dim intVersion As Integer
        Dim intN As Integer
        Dim intN1 As Integer
        Dim strTitle As String
        Dim strraw As String
        Dim intCNT As Integer
        ' Fixed preamble: format version, two integers, the saved date and the saved time as text,
        ' and one more integer. Only the version is always used; the two date strings are used
        ' only under flag 'H'.
        Input(intFILE, intVersion)
        Input(intFILE, intN)
        Input(intFILE, intN1)
        Input(intFILE, strTitle)
        Input(intFILE, strraw)
        Input(intFILE, intCNT)

        ' Only format 2000 is accepted. Anything else raises 1098, whose message blames damaged
        ' data or a different character encoding.
        If intVersion <> 2000 Then
            Err.Raise(1098)
        End If
        ' CDate parses the stored text using the current culture, so a date string it cannot read
        ' raises an error that ends in the generic Case Else message.
        If Mid$(sReadFLG, 1, 1) = "H" Then
            gSavedDate = CDate(strTitle)
            gSavedTime = CDate(strraw)
        End If
        ' Every section starts with a tag string followed by an integer. The integer is read
        ' before the tag is checked, so a wrong tag still consumes one more field before 1099 is
        ' raised.
        Input(intFILE, strzzz)

        Input(intFILE, intVersion)

        If strzzz <> "HEAD:" Then Err.Raise(1099)

        ' The head block is a fixed run of 42 fields: six gintGakko values, two names,
        ' gintHiruyasumi, the day count with 14 day names, the hour count with 16 hour names, and
        ' a packed string. Exactly 14 and 16 names are present whatever the counts say.
        If Mid$(sReadFLG, 1, 1) = "H" Then
            Input(intFILE, gintGakko(1))
            Input(intFILE, gintGakko(2))
            Input(intFILE, gintGakko(3))
            Input(intFILE, gintGakko(4))
            Input(intFILE, gintGakko(5))
            Input(intFILE, gintGakko(6))
            Input(intFILE, gstrGName)
            Input(intFILE, gstrJName)
            Input(intFILE, gintHiruyasumi)
            Input(intFILE, gintDay)
            Input(intFILE, gstrDay(1))
            Input(intFILE, gstrDay(2))
            Input(intFILE, gstrDay(3))
            Input(intFILE, gstrDay(4))
            Input(intFILE, gstrDay(5))
            Input(intFILE, gstrDay(6))
            Input(intFILE, gstrDay(7))
            Input(intFILE, gstrDay(8))
            Input(intFILE, gstrDay(9))
            Input(intFILE, gstrDay(10))
            Input(intFILE, gstrDay(11))
            Input(intFILE, gstrDay(12))
            Input(intFILE, gstrDay(13))
            Input(intFILE, gstrDay(14))
            Input(intFILE, gintHour)
            Input(intFILE, gstrHour(1))
            Input(intFILE, gstrHour(2))
            Input(intFILE, gstrHour(3))
            Input(intFILE, gstrHour(4))
            Input(intFILE, gstrHour(5))
            Input(intFILE, gstrHour(6))
            Input(intFILE, gstrHour(7))
            Input(intFILE, gstrHour(8))
            Input(intFILE, gstrHour(9))
            Input(intFILE, gstrHour(10))
            Input(intFILE, gstrHour(11))
            Input(intFILE, gstrHour(12))
            Input(intFILE, gstrHour(13))
            Input(intFILE, gstrHour(14))
            Input(intFILE, gstrHour(15))
            Input(intFILE, gstrHour(16))
            Input(intFILE, strzzz)
            ' gintKihon is the template that is later cloned into each loaded record's iOPT. When
            ' 'H' is absent, the template already in memory is used instead.
            gintKihon = MainAndSub.fstriNMExpand(strzzz)
        Else
            ' Without 'H', the same 42 fields are read into scratch variables and discarded. Their
            ' number and kinds must match the branch above exactly, or every following read goes
            ' out of step.
            Input(intFILE, intVersion)
            Input(intFILE, intN)
            Input(intFILE, intN1)
            Input(intFILE, intCNT)
            Input(intFILE, intCNT)
            Input(intFILE, intCNT)
            Input(intFILE, strzzz)
            Input(intFILE, strzzz)
            Input(intFILE, intVersion)
            Input(intFILE, intVersion)
            Input(intFILE, strzzz)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, intVersion)
            Input(intFILE, strzzz)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strYYY)
            Input(intFILE, strzzz)
        End If

        Input(intFILE, strzzz)
        Input(intFILE, intVersion)

        ' The integer after the OPTION: tag is consumed but not used; the row count comes from the
        ' next field.
        If strzzz <> "OPTION:" Then Err.Raise(1099)

        If Mid$(sReadFLG, 1, 1) = "H" Then
            ' The loop runs from 0 to gintOPTKamMAX inclusive, so a stored value of 3 means four
            ' rows of four gintOPTKam values.
            Input(intFILE, gintOPTKamMAX)
            For I As Integer = 0 To gintOPTKamMAX
                Input(intFILE, gintOPTKam(0, I))
                Input(intFILE, gintOPTKam(1, I))
                Input(intFILE, gintOPTKam(2, I))
                Input(intFILE, gintOPTKam(3, I))
            Next
        Else
            ' Skips the same rows: the upper index first, then that many plus one groups of four
            ' fields.
            Input(intFILE, intVersion)
            For I As Integer = 0 To intVersion
                Input(intFILE, intN)
                Input(intFILE, intN1)
                Input(intFILE, intCNT)
                Input(intFILE, intCNT)
            Next
        End If

        ' These general options are read whatever the flags say. Loading any subset of sections
        ' therefore also replaces gintSIKO, gintABC, gintONAJI, gintOPTMAX, gintOPTREN,
        ' gintOPTGOZEN and gintOPTYOKO.
        Input(intFILE, gintSIKO)
        Input(intFILE, gintABC)
        Input(intFILE, gintONAJI)
        Input(intFILE, gintOPTMAX)
        Input(intFILE, gintOPTREN)
        Input(intFILE, gintOPTGOZEN)
        Input(intFILE, gintOPTYOKO)
        Input(intFILE, intVersion)
        ' The ninth field is also stored in gintOPTREN, so it replaces the value read five fields
        ' earlier. The four fields after it are discarded.
        Input(intFILE, gintOPTREN)
        Input(intFILE, intN1)
        Input(intFILE, strzzz)
        Input(intFILE, strYYY)
        Input(intFILE, strYYY)

        ' gintOPTYOKO packs a second flag. A value above 1 sets gintTCLSRen and has 100 removed,
        ' so 101 yields gintOPTYOKO 1 with gintTCLSRen 1, while 0 or 1 is kept with gintTCLSRen 0.
        If gintOPTYOKO > 1 Then
            gintTCLSRen = 1
            gintOPTYOKO = gintOPTYOKO - 100
        Else
            gintTCLSRen = 0
        End If
        ' A stored 0 in the eighth field keeps gintOBIFLG's magnitude but forces it to zero or
        ' below: 3 becomes -3, and -3 stays -3. Any non-zero stored value replaces it outright.
        If intVersion = 0 Then
            gintOBIFLG = -System.Math.Abs(gintOBIFLG)
        Else
            gintOBIFLG = intVersion
        End If
        If Mid$(sReadFLG, 2, 1) = "C" Then
            Input(intFILE, strzzz)
            Input(intFILE, intVersion)

            If strzzz <> "CLASS:" Then Err.Raise(1099)

            ChkIdeRecordCount(intFILE, intVersion)
            ' Each grown table is resized to an upper bound of gintClass + count + 1, keeping the
            ' existing rows. FixClass and InitTbINand2 then run on the resized arrays before any
            ' record is written.
            ReDim Preserve Class_Renamed(gintClass + intVersion + 1)
            FixClass(Class_Renamed)

            ReDim Preserve InClass2020(gintClass + intVersion + 1)
            ReDim Preserve InClass2020(gintClass + intVersion + 1)
            InitTbINand2(InClass2020)

            For I As Integer = gintClass To gintClass + intVersion
                If I = gintClass Then
                    Input(intFILE, intN)
                    Input(intFILE, strzzz)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, intN)
                    Input(intFILE, intN1)
                    Input(intFILE, strzzz)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, intN)
                    Input(intFILE, strzzz)
                Else
                    Input(intFILE, intCntTch2)
                    Input(intFILE, Class_Renamed(I).strName)
                    Input(intFILE, Class_Renamed(I).strName1)
                    Input(intFILE, Class_Renamed(I).strName2)
                    Input(intFILE, Class_Renamed(I).strsCHOOL)
                    ' Adding intAllCls keeps file class numbers distinct from rows already loaded;
                    ' file number 2 after 5 existing classes becomes 7.
                    Class_Renamed(I).intNum = intAllCls + intCntTch2
                    Input(intFILE, intCNT)
                    Input(intFILE, Class_Renamed(I).intLEN)
                    Input(intFILE, Class_Renamed(I).strZoku1)
                    Input(intFILE, Class_Renamed(I).strZoku2)
                    Input(intFILE, Class_Renamed(I).strZoku3)
                    Class_Renamed(I).strZoku4 = ""
                    ' The room reference is shifted by the pre-load room count whether or not
                    ' rooms are loaded in the same call, unlike the references in the later
                    ' sections.
                    Class_Renamed(I).intRoom = intAllRoom + intCNT
                    Input(intFILE, Class_Renamed(I).iLock)
                    Input(intFILE, strzzz)
                    tblExp = MainAndSub.fstriNMExpand(strzzz)
                    ilColorJunCONV(tblExp, Class_Renamed(I).lngColor, Class_Renamed(I).intPRTJun)
                    ' The school string read from the file is overwritten with gstrGakkoFLG, so
                    ' the stored value never survives.
                    Class_Renamed(I).strsCHOOL = gstrGakkoFLG
                    Class_Renamed(I).optMASK = 0
                    ' Clone gives each record its own copy of the gintKihon table, so later edits
                    ' to one record's options do not show up in other records or in the template.
                    Class_Renamed(I).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))
                End If
            Next
            ' The new count leaves out the discarded record 0, so it equals the last filled index.
            gintClass = gintClass + intVersion
        Else
            ' When classes are not wanted, the section is still walked: count + 1 records of 12
            ' fields each, matching the loaded layout, so the ROOM: tag is read next.
            Input(intFILE, strzzz)
            Input(intFILE, intVersion)

            If strzzz <> "CLASS:" Then Err.Raise(1099)

            For I As Integer = 0 To intVersion
                Input(intFILE, intN)
                Input(intFILE, strzzz)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, intN)
                Input(intFILE, intN1)
                Input(intFILE, strzzz)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, intN)
                Input(intFILE, strzzz)
            Next
        End If
        ' Rooms follow the same layout and append scheme as classes: count + 1 records, with
        ' record 0 discarded at the current last index.
        If Mid$(sReadFLG, 3, 1) = "R" Then
            Input(intFILE, strzzz)
            Input(intFILE, intVersion)

            If strzzz <> "ROOM:" Then Err.Raise(1099)

            ChkIdeRecordCount(intFILE, intVersion)
            ReDim Preserve Room(gintRoom + intVersion + 1)
            ReDim Preserve InRoom2020(gintRoom + intVersion + 1)
            ReDim Preserve InRoom2020(gintRoom + intVersion + 1)

            FixClass(Room)
            InitTbINand2(InRoom2020)

            For I As Integer = gintRoom To gintRoom + intVersion
                If I = gintRoom Then
                    Input(intFILE, intN)
                    Input(intFILE, strzzz)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, intN)
                    Input(intFILE, intN1)
                    Input(intFILE, strzzz)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, intN)
                    Input(intFILE, strzzz)
                Else
                    Input(intFILE, intCNT)
                    Input(intFILE, Room(I).strName)
                    Input(intFILE, Room(I).strName1)
                    Input(intFILE, Room(I).strName2)
                    Input(intFILE, Room(I).strsCHOOL)
                    Room(I).intNum = intAllRoom + intCNT
                    Input(intFILE, intN)
                    Input(intFILE, Room(I).intLEN)
                    Input(intFILE, Room(I).strZoku1)
                    Input(intFILE, Room(I).strZoku2)
                    Input(intFILE, Room(I).strZoku3)
                    Room(I).strZoku4 = ""
                    ' The second integer of a room record refers to a class. It is shifted by
                    ' intAllCls only when classes were loaded in this call; otherwise it is set to
                    ' 0, since the file's class numbering would not match the rows in memory.
                    If Mid$(sReadFLG, 2, 1) = "C" Then
                        Room(I).intRoom = intN + intAllCls
                    Else
                        Room(I).intRoom = 0
                    End If
                    Input(intFILE, Room(I).iLock)
                    Input(intFILE, strzzz)
                    tblExp = MainAndSub.fstriNMExpand(strzzz)
                    ilColorJunCONV(tblExp, Room(I).lngColor, Room(I).intPRTJun)
                    Room(I).strsCHOOL = gstrGakkoFLG
                    Room(I).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))
                End If
            Next

            gintRoom = gintRoom + intVersion
        Else
            Input(intFILE, strzzz)
            Input(intFILE, intVersion)

            If strzzz <> "ROOM:" Then Err.Raise(1099)

            For I As Integer = 0 To intVersion
                Input(intFILE, intN)
                Input(intFILE, strzzz)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, intN)
                Input(intFILE, intN1)
                Input(intFILE, strzzz)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, intN)
                Input(intFILE, strzzz)
            Next
        End If
        ' Lessons repeat the same record layout, but their extra scheduling switches are decoded
        ' from the expanded packed string rather than stored as separate fields.
        If Mid$(sReadFLG, 4, 1) = "L" Then
            Input(intFILE, strzzz)
            Input(intFILE, intVersion)

            If strzzz <> "LESSON:" Then Err.Raise(1099)

            ChkIdeRecordCount(intFILE, intVersion)
            ReDim Preserve Lesson(gintLesson + intVersion + 1)
            ReDim Preserve InLesson2020(gintLesson + intVersion + 1)
            ReDim Preserve InLesson2020(gintLesson + intVersion + 1)

            FixLesson(Lesson)
            InitTbINand2(InLesson2020)

            For I As Integer = gintLesson To gintLesson + intVersion
                If I = gintLesson Then
                    Input(intFILE, intN)
                    Input(intFILE, strzzz)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, intN)
                    Input(intFILE, intN1)
                    Input(intFILE, strzzz)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, intN)
                    Input(intFILE, strzzz)
                Else
                    Input(intFILE, intCntTch2)
                    Input(intFILE, Lesson(I).strName)
                    Input(intFILE, Lesson(I).strName1)
                    Input(intFILE, Lesson(I).strName2)
                    Input(intFILE, Lesson(I).strsCHOOL)
                    Lesson(I).intNum = intAllLes + intCntTch2
                    Input(intFILE, intCNT)
                    Input(intFILE, Lesson(I).intLEN)
                    Input(intFILE, Lesson(I).strZoku1)
                    Input(intFILE, Lesson(I).strZoku2)
                    Input(intFILE, Lesson(I).strZoku3)
                    ' The lesson's room reference is shifted by intAllRoom only when rooms were
                    ' loaded in this call, and set to 0 otherwise.
                    If Mid$(sReadFLG, 3, 1) = "R" Then
                        Lesson(I).intRoom = intCNT + intAllRoom
                    Else
                        Lesson(I).intRoom = 0
                    End If
                    Input(intFILE, Lesson(I).iLock)
                    Input(intFILE, strzzz)
                    tblExp = MainAndSub.fstriNMExpand(strzzz)
                    ilColorJunCONV(tblExp, Lesson(I).lngColor, Lesson(I).intPRTJun)
                    ' Row 0 of the expanded table carries the switches. Column 8 is copied as is;
                    ' columns 7, 6 and 4 are stored one higher than a 0/1 value; column 5 equal to
                    ' 2 sets optMASK.
                    Lesson(I).intNOCount = tblExp.iNM(0, 8)
                    ' For example, a stored 2 gives int2PerDay 1 and a stored 1 gives 0. A stored
                    ' 0 (giving -1) or 3 (giving 2) falls outside 0..1 and is reset to 0.
                    Lesson(I).int2PerDay = tblExp.iNM(0, 7) - 1
                    If Lesson(I).int2PerDay < 0 Or Lesson(I).int2PerDay > 1 Then Lesson(I).int2PerDay = 0
                    Lesson(I).int2DayRun = tblExp.iNM(0, 6) - 1
                    If Lesson(I).int2DayRun < 0 Or Lesson(I).int2DayRun > 1 Then Lesson(I).int2DayRun = 0
                    If tblExp.iNM(0, 5) = 2 Then
                        Lesson(I).optMASK = 1
                    Else
                        Lesson(I).optMASK = 0
                    End If
                    Lesson(I).int2NoAFTN = tblExp.iNM(0, 4) - 1
                    If Lesson(I).int2NoAFTN < 0 Or Lesson(I).int2NoAFTN > 1 Then
                        Lesson(I).int2NoAFTN = 0
                    End If
                    Lesson(I).strsCHOOL = gstrGakkoFLG
                    Lesson(I).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))
                    ' intCareAFTN copies the clamped int2NoAFTN, so the two start out equal after
                    ' a load.
                    Lesson(I).intCareAFTN = Lesson(I).int2NoAFTN
                End If

            Next
            gintLesson = gintLesson + intVersion

        Else
            Input(intFILE, strzzz)
            Input(intFILE, intVersion)

            If strzzz <> "LESSON:" Then Err.Raise(1099)

            For I As Integer = 0 To intVersion
                Input(intFILE, intN)
                Input(intFILE, strzzz)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, intN)
                Input(intFILE, intN1)
                Input(intFILE, strzzz)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, intN)
                Input(intFILE, strzzz)
            Next
        End If
        ' Teachers append the same way, but each record has 18 fields. The discarded record 0 and
        ' the skip loop below therefore also read 18 fields.
        If Mid$(sReadFLG, 5, 1) = "T" Then
            Input(intFILE, strzzz)
            Input(intFILE, intVersion)

            If strzzz <> "TEACH:" Then Err.Raise(1099)

            ChkIdeRecordCount(intFILE, intVersion)
            ReDim Preserve Teach(gintTeach + intVersion + 1)
            ReDim Preserve InTeach2020(gintTeach + intVersion + 1)
            ReDim Preserve InTeach2020(gintTeach + intVersion + 1)

            FixTeach(Teach)
            InitTbINand2(InTeach2020)

            For I As Integer = gintTeach To gintTeach + intVersion
                If I = gintTeach Then
                    Input(intFILE, intN)
                    Input(intFILE, strzzz)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, intN)
                    Input(intFILE, intN1)
                    Input(intFILE, strzzz)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)

                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, intN)
                    Input(intFILE, intN1)
                    Input(intFILE, intCNT)
                    Input(intFILE, intCNT)
                    Input(intFILE, strzzz)
                Else
                    Input(intFILE, intCntTch2)
                    Input(intFILE, Teach(I).strName)
                    Input(intFILE, Teach(I).strName1)
                    Input(intFILE, Teach(I).strName2)
                    Input(intFILE, Teach(I).strsCHOOL)
                    Teach(I).intNum = intAllTch + intCntTch2
                    Input(intFILE, intN)
                    Input(intFILE, Teach(I).intLEN)
                    Input(intFILE, Teach(I).strZoku1)
                    Input(intFILE, Teach(I).strZoku2)
                    Input(intFILE, Teach(I).strZoku3)
                    Input(intFILE, Teach(I).strZoku4)
                    Input(intFILE, Teach(I).strZoku5)
                    ' The 13th field is a packed option string decoded below. opt1JKN and strZoku6
                    ' are reset first, so an empty string leaves them at 0 and empty.
                    Input(intFILE, strzzz)
                    Teach(I).opt1JKN = 0 : Teach(I).strZoku6 = ""
                    ' Decoding is by position: character 1 gives opt1JKN via Val; character 2
                    ' gives optONAJ, or 0 when it is '-'; characters 3-4 give optNJKN; anything
                    ' from character 5 on becomes strZoku6. For "1-20AB" that gives 1, 0, 20 and
                    ' "AB". Strings of 1 to 3 characters set only opt1JKN and leave optONAJ and
                    ' optNJKN as they were.
                    If strzzz <> "" Then
                        Teach(I).opt1JKN = Val(Left(strzzz, 1))
                        If Len(strzzz) >= 4 Then
                            If Mid(strzzz, 2, 1) <> "-" Then
                                Teach(I).optONAJ = Mid(strzzz, 2, 1)
                            Else
                                Teach(I).optONAJ = 0
                            End If
                        End If
                        If Len(strzzz) >= 4 Then
                            Teach(I).optNJKN = Mid(strzzz, 3, 2)
                        End If
                        If Len(strzzz) > 4 Then
                            Teach(I).strZoku6 = Mid(strzzz, 5)
                        End If
                    End If

                    ' The sixth field is the teacher's class reference, shifted by intAllCls only
                    ' when classes were loaded in this call. The name match after the file closes
                    ' may overwrite it.
                    If Mid$(sReadFLG, 2, 1) = "C" Then
                        Teach(I).intRoom = intN + intAllCls
                    Else
                        Teach(I).intRoom = 0
                    End If

                    ' A stored length of 0 is raised to 1, so no loaded teacher keeps an intLEN of
                    ' 0.
                    If Teach(I).intLEN = 0 Then
                        Teach(I).intLEN = 1
                    End If
                    Input(intFILE, Teach(I).optRENZOK)
                    Input(intFILE, Teach(I).optMAX)
                    Input(intFILE, Teach(I).optMASK)
                    Input(intFILE, Teach(I).iLock)
                    Input(intFILE, strzzz)
                    tblExp.iNM = CType(MainAndSub.fstriNMExpand(strzzz).iNM.Clone, Integer(,))
                    ilColorJunCONV(tblExp, Teach(I).lngColor, Teach(I).intPRTJun)
                    Teach(I).strsCHOOL = gstrGakkoFLG
                    Teach(I).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))
                End If
            Next
            gintTeach = gintTeach + intVersion
        Else
            Input(intFILE, strzzz)
            Input(intFILE, intVersion)

            If strzzz <> "TEACH:" Then Err.Raise(1099)

            For I As Integer = 0 To intVersion
                Input(intFILE, intN)
                Input(intFILE, strzzz)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, intN)
                Input(intFILE, intN1)
                Input(intFILE, strzzz)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, strYYY)

                Input(intFILE, strYYY)
                Input(intFILE, strYYY)
                Input(intFILE, intN)
                Input(intFILE, intN1)
                Input(intFILE, intCNT)
                Input(intFILE, intCNT)
                Input(intFILE, strzzz)
            Next
        End If
        ' Only 'J' loads the SJYUGYO and JUGYO sections, which come last in the file. Without it,
        ' reading stops here and both sections are left unread.
        If Mid$(sReadFLG, 6, 1) = "J" Then
            Input(intFILE, strzzz)
            Input(intFILE, intVersion)

            If strzzz <> "SJYUGYO:" Then Err.Raise(1099)

            ChkIdeRecordCount(intFILE, intVersion)
            ReDim Preserve Sentaku(gintSJyugyo + intVersion + 1)
            InitTbGOUDO(Sentaku)

            ' Same append scheme: record 0 is read and dropped at index gintSJyugyo, and file
            ' records 1..count fill the new rows.
            For I As Integer = gintSJyugyo To gintSJyugyo + intVersion
                If I = gintSJyugyo Then
                    Input(intFILE, intN)
                    Input(intFILE, strzzz)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, intN)
                    Input(intFILE, strzzz)
                    Input(intFILE, intN)
                    ' In record 0, the first list runs 0..intN (intN + 1 entries of six fields)
                    ' and the second runs 1..intN (intN entries of five fields). These match the
                    ' CRLT and slot lists of real records.
                    For J0 As Integer = 0 To intN
                        Input(intFILE, intN1)
                        Input(intFILE, intCNT)
                        Input(intFILE, intCNT)
                        Input(intFILE, intCNT)
                        Input(intFILE, strzzz)
                        Input(intFILE, strYYY)
                    Next
                    Input(intFILE, intN)
                    For J0 As Integer = 1 To intN
                        Input(intFILE, intN1)
                        Input(intFILE, intCNT)
                        Input(intFILE, intCNT)
                        Input(intFILE, intCNT)
                        Input(intFILE, intCNT)
                    Next
                Else
                    Input(intFILE, intCntTch2)
                    Input(intFILE, Sentaku(I).strName)
                    Input(intFILE, Sentaku(I).strName1)
                    Input(intFILE, Sentaku(I).strName2)
                    Sentaku(I).intNum = intAllSJyu + intCntTch2
                    Input(intFILE, Sentaku(I).iLock)
                    Input(intFILE, strzzz)
                    tblExp = MainAndSub.fstriNMExpand(strzzz)
                    ilColorJunCONV(tblExp, Sentaku(I).lngColor, Sentaku(I).intPRTJun)
                    ' Each record gets its own clone of gintKihon's table as iOPT.
                    Sentaku(I).iOPT = CType(gintKihon.iNM.Clone, Integer(,))

                    ' intCRLTMAX is an upper index, so the list has intCRLTMAX + 1 entries. Each
                    ' entry gives class, lesson, room and teacher numbers in that order, then jFlg
                    ' and the entry's JName.
                    Input(intFILE, Sentaku(I).intCRLTMAX)

                    For J0 As Integer = 0 To Sentaku(I).intCRLTMAX
                        Input(intFILE, intCN)
                        Input(intFILE, intLN)
                        Input(intFILE, intRN)
                        Input(intFILE, intTN)
                        Input(intFILE, Sentaku(I).CRLT(J0).jFlg)
                        Input(intFILE, Sentaku(I).JName(J0))
                        ' Each reference is shifted by the pre-load count of its own table, or set
                        ' to 0 when that table was not loaded in this call. For example, with 'C'
                        ' and 4 classes already present, class number 2 becomes 6.
                        If Mid$(sReadFLG, 2, 1) = "C" Then
                            Sentaku(I).CRLT(J0).intC = intCN + intAllCls
                        Else
                            Sentaku(I).CRLT(J0).intC = 0
                        End If
                        If Mid$(sReadFLG, 3, 1) = "R" Then
                            Sentaku(I).CRLT(J0).intR = intRN + intAllRoom
                        Else
                            Sentaku(I).CRLT(J0).intR = 0
                        End If
                        If Mid$(sReadFLG, 4, 1) = "L" Then
                            Sentaku(I).CRLT(J0).intL = intLN + intAllLes
                        Else
                            Sentaku(I).CRLT(J0).intL = 0
                        End If
                        If Mid$(sReadFLG, 5, 1) = "T" Then
                            Sentaku(I).CRLT(J0).intT = intTN + intAllTch
                        Else
                            Sentaku(I).CRLT(J0).intT = 0
                        End If
                    Next

                    ' numMAX counts the slot entries, indexed from 1. Each entry has five integers
                    ' read into intDnum, intHnum, intHOPT, intJnum and intKnum.
                    Input(intFILE, Sentaku(I).numMAX)

                    For J0 As Integer = 1 To Sentaku(I).numMAX
                        Input(intFILE, Sentaku(I).intDnum(J0))
                        Input(intFILE, Sentaku(I).intHnum(J0))
                        Input(intFILE, Sentaku(I).intHOPT(J0))
                        Input(intFILE, Sentaku(I).intJnum(J0))
                        Input(intFILE, Sentaku(I).intKnum(J0))
                    Next
                End If
            Next

            gintSJyugyo = gintSJyugyo + intVersion

            ' The JUGYO: section follows directly and appends the same way, but each record has a
            ' single CRLT(0) reference set instead of a list.
            Input(intFILE, strzzz)
            Input(intFILE, intVersion)

            If strzzz <> "JUGYO:" Then Err.Raise(1099)

            ChkIdeRecordCount(intFILE, intVersion)
            ReDim Preserve JUGYO(gintJyugyo + intVersion + 1)
            InitTbJYUGYO(JUGYO)

            For I As Integer = gintJyugyo To gintJyugyo + intVersion
                If I = gintJyugyo Then
                    Input(intFILE, intN)
                    Input(intFILE, strzzz)
                    Input(intFILE, strYYY)
                    Input(intFILE, strYYY)
                    Input(intFILE, intN)
                    Input(intFILE, strzzz)
                    Input(intFILE, intN)
                    Input(intFILE, intN1)
                    Input(intFILE, intCNT)
                    Input(intFILE, intCNT)
                    Input(intFILE, strzzz)
                    Input(intFILE, intN)
                    For J0 As Integer = 1 To intN
                        Input(intFILE, intN1)
                        Input(intFILE, intCNT)
                        Input(intFILE, intCNT)
                        Input(intFILE, intCNT)
                        Input(intFILE, intCNT)
                    Next
                Else
                    Input(intFILE, intCntTch2)
                    Input(intFILE, JUGYO(I).strName)
                    Input(intFILE, JUGYO(I).strName1)
                    Input(intFILE, JUGYO(I).strName2)
                    JUGYO(I).intNum = intCntTch2 + intAllJyu
                    Input(intFILE, JUGYO(I).iLock)
                    Input(intFILE, strzzz)
                    JUGYO(I).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
                    Input(intFILE, intCN)
                    Input(intFILE, intLN)
                    Input(intFILE, intRN)
                    Input(intFILE, intTN)
                    Input(intFILE, JUGYO(I).CRLT(0).jFlg)
                    ' The four references are offset exactly as for Sentaku entries, each
                    ' depending on its own flag letter.
                    If Mid$(sReadFLG, 2, 1) = "C" Then
                        JUGYO(I).CRLT(0).intC = intCN + intAllCls
                    Else
                        JUGYO(I).CRLT(0).intC = 0
                    End If
                    If Mid$(sReadFLG, 3, 1) = "R" Then
                        JUGYO(I).CRLT(0).intR = intRN + intAllRoom
                    Else
                        JUGYO(I).CRLT(0).intR = 0
                    End If
                    If Mid$(sReadFLG, 4, 1) = "L" Then
                        JUGYO(I).CRLT(0).intL = intLN + intAllLes
                    Else
                        JUGYO(I).CRLT(0).intL = 0
                    End If
                    If Mid$(sReadFLG, 5, 1) = "T" Then
                        JUGYO(I).CRLT(0).intT = intTN + intAllTch
                    Else
                        JUGYO(I).CRLT(0).intT = 0
                    End If

                    Input(intFILE, JUGYO(I).numMAX)

                    For J0 As Integer = 1 To JUGYO(I).numMAX
                        Input(intFILE, JUGYO(I).intDnum(J0))
                        Input(intFILE, JUGYO(I).intHnum(J0))
                        Input(intFILE, JUGYO(I).intHOPT(J0))
                        Input(intFILE, JUGYO(I).intJnum(J0))
                        Input(intFILE, JUGYO(I).intKnum(J0))
                    Next

                End If
            Next

            gintJyugyo = gintJyugyo + intVersion

        Else
        End If
        ' All selected sections have been read. Nothing after the JUGYO: section is consumed, so
        ' no trailing skip is needed.
        FileClose(intFILE)


        '先生の得意を持ってきておく
        If gintClass > 0 Then
            ' For every teacher, including ones loaded earlier, strZoku3 is compared with each
            ' class name after trimming and converting full-width characters to half-width, so
            ' "１Ａ" and "1A" match. The first matching class becomes the teacher's intRoom, and
            ' that class's strZoku3 is set to the teacher's trimmed name.
            For I As Integer = 1 To gintTeach
                For J As Integer = 1 To gintClass
                    If StrConv(Trim(Teach(I).strZoku3), VbStrConv.Narrow) = StrConv(Trim(Class_Renamed(J).strName), VbStrConv.Narrow) Then
                        Teach(I).intRoom = J
                        Class_Renamed(J).strZoku3 = Trim(Teach(I).strName)
                        ' Exit For leaves only the inner loop: the first matching class wins, and
                        ' the search moves on to the next teacher.
                        Exit For
                    End If
                Next
            Next
        End If
        ' Every JUGYO element, index 0 included, gets gintJyugyoLockALL at iOPT(1, 17). The lambda
        ' writes into the array that iOPT refers to, so the change reaches the table even though x
        ' is only a parameter.
        Array.ForEach(JUGYO, Sub(x) x.iOPT(1, 17) = gintJyugyoLockALL)

        ' Called only after the file is closed and every count has been updated, so it sees the
        ' appended Sentaku rows and the final table sizes.
        SentakuPrepareAI()

        ' Selection arrays are resized to count + 1 while keeping existing entries, so new rows
        ' have matching selection slots.
        ReDim Preserve gintSELClass(gintClass + 1)
        ReDim Preserve gintSELRoom(gintRoom + 1)
        ReDim Preserve gintSELLesson(gintLesson + 1)
        ReDim Preserve gintSELTeach(gintTeach + 1)
        ' The normal exit releases the lock and returns the 0 set earlier.
        EvtLock = False
        Exit Function
Err_Renamed:
        ' Any failure returns the VB error number. Nothing read before the failure is rolled back,
        ' so rows and counts updated by earlier sections stay in memory.
        funGetIdeFile2 = Err.Number
        Select Case Err.Number
            Case 53 'ファイルが見つかりません
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")

            Case 55 'ファイルはすでに開かれています。
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")

            Case 57 'デバイス I/O エラー
                gstrDESTPATH = gstrDataFileName
                MsgBox("デバイス I/O エラーが起きました。他のディスクを指定して、やり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")

            Case 68, 71 'ドライブの準備ができていません
                gstrDESTPATH = gstrDataFileName
                ' Retry resets the result to 0, and Resume runs the failing statement again with
                ' EvtLock still held. Cancel falls through to the close and unlock below.
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    funGetIdeFile2 = 0 : Resume
                End If

            Case 70 '書き込み禁止
                gstrDESTPATH = gstrDataFileName
                If MsgBox("ディスクが準備されていません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    funGetIdeFile2 = 0 : Resume
                End If

            Case 61 'ファイルの空き容量が不足
                gstrDESTPATH = gstrDataFileName
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")

            Case 62 'ファイルの終端を超えて入力されました。
                gstrDESTPATH = gstrDataFileName
                MsgBox("時間割データが壊れています。正しく読み込めませんでした。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")

            Case 75, 76 'パスが無効です。
                gstrDESTPATH = gstrDataFileName
                MsgBox("パスまたはフォルダが無効です。", MsgBoxStyle.Exclamation, "エラー")

            ' The format errors raised by this function leave gstrDESTPATH unchanged, unlike the
            ' system errors above.
            Case 1098

                MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")

            Case 1099

                MsgBox("指定されたファイルは、データが壊れているか、サンプルのＡＩ時間割 のファイルではありません。読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")

            Case Else

                MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                gstrDESTPATH = gstrDataFileName

        End Select
        ' intFILE is still 0 only if the error came before FreeFile assigned it; otherwise the
        ' file number is closed here.
        If intFILE <> 0 Then FileClose(intFILE)
        ' Releasing the lock on the error path lets the next call proceed.
        EvtLock = False
    End Function

End Module

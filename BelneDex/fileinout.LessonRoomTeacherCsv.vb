' Imports text-file import and export for rooms, teachers and lesson names, working on the shared
' module arrays Room, Teach, Lesson and Sentaku and their counters gintRoom and gintTeach.
' subRoomGet and subTeachGet read a file line by line and hand each non-empty line to subRoomGetPP
' or subTeachGetPP, which append one record and advance the counter. After a file is read, the
' matching InRoom2020 or InTeach2020 array is grown to the new count. subRoomPut writes rooms in
' the same column order that subRoomGetPP reads, so an exported file can be read back in.
' RoomValidation adds any class whose name has no matching room, after the user agrees.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports BelneDex.Define2

Partial Module fileinout

    '科目幹事情報書き出し（テキスト）
    Public Sub subKamPut(ByVal sFilename As String)

        ' Writes one comma-separated line per selected lesson, then optionally one line per
        ' elective (Sentaku) entry, to the file chosen through fstrGetPathName.
        Dim i As Integer
        Dim intRoom As Integer
        Dim sPathName As String
        Dim uFileNO As Integer
        Dim sCurDir As String
        Dim vOUT1() As String
        Dim strData As String

        'ファイル名取得
        sPathName = fstrGetPathName(-8, sFilename)
        ' An empty path from fstrGetPathName ends the routine before any file is opened.
        If sPathName = "" Then Exit Sub

        ' The current directory is saved here and restored after the file is closed.
        sCurDir = CurDir()

        uFileNO = FreeFile()
        FileOpen(uFileNO, sPathName, OpenMode.Output)

        ' Upper bound 8 gives nine slots, but only slots 0 to 7 are filled, so each joined line
        ' carries nine fields and ends with a comma.
        ReDim vOUT1(8)

        ' Entry 0 of WKintPrnOptLesson holds the count of selected lessons, and entries 1 to that
        ' count hold indices into Lesson.
        If prin.WKintPrnOptLesson(0).iNum > 0 Then
            For i = 1 To prin.WKintPrnOptLesson(0).iNum
                '科目
                intRoom = prin.WKintPrnOptLesson(i).iNum

                Array.Clear(vOUT1, 0, vOUT1.Length)
                vOUT1(0) = Trim(Lesson(intRoom).strZoku2) '専門
                vOUT1(1) = Trim(Lesson(intRoom).strName)
                vOUT1(2) = Trim(Lesson(intRoom).strName1)
                vOUT1(3) = Trim(Lesson(intRoom).strName2)
                vOUT1(4) = Trim(Lesson(intRoom).strZoku1) '系統
                ' Column 5 is the name of the room the lesson is tied to, or blank when the
                ' lesson's intRoom is 0 or less.
                If Lesson(intRoom).intRoom > 0 Then
                    vOUT1(5) = Trim(Room(Lesson(intRoom).intRoom).strName)
                Else
                    vOUT1(5) = ""
                End If
                vOUT1(6) = Trim(Lesson(intRoom).strZoku3)
                ' lngColor is turned into text by implicit conversion when it is stored in the
                ' string slot.
                vOUT1(7) = Lesson(intRoom).lngColor

                strData = Join(vOUT1, ",")
                PrintLine(uFileNO, strData)
            Next
        End If

        ' Elective lines leave the category, room and extra columns blank and fill only the three
        ' names and the colour.
        If prin.gintPrnOptLesson(0).FLG = 1 Then
            For i = 1 To gintSJyugyo
                '選択授業

                Array.Clear(vOUT1, 0, vOUT1.Length)
                vOUT1(0) = ""
                vOUT1(1) = Trim(Sentaku(i).strName)
                vOUT1(2) = Trim(Sentaku(i).strName1)
                vOUT1(3) = Trim(Sentaku(i).strName2)
                vOUT1(4) = ""
                vOUT1(5) = ""
                vOUT1(6) = ""
                vOUT1(7) = Sentaku(i).lngColor

                strData = Join(vOUT1, ",")
                PrintLine(uFileNO, strData)
            Next
        End If

        FileClose(uFileNO)
        ChDir(sCurDir)
        If GBolTextFile = True Then
            MsgBox("科目名などのデータを書き出しました", vbOKOnly, "科目名出力")
        End If

        On Error GoTo 0
    End Sub

    '教室成分取得（テキスト）
    Public Sub subRoomGet(ByVal sFilename As String)

        ' Reads room records from sFilename, one per non-empty line, through subRoomGetPP, then
        ' grows InRoom2020 to match the new room count.
        Dim i As Integer
        Dim iCUR As Integer
        Dim uFileNO As Integer
        Dim str As String
        Dim strA As String
        Dim sCurDir As String

        ' The room count before the import is kept so a read failure can roll it back.
        iCUR = gintRoom
        sCurDir = CurDir()
        On Error GoTo RRR
        str = sFilename

        uFileNO = FreeFile()
        FileOpen(uFileNO, str, OpenMode.Input)
        ' From here on, errors count as corrupt content rather than a failure to open, and this
        ' handler also covers the InRoom2020 step below.
        On Error GoTo ROOMERR

        Do While Not EOF(uFileNO)
            strA = LineInput(uFileNO)
            If strA <> "" Then
                Call subRoomGetPP(strA)
            End If
        Loop

        FileClose(uFileNO)
        ChDir(sCurDir)


        ' Upper bound gintRoom + 1 leaves one slot past the last room, and every slot whose DDHH
        ' is Nothing gets a fresh TblIN2020.
        ReDim Preserve InRoom2020(gintRoom + 1)
        For i = 0 To InRoom2020.Length - 1
            If InRoom2020(i).DDHH Is Nothing Then
                InRoom2020(i) = New TblIN2020(True)
            End If
        Next
        GC.Collect()

        On Error GoTo 0
        Exit Sub

' Rolling gintRoom back leaves rooms appended from this file beyond the counted range, although
' the Room array keeps its larger size.
ROOMERR:
        MsgBox("教室データファイルが読み込めません。ファイルの内容が壊れています", vbOKOnly + vbCritical, "教室データファイル読み込みエラー")
        gintRoom = iCUR
        Resume FINISH
RRR:
        MsgBox(str + "ファイルが開けません。", vbOKOnly + vbCritical, "教室ファイルオープンエラー")
        Resume FINISH
' Both error paths end here to close the file and restore the directory.
FINISH:
        FileClose(uFileNO)
        ChDir(sCurDir)
    End Sub

    Public Sub subRoomGetPP(ByRef strAA As String)
        ' Parses one room line and appends it to Room unless a room with the same name already
        ' exists.
        Dim sData() As String
        Dim strdata As String
        Dim iMAX As Integer
        Dim i As Integer
        i = 1
        strdata = ""

        ' Tabs and straight or curly double quotes are each replaced by a space through Split and
        ' Join, and the ends are trimmed, so quoted CSV values arrive bare.
        sData = Split(strAA, vbTab)
        strAA = Trim(Join(sData))
        sData = Split(strAA, """")
        strAA = Trim(Join(sData))
        sData = Split(strAA, ChrW(&H201D)) '"
        strAA = Trim(Join(sData))
        sData = Split(strAA, ChrW(&H201C)) '"
        strAA = Trim(Join(sData))

        ' The limit of 9 means everything after the eighth comma, commas included, lands in field
        ' 8.
        sData = Split(strAA, ",", 9)
        iMAX = UBound(sData)

        Try
            ' The lookup key is field 0 when the line has one field, and field 1 when it
            ' has two or more. If that field is blank the key stays "".
            If sData(0) <> "" AndAlso iMAX < 1 Then
                strdata = sData(0)
            ElseIf iMAX >= 1 AndAlso sData(1) <> "" Then
                strdata = sData(1)
            End If
        Catch ex As Exception
            'イレギュラー教室対策
            Return
        End Try

        If iMAX >= 0 Then
            ' A room is added only when the line has at least two fields and no existing room's
            ' strName equals field 1, so one-field lines and repeated names are skipped.
            If sData IsNot Nothing AndAlso iMAX > 0 AndAlso
                            Array.FindIndex(Room, Function(r As tblClass) r.strName = strdata) = -1 Then
                '教室データ登録
                gintRoom = gintRoom + 1
                ReDim Preserve Room(gintRoom)
                Room(gintRoom) = New tblClass(True)
                With Room(gintRoom)
                    .intNum = gintRoom
                    .strName1 = ""
                    .strName2 = ""

                    .strZoku1 = ""
                    .strZoku2 = ""
                    .strZoku3 = ""
                    .strZoku4 = ""

                    .intLEN = 1
                    .intRoom = 0

                    ' Column order matches subRoomPut: category, name, two alternate names, group,
                    ' length, two attributes, colour; for "A,Lab1,,,x,2,,,255" the room gets
                    ' strZoku2 "A", strName "Lab1", a wide "x", intLEN 2 and lngColor 255.
                    If iMAX >= 0 Then
                        .strZoku2 = sData(0)
                        .strName = sData(0)
                        If iMAX >= 1 Then
                            .strName = sData(1)
                            If iMAX >= 2 Then
                                .strName1 = sData(2)
                                If iMAX >= 3 Then
                                    .strName2 = sData(3)
                                    If iMAX >= 4 Then
                                        .strZoku1 = StrConv(Trim(sData(4)), VbStrConv.Wide)
                                        If iMAX >= 5 Then
                                            ' i is reused as the parse target, and intLEN keeps
                                            ' its default of 1 when field 5 is not an integer.
                                            If Integer.TryParse(sData(5), i) Then Room(gintRoom).intLEN = i
                                            If iMAX >= 6 Then
                                                .strZoku3 = sData(6)
                                                If iMAX >= 7 Then
                                                    .strZoku4 = sData(7)
                                                    If iMAX >= 8 Then
                                                        ' If the tail of the line held extra commas, the
                                                        ' parse fails and lngColor keeps its constructed
                                                        ' value.
                                                        If Integer.TryParse(sData(8), i) Then Room(gintRoom).lngColor = i
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    Room(gintRoom).strsCHOOL = gstrGakkoFLG
                    ' Each room takes a Clone of the default gintKihon.iNM rather than the same
                    ' reference.
                    Room(gintRoom).iOPT.iNM = gintKihon.iNM.Clone

                End With


                ' Blank alternate names fall back to the main name, the second one converted to
                ' narrow characters.
                If Trim(Room(gintRoom).strName1) = "" Then Room(gintRoom).strName1 = Trim(Room(gintRoom).strName)
                If Trim(Room(gintRoom).strName2) = "" Then Room(gintRoom).strName2 = StrConv(Trim(Room(gintRoom).strName), VbStrConv.Narrow)
            End If
        End If

    End Sub

    '教室に登録されていないクラスの追加確認
    Public Function RoomValidation(ByRef Replace As Boolean) As Boolean
        ' Collects every class with a non-blank name that matches no room's strName, and on the
        ' user's Yes appends them to Room; the result reaches the caller through Replace, which is
        ' set only on Yes.
        Dim lstAdd As ArrayList = New ArrayList(New tblClass() {})
        Dim lstRoom As ArrayList = New ArrayList(Room)
        Dim strMsg As String

        Array.ForEach(Class_Renamed, Sub(c As tblClass)
                                         If Trim(c.strName) <> "" AndAlso Array.FindIndex(Room, Function(r As tblClass) r.strName = c.strName) = -1 Then
                                             lstAdd.Add(c)
                                         End If
                                     End Sub)
        strMsg = ""

        If lstAdd IsNot Nothing AndAlso lstAdd.Count > 0 Then
            ' The prompt lists at most four names; with six missing classes it shows the first
            ' four, separated by commas, followed by "...ほか".
            If lstAdd.Count > 4 Then
                Array.ForEach(CType(lstAdd.GetRange(0, 4).ToArray(GetType(tblClass)), tblClass()), Sub(c As tblClass) strMsg = strMsg & Trim(c.strName) & ", ")
                strMsg = strMsg.Remove(strMsg.Length - 2)
                strMsg = strMsg & "...ほか"
            Else
                Array.ForEach(CType(lstAdd.ToArray(GetType(tblClass)), tblClass()), Sub(c As tblClass) strMsg = strMsg & Trim(c.strName) & ", ")
                strMsg = strMsg.Remove(strMsg.Length - 2)
            End If
            If MsgBox("教室に登録されていない以下のクラスを検出しました。教室に追加しますか？" & vbCrLf & "対象：" & strMsg, MsgBoxStyle.YesNo, "追加の確認") = MsgBoxResult.Yes Then
                Replace = True
                ' The list is cut back to indices 0 to gintRoom so that entries past the counted
                ' rooms are dropped before the new classes are appended.
                If lstRoom.Count > gintRoom + 1 Then lstRoom.RemoveRange(gintRoom + 1, lstRoom.Count - gintRoom - 1)
                lstRoom.AddRange(lstAdd)
                gintRoom = gintRoom + lstAdd.Count
                ' One blank tblClass is kept after the last counted room.
                lstRoom.Add(New tblClass(True))
            End If
        End If

        ' Room is rebuilt from the list even when nothing was added, and InRoom2020 is then sized
        ' to the current count as in subRoomGet.
        Room = CType(lstRoom.ToArray(GetType(tblClass)), tblClass())
        ReDim Preserve InRoom2020(gintRoom + 1)
        ReDim Preserve InRoom2020(gintRoom + 1)
        For i As Integer = 0 To InRoom2020.Length - 1
            If InRoom2020(i).DDHH Is Nothing Then InRoom2020(i) = New TblIN2020(True)
        Next
        GC.Collect()
    End Function

    '教室名データダウンロード端末データ作成
    Public Sub subRoomPut(ByVal sFilename As String)

        ' Writes the rooms selected in prin.WKintPrnOptRoom as nine comma-separated fields per
        ' line, in the column order subRoomGetPP reads back.
        Dim sPathName As String
        Dim i As Integer
        Dim intRoom As Integer
        Dim uFileNO As Integer
        Dim sCurDir As String
        Dim vOUT1() As String
        Dim strData As String

        'ファイル名取得
        sPathName = fstrGetPathName(-8, sFilename)
        If sPathName = "" Then Exit Sub

        sCurDir = CurDir()

        On Error GoTo RRR

        uFileNO = FreeFile()
        FileOpen(uFileNO, sPathName, OpenMode.Output)
        On Error GoTo ROOMERR

        ReDim vOUT1(8)

        ' Entry 0 of WKintPrnOptRoom holds the count, and entries 1 to that count hold indices
        ' into Room.
        If prin.WKintPrnOptRoom(0).iNum > 0 Then
            For i = 1 To prin.WKintPrnOptRoom(0).iNum
                intRoom = prin.WKintPrnOptRoom(i).iNum
                Array.Clear(vOUT1, 0, vOUT1.Length)
                vOUT1(0) = Trim(Room(intRoom).strZoku2) '専門
                vOUT1(1) = Trim(Room(intRoom).strName)
                vOUT1(2) = Trim(Room(intRoom).strName1)
                vOUT1(3) = Trim(Room(intRoom).strName2)
                vOUT1(4) = Trim(Room(intRoom).strZoku1)
                ' intLEN goes in column 5 as text, where subRoomGetPP parses it back into an
                ' integer.
                vOUT1(5) = Trim(Room(intRoom).intLEN)
                vOUT1(6) = Trim(Room(intRoom).strZoku3)
                vOUT1(7) = Trim(Room(intRoom).strZoku4)
                vOUT1(8) = Room(intRoom).lngColor
                strData = Join(vOUT1, ",")
                PrintLine(uFileNO, strData)
            Next
        End If

        FileClose(uFileNO)
        ChDir(sCurDir)
        If GBolTextFile = True Then
            MsgBox("教室名などのデータを書き出しました", vbOKOnly, "教室名出力")
        End If
        On Error GoTo 0
        Exit Sub

' Errors after the file is open land here; failure to open goes to RRR instead.
ROOMERR:
        MsgBox("教室データファイルが書き込めません。", vbOKOnly + vbCritical, "教室データファイル書き込みエラー")
        Resume FINISH
RRR:
        MsgBox(sPathName + "ファイルが開けません。", vbOKOnly + vbCritical, "教室ファイルオープンエラー")
        Resume FINISH
FINISH:
        FileClose(uFileNO)
        ChDir(sCurDir)
        On Error GoTo 0
    End Sub

    '先生成分取得（テキスト）
    Public Sub subTeachGet(ByVal sFilename As String)

        ' Reads teacher records through subTeachGetPP, grows InTeach2020, then links teachers to
        ' classes by name.
        Dim i As Integer
        Dim iCUR As Integer
        Dim j As Integer
        Dim uFileNO As Integer
        Dim str As String
        Dim strA As String
        Dim sCurDir As String

        iCUR = gintTeach
        sCurDir = CurDir()
        On Error GoTo RRR
        str = sFilename

        uFileNO = FreeFile()
        FileOpen(uFileNO, str, OpenMode.Input)
        On Error GoTo TEACHERR

        Do While Not EOF(uFileNO)
            strA = LineInput(uFileNO)
            If strA <> "" Then
                Call subTeachGetPP(strA)
            End If
        Loop

        FileClose(uFileNO)
        ChDir(sCurDir)


        ' As with rooms, InTeach2020 keeps one slot past the last teacher and fills slots whose
        ' DDHH is Nothing.
        ReDim Preserve InTeach2020(gintTeach + 1)
        For i = 0 To InTeach2020.Length - 1
            If InTeach2020(i).DDHH Is Nothing Then
                InTeach2020(i) = New TblIN2020(True)
            End If
        Next
        System.GC.Collect()

        ' Every teacher, not only those just read, is matched against the classes by strZoku3.
        If gintClass > 0 Then
            '出力時にクラスに入っていない人のための対応
            For i = 1 To gintTeach
                For j = 1 To gintClass
                    ' Names are compared after trimming and narrow conversion, so a full-width
                    ' "１Ａ" matches "1A"; the first match wins, and a later teacher with the same
                    ' class overwrites that class's strZoku3.
                    If StrConv(Trim(Teach(i).strZoku3), VbStrConv.Narrow) = StrConv(Trim(Class_Renamed(j).strName), VbStrConv.Narrow) Then
                        Teach(i).intRoom = j
                        Class_Renamed(j).strZoku3 = Trim(Teach(i).strName)
                        Exit For
                    End If
                Next
            Next

        End If
        On Error GoTo 0
        Exit Sub

' The teacher count returns to its value before the import.
TEACHERR:
        MsgBox("先生データファイルが読み込めません。ファイルの内容が壊れています", vbOKOnly + vbCritical, "データファイル読み込みエラー")
        gintTeach = iCUR
        Resume FINISH
RRR:
        MsgBox(str + "ファイルが開けません。", vbOKOnly + vbCritical, "ファイルオープンエラー")
        Resume FINISH
FINISH:
        FileClose(uFileNO)
        ChDir(sCurDir)
    End Sub

    Public Sub subTeachGetPP(ByRef strAA As String)
        ' Parses one teacher line and always appends a new entry to Teach, built from gintKihon.
        Dim Data() As String
        Dim iMAX As Integer
        Dim iRET1 As Integer
        Dim iRET2 As Integer

        Data = Split(strAA, vbTab)
        strAA = Trim(Join(Data))
        Data = Split(strAA, """")
        strAA = Trim(Join(Data))
        Data = Split(strAA, ChrW(&H201D)) '"
        strAA = Trim(Join(Data))
        Data = Split(strAA, ChrW(&H201C)) '"
        strAA = Trim(Join(Data))

        ' Unlike the room parser, the split has no limit, so any number of fields can appear and
        ' those past field 10 are ignored.
        Data = strAA.Split(","c)
        iMAX = UBound(Data)
        If iMAX < 0 Then Return

        '次のデータに書き込み
        gintTeach = gintTeach + 1
        ReDim Preserve Teach(gintTeach)
        Teach(gintTeach) = New tblTeach(gintKihon)

        With Teach(gintTeach)
            .intNum = gintTeach
            .strZoku1 = ""
            .strZoku2 = ""
            .strZoku3 = ""
            .strZoku4 = ""
            .strZoku5 = ""
            .strZoku6 = ""
            .intRoom = 0

            If iMAX >= 0 Then
                ' Fields 0 to 6 map to name, two alternate names, strZoku2, strZoku1 (wide),
                ' strZoku3 (the class name used for linking) and strZoku4.
                .strName = Data(0)

                If iMAX >= 1 Then
                    .strName1 = Data(1)

                    If iMAX >= 2 Then
                        .strName2 = Data(2)

                        If iMAX >= 3 Then
                            .strZoku2 = Data(3)

                            If iMAX >= 4 Then
                                .strZoku1 = StrConv(Trim(Data(4)), VbStrConv.Wide)

                                If iMAX >= 5 Then
                                    .strZoku3 = Data(5)

                                    If iMAX >= 6 Then
                                        .strZoku4 = Data(6)

                                        If iMAX >= 7 Then
                                            ' Fields 7 to 9 are checked for the keywords 非常勤, 連続可
                                            ' and 休憩不要, which set strZoku5, optRENZOK and opt1JKN;
                                            ' a field with none of them becomes note text in
                                            ' strZoku6.
                                            iRET2 = 0
                                            iRET1 = InStr(Data(7), "非常勤")
                                            If iRET1 <> 0 Then
                                                .strZoku5 = "非常勤"
                                                iRET2 = 1
                                            End If
                                            iRET1 = InStr(Data(7), "連続可")
                                            If iRET1 <> 0 Then
                                                .optRENZOK = 1
                                                iRET2 = 1
                                            End If
                                            iRET1 = InStr(Data(7), "休憩不要")
                                            If iRET1 <> 0 Then
                                                .opt1JKN = 1
                                                iRET2 = 1
                                            End If
                                            If iRET2 = 0 Then
                                                .strZoku6 = Data(7)
                                            End If

                                            If iMAX >= 8 Then
                                                iRET2 = 0
                                                iRET1 = InStr(Data(8), "非常勤")
                                                If iRET1 <> 0 Then
                                                    .strZoku5 = "非常勤"
                                                    iRET2 = 1
                                                End If
                                                iRET1 = InStr(Data(8), "連続可")
                                                If iRET1 <> 0 Then
                                                    .optRENZOK = 1
                                                    iRET2 = 1
                                                End If
                                                iRET1 = InStr(Data(8), "休憩不要")
                                                If iRET1 <> 0 Then
                                                    .opt1JKN = 1
                                                    iRET2 = 1
                                                End If
                                                If iRET2 = 0 Then
                                                    ' Note text is appended with no separator, so field
                                                    ' 7 "ab" and field 8 "cd" give "abcd".
                                                    .strZoku6 = .strZoku6 & Data(8)
                                                End If


                                                If iMAX >= 9 Then
                                                    iRET2 = 0
                                                    iRET1 = InStr(Data(9), "非常勤")
                                                    If iRET1 <> 0 Then
                                                        .strZoku5 = "非常勤"
                                                        iRET2 = 1
                                                    End If
                                                    iRET1 = InStr(Data(9), "連続可")
                                                    If iRET1 <> 0 Then
                                                        .optRENZOK = 1
                                                        iRET2 = 1
                                                    End If
                                                    iRET1 = InStr(Data(9), "休憩不要")
                                                    If iRET1 <> 0 Then
                                                        .opt1JKN = 1
                                                        ' Only in field 9 does 休憩不要 also force optNJKN to
                                                        ' zero or below, for example 3 becomes -3.
                                                        .optNJKN = 0 - Math.Abs(.optNJKN)
                                                        iRET2 = 1
                                                    End If
                                                    If iRET2 = 0 Then
                                                        .strZoku6 = .strZoku6 & Data(9)
                                                    End If

                                                    ' Field 10 sets the colour when it parses as an
                                                    ' integer; otherwise it replaces all note text
                                                    ' gathered from fields 7 to 9.
                                                    If iMAX >= 10 Then
                                                        If Integer.TryParse(Data(10), iRET1) = False Then
                                                            .strZoku6 = Data(10)
                                                        Else
                                                            .lngColor = iRET1
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' intLEN is always set to 1, whatever the line held.
            .intLEN = 1

            .strsCHOOL = gstrGakkoFLG
            .iOPT.iNM = gintKihon.iNM.Clone

            ' Blank alternate names fall back to the main name, the second one in narrow
            ' characters.
            If Trim(.strName1) = "" Then .strName1 = Trim(.strName)
            If Trim(.strName2) = "" Then .strName2 = StrConv(Trim(.strName), VbStrConv.Narrow)
        End With

    End Sub

End Module

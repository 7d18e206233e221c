' Reads and writes comma-separated class and lesson lists for the module's shared tables.
' subClassGetPP and subKamGetPP each take one text line, turn tabs and straight or curly double
' quotes into spaces, and split the line on commas. subClassGetPP appends one record to
' Class_Renamed and, when asked, to Room; subKamGetPP appends one record to Lesson. Each raises
' gintClass, gintRoom or gintLesson as it appends. subKamGet runs subKamGetPP over every line of a
' file, and subClassPut writes selected classes back in the field order subClassGetPP reads. A
' lesson finds its room by name in Room, so rooms must be loaded before lessons for that link to
' be made.
Option Strict Off
Option Explicit On

#Region "Imports 参照"

Imports System.IO.Path
Imports BelneDex.Define
Imports BelneDex.Define2
Imports BelneDex.Define3
Imports BelneDex.MainAndSub

#End Region


Partial Module fileinout

    ''' <summary>
    ''' Parses one class line and appends it as a new Class_Renamed entry; with iR = 1 the same
    ''' values also become a new Room entry. Fields by index: 0 code (strZoku2), 1 name, 2 strName1,
    ''' 3 strName2, 4 strZoku1 (full-width), 5 strZoku3, 6 lngColor. strAA is ByRef and is returned
    ''' cleaned.
    ''' </summary>
    Public Sub subClassGetPP(ByRef strAA As String, ByVal iR As Integer)

        Dim strB As Object
        Dim i As Integer

        ' Join with no delimiter puts a space between the pieces, so each tab, and below each
        ' straight or curly double quote, becomes a space. Trim strips only the ends, so quotes
        ' inside the text leave spaces behind.
        strB = Split(strAA, vbTab)
        strAA = Trim(Join(strB))

        strB = Split(strAA, Chr(&H22S))
        strAA = Trim(Join(strB))

        strB = Split(strAA, ChrW(&H201D))
        strAA = Trim(Join(strB))

        strB = Split(strAA, ChrW(&H201C))
        strAA = Trim(Join(strB))

        ' The limit of 8 puts everything after the seventh comma into the last element, which this
        ' routine never reads.
        strB = Split(strAA, ",", 8)
        i = UBound(strB)

        ' i is the index of the last field, so i = 4 means five fields.
        If i >= 0 Then

            gintClass = gintClass + 1
            ' ReDim Preserve grows the shared array by one and keeps the earlier records. The new
            ' record goes at the just-incremented count.
            ReDim Preserve Class_Renamed(gintClass)
            Class_Renamed(gintClass) = New tblClass(True)

            Class_Renamed(gintClass).intNum = gintClass
            Class_Renamed(gintClass).strName1 = ""
            Class_Renamed(gintClass).strName2 = ""
            Class_Renamed(gintClass).optMASK = &H0S ' 何も無し
            Class_Renamed(gintClass).strZoku1 = ""
            Class_Renamed(gintClass).strZoku2 = ""
            Class_Renamed(gintClass).strZoku3 = ""
            Class_Renamed(gintClass).strZoku4 = "" ' 現在使用していない。

            If iR = 1 Then

                gintRoom = gintRoom + 1
                ReDim Preserve Room(gintRoom)
                Room(gintRoom) = New tblClass(True)

                Room(gintRoom).intNum = gintRoom
                Room(gintRoom).strName1 = ""
                Room(gintRoom).strName2 = ""
                Room(gintRoom).strZoku1 = ""
                Room(gintRoom).strZoku2 = ""
                Room(gintRoom).strZoku3 = ""
                Room(gintRoom).strZoku4 = "" ' 現在使用していない。

            End If

            ' A single field is taken as the name only. With two or more fields, field 0 is stored
            ' as strZoku2 and as a provisional name until field 1 replaces it. Example:
            ' "A1,1年1組,1-1,,1" gives i = 4, strZoku2 "A1", strName "1年1組", strName1 "1-1",
            ' strName2 "" (filled in later) and strZoku1 the full-width "１".
            If i = 0 Then

                Class_Renamed(gintClass).strName = strB(0)
                If iR = 1 Then
                    Room(gintRoom).strName = strB(0)
                End If

            ElseIf i > 0 Then

                Class_Renamed(gintClass).strZoku2 = strB(0)
                Class_Renamed(gintClass).strName = strB(0)
                If iR = 1 Then
                    Room(gintRoom).strZoku2 = strB(0)
                    Room(gintRoom).strName = strB(0)
                End If

                If i >= 1 Then
                    Class_Renamed(gintClass).strName = strB(1)
                    If iR = 1 Then
                        Room(gintRoom).strName = strB(1)
                    End If
                    If i >= 2 Then
                        Class_Renamed(gintClass).strName1 = strB(2)
                        If iR = 1 Then
                            Room(gintRoom).strName1 = strB(2)
                        End If

                        If i >= 3 Then
                            Class_Renamed(gintClass).strName2 = strB(3)
                            If iR = 1 Then
                                Room(gintRoom).strName2 = strB(3)
                            End If

                            If i >= 4 Then
                                Class_Renamed(gintClass).strZoku1 = StrConv(Trim(strB(4)), VbStrConv.Wide)
                                If iR = 1 Then
                                    Room(gintRoom).strZoku1 = StrConv(Trim(strB(4)), VbStrConv.Wide)
                                End If

                                If i >= 5 Then
                                    Class_Renamed(gintClass).strZoku3 = strB(5)
                                    If iR = 1 Then
                                        Room(gintRoom).strZoku3 = strB(5)
                                    End If

                                    If i >= 6 Then
                                        Class_Renamed(gintClass).lngColor = strB(6)
                                        If iR = 1 Then
                                            Room(gintRoom).lngColor = strB(6)
                                        End If

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            End If

            Class_Renamed(gintClass).intLEN = 1 ' 連番を初期化
            Class_Renamed(gintClass).intRoom = 0

            Class_Renamed(gintClass).strsCHOOL = gstrGakkoFLG    ' 学校名（校長）

            ' Clone gives each record its own copy of the default gintKihon.iNM grid. Later edits
            ' to one record's grid therefore leave the defaults and other records unchanged.
            Class_Renamed(gintClass).iOPT.iNM = DirectCast(gintKihon.iNM.Clone(), Integer(,))


            ' Empty display names fall back to the main name: strName1 takes it trimmed, and
            ' strName2 takes it converted to half-width.
            If Trim(Class_Renamed(gintClass).strName1) = "" Then
                Class_Renamed(gintClass).strName1 = Trim(Class_Renamed(gintClass).strName)
            End If

            If Trim(Class_Renamed(gintClass).strName2) = "" Then
                Class_Renamed(gintClass).strName2 = StrConv(Trim(Class_Renamed(gintClass).strName), VbStrConv.Narrow)
            End If

            ' Room gets the same initialization as the class, so both tables hold matching
            ' entries.
            If iR = 1 Then

                Room(gintRoom).intLEN = 1 ' 連番を初期化
                Room(gintRoom).intRoom = 0

                Room(gintRoom).strsCHOOL = gstrGakkoFLG    ' 学校名（校長）

                Room(gintRoom).iOPT.iNM = DirectCast(gintKihon.iNM.Clone(), Integer(,))

                If Trim(Room(gintRoom).strName1) = "" Then
                    Room(gintRoom).strName1 = Trim(Room(gintRoom).strName)
                End If

                If Trim(Room(gintRoom).strName2) = "" Then
                    Room(gintRoom).strName2 = StrConv(Trim(Room(gintRoom).strName), VbStrConv.Narrow)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes the classes listed in prin.WKintPrnOptClass as CSV, one line per class. Each line has
    ''' seven fields in the order subClassGetPP reads them, so the file can be loaded back.
    ''' </summary>
    Public Sub subClassPut(ByVal sFilename As String)
        '******* ① *****************************************
        Dim strBUNBO(6) As String
        Dim strCC As String
        Dim iCi As Integer

        Dim iClassCode As Integer

        ' An empty path from fstrGetPathName ends the routine before any file is opened.
        sFilename = fstrGetPathName(-8, sFilename)

        If sFilename = "" Then
            Exit Sub
        End If


        ' FOR 改頁
        Dim oiDir As String

        ' CurDir : 無くても構わないが念のため記録しておく
        oiDir = CurDir()
        ' lbE1 covers only the file open; after that, write errors go to lbE0. Both handlers
        ' report the error and resume at lbE2, which closes the file and restores the directory.
        On Error GoTo lbE1


        Dim [iF] As Integer

        [iF] = FreeFile()
        FileOpen([iF], sFilename, OpenMode.Output)

        On Error GoTo lbE0

        '******* ② *****************************************
        If prin.WKintPrnOptClass(0).iNum > 0 Then
            For iCi = 1 To prin.WKintPrnOptClass(0).iNum

                iClassCode = prin.WKintPrnOptClass(iCi).iNum

                Array.Clear(strBUNBO, 0, strBUNBO.Length)

                strBUNBO(0) = Trim(Class_Renamed(iClassCode).strZoku2)
                strBUNBO(1) = Trim(Class_Renamed(iClassCode).strName)
                strBUNBO(2) = Trim(Class_Renamed(iClassCode).strName1)
                strBUNBO(3) = Trim(Class_Renamed(iClassCode).strName2)
                strBUNBO(4) = Trim(Class_Renamed(iClassCode).strZoku1)

                strBUNBO(5) = Trim(Class_Renamed(iClassCode).strZoku3)
                ' lngColor is written as the seventh field, which subClassGetPP reads back from
                ' index 6.
                strBUNBO(6) = Class_Renamed(iClassCode).lngColor

                strCC = Join(strBUNBO, ",")
                PrintLine([iF], strCC) ' 書き込み

            Next iCi
        End If

        FileClose([iF])

        ' FOR 改頁
        ' CurDir : 無くても構わないが元のカレントディレクトリに戻す。
        ChDir(oiDir)

        ' The confirmation appears only when prin.GBolTextFile is set; errors are reported either
        ' way.
        If prin.GBolTextFile Then
            MsgBox("クラス名などのデータを書き出しました", MsgBoxStyle.OkOnly, "クラス名出力")
        End If

        On Error GoTo 0
        Exit Sub

lbE0:
        MsgBox("クラスデータファイルが書き込めません。", MsgBoxStyle.Critical, "クラスデータファイル書き込みエラー")
        Resume lbE2

lbE1:
        MsgBox(sFilename & "ファイルが開けません。", MsgBoxStyle.Critical, "クラスファイルオープンエラー")
        Resume lbE2

lbE2:
        FileClose([iF])
        ChDir(oiDir)

        On Error GoTo 0
        Exit Sub

    End Sub


    ''' <summary>
    ''' Loads lessons from a file by passing each non-empty line to subKamGetPP, which appends to
    ''' Lesson and raises gintLesson.
    ''' </summary>
    Public Sub subKamGet(ByVal sFilename As String)

        Dim strAA As String, strBB As String
        Dim i As Integer, j As Integer

        ' j keeps the lesson count from before the load so that a read error can restore it.
        j = gintLesson

        ' FOR 改頁
        Dim oiDir As String

        ' CurDir : 無くても構わないが念のため記録しておく
        oiDir = CurDir()

        On Error GoTo lbE1
        ' strAA holds the file name until the first line is read, so the open-error message can
        ' show it.
        strAA = sFilename
        Dim [iF] As Integer
        [iF] = FreeFile()

        FileOpen([iF], sFilename, OpenMode.Input)

        On Error GoTo lbE0

        Do While Not EOF([iF])

            strBB = LineInput([iF])

            If strBB <> "" Then
                strAA = strBB

                subKamGetPP(strAA)      ' 分解する。
            End If

        Loop

        FileClose([iF])

        '/ FOR 改頁
        ' CurDir を元に戻す
        ChDir(oiDir)

        ' After a successful load, InLesson2020 is resized so its upper bound is gintLesson + 1.
        ' Every slot whose DDHH is Nothing gets a new TblIN2020, so each lesson index has an
        ' initialized entry. The error paths jump past this step.
        ReDim Preserve InLesson2020(gintLesson + 1)

        For i = 0 To UBound(InLesson2020)
            If InLesson2020(i).DDHH Is Nothing Then
                InLesson2020(i) = New TblIN2020(True)
            End If
        Next i


        Exit Sub

lbE0:
        ' ファイルの読み込みに失敗した
        MsgBox("科目データファイルが読み込めません。ファイルの内容が壊れています", MsgBoxStyle.Critical, "科目データファイル読み込みエラー")
        ' Restoring gintLesson makes the count leave out the records added before the failure.
        gintLesson = j
        Resume lbE2
lbE1:
        MsgBox(strAA & "ファイルが開けません。", MsgBoxStyle.Critical, "科目ファイルオープンエラー")
        Resume lbE2
lbE2:
        FileClose([iF])
        ChDir(oiDir)

    End Sub

    ''' <summary>
    ''' Parses one lesson line and appends it to Lesson. Fields: 0 code (strZoku2, plus a
    ''' provisional name, set even when it is the only field), 1 name, 2 strName1, 3 strName2, 4
    ''' strZoku1 (full-width), 5 room name, 6 strZoku3, 7 lngColor. Because of the split limit of 8,
    ''' field 7 keeps any further commas.
    ''' </summary>
    Public Sub subKamGetPP(ByRef strAA As String)

        Dim iG As Integer
        Dim strB As Object
        Dim i As Integer


        strB = Split(strAA, vbTab)
        strAA = Trim(Join(strB))

        strB = Split(strAA, Chr(&H22S))
        strAA = Trim(Join(strB))

        strB = Split(strAA, ChrW(&H201D))
        strAA = Trim(Join(strB))

        strB = Split(strAA, ChrW(&H201C))
        strAA = Trim(Join(strB))

        strB = Split(strAA, ",", 8)


        i = UBound(strB)

        If i >= 0 Then

            gintLesson = gintLesson + 1
            ReDim Preserve Lesson(gintLesson)


            Lesson(gintLesson) = New tblLesson(True)

            Lesson(gintLesson).intNum = gintLesson
            Lesson(gintLesson).strName1 = ""
            Lesson(gintLesson).strName2 = ""
            Lesson(gintLesson).strZoku1 = ""
            Lesson(gintLesson).strZoku2 = ""
            Lesson(gintLesson).strZoku3 = ""
            Lesson(gintLesson).optMASK = 0    ' 何も無し

            ' intRoom stays 0 when no room name is given or no room matches it.
            Lesson(gintLesson).intRoom = 0

            '******* ② *****************************************

            If i >= 0 Then

                Lesson(gintLesson).strZoku2 = strB(0)
                Lesson(gintLesson).strName = strB(0)

                If i >= 1 Then

                    Lesson(gintLesson).strName = strB(1)

                    If i >= 2 Then

                        Lesson(gintLesson).strName1 = strB(2)

                        If i >= 3 Then

                            Lesson(gintLesson).strName2 = strB(3)

                            If i >= 4 Then

                                Lesson(gintLesson).strZoku1 = StrConv(Trim(strB(4)), VbStrConv.Wide)

                                If i >= 5 Then

                                    ' 部屋名から場所番号を割り当てる
                                    If Trim(strB(5)) <> "" And gintRoom > 0 Then

                                        ' The search runs from the highest room index down and
                                        ' stops at the first match, so with duplicate names the
                                        ' last-loaded room wins. Example: a field 5 of "理科室" that
                                        ' matches Room(3).strName sets intRoom to 3.
                                        For iG = gintRoom To 1 Step -1

                                            If Trim(strB(5)) = Trim(Room(iG).strName) Then

                                                Lesson(gintLesson).intRoom = iG
                                                Exit For

                                            End If

                                        Next iG

                                    End If

                                    If i >= 6 Then

                                        Lesson(gintLesson).strZoku3 = strB(6)

                                        If i >= 7 Then

                                            Lesson(gintLesson).lngColor = strB(7)

                                        End If

                                    End If

                                End If

                            End If

                        End If

                    End If

                End If

            End If


            Lesson(gintLesson).intLEN = 1     ' 連番を初期化
            Lesson(gintLesson).strsCHOOL = gstrGakkoFLG    ' 学校名（校長）

            ' As for classes, each lesson gets its own copy of the default grid.
            Lesson(gintLesson).iOPT.iNM = DirectCast(gintKihon.iNM.Clone(), Integer(,))

            If Trim(Lesson(gintLesson).strName1) = "" Then
                Lesson(gintLesson).strName1 = Trim(Lesson(gintLesson).strName)
            End If

            If Trim(Lesson(gintLesson).strName2) = "" Then
                Lesson(gintLesson).strName2 = StrConv(Trim(Lesson(gintLesson).strName), VbStrConv.Narrow)
            End If

        End If

    End Sub
End Module

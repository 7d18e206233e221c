' Loads and saves a table of string pairs held in gstrAtoB, with gintAtoBMAX as the row count, and
' loads class data lines from a file. subJIDGet cleans each line of a chosen file, splits it on
' "=" and appends one or more (column 1, column 2) rows, stopping once 30 rows would be exceeded.
' subJIDPut writes rows 1 to gintAtoBMAX back as "col1=col2" lines. subClassGet hands each
' class-file line to subClassGetPP, then grows InLesson2020, InClass2020 and InRoom2020 and fills
' their empty slots. Once its file is open, each routine closes that file and restores the working
' directory saved on entry, whether or not an error occurred.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module fileinout
    Public gstrClassFile As String
    Public gstrRoomFile As String
    Public gstrLessonFile As String
    Public gstrTeachFile As String
    Public gstrJKantanFile As String
    Public gstrGoutFile As String
    Public gintGakujiFFLG As Integer

    Sub subJIDGet()
        Dim CurPath As String
        Dim fnum1 As Integer
        Dim FileName As String
        Dim iCount As Integer
        Dim strInput As String
        Dim varBuf As Object
        Dim intNameCount As Integer
        Dim strName As String
        Dim errflg As Integer
        ' Captured before the file-name lookup so that each exit after the open can restore the
        ' working directory.
        CurPath = CurDir()

        FileName = fstrGetPathName(8, "")
        If FileName = "" Then Exit Sub

        On Error GoTo ERR_KIHON_KEISANSHO_OPEN
        strName = FileName
        fnum1 = FreeFile

        FileOpen(fnum1, strName, OpenMode.Input)

        On Error GoTo ERR_LOAD
        errflg = 0
        intNameCount = 0

        While Not EOF(fnum1)
            strInput = LineInput(fnum1)

            ' Each separator below is split out and rejoined with Join's default single space, so
            ' "A,B" becomes "A B". Full-width ＝ is joined back as "=" last, so both equals signs
            ' act as the key separator.
            varBuf = Split(strInput, vbTab)
            strInput = Trim(Join(varBuf))
            varBuf = Split(strInput, ",")
            strInput = Trim(Join(varBuf))
            varBuf = Split(strInput, "、")
            strInput = Trim(Join(varBuf))
            varBuf = Split(strInput, ":")
            strInput = Trim(Join(varBuf))
            varBuf = Split(strInput, "：")
            strInput = Trim(Join(varBuf))
            varBuf = Split(strInput, ";")
            strInput = Trim(Join(varBuf))
            varBuf = Split(strInput, "；")
            strInput = Trim(Join(varBuf))
            varBuf = Split(strInput, """")
            strInput = Trim(Join(varBuf))
            varBuf = Split(strInput, Chr(&H8168S))
            strInput = Trim(Join(varBuf))
            varBuf = Split(strInput, Chr(&H8167S))
            strInput = Trim(Join(varBuf))
            varBuf = Split(strInput, "＝")
            strInput = Trim(Join(varBuf, "="))
            ' Splits into at most 5 parts, so any text after a fourth "=" stays inside the last
            ' part. A blank line still yields one empty part, so iCount is 0 and a row is added.
            varBuf = Split(strInput, "=", 5, CompareMethod.Text)
            iCount = UBound(varBuf)
            If (iCount >= 0) Then
                ' Choose gives the rows this line will add for 0 to 4 separators: 1, 1, 2, 4, 7,
                ' as traced below. Once one line would pass 30, errflg stays 1 and every later
                ' line is skipped, even short ones; the message is shown only once.
                If errflg = 1 OrElse gintAtoBMAX + Choose(iCount + 1, 1, 1, 2, 4, 7) > 30 Then
                    If errflg = 0 Then
                        MsgBox("読み込める上限は３０です。これ以降は無視されます", MsgBoxStyle.Information, "上限を超えました")
                        errflg = 1
                    End If
                Else
                    gintAtoBMAX = gintAtoBMAX + 1
                    ' "A" fills column 1 only, so column 2 keeps whatever that slot already held.
                    If iCount = 0 Then
                        gstrAtoB(gintAtoBMAX, 1) = varBuf(0)
                    ElseIf iCount > 0 Then
                        ' "A=B" gives one row (A,B). Longer lines overwrite this row below.
                        gstrAtoB(gintAtoBMAX, 1) = varBuf(0) : gstrAtoB(gintAtoBMAX, 2) = varBuf(1)
                        If iCount > 1 Then
                            ' "A=B=C" gives rows n=(A,C) and n+1=(B,C); the count becomes n+1.
                            gstrAtoB(gintAtoBMAX, 1) = varBuf(0) : gstrAtoB(gintAtoBMAX + 1, 1) = varBuf(1)
                            gstrAtoB(gintAtoBMAX, 2) = varBuf(2) : gstrAtoB(gintAtoBMAX + 1, 2) = varBuf(2)
                            gintAtoBMAX = gintAtoBMAX + 1
                            If iCount > 2 Then
                                ' Writes start at the already advanced count, so "A=B=C=D" yields
                                ' n=(A,C), n+1=(A,D), n+2=(B,D) and n+3=(C,D), four rows in all.
                                gstrAtoB(gintAtoBMAX, 1) = varBuf(0) : gstrAtoB(gintAtoBMAX + 1, 1) = varBuf(1) : gstrAtoB(gintAtoBMAX + 2, 1) = varBuf(2)
                                gstrAtoB(gintAtoBMAX, 2) = varBuf(3) : gstrAtoB(gintAtoBMAX + 1, 2) = varBuf(3) : gstrAtoB(gintAtoBMAX + 2, 2) = varBuf(3)
                                gintAtoBMAX = gintAtoBMAX + 2
                                If iCount > 3 Then
                                    ' Same shift again: "A=B=C=D=E" keeps rows n to n+2 and writes
                                    ' (A,E), (B,E), (C,E) and (D,E) at n+3 to n+6, replacing
                                    ' (C,D). That makes seven rows.
                                    gstrAtoB(gintAtoBMAX, 1) = varBuf(0) : gstrAtoB(gintAtoBMAX + 1, 1) = varBuf(1) : gstrAtoB(gintAtoBMAX + 2, 1) = varBuf(2) : gstrAtoB(gintAtoBMAX + 3, 1) = varBuf(3)
                                    gstrAtoB(gintAtoBMAX, 2) = varBuf(4) : gstrAtoB(gintAtoBMAX + 1, 2) = varBuf(4) : gstrAtoB(gintAtoBMAX + 2, 2) = varBuf(4) : gstrAtoB(gintAtoBMAX + 3, 2) = varBuf(4)
                                    gintAtoBMAX = gintAtoBMAX + 3
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End While

        FileClose(fnum1)
        ChDir(CurPath)
        Exit Sub

' Rows appended before the failing line stay in gstrAtoB.
ERR_LOAD:
        MsgBox("データファイルが読み込めません。ファイルの内容が壊れています", MsgBoxStyle.Critical, Title:="クラスデータファイル読み込みエラー")
        Resume Exit_CLASSOPEN

ERR_KIHON_KEISANSHO_OPEN:

        MsgBox(strName + "ファイルが開けません。", MsgBoxStyle.Critical, Title:="クラスファイルオープンエラー")
        Resume Exit_CLASSOPEN

Exit_CLASSOPEN:
        FileClose(fnum1)
        ChDir(CurPath)
        Exit Sub

    End Sub

    Sub subJIDPut()
        Dim CurPath As String
        Dim fnum1 As Integer
        Dim FileName As String
        Dim strOutput As String
        Dim ij As Integer
        Dim strName As String
        CurPath = CurDir()

        FileName = fstrGetPathName(-8, "")
        If FileName = "" Then Exit Sub

        On Error GoTo ERR_KIHON_KEISANSHO_OPEN
        strName = FileName
        fnum1 = FreeFile

        ' Output mode replaces any existing contents of the chosen file.
        FileOpen(fnum1, strName, OpenMode.Output)

        On Error GoTo ERR_LOAD
        Dim aryline(1) As Object
        ' Each written line has a single "=", so a multi-key line read by subJIDGet is saved as
        ' its separate expanded pairs.
        For ij = 1 To gintAtoBMAX
            Array.Clear(aryline, 0, aryline.Length)
            aryline(0) = gstrAtoB(ij, 1)
            aryline(1) = gstrAtoB(ij, 2)
            strOutput = Trim(Join(aryline, "="))
            PrintLine(fnum1, strOutput)
        Next

        FileClose(fnum1)
        ChDir(CurPath)
        Exit Sub

ERR_LOAD:
        MsgBox("データファイルが読み込めません。ファイルの内容が壊れています", MsgBoxStyle.Critical, Title:="クラスデータファイル読み込みエラー")
        Resume Exit_CLASSOPEN

ERR_KIHON_KEISANSHO_OPEN:

        MsgBox(strName + "ファイルが開けません。", MsgBoxStyle.Critical, Title:="クラスファイルオープンエラー")
        Resume Exit_CLASSOPEN

Exit_CLASSOPEN:
        FileClose(fnum1)
        ChDir(CurPath)
        Exit Sub
    End Sub

    Sub subClassGet(ByVal sFilename As String, ByVal iR As Integer)
        Dim intClass As Integer
        ' Kept so that a read error can roll the class count back to its value on entry.
        intClass = gintClass

        Dim CurPath As String
        CurPath = CurDir()

        On Error GoTo ERR_CLASSOPEN

        Dim ij As Integer
        Dim fnum1 As Integer
        Dim strName As String
        Dim strInput As String

        strName = sFilename
        fnum1 = FreeFile
        FileOpen(fnum1, strName, OpenMode.Input)
        On Error GoTo ERR_EOF

        ' Preserve keeps existing class entries while sizing the array to the current count before
        ' any line is parsed.
        ReDim Preserve Class_Renamed(gintClass)
        While Not EOF(fnum1)
            strInput = LineInput(fnum1)
            subClassGetPP(strInput, iR)

        End While

        ' Each of the three arrays is resized to one past its count as it stands after parsing.
        ' Any element whose DDHH is Nothing gets a new TblIN2020(True), so every slot up to the
        ' new bound has a DDHH.
        ReDim Preserve InLesson2020(gintLesson + 1)
        For ij = 0 To InLesson2020.Length - 1
            If InLesson2020(ij).DDHH Is Nothing Then InLesson2020(ij) = New TblIN2020(True)
        Next
        FileClose(fnum1)
        ChDir(CurPath)

        ReDim Preserve InClass2020(gintClass + 1)
        For ij = 0 To InClass2020.Length - 1
            If InClass2020(ij).DDHH Is Nothing Then InClass2020(ij) = New TblIN2020(True)
        Next

        ReDim Preserve InRoom2020(gintRoom + 1)
        For ij = 0 To InRoom2020.Length - 1
            If InRoom2020(ij).DDHH Is Nothing Then InRoom2020(ij) = New TblIN2020(True)
        Next
        GC.Collect()

        On Error GoTo 0
        Exit Sub
' A read error skips the resizing, and only gintClass is restored; anything subClassGetPP already
' stored stays.
ERR_EOF:
        MsgBox("クラスデータファイルが読み込めません。ファイルの内容が壊れています", MsgBoxStyle.Critical, Title:="クラスデータファイル読み込みエラー")
        gintClass = intClass
        Resume ERR_CLOSE

ERR_CLASSOPEN:
        MsgBox(strName + "ファイルが開けません。", MsgBoxStyle.Critical, Title:="クラスファイルオープンエラー")
        Resume ERR_CLOSE
' Shared exit for both errors: closes the file number and restores the saved directory.
ERR_CLOSE:
        FileClose(fnum1)
        ChDir(CurPath)
        Exit Sub
    End Sub


End Module

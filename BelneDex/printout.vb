' Both subs export the NOKORI entries to a user-chosen 残り駒.txt. Each file gets a heading line, a
' column-title line, one six-column row per entry and a closing total row taken from gintNOKORI.
' Each row looks up its indices in the shared Teach, Lesson, Class_Renamed and Room tables, and in
' either Sentaku or JUGYO. gintprnRYAKU picks which name field is printed. prnNokoriKekaF builds
' quoted CSV text itself through the shared GObjTextWriter in Shift-JIS, while prnNokoriKekaF2
' lets the FileOpen/WriteLine runtime quote and separate the fields.
Option Strict Off
Option Explicit On

Partial Module prin

    ''' <summary>
    ''' Wraps every field in Chr(34) double quotes and joins fields with commas, so each line is CSV
    ''' text; names are written as stored, without the Trim that prnNokoriKekaF2 applies.
    ''' </summary>
    Public Sub prnNokoriKekaF()
        Dim KEY As Integer
        Dim strPathFile As String
        Dim Z As Integer
        strPathFile = fstrGetPathName(-8, "残り駒.txt")

        ' An empty path from fstrGetPathName ends the sub before any file is created.
        If strPathFile = "" Then Exit Sub

        Dim strFile As String
        strFile = strPathFile

        ' The handler covers only the open below, and a Resume from the handler runs that open
        ' again.
        On Error GoTo FileErrHandler

        ' False overwrites an existing file instead of appending to it; the explicit Shift-JIS
        ' encoding decides how the Japanese headings and names are stored as bytes.
        GObjTextWriter = New IO.StreamWriter(strFile, False, System.Text.Encoding.GetEncoding("shift-jis")) '出力ファイルオープン

        ' From here on, errors are no longer routed to FileErrHandler and go to the caller
        ' instead.
        On Error GoTo 0

        GObjTextWriter.WriteLine("＜残り駒＞")
        GObjTextWriter.WriteLine(Chr(34) + "授業ＩＤ" + Chr(34) + "," + Chr(34) + "選択授業" + Chr(34) + "," + Chr(34) + "先生名" + Chr(34) + "," + Chr(34) + "科目名" + Chr(34) + "," + Chr(34) + "クラス名" + Chr(34) + "," + Chr(34) + "教室名" + Chr(34))

        ' NOKORI(0).intNum holds the entry count, so real entries sit at 1 through that count; a
        ' count of 0 writes only the heading, title and total lines.
        For Z = 1 To NOKORI(0).intNum
            ' For the teacher, lesson, class and room columns, 0 prints strName, 1 prints strName1
            ' and 2 prints strName2; any other value writes no row for that entry.
            Select Case gintprnRYAKU
                Case 0
                    ' For Ktype 1 the first two columns come from Sentaku(intNum): the JName
                    ' element at intJnum, then the Sentaku strName. For example, intNum 3 and
                    ' intJnum 2 print Sentaku(3).JName(2) and Sentaku(3).strName.
                    If NOKORI(Z).Ktype = 1 Then
                        GObjTextWriter.WriteLine(Chr(34) & Sentaku(NOKORI(Z).intNum).JName(NOKORI(Z).intJnum) & Chr(34) & "," & Chr(34) & Sentaku(NOKORI(Z).intNum).strName & Chr(34) & "," & Chr(34) & Teach(NOKORI(Z).intT).strName & Chr(34) & "," & Chr(34) & Lesson(NOKORI(Z).intL).strName & Chr(34) & "," & Chr(34) & Class_Renamed(NOKORI(Z).intC).strName & Chr(34) & "," & Chr(34) & Room(NOKORI(Z).intR).strName & Chr(34))
                    Else
                        ' Any other Ktype takes the first column from JUGYO(intNum) and puts a
                        ' single space in the second column, so the row still has six columns.
                        GObjTextWriter.WriteLine(Chr(34) & JUGYO(NOKORI(Z).intNum).strName & Chr(34) & "," & Chr(34) & " " & Chr(34) & "," & Chr(34) & Teach(NOKORI(Z).intT).strName & Chr(34) & "," & Chr(34) & Lesson(NOKORI(Z).intL).strName & Chr(34) & "," & Chr(34) & Class_Renamed(NOKORI(Z).intC).strName & Chr(34) & "," & Chr(34) & Room(NOKORI(Z).intR).strName & Chr(34))
                    End If

                Case 1
                    If NOKORI(Z).Ktype = 1 Then
                        GObjTextWriter.WriteLine(Chr(34) & Sentaku(NOKORI(Z).intNum).JName(NOKORI(Z).intJnum) & Chr(34) & "," & Chr(34) & Sentaku(NOKORI(Z).intNum).strName & Chr(34) & "," & Chr(34) & Teach(NOKORI(Z).intT).strName1 & Chr(34) & "," & Chr(34) & Lesson(NOKORI(Z).intL).strName1 & Chr(34) & "," & Chr(34) & Class_Renamed(NOKORI(Z).intC).strName1 & Chr(34) & "," & Chr(34) & Room(NOKORI(Z).intR).strName1 & Chr(34))
                    Else
                        GObjTextWriter.WriteLine(Chr(34) & JUGYO(NOKORI(Z).intNum).strName & Chr(34) & "," & Chr(34) & " " & Chr(34) & "," & Chr(34) & Teach(NOKORI(Z).intT).strName1 & Chr(34) & "," & Chr(34) & Lesson(NOKORI(Z).intL).strName1 & Chr(34) & "," & Chr(34) & Class_Renamed(NOKORI(Z).intC).strName1 & Chr(34) & "," & Chr(34) & Room(NOKORI(Z).intR).strName1 & Chr(34))
                    End If

                Case 2
                    If NOKORI(Z).Ktype = 1 Then
                        GObjTextWriter.WriteLine(Chr(34) & Sentaku(NOKORI(Z).intNum).JName(NOKORI(Z).intJnum) & Chr(34) & "," & Chr(34) & Sentaku(NOKORI(Z).intNum).strName & Chr(34) & "," & Chr(34) & Teach(NOKORI(Z).intT).strName2 & Chr(34) & "," & Chr(34) & Lesson(NOKORI(Z).intL).strName2 & Chr(34) & "," & Chr(34) & Class_Renamed(NOKORI(Z).intC).strName2 & Chr(34) & "," & Chr(34) & Room(NOKORI(Z).intR).strName2 & Chr(34))
                    Else
                        GObjTextWriter.WriteLine(Chr(34) & JUGYO(NOKORI(Z).intNum).strName & Chr(34) & "," & Chr(34) & " " & Chr(34) & "," & Chr(34) & Teach(NOKORI(Z).intT).strName2 & Chr(34) & "," & Chr(34) & Lesson(NOKORI(Z).intL).strName2 & Chr(34) & "," & Chr(34) & Class_Renamed(NOKORI(Z).intC).strName2 & Chr(34) & "," & Chr(34) & Room(NOKORI(Z).intR).strName2 & Chr(34))
                    End If

            End Select
            KEY += 1
        Next

        ' The total is read from gintNOKORI rather than counted by this loop, and is written
        ' quoted like every other field.
        GObjTextWriter.WriteLine(Chr(34) & "残り駒の総合計数" & Chr(34) & "," & Chr(34) & gintNOKORI & Chr(34))
        GObjTextWriter.Close()                          '出力ファイルクローズ

        ' The completion message appears only when GBolTextFile is True; otherwise the sub ends
        ' without a prompt.
        If GBolTextFile = True Then
            MsgBox(printEnd, , "終了")
        End If

        Exit Sub

' For codes 70, 68 and 71, Retry goes back to the open line through Resume, and Cancel leaves the
' sub. Every other code shows its message and falls through to the end of the sub with nothing
' written.
FileErrHandler:
        Select Case Err.Number
            Case 53        'ファイルが見つかりません。
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 55                                 'ファイルは開いています。
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 57                                 'デバイスI/Oエラー
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 61                                 '空き容量なし
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 70        'アクセスできません。
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    Resume
                Else
                    Exit Sub
                End If
            Case 68, 71        '準備できない
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    Resume
                Else
                    Exit Sub
                End If
            Case 75, 76                             '無効なパス、無効なフォルダ 
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")

        End Select

    End Sub

    ''' <summary>
    ''' Produces the same export as prnNokoriKekaF through a runtime file number. WriteLine quotes
    ''' each string argument and inserts the commas, and every name is passed through Trim first.
    ''' </summary>
    Public Sub prnNokoriKekaF2()
        Dim KEY As Integer
        Dim strPathFile As String
        Dim Z, ibuFile As Integer

        strPathFile = fstrGetPathName(-8, "残り駒.txt")
        If strPathFile = "" Then Exit Sub

        Dim strFile As String
        strFile = strPathFile

        ' FreeFile returns an unused file number, which must be taken before FileOpen; every later
        ' WriteLine and FileClose uses it as the handle.
        ibuFile = FreeFile()

        On Error GoTo FileErrHandler2

        ' OpenMode.Output creates the file or truncates an existing one; unlike prnNokoriKekaF, no
        ' encoding is passed here.
        FileOpen(ibuFile, strFile, OpenMode.Output)

        ' Only the open is guarded; failures while writing rows or closing the file reach the
        ' caller.
        On Error GoTo 0

        WriteLine(ibuFile, "＜残り駒＞")
        ' Passing six arguments gives one line of six comma-separated titles, matching the six
        ' fields of each data row.
        WriteLine(ibuFile, "授業ＩＤ", "選択授業", "先生名", "科目名", "クラス名", "教室名")

        For Z = 1 To NOKORI(0).intNum
            Select Case gintprnRYAKU
                Case 0
                    If NOKORI(Z).Ktype = 1 Then
                        WriteLine(ibuFile, Trim(Sentaku(NOKORI(Z).intNum).JName(NOKORI(Z).intJnum)), Trim(Sentaku(NOKORI(Z).intNum).strName), Trim(Teach(NOKORI(Z).intT).strName), Trim(Lesson(NOKORI(Z).intL).strName), Trim(Class_Renamed(NOKORI(Z).intC).strName), Trim(Room(NOKORI(Z).intR).strName))
                    Else
                        ' The lone " " is still passed as its own argument, so the second column
                        ' holds a quoted space and the row keeps six fields.
                        WriteLine(ibuFile, Trim(JUGYO(NOKORI(Z).intNum).strName), " ", Trim(Teach(NOKORI(Z).intT).strName), Trim(Lesson(NOKORI(Z).intL).strName), Trim(Class_Renamed(NOKORI(Z).intC).strName), Trim(Room(NOKORI(Z).intR).strName))
                    End If

                Case 1
                    If NOKORI(Z).Ktype = 1 Then
                        WriteLine(ibuFile, Trim(Sentaku(NOKORI(Z).intNum).JName(NOKORI(Z).intJnum)), Trim(Sentaku(NOKORI(Z).intNum).strName), Trim(Teach(NOKORI(Z).intT).strName1), Trim(Lesson(NOKORI(Z).intL).strName1), Trim(Class_Renamed(NOKORI(Z).intC).strName1), Trim(Room(NOKORI(Z).intR).strName1))
                    Else
                        WriteLine(ibuFile, Trim(JUGYO(NOKORI(Z).intNum).strName), " ", Trim(Teach(NOKORI(Z).intT).strName1), Trim(Lesson(NOKORI(Z).intL).strName1), Trim(Class_Renamed(NOKORI(Z).intC).strName1), Trim(Room(NOKORI(Z).intR).strName1))
                    End If

                Case 2
                    If NOKORI(Z).Ktype = 1 Then
                        WriteLine(ibuFile, Trim(Sentaku(NOKORI(Z).intNum).JName(NOKORI(Z).intJnum)), Trim(Sentaku(NOKORI(Z).intNum).strName), Trim(Teach(NOKORI(Z).intT).strName2), Trim(Lesson(NOKORI(Z).intL).strName2), Trim(Class_Renamed(NOKORI(Z).intC).strName2), Trim(Room(NOKORI(Z).intR).strName2))
                    Else
                        WriteLine(ibuFile, Trim(JUGYO(NOKORI(Z).intNum).strName), " ", Trim(Teach(NOKORI(Z).intT).strName2), Trim(Lesson(NOKORI(Z).intL).strName2), Trim(Class_Renamed(NOKORI(Z).intC).strName2), Trim(Room(NOKORI(Z).intR).strName2))
                    End If

            End Select
            KEY += 1
        Next

        WriteLine(ibuFile, "残り駒の総合計数", gintNOKORI)
        FileClose(ibuFile)

        If GBolTextFile = True Then
            MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
        End If

        Exit Sub

' Maps error codes the same way as FileErrHandler; here Resume runs FileOpen again with the number
' that FreeFile already returned.
FileErrHandler2:
        Select Case Err.Number
            Case 53        'ファイルが見つかりません。
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 55                                 'ファイルは開いています。
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 57                                 'デバイスI/Oエラー
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 61                                 '空き容量なし
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 70        'アクセスできません。
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    Resume
                Else
                    Exit Sub
                End If
            Case 68, 71        '準備できない
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    Resume
                Else
                    Exit Sub
                End If
            Case 75, 76                             '無効なパス、無効なフォルダ 
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
        End Select
    End Sub
End Module

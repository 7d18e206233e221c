' Reads the gakuji.ini settings file from the application path into module-level file path
' globals, then rewrites the file in a normalized form. Each KEY=value line is cleaned of tabs and
' straight or curly double quotes, and a path value is kept only if that file exists as given or
' under gstrAplPath. The rewritten file starts with INIT=AUTO, so the init flag is set on the next
' read. A separate helper strips line breaks from a string and can pad it to a fixed width.
Option Strict Off
Option Explicit On

Partial Module fileinout

    'Version 1.18 Add
    Public Sub subGakujjiniGet()
        Dim fnum As Integer
        Dim strCrr As String
        ' The working directory captured here is restored after the settings are processed or an
        ' error is caught.
        strCrr = CurDir()
        Dim strFile As String = ""

        Try
            ' Resetting first means a key absent from the file leaves its path empty, while gout
            ' falls back to a bare default name that is written back even without a GOUT line.
            gstrClassFile = ""
            gstrRoomFile = ""
            gstrLessonFile = ""
            gstrTeachFile = ""
            gstrJKantanFile = ""
            gintGakujiFFLG = 0
            gstrGoutFile = "時間割data.txt"

            '初期設定
            Dim strline As String
            strFile = gstrAplPath & "gakuji.ini"

            fnum = FreeFile()
            If FileIO.FileSystem.FileExists(strFile) = True Then
                FileOpen(fnum, strFile, OpenMode.Input)
            Else
                ' A missing ini returns with the reset defaults, and no file is created.
                Exit Sub
            End If

            Try
                Dim key As String
                Do Until EOF(fnum)
                    '一行読み込み
                    strline = LineInput(fnum)
                    If strline <> "" Then
                        Dim strWord As String = strline
                        Dim aWord As Object
                        ' Join uses a space by default, so each tab or quote becomes a space and
                        ' Trim removes only the outer ones.
                        aWord = Split(strWord, Chr(9))
                        strWord = Trim(Join(aWord))
                        aWord = Split(strWord, Chr(34))
                        strWord = Trim(Join(aWord))
                        aWord = Split(strWord, ChrW(&H201D))
                        strWord = Trim(Join(aWord))
                        aWord = Split(strWord, ChrW(&H201C))
                        strWord = Trim(Join(aWord))

                        ' For the line class = "a.csv", the quotes become spaces, giving the
                        ' pieces "class " and "  a.csv", which trim to key class and value a.csv.
                        aWord = Split(strWord, "=", 9, CompareMethod.Text)
                        Dim NumLen As Integer = UBound(aWord)
                        ' Only lines with exactly one "=" are used, since a=b=c gives UBound 2 and
                        ' is ignored.
                        If NumLen = 1 Then
                            key = Trim(aWord(0))
                            ' Matching is case-sensitive against the listed spellings, so a key
                            ' such as cLass falls to Case Else.
                            Select Case key
                                Case "class", "Class", "CLASS"      'Version 2.07 ADD
                                    ' The value is tried first as given, then under gstrAplPath;
                                    ' if neither exists, the earlier value stays.
                                    If FileExists(Trim(aWord(1))) = True Then
                                        gstrClassFile = Trim(aWord(1))
                                    ElseIf FileExists(gstrAplPath & Trim(aWord(1))) = True Then
                                        gstrClassFile = gstrAplPath & Trim(aWord(1))
                                    End If
                                Case "room", "Room", "ROOM"         'Version 2.07 ADD
                                    If FileExists(Trim(aWord(1))) = True Then
                                        gstrRoomFile = Trim(aWord(1))
                                    ElseIf FileExists(gstrAplPath & Trim(aWord(1))) = True Then
                                        gstrRoomFile = gstrAplPath & Trim(aWord(1))
                                    End If
                                Case "lesson", "Lesson", "LESSON"   'Version 2.07 ADD
                                    If FileExists(Trim(aWord(1))) = True Then
                                        gstrLessonFile = Trim(aWord(1))
                                    ElseIf FileExists(gstrAplPath & Trim(aWord(1))) = True Then
                                        gstrLessonFile = gstrAplPath & Trim(aWord(1))
                                    End If
                                Case "teach", "Teach", "TEACH"      'Version 2.07 ADD
                                    If FileExists(Trim(aWord(1))) = True Then
                                        gstrTeachFile = Trim(aWord(1))
                                    ElseIf FileExists(gstrAplPath & Trim(aWord(1))) = True Then
                                        gstrTeachFile = gstrAplPath & Trim(aWord(1))
                                    End If
                                Case "jkantan", "Jkantan", "JKantan", "JKANTAN"     'Version 2.07 ADD
                                    If FileExists(Trim(aWord(1))) = True Then
                                        gstrJKantanFile = Trim(aWord(1))
                                    ElseIf FileExists(gstrAplPath & Trim(aWord(1))) = True Then
                                        gstrJKantanFile = gstrAplPath & Trim(aWord(1))
                                    End If
                                Case "init", "Init", "INIT"     '初期化時にメッセージ表示なしフラグ
                                    If aWord(1) = "auto" Or aWord(1) = "Auto" Or aWord(1) = "AUTO" Then
                                        gintGakujiFFLG = 1
                                    Else
                                        gintGakujiFFLG = 1
                                    End If
                                Case "gout", "Gout", "GOut", "GOUT"     'Frmconfig用
                                    If FileExists(Trim(aWord(1))) = True Then
                                        gstrGoutFile = Trim(aWord(1))
                                    ElseIf FileExists(gstrAplPath & Trim(aWord(1))) = True Then
                                        gstrGoutFile = gstrAplPath & Trim(aWord(1))
                                    End If
                                Case Else
                                    Continue Do
                            End Select
                        End If

                    End If

                Loop
                FileClose(fnum)

                ' Output mode truncates the file, so unrecognized lines are dropped and only
                ' uppercase keys with resolved, non-empty paths remain.
                fnum = FreeFile()
                FileOpen(fnum, strFile, OpenMode.Output)
                PrintLine(fnum, "INIT=AUTO")
                If gstrClassFile <> "" Then
                    PrintLine(fnum, "CLASS=" & gstrClassFile)
                End If
                If gstrRoomFile <> "" Then
                    PrintLine(fnum, "ROOM=" & gstrRoomFile)
                End If
                If gstrLessonFile <> "" Then
                    PrintLine(fnum, "LESSON=" & gstrLessonFile)
                End If

                If gstrTeachFile <> "" Then
                    PrintLine(fnum, "TEACH=" & gstrTeachFile)
                End If
                If gstrJKantanFile <> "" Then
                    PrintLine(fnum, "JKANTAN=" & gstrJKantanFile)
                End If
                If gstrGoutFile <> "" Then
                    PrintLine(fnum, "GOUT=" & gstrGoutFile)
                End If
                FileClose(fnum)
                ChDir(strCrr)

                ' Resizes InRoom2020 to upper bound gintRoom + 1 while keeping its existing
                ' elements.
                ReDim Preserve InRoom2020(gintRoom + 1)     'クラスデータ用
                ReDim Preserve InRoom2020(gintRoom + 1)     'クラスデータ用

                Exit Sub

            Catch ex As Exception
                ' Errors while reading, parsing or rewriting land here, then control continues to
                ' the close and directory restore below.
                MsgBox(strFile & "ファイルが開けません。ファイルの内容が壊れています", MsgBoxStyle.Critical, "学事システム出力設定ファイル読み込みエラー")
            End Try

        Catch ex As Exception
            ' Errors raised before the inner block, such as while opening the file, are reported
            ' with the exception text.
            MsgBox(strFile & "ファイルが開けません。" & ex.Message, MsgBoxStyle.Critical, "学事システム出力設定ファイル読み込みエラー")
            Err.Clear()
        End Try

        ' Only error paths reach this point, since a successful run exits earlier.
        FileClose(fnum)
        ChDir(strCrr)

    End Sub

    'Version 1.18 Add
    Public Function fstrCRcut(ByRef strIN As String, Optional ByVal size As Integer = 0) As String
        ' In VB, Nothing compares equal to "", so the first test already returns "" for Nothing.
        If (strIN = "") OrElse (strIN Is Nothing) Then
            Return ""
        End If
        ' Because strIN is ByRef, the caller's variable is also changed; "ab" & vbCrLf with size 5
        ' becomes "ab" followed by three spaces.
        strIN = strIN.Replace(vbLf, "").Replace(vbCr, "")
        If size <> 0 Then
            ' PadRight never truncates, so longer strings are returned at full length, and a
            ' negative size throws ArgumentOutOfRangeException.
            strIN = strIN.PadRight(size)
        End If
        Return strIN
    End Function

End Module

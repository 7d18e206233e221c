' Builds a warning text that lists per-item settings which were not saved, or were converted on
' save, by scanning the global room, subject, teacher and elective tables held in Define. Each
' check collects matching names into a " , "-joined list and, when that list is non-empty, appends
' one "・" paragraph to the accumulated message strA. A busy flag guards against re-entry and is
' cleared on every exit path. Callers get "" when there is nothing to report; they get Nothing
' when a call is already in progress or an error was caught.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Partial Public Module FileInOut2

    Public Function funGetIdeFileState() As String
        Dim i As Integer
        Dim strA As String
        Dim strErrLHRname As String
        Dim strErrINRENBRK As String '先生同じ授業を連続させない（昼休みをはさむ）
        Dim strErrIN1JKin As String '先生１限の教科禁制を空き時間とする
        Dim strErrINGOZEN As String '先生午前中に空き時間を持ちたい
        Dim strErrINTCL_RREN As String '先生同じクラスの連続

        Dim strMsgWFXSBM As String   '2021.06.17 追加  希望優先のメッセージ
        Dim bolMsgWFX As Boolean    '2021.06.17 追加  希望優先のメッセージ

        strErrLHRname = ""
        strErrINRENBRK = ""
        strErrIN1JKin = ""
        strErrINGOZEN = ""
        strErrINTCL_RREN = ""
        AI2020.LearningClear()

        strA = ""
        bolMsgWFX = False
        strMsgWFXSBM = ""

        ' A re-entrant call exits here before the flag is set, so the function returns Nothing
        ' rather than a message.
        If GetIdeFileStateBusy Then Exit Function

        GetIdeFileStateBusy = True


        Try

            '2020.12.16時間割モードとLHR名のチェック

            If Define2.GSTRLHRname = "ＬＨＲ" Or Define2.GSTRLHRname = "LHR" Or Define2.GSTRLHRname = "" Then
                '何もしない。 
            ElseIf Define2.GSTRLHRname = vbNullString Then

            Else
                ' Any LHR name other than "ＬＨＲ", "LHR" or "" starts the message with this line and
                ' a blank line.
                strA = "・基本設定で設定されたLHR名：　" & Define2.GSTRLHRname & "　が保存されませんでした。" & vbCrLf & vbCrLf 'def-240713-1
            End If

            For i = 1 To Define.gintRoom
                If Define.Room(i).intLEN > 10 Then '2020.11.27
                    '教室名を登録する
                    If strErrLHRname <> "" Then strErrLHRname = strErrLHRname & " , "
                    strErrLHRname = strErrLHRname & Define.Room(i).strName
                End If
            Next i

            If strErrLHRname <> "" Then
                strA = strA & "・" & "教室： "
                strA = strA & strErrLHRname
                strA = strA & "　の同時収容数は10へと変換して保存されました。" & vbCrLf & vbCrLf

            End If

            ' strErrLHRname is reused as the name accumulator for each following group, so it must
            ' be emptied here; otherwise room names would be prefixed to the subject list.
            strErrLHRname = ""    '2020.11.28 未設定の場合のチェックは行わない

            For i = 1 To Define.gintLesson
                If Define.Lesson(i).int2DayWKEND > 0 Then

                    '教科名を登録する
                    If strErrLHRname <> "" Then strErrLHRname = strErrLHRname & " , "
                    strErrLHRname = strErrLHRname & Define.Lesson(i).strName
                End If
            Next i

            If strErrLHRname <> "" Then
                strA = strA & "・" & "科目： "
                strA = strA & strErrLHRname
                strA = strA & " は、「週末曜日と週先頭曜日を連続可とする」オプションが保存されませんでした。" & vbCrLf & vbCrLf

            End If

            strErrLHRname = ""    '2020.11.28 未設定の場合のチェックは行わない

            ' One pass over the teachers fills five separate lists at once, each tied to its own
            ' option field.
            For i = 1 To Define.gintTeach
                If Define.Teach(i).optRENs > 0 Then
                    '教師名を登録する
                    If strErrLHRname <> "" Then strErrLHRname = strErrLHRname & " , "
                    strErrLHRname = strErrLHRname & Define.Teach(i).strName
                End If

                ' Unlike the other teacher options, this one lists a teacher when the value is 0,
                ' not when it is greater than 0.
                If Define.Teach(i).optRENBRK = 0 Then
                    '教師名を登録する
                    If strErrINRENBRK <> "" Then strErrINRENBRK = strErrINRENBRK & " , "
                    strErrINRENBRK = strErrINRENBRK & Define.Teach(i).strName
                End If

                If Define.Teach(i).opt1JKin > 0 Then
                    '教師名を登録する
                    If strErrIN1JKin <> "" Then strErrIN1JKin = strErrIN1JKin & " , "
                    strErrIN1JKin = strErrIN1JKin & Define.Teach(i).strName
                End If

                If Define.Teach(i).optGOZEN > 0 Then
                    '教師名を登録する
                    If strErrINGOZEN <> "" Then strErrINGOZEN = strErrINGOZEN & " , "
                    strErrINGOZEN = strErrINGOZEN & Define.Teach(i).strName
                End If

                If Define.Teach(i).optTCLSRen > 0 Then
                    '教師名を登録する
                    If strErrINTCL_RREN <> "" Then strErrINTCL_RREN = strErrINTCL_RREN & " , "
                    strErrINTCL_RREN = strErrINTCL_RREN & Define.Teach(i).strName
                End If
            Next i

            If strErrLHRname <> "" Then
                strA = strA & "・" & "先生： "
                strA = strA & strErrLHRname
                strA = strA & " は、「個別に授業の連続を制限する」オプションが保存されませんでした。" & vbCrLf & vbCrLf

            End If

            ' Each teacher list is appended in a fixed order and then cleared, which keeps the
            ' message order stable: contiguous-lesson limit, lunch-break split, period-1
            ' restriction, morning free time, then same-class consecutive lessons.
            strErrLHRname = ""    '2020.11.28 未設定の場合のチェックは行わない 'def-201211-1
            If strErrINRENBRK <> "" Then
                strA = strA & "・" & "先生： "
                strA = strA & strErrINRENBRK
                strA = strA & " は、「個別に連続のカウントは昼休みで区切る」オプションが保存されませんでした。" & vbCrLf & vbCrLf

            End If
            strErrINRENBRK = ""
            If strErrIN1JKin <> "" Then
                strA = strA & "・" & "先生： "
                strA = strA & strErrIN1JKin
                strA = strA & " は、「個別に先生禁制を空き時間とみなす」オプションが保存されませんでした。" & vbCrLf & vbCrLf

            End If
            strErrIN1JKin = ""
            If strErrINGOZEN <> "" Then
                strA = strA & "・" & "先生： "
                strA = strA & strErrINGOZEN
                strA = strA & " は、「個別に午前中に空き時間を確保する」オプションが保存されませんでした。" & vbCrLf & vbCrLf

            End If
            strErrINGOZEN = ""
            If strErrINTCL_RREN <> "" Then
                strA = strA & "・" & "先生： "
                strA = strA & strErrINTCL_RREN
                strA = strA & " は、「個別に同じクラスの授業を連続させない」オプションが保存されませんでした。" & vbCrLf & vbCrLf

            End If
            strErrINTCL_RREN = ""

            ' Elective lessons are included only when bolGroupEnabled is True.
            For i = 1 To Define.gintSJyugyo
                If Define.Sentaku(i).bolGroupEnabled = True Then
                    'グループ全体を登録する
                    If strErrLHRname <> "" Then strErrLHRname = strErrLHRname & " , "
                    strErrLHRname = strErrLHRname & Define.Sentaku(i).strName
                End If
            Next i

            If strErrLHRname <> "" Then
                strA = strA & "・" & "選択授業： "
                strA = strA & strErrLHRname
                ' This last paragraph ends with a single vbCrLf, where the earlier ones end with
                ' two.
                strA = strA & " は、「内訳をグループ分けしてさらに詳細な設定を行う」オプションが保存されませんでした。" & vbCrLf

            End If

            strErrLHRname = ""

            ' The flag is cleared before returning, because the Return statements below leave the
            ' function without reaching the final reset.
            GetIdeFileStateBusy = False

            ' Both branches return strA, so "" means no warning and any other value is ready to
            ' display.
            If strA = "" Then
                Return ""
            Else
                Return strA
            End If

        Catch EXC As Exception
            GetIdeFileStateBusy = False
            ' Inside the Catch, Err.Number reflects the caught exception. Numbers 9 and 1098 show
            ' the same corrupt-or-wrong-encoding message, and 1099 shows the not-a-valid-file
            ' message.
            Select Case Err.Number
                Case 9
                    MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                Case 1098
                    MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                Case 1099
                    MsgBox("指定されたファイルは、データが壊れているか、イデアのＡＩ時間割 のファイルではありません。読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                Case Else
                    MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                    ' Only the unrecognised-error case also resets gstrDESTPATH to
                    ' gstrDataFileName. After any caught error the function falls through and
                    ' returns Nothing.
                    Define.gstrDESTPATH = Define.gstrDataFileName
            End Select

        End Try

        ' This is reached only after the Catch path, since the Try block returns directly.
        GetIdeFileStateBusy = False

    End Function

End Module

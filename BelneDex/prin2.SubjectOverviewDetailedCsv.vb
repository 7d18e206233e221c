' Writes a comma-separated text file listing the timetable of each registered subject: a title
' line, a day-label row unless bands are on, an hour or band-number row, then up to four rows per
' subject entry giving the teacher, class, room and sName found at each day-hour slot. The output
' path comes from fstrGetPathName. sPLSNJCount runs before WKPrnTable is read. For each slot,
' sPLSNJCRLT fills one tblCRLTStar buffer, whose indexes select names from Teach, Class_Renamed
' and Room. Any runtime error after the file handle is taken goes to one handler, which reports
' it, may retry, and closes the file. FontBI separately rebuilds the shared PFont with a new bold
' and italic style.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module prin2

    ''' <summary>
    ''' Per-slot buffer filled by sPLSNJCRLT: in this file intT indexes Teach, intC indexes
    ''' Class_Renamed, intR indexes Room, and sName is printed as it stands.
    ''' </summary>
    Public Structure tblCRLTStar
        Dim intC As Integer
        Dim intR As Integer
        Dim intL As Integer
        Dim intT As Integer
        Dim KakuFLG As String
        Dim sName As String
    End Structure

    ''' <summary>
    ''' Each Write call adds one field: strings are quoted and fields are separated by commas.
    ''' WriteLine ends the row, so every row has one leading field followed by gintDay*gintHour slot
    ''' fields.
    ''' </summary>
    Public Sub prnLsnKekaRanFA()
        'Ｃ表（クラス別時間割Ｔ表）の印刷
        Dim i As String
        Dim s As Integer
        Dim n As Integer
        Dim y As Integer
        Dim iFileNo As Integer
        Dim iDay, iHour As Integer
        Dim srcFName As String
        Dim strTAll() As String
        Dim sTT2 As tblCRLTStar  'クラス別//個人別//施設設備別//年間時間割 Ｔバッファの指定
        Dim sC As String
        Dim sR As String
        Dim sL As String
        Dim zz As String

        '保存ファイルをｵｰﾌﾟﾝ
        srcFName = "科目一覧.txt"

        '(2)フォルダ名とファイル名を決める（保存用フォルダと保存用テキストファイル名）
        i = fstrGetPathName(-8, srcFName)

        ' An empty path means nothing was chosen, so this jumps past the error handler and
        ' FileClose, because no file has been opened yet.
        If i = "" Then
            GoTo cFinishCR
        End If

        '【PRN_F150】
        Call sPLSNJCount(WKintPrnOptLesson)

        '##### ファイルオープン #####
        'Windowsの印刷の有効文字数関連の印字
        prin.intLetters = prin.gintLetters

        ' Only prin.intLetters becomes 99 here; the name cutting below still passes
        ' prin.gintLetters to fstrMoji.
        If prin.gintLetters = 6 Then prin.intLetters = 99 'マーク印刷

        iFileNo = FreeFile()
        ' Errors in sPLSNJCount and fstrGetPathName are raised before this handler is installed,
        ' so they are not caught here.
        On Error GoTo cErr

        FileOpen(iFileNo, i, OpenMode.Output)

        WriteLine(iFileNo, "＜科目の授業時間割一覧＞")
        Dim mojiC, mojiC2 As Integer
        '## データ印刷 ##
        ReDim strTAll(255)    'クリア（不要？）
        ' The array has 256 slots (0 to 255) and index 0 is never printed, so gintDay*gintHour
        ' must stay at or below 255, or the indexing fails and goes to the generic error message.
        strTAll = New String(255) {
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""
        }
        ' Each day label goes in the first cell of that day's block. With gintHour = 6, day 1 uses
        ' index 1 and day 3 uses 1 + 2*6 = 13; the other cells stay empty.
        For iDay = 1 To gintDay
            '201510Ａ表等の曜日の変換
            If gintCSVDATE = 1 Then
                ' When gintCSVDATE is 1, labels come from gstrCSVDATE; otherwise the standard day
                ' names are used.
                strTAll(1 + (iDay - 1) * gintHour) = gstrCSVDATE(iDay)
            Else
                strTAll(1 + (iDay - 1) * gintHour) = Define.gstrDay(iDay)
            End If
        Next

        ' The day-label row is written only when band mode (gintOBIFLG) is off.
        If gintOBIFLG <= 0 Then '帯時間
            Write(iFileNo, " ") '7bytes
            For mojiC = 1 To gintDay * gintHour
                Write(iFileNo, strTAll(mojiC))
            Next
            WriteLine(iFileNo, "")
        End If
        '区切り線の印刷
        strTAll = New String(255) {
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "",
            "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""
        }    'クリア（不要？）
        ' The second header row always has gintDay*gintHour cells after the blank leading field.
        Write(iFileNo, " ") '7bytes
        For iDay = 1 To gintDay
            For mojiC2 = 1 To gintHour
                ' In band mode, each cell shows the band number from gintobiNum for that day and
                ' hour. A zero or negative value prints a single space, so the column count does
                ' not change.
                If gintOBIFLG > 0 Then
                    n = gintobiNum(iDay, mojiC2)
                    If n > 0 Then
                        Write(iFileNo, CStr(n))
                    Else
                        Write(iFileNo, " ")
                    End If
                Else
                    Write(iFileNo, gstrHour(mojiC2))
                End If
            Next
        Next
        WriteLine(iFileNo, "")

        '１行、すなわち１学級の印刷
        '&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&

        zz = ""

        ' Element 0 of WKPrnTable holds the number of entries, and entries 1..iNum are printed.
        ' When the count is 0, the file has only the header rows.
        If WKPrnTable(0).iNum > 0 Then
            ' Each entry's iNum is used as the index into Lesson for the subject name.
            For i88 As Integer = 1 To WKPrnTable(0).iNum '現在、登録された科目数だけ繰り返す
                y = WKPrnTable(i88).iNum
                ' s is the output position 1 to 4. gintLCflg(1) places the teacher row, (2) the
                ' class row, (4) the room row and (3) the sName row. A kind whose flag is outside
                ' 1 to 4 is never printed. Kinds that share a value print in the order teacher,
                ' class, room, sName.
                For s = 1 To 4
                    If gintLCflg(1) = s Then
                        ' The subject name goes in the leading field only on the row at position 1
                        ' and only when the entry's iCNT is 1. Every other row starts with sPH
                        ' alone.
                        If s = 1 And WKPrnTable(i88).iCNT = 1 Then
                            Write(iFileNo, sPH + Microsoft.VisualBasic.Trim(Lesson(y).strName))
                        Else
                            Write(iFileNo, sPH)
                        End If
                        For iDay = 1 To gintDay
                            'まず、「＋H」を印刷する。
                            For iHour = 1 To gintHour
                                '教授である科目を配列に記録
                                sPLSNJCRLT(iDay, iHour, WKPrnTable(i88), sTT2)
                                '「＋H」の前に付加名称があれば、それを印刷する。
                                Select Case gintCSVRYAKU
                                    Case 0
                                        ' gintCSVRYAKU chooses strName (0), strName1 (1) or
                                        ' strName2 (2), and fstrMoji is given prin.gintLetters.
                                        zz = fstrMoji(Teach(sTT2.intT).strName, prin.gintLetters, 1)
                                    Case 1
                                        zz = fstrMoji(Teach(sTT2.intT).strName1, prin.gintLetters, 1)
                                    Case 2
                                        zz = fstrMoji(Teach(sTT2.intT).strName2, prin.gintLetters, 1)
                                End Select
                                '(1)名称を印刷する　++++++++++++++++++++++++++++++++
                                If zz <> "" Then
                                    ' sPH is put before non-empty names only. An empty slot is
                                    ' written as an empty field.
                                    zz = sPH + zz
                                End If
                                Write(iFileNo, zz)
                            Next
                        Next
                        WriteLine(iFileNo, "")
                    End If
                    ' The class row uses the same cell rules as the teacher row, with names from
                    ' Class_Renamed at sTT2.intC.
                    If gintLCflg(2) = s Then
                        If s = 1 And WKPrnTable(i88).iCNT = 1 Then
                            Write(iFileNo, sPH + Microsoft.VisualBasic.Trim(Lesson(y).strName))
                        Else
                            Write(iFileNo, sPH)
                        End If
                        For iDay = 1 To gintDay
                            'まず、「＋H」を印刷する。
                            For iHour = 1 To gintHour
                                '教授である科目を配列に記録
                                sPLSNJCRLT(iDay, iHour, WKPrnTable(i88), sTT2)
                                '「＋H」の前に付加名称があれば、それを印刷する。
                                Select Case gintCSVRYAKU
                                    Case 0
                                        sC = fstrMoji(Class_Renamed(sTT2.intC).strName, prin.gintLetters, 1)
                                    Case 1
                                        sC = fstrMoji(Class_Renamed(sTT2.intC).strName1, prin.gintLetters, 1)
                                    Case 2
                                        sC = fstrMoji(Class_Renamed(sTT2.intC).strName2, prin.gintLetters, 1)
                                End Select
                                '(1)名称を印刷する　++++++++++++++++++++++++++++++++
                                If sC <> "" Then
                                    sC = sPH + sC
                                End If
                                Write(iFileNo, sC)
                            Next
                        Next
                        WriteLine(iFileNo, "")
                    End If
                    ' The room row uses names from Room at sTT2.intR.
                    If gintLCflg(4) = s Then
                        If s = 1 And WKPrnTable(i88).iCNT = 1 Then
                            Write(iFileNo, sPH + Microsoft.VisualBasic.Trim(Lesson(y).strName))
                        Else
                            Write(iFileNo, sPH)
                        End If
                        For iDay = 1 To gintDay
                            'まず、「＋H」を印刷する。
                            For iHour = 1 To gintHour
                                '教授である科目を配列に記録
                                sPLSNJCRLT(iDay, iHour, WKPrnTable(i88), sTT2)
                                '「＋H」の前に付加名称があれば、それを印刷する。
                                Select Case gintCSVRYAKU
                                    Case 0
                                        sR = fstrMoji(Room(sTT2.intR).strName, prin.gintLetters, 1)
                                    Case 1
                                        sR = fstrMoji(Room(sTT2.intR).strName1, prin.gintLetters, 1)
                                    Case 2
                                        sR = fstrMoji(Room(sTT2.intR).strName2, prin.gintLetters, 1)
                                End Select
                                '(1)名称を印刷する　++++++++++++++++++++++++++++++++
                                If sR <> "" Then
                                    sR = sPH + sR
                                End If
                                Write(iFileNo, sR)
                            Next
                        Next
                        WriteLine(iFileNo, "")
                    End If
                    ' The sName row uses sTT2.sName directly, so gintCSVRYAKU has no effect here.
                    If gintLCflg(3) = s Then
                        If s = 1 And WKPrnTable(i88).iCNT = 1 Then
                            Write(iFileNo, sPH + Microsoft.VisualBasic.Trim(Lesson(y).strName))
                        Else
                            Write(iFileNo, sPH)
                        End If
                        For iDay = 1 To gintDay
                            'まず、「＋H」を印刷する。
                            For iHour = 1 To gintHour
                                '教授である科目を配列に記録
                                sPLSNJCRLT(iDay, iHour, WKPrnTable(i88), sTT2)
                                '「＋H」の前に付加名称があれば、それを印刷する。
                                sL = fstrMoji(sTT2.sName, prin.gintLetters, 1)
                                '(1)名称を印刷する　++++++++++++++++++++++++++++++++
                                If sL <> "" Then
                                    sL = sPH + sL
                                End If
                                Write(iFileNo, sL)
                            Next
                        Next
                        WriteLine(iFileNo, "")
                    End If
                Next
            Next
        End If

        '入力終了
cFinish:
        FileClose(iFileNo)
        ' The completion message appears only when GBolTextFile is True. The file is closed either
        ' way.
        If GBolTextFile = True Then
            MsgBox(prin.printEnd, , "終了")
        End If
        Exit Sub
cErr:
        ' Err.Number selects a message. Every case ends by falling through to the close below,
        ' except a Retry choice.
        Select Case Err.Number

            Case 53    'ファイルが見つからない。 
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "エラー")

            Case 55    'ファイルがすでに開かれている。
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "エラー")

            Case 57    'デバイス I/O エラー。
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "エラー")

            Case 61    'ディスクがいっぱい。
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "エラー")

            Case 70    'アクセスが拒否されました。
                Select Case MsgBox("ディスクに書き込みできません。", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー")
                    Case MsgBoxResult.Retry
                        ' Resume runs the failing statement again. Choosing Cancel falls through
                        ' to the close.
                        Resume
                End Select

            Case 68, 71    'デバイスが準備できていない。 #1で保存をした時に発生
                Select Case MsgBox("ディスクの準備ができていません。", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー")
                    Case MsgBoxResult.Retry
                        Resume
                End Select

            Case 75, 76    'パスが見つかりません なぜか空き容量が足りない時
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "エラー")

            Case Else    'エラーが発生した場合
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "エラー")

        End Select
        ' Errors are ignored from here on, so closing a file that may not be open cannot loop back
        ' into the handler.
        On Error Resume Next
        FileClose(iFileNo)
cFinishCR:
    End Sub

    ' 　　　**************
    ' 　　　***  PRNF08  ***
    ' 　　　**************
    'フォントを設定（Ｂ，Ｉ，斜体等）
    Public Sub FontBI(ItteVFLG As Short)
        ' The style is inverted only when both gintIttePrintFLG and ItteVFLG are positive.
        ' Otherwise the stored bold and italic settings are used as they are.
        If gintIttePrintFLG > 0 And ItteVFLG > 0 Then
            ' Not flips each setting before it is masked, so a font set to bold becomes regular
            ' here. A True value converts to -1, and -1 And 1 gives 1, which is FontStyle.Bold;
            ' And 2 gives 2, which is Italic.
            PFont = New System.Drawing.Font(PFont.FontFamily, PFont.SizeInPoints, CType(Math.Abs(1 And CInt(Not gstrRFontBold)) Or Math.Abs(2 And CInt(Not gstrRFontItalic)), System.Drawing.FontStyle))
        Else
            ' The new font keeps PFont's family and point size. Its style is built only from the
            ' bold and italic bits, so underline and strikeout from the old font are dropped.
            PFont = New System.Drawing.Font(PFont.FontFamily, PFont.SizeInPoints, CType(Math.Abs(1 And CInt(gstrRFontBold)) Or Math.Abs(2 And CInt(gstrRFontItalic)), System.Drawing.FontStyle))
        End If
    End Sub

End Module

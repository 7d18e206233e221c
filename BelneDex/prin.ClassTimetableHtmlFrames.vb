' Writes a framed HTML timetable for the selected classes: a frameset page at the chosen path, a
' menu page that links to each class, and one page per class with a day-by-hour table. The menu
' loop and the class-page loop apply the same filter (FLG = 1) in the same WKintPrnOptClass order
' with the same running count, so menu link n always opens page n. Changing the filter or the
' order in one loop without the other breaks the links. Any file error jumps to the shared NoPrint
' handler, which can retry the failing statement or abandon the remaining pages.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module prin

    Public Sub prnClsKekaDispHFr()
        Dim strPATH As String
        Dim f As Integer
        Dim nam, ext As String
        Dim dum2 As Object
        Dim k As Integer
        Dim cnt As Integer
        Dim head As Integer
        Dim pathx As String
        Dim strDir As String
        Dim ii, i2 As Integer
        Dim str As String
        Dim intCnt, j2, j3, j4, j5 As Integer
        Dim strDay2() As String
        Dim strnam1(), strnam2(), strnam3(), strnam4() As String

        strPATH = MainAndSub.fstrGetPathName(-16, "ClassJikan.html") '## ちょっと変える  0104

        ' An empty path from fstrGetPathName ends the routine before any file is written.
        If strPATH = "" Then Exit Sub

        Call SeparatePathAndFile(strPATH, strDir, nam)
        ' The name is split on dots: nam takes the first piece and ext the last. So
        ' ClassJikan.html gives ClassJikan and html, and the sibling pages become
        ' ClassJikan000.html, ClassJikan001.html and so on. With no dot, both take the whole name.
        dum2 = Split(nam, ".", 100, CompareMethod.Text)

        k = UBound(dum2)
        nam = dum2(0)
        ext = dum2(k)
        intLetters = gintLetters
        ' intLetters is the length argument later passed to fstrMoji for the day labels, and a
        ' setting of 6 is replaced by 99 here.
        If gintLetters = 6 Then intLetters = 99 '# ちょっと変える

        pathx = strPATH
        f = FreeFile()
        ' The opening of the frame page and the writing of its lines go to NoPrint.
        On Error GoTo NoPrint
        FileOpen(f, pathx, OpenMode.Output)
        PrintLine(f, "<html>")
        PrintLine(f, "<head>")
        PrintLine(f, "<Title>＜クラスの授業時間割＞</Title>")
        PrintLine(f, "</head>")
        PrintLine(f, "<frameset cols=" & VB.Chr(34) & "15%,*" & VB.Chr(34) & " framespacing=" & VB.Chr(34) & "1" & VB.Chr(34) & " border=" & VB.Chr(34) & "1" & VB.Chr(34) & " frameborder=" & VB.Chr(34) & "2" & VB.Chr(34) & " > ")
        ' The menu frame loads page 000 and sends its links to the mainA frame, which opens on the
        ' first class page, 001.
        PrintLine(f, "  <frame name=" & VB.Chr(34) & "menu" & VB.Chr(34) & " target=" & VB.Chr(34) & "mainA" & VB.Chr(34) & " src=" & VB.Chr(34) & nam & "000." & ext & VB.Chr(34) & "scrolling=" & VB.Chr(34) & "auto" & VB.Chr(34) & " > ")
        PrintLine(f, "  <frame name=" & VB.Chr(34) & "mainA" & VB.Chr(34) & " target=" & VB.Chr(34) & "_self" & VB.Chr(34) & " src=" & VB.Chr(34) & nam & "001." & ext & VB.Chr(34) & "scrolling=" & VB.Chr(34) & "auto" & VB.Chr(34) & " > ")
        PrintLine(f, "</frameset>")
        PrintLine(f, "</html>")
        FileClose(f)

        pathx = strDir & "\" & nam & "000." & ext
        f = FreeFile()

        On Error GoTo NoPrint
        FileOpen(f, pathx, OpenMode.Output)
        PrintLine(f, "<html>")
        PrintLine(f, "<head>")
        PrintLine(f, "<Title>＜クラスの授業時間割＞</Title>")
        PrintLine(f, "</head>")
        PrintLine(f, "<body>")
        PrintLine(f, "<font size=" & VB.Chr(34) & gstrHTMLSize & VB.Chr(34) & ">")
        PrintLine(f, "<p>" & "＜クラスの授業時間割＞<br></p>")
        ' Print does not end the line, so the first menu link follows on the same output line.
        Print(f, "　" & "<A href=" & VB.Chr(34) & gstrHTMLHome & VB.Chr(34) & "target=" & VB.Chr(34) & "_top" & VB.Chr(34) & ">戻る</A><br><p>")
        cnt = 0
        str = ""
        For ii = 1 To WKintPrnOptClass(0).iNum
            i2 = WKintPrnOptClass(ii).iNum
            If gintPrnOptClass(i2).FLG = 1 Then
                cnt = cnt + 1
                ' The suffix is the last three digits of the running count, so cnt 7 gives 007. It
                ' must match the file name the second loop builds for the same class.
                PrintLine(f, "<A href=" & VB.Chr(34) & nam & Right("000" & Trim(cnt), 3) & "." & ext & VB.Chr(34) & " target=" & VB.Chr(34) & "mainA" & VB.Chr(34) & ">" & Trim(Class_Renamed(i2).strName) & "</A><br>")
            End If
        Next ii
        PrintLine(f, "<br>")
        Print(f, "　" & "<A href=" & VB.Chr(34) & gstrHTMLHome & VB.Chr(34) & "target=" & VB.Chr(34) & "_top" & VB.Chr(34) & ">戻る</A><br><p>")

        PrintLine(f, "</font>")
        PrintLine(f, "</body>")
        PrintLine(f, "</html>")
        FileClose(f)

        ' The count is reset so the class pages restart at 001, in step with the menu numbering.
        cnt = 0

        str = ""

        ' Only indices 0 to 14 exist, so gintDay must not exceed 14; index 0 is never filled.
        strDay2 = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}

        For j3 = 1 To gintDay
            ' Day headings come from gstrPrintDATE when gintPrintDATE is 1, and otherwise from the
            ' day names passed through fstrMoji.
            If gintPrintDATE = 1 Then
                strDay2(j3) = gstrPrintDATE(j3)
            Else
                strDay2(j3) = fstrMoji(gstrDay(j3), intLetters, 1)
            End If
        Next j3

        ' This is the width left for each day column after the 5% hour column, truncated: 5 days
        ' give 18% each, 90% in total.
        head = Int(90 / gintDay)

        ReDim strnam1(16)
        ReDim strnam2(16)
        ReDim strnam3(16)
        ReDim strnam4(16)

        For ii = 1 To WKintPrnOptClass(0).iNum
            i2 = WKintPrnOptClass(ii).iNum
            If gintPrnOptClass(i2).FLG = 1 Then

                cnt = cnt + 1

                ' The page name is built by the same rule as the menu link for this count, so both
                ' point at one file.
                pathx = strDir & "\" & nam & Right("000" & Trim(cnt), 3) & "." & ext

                f = FreeFile()


                On Error GoTo NoPrint

                FileOpen(f, pathx, OpenMode.Output)

                PrintLine(f, "<html>")
                PrintLine(f, "<head>")
                PrintLine(f, "<Title>＜クラスの授業時間割＞</Title>")
                PrintLine(f, "</head>")
                PrintLine(f, "<body>")
                PrintLine(f, "<font size=" & VB.Chr(34) & gstrHTMLSize & VB.Chr(34) & ">")

                intCnt = 0
                ' When gintCColorFlg is 1, the class name is wrapped in a font colour taken from
                ' the class's lngColor.
                If gintCColorFlg = 1 Then
                    PrintLine(f, "<p>クラス：　<font color=" & fstrRGBbColor(Class_Renamed(i2).lngColor) & ">" & Trim(Class_Renamed(i2).strName) & "</font><br>")
                Else
                    PrintLine(f, "<p>クラス：　" & Trim(Class_Renamed(i2).strName) & "<br>")
                End If
                PrintLine(f, " ")
                PrintLine(f, "<table border width=" & VB.Chr(34) & "95%" & VB.Chr(34) & "; cellpadding = " & VB.Chr(34) & "4" & VB.Chr(34) & " > ")
                PrintLine(f, "<tr>")
                PrintLine(f, "<td width=" & VB.Chr(34) & "5%" & VB.Chr(34) & "> </td>")
                For j3 = 1 To gintDay
                    PrintLine(f, "<td width=" & VB.Chr(34) & head & "%" & VB.Chr(34) & "><font size=" & VB.Chr(34) & gstrHTMLSize & VB.Chr(34) & "><center>" & Trim(strDay2(j3)) & "</center></font></td>")
                Next j3
                PrintLine(f, "</tr>")

                For j4 = 1 To gintHour


                    ' New arrays are made for every hour, so a day cell never shows text left over
                    ' from the previous hour.
                    strnam1 = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    strnam4 = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    strnam2 = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    strnam3 = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}

                    For j2 = 1 To gintDay
                        j5 = ((j2 - 1) * 8) + j4
                        If InClass2020(i2).DDHH(j2)(j4).intNum(0) >= 1 Then
                            intCnt = intCnt + 1
                        End If
                        ' All four cell strings for this class, day j2 and hour j4 come from the
                        ' same DDHH slot, each built by its own formatter.
                        strnam1(j2) = fstrJSLH(InClass2020(i2).DDHH(j2)(j4), i2, 1)
                        strnam2(j2) = fstrJSTH(InClass2020(i2).DDHH(j2)(j4), i2, 1)
                        strnam3(j2) = fstrJSRH(InClass2020(i2).DDHH(j2)(j4), i2, 1)
                        strnam4(j2) = fstrJJSSH(InClass2020(i2).DDHH(j2)(j4), i2, 1)
                    Next j2
                    PrintLine(f, "<tr>")
                    PrintLine(f, "<td><font size=" & VB.Chr(34) & gstrHTMLSize & VB.Chr(34) & "><center>" & Trim(gstrHour(j4)) & "</center></font></td>")
                    For j3 = 1 To gintDay
                        Print(f, "<td><font size=" & VB.Chr(34) & gstrHTMLSize & VB.Chr(34) & ">")
                        ' Each gintCPflg entry switches one line of the cell on or off. Flag 4
                        ' controls strnam3 and flag 3 controls strnam4, which is printed last with
                        ' no trailing break.
                        If gintCPflg(1) > 0 Then Print(f, Trim(strnam1(j3)) & "<br>")
                        If gintCPflg(2) > 0 Then Print(f, Trim(strnam2(j3)) & "<br>")
                        If gintCPflg(4) > 0 Then Print(f, Trim(strnam3(j3)) & "<br>")
                        If gintCPflg(3) > 0 Then Print(f, Trim(strnam4(j3)))
                        PrintLine(f, "</font></td>")
                    Next j3
                    PrintLine(f, "</tr>")
                Next j4
                PrintLine(f, "</table><p>")

                PrintLine(f, "<br><p>")
                intCnt = 0


                PrintLine(f, "</font>")
                PrintLine(f, "</body>")
                PrintLine(f, "</html>")
                FileClose(f)
            End If
        Next ii
        ' The completion message appears only when GBolTextFile is set; the pages are written
        ' either way.
        If GBolTextFile Then
            MsgBox(printEnd, , "終了")
        End If
        Exit Sub
NoPrint: 'エラー処理開始（Err.Numberの値で条件分岐）
        ' Codes 70, 68 and 71 offer Retry, and Resume re-runs the statement that failed. Every
        ' other path falls through to FileClose and ends the routine, so pages not yet written are
        ' skipped.
        Select Case Err.Number
            Case 53
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
            Case 55
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
            Case 57 'デバイスI/Oエラー
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.Exclamation, "エラー")
            Case 61
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")
            Case 70
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then Resume
            Case 68, 71
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then Resume
            Case 75, 76

                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
        End Select 'エラー処理終了
        ' The current file number is closed before the routine exits.
        FileClose(f)
    End Sub

End Module

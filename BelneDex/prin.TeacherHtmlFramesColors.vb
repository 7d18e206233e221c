' Writes a teacher timetable as a set of linked HTML files, and sets print colours for class,
' room, lesson, elective, lesson-entry and teacher items. The HTML routine writes three kinds of
' file. A frameset page holds two frames: a menu page with one link per selected teacher, and a
' content frame. Each selected teacher then gets a numbered page with a day-by-hour table, in the
' same order as the menu. The colour helpers put the chosen entity colour on a control's
' ForeColor, or on the shared PBrush for the Object overloads, when that entity's colour flag is
' 1. Otherwise they use black.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module prin

    ' **********************************************************
    '       æ•™å¸«ã‹ç¾åœ¨æ•™å®¤æ™‚é–“å‰²ã‚’ HTML ï¼‘ãƒšãƒ¼ã‚¸ã«å‡ºåŠ›
    ' **********************************************************
    Public Sub prnTeaKekaDispHFr()

        ' Element 0 holds the count of selected teachers, and elements 1 to that count hold
        ' indices into Teach. A count of zero ends the sub before any file is created.
        If WKintPrnOptTeach(0).iNum = 0 Then Exit Sub
        '
        Dim fName As String

        fName = fstrGetPathName(-16, "TeachJikan.html")
        ' An empty path from fstrGetPathName ends the sub without writing anything.
        If fName = "" Then Exit Sub
        Dim pathName, fileName As String
        SeparatePathAndFile(fName, pathName, fileName)
        ' Text before the first dot becomes the base name and text after the last dot becomes the
        ' extension. For example, "TeachJikan.html" gives "TeachJikan" and "html", so the pages
        ' are TeachJikan000.html, TeachJikan001.html and so on. With "a.b.html", the middle part
        ' is dropped and the menu page is "a000.html".
        Dim buf As Object = Split(fileName, ".", 100, CompareMethod.Text)
        Dim buf2 As Integer = UBound(buf)
        Dim fileName1 As String = buf(0)
        Dim fileName2 As String = buf(buf2)
        intLetters = gintLetters
        ' intLetters is passed to fstrMoji when the day headings are built; a setting of 6 is
        ' replaced by 99.
        If gintLetters = 6 Then intLetters = 99
        ' ãƒ•ãƒ¬ãƒ¼ãƒ ï½ˆï½”ï½Žï½Œ 
        Dim fPath As String
        Dim fNo As Integer
        fPath = fName
        fNo = FreeFile()
        ' The handler covers only the open; On Error GoTo 0 right after it lets errors from the
        ' writes propagate to the caller.
        On Error GoTo ErrorHandler
        FileOpen(fNo, fPath, OpenMode.Output)
        On Error GoTo 0

        PrintLine(fNo, "<html>")
        PrintLine(fNo, "<head>")
        PrintLine(fNo, "<Title>＜先生の授業時間割＞</Title>")
        PrintLine(fNo, "</head>")
        ' The menu frame takes 15% of the width and targets the frame named mainA, so its links
        ' load there. mainA starts on page 001, the first selected teacher.
        PrintLine(fNo, "<frameset cols=""15%,*"" framespacing=""1"" border=""1"" frameborder=""2"" > ")
        PrintLine(fNo, "  <frame name=""menu"" target=""mainA"" src=""" & fileName1 & "000." & fileName2 & """scrolling=""auto"" > ")
        PrintLine(fNo, "  <frame name=""mainA"" target=""_self"" src=""" & fileName1 & "001." & fileName2 & """scrolling=""auto"" > ")
        PrintLine(fNo, "</frameset>")
        PrintLine(fNo, "</html>")
        FileClose(fNo)
        ' ãƒ•ãƒ¬ãƒ¼ãƒ ï¼ã‚¿ã‚¤ãƒˆãƒ« 
        fPath = pathName & "\" & fileName1 & "000." & fileName2
        fNo = FreeFile()
        On Error GoTo ErrorHandler
        FileOpen(fNo, fPath, OpenMode.Output)
        On Error GoTo 0

        PrintLine(fNo, "<html>")
        PrintLine(fNo, "<head>")
        PrintLine(fNo, "<Title>＜先生の授業時間割＞</Title>")
        PrintLine(fNo, "</head>")
        PrintLine(fNo, "<body>")
        PrintLine(fNo, "<font size=""" & gstrHTMLSize & """>")
        PrintLine(fNo, "<A NAME=""TOP""></A>")
        Print(fNo, "<p>＜先生の授業時間割＞<br></p>")
        ' target _top makes the back link to gstrHTMLHome replace the whole frameset rather than
        ' one frame. Print adds no line break.
        Print(fNo, "　<A href=""" & gstrHTMLHome & """target=""_top"">戻る</A><br><p>")
        Dim ii As Integer
        ii = 0
        ' ii runs 1, 2, 3 in step with kk, so menu link n points to the nth page written by the
        ' later loop. Right("000" & Trim(ii), 3) pads the number to three digits, so 7 gives
        ' "007"; above 999 the leading digits are cut off.
        For kk As Integer = 1 To WKintPrnOptTeach(0).iNum
            Dim I As Integer = WKintPrnOptTeach(kk).iNum
            ii = ii + 1
            PrintLine(fNo, "<A href=""" & fileName1 & Right("000" & Trim(ii), 3) & "." & fileName2 & """ target=""mainA"">" & Trim(Teach(I).strName) & "</A><br>")
        Next kk
        PrintLine(fNo, "<br>")
        Print(fNo, "　<A href=""" & gstrHTMLHome & """target=""_top"">戻る</A><br><p>")
        PrintLine(fNo, "</font>")
        PrintLine(fNo, "</body>")
        PrintLine(fNo, "</html>")
        FileClose(fNo)
        '
        ' *************************************************
        ' å…ˆç”Ÿå½¹å‰²ã®æˆ¸ç•ªå·å‡ºåŠ›
        ' *************************************************
        If True Then
            ' ii is reset so page numbering starts again at 001 and matches the menu links.
            ii = 0
            Dim WK As String = ""
            Dim CNT As Integer
            ' Day headings fill indices 1 to gintDay, so gintDay must not exceed 14.
            Dim strDAY(14) As String
            For DN As Integer = 1 To gintDay
                ' When gintPrintDATE is 1, printed dates replace the day names as headings.
                If gintPrintDATE = 1 Then
                    strDAY(DN) = gstrPrintDATE(DN)
                Else
                    strDAY(DN) = fstrMoji(gstrDay(DN), intLetters, 1)
                End If
            Next DN
            ' The day columns share 90% of the table width, and the hour column takes 5%. For
            ' example, 6 days gives 15% each and 5 days gives 18% each.
            Dim w1 As Integer = Int(90 / gintDay)
            Dim strJ(16), strClass(16), strRoom(16), strLesson(16) As String
            For kk As Integer = 1 To WKintPrnOptTeach(0).iNum
                Dim I As Integer = WKintPrnOptTeach(kk).iNum
                ii = ii + 1
                Dim fileName3 As String = pathName & "\" & fileName1 & Right("000" & Trim(ii), 3) & "." & fileName2
                fPath = fileName3
                fNo = FreeFile()
                ' Unlike the two earlier opens, the handler is not switched off after this open.
                ' It stays in force for every write in the loop.
                On Error GoTo ErrorHandler
                FileOpen(fNo, fPath, OpenMode.Output)

                PrintLine(fNo, "<html>")
                PrintLine(fNo, "<head>")
                PrintLine(fNo, "<Title>＜先生の授業時間割＞</Title>")
                PrintLine(fNo, "</head>")
                PrintLine(fNo, "<body>")
                PrintLine(fNo, "<font size=""" & gstrHTMLSize & """>")
                CNT = 0
                If gintTColorFlg = 1 Then
                    ' When teacher colours are on, the name is wrapped in a font tag whose colour
                    ' comes from fstrRGBbColor on the teacher's stored colour.
                    PrintLine(fNo, "<p>先生：" & "　" & "<font color=" & fstrRGBbColor(Teach(I).lngColor) & ">" & Trim(Teach(I).strName) & "</font><br>")
                Else
                    PrintLine(fNo, "<p>先生：" & "　" & Trim(Teach(I).strName) & "<br>")
                End If
                PrintLine(fNo, " ")
                PrintLine(fNo, "<table border width=""95%""; cellpadding = ""4"" > ")
                '
                PrintLine(fNo, "<tr>")
                PrintLine(fNo, "<td width=""5%""> </td>")
                For DN As Integer = 1 To gintDay
                    PrintLine(fNo, "<td width=""" & w1 & "%"">" & "<font size=""" & gstrHTMLSize & """>" & "<center>" & Trim(strDAY(DN)) & "</center></font></td>")
                Next DN
                PrintLine(fNo, "</tr>")
                '
                For hh As Integer = 1 To gintHour
                    ' The cell arrays are cleared for every hour row before the days are filled.
                    ReDim strJ(16)
                    ReDim strClass(16)
                    ReDim strRoom(16)
                    ReDim strLesson(16)
                    For DN As Integer = 1 To gintDay
                        Dim ss As Integer = (DN - 1) * 8 + hh
                        If InTeach2020(I).DDHH(DN)(hh).intNum(0) >= 1 Then CNT = CNT + 1
                        ' Each day's entry for this teacher and hour, DDHH(DN)(hh), goes with the
                        ' teacher index and mode 4 to four formatter functions. Each formatter
                        ' produces one text line of the cell.
                        strJ(DN) = fstrJSLH(InTeach2020(I).DDHH(DN)(hh), I, 4)
                        strRoom(DN) = fstrJSCH(InTeach2020(I).DDHH(DN)(hh), I, 4)
                        strLesson(DN) = fstrJSRH(InTeach2020(I).DDHH(DN)(hh), I, 4)
                        strClass(DN) = fstrJJSSH(InTeach2020(I).DDHH(DN)(hh), I, 4)
                    Next DN
                    PrintLine(fNo, "<tr>")
                    PrintLine(fNo, "<td>" & "<font size=""" & gstrHTMLSize & """>" & "<center>" & Trim(gstrHour(hh)) & "</center></font></td>")
                    For DN As Integer = 1 To gintDay
                        Print(fNo, "<td>" & "<font size=""" & gstrHTMLSize & """>")
                        ' gintTPflg(1) to gintTPflg(4) switch the cell lines on or off. They print
                        ' in the order flag 1, 2, 4, 3; every line except the last one ends with a
                        ' line break.
                        If gintTPflg(1) > 0 Then
                            Print(fNo, Trim(strJ(DN)) & "<br>")
                        End If

                        If gintTPflg(2) > 0 Then
                            Print(fNo, Trim(strRoom(DN)) & "<br>")

                        End If
                        If gintTPflg(4) > 0 Then
                            Print(fNo, Trim(strLesson(DN)) & "<br>")
                        End If
                        If gintTPflg(3) > 0 Then
                            Print(fNo, Trim(strClass(DN)) & "")

                        End If
                        PrintLine(fNo, "</font></td>")
                    Next DN

                    PrintLine(fNo, "</tr>")
                Next hh
                '
                PrintLine(fNo, "</table><p>") ''スペース入りのテーブル
                PrintLine(fNo, "<br><p>")
                CNT = 0
                '
                PrintLine(fNo, "</font>")
                PrintLine(fNo, "</body>")
                PrintLine(fNo, "</html>")
                FileClose(fNo)
            Next kk
        End If

        '
        If GBolTextFile Then
            ' The completion message appears only when GBolTextFile is set.
            MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
        End If
        ' Exit Sub keeps normal flow from running into the error handler.
        Exit Sub
ErrorHandler:
        ' Each known file error number shows its own message. Codes 70, 68 and 71 offer Retry, and
        ' Resume then runs the failing statement again. Any other path falls through, closes the
        ' current file and ends the sub, leaving the remaining teacher pages unwritten.
        Select Case Err.Number
            Case 53
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case 55
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case 57
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case 61
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case 70
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then Resume
            Case 68, 71
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then Resume
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
        End Select
        ' fNo still holds the number of the file whose open or write failed.
        FileClose(fNo)
    End Sub

    ''' <summary>
    ''' Sets the checkbox text to the class colour when class colouring is on and CC is at most
    ''' gintClass; otherwise black. An exception, such as an index outside the Class_Renamed array,
    ''' is swallowed, and ForeColor stays as it was.
    ''' </summary>
    Public Sub prnCColorSet(ByRef prnOBJ As CheckBox, ByRef CC As Integer)
        Try

            If gintCColorFlg = 1 Then
                If CC <= gintClass Then
                    prnOBJ.ForeColor = ColorTranslator.FromOle(Class_Renamed(CC).lngColor)
                Else
                    prnOBJ.ForeColor = Color.Black
                End If
            Else
                prnOBJ.ForeColor = Color.Black
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' A CheckBox argument binds to the overload above, and any other type binds here. This version
    ''' ignores prnOBJ and sets the shared PBrush, which the caller then reads.
    ''' </summary>
    Public Sub prnCColorSet(ByRef prnOBJ As Object, ByRef CC As Integer)
        Try

            If gintCColorFlg = 1 Then
                If CC <= gintClass Then
                    PBrush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(Class_Renamed(CC).lngColor))
                Else
                    PBrush = Brushes.Black
                End If
            Else
                PBrush = Brushes.Black
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Same rule as the class version, using the room flag, gintRoom and the Room colour.
    ''' </summary>
    Public Sub prnRColorSet(ByRef prnOBJ As CheckBox, ByRef RR As Integer)
        Try

            If gintRColorFlg = 1 Then
                If RR <= gintRoom Then
                    prnOBJ.ForeColor = ColorTranslator.FromOle(Room(RR).lngColor)
                Else
                    prnOBJ.ForeColor = Color.Black
                End If
            Else
                prnOBJ.ForeColor = Color.Black
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Brush version for rooms; it sets PBrush, and if an error occurs, PBrush keeps its previous
    ''' value.
    ''' </summary>
    Public Sub prnRColorSet(ByRef prnOBJ As Object, ByRef RR As Integer)
        Try

            If gintRColorFlg = 1 Then
                If RR <= gintRoom Then
                    PBrush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(Room(RR).lngColor))
                Else
                    PBrush = Brushes.Black
                End If
            Else
                PBrush = Brushes.Black
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Same rule for lessons: the lesson flag, gintLesson and the Lesson colour.
    ''' </summary>
    Public Sub prnLColorSet(ByRef prnOBJ As CheckBox, ByRef LL As Integer)
        Try

            If gintLColorFlg = 1 Then
                If LL <= gintLesson Then
                    prnOBJ.ForeColor = ColorTranslator.FromOle(Lesson(LL).lngColor)
                Else
                    prnOBJ.ForeColor = Color.Black
                End If
            Else
                prnOBJ.ForeColor = Color.Black
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Brush version for lessons, setting PBrush.
    ''' </summary>
    Public Sub prnLColorSet(ByRef prnOBJ As Object, ByRef LL As Integer)
        Try

            If gintLColorFlg = 1 Then
                If LL <= gintLesson Then
                    PBrush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(Lesson(LL).lngColor))
                Else
                    PBrush = Brushes.Black
                End If
            Else
                PBrush = Brushes.Black
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The RadioButton overload applies the elective colour from Sentaku when gintSColorFlg is 1
    ''' and SS is at most gintSJyugyo.
    ''' </summary>
    Public Sub prnSColorSet(ByRef prnOBJ As RadioButton, ByRef SS As Integer)
        Try

            If gintSColorFlg = 1 Then
                If SS <= gintSJyugyo Then
                    prnOBJ.ForeColor = ColorTranslator.FromOle(Sentaku(SS).lngColor)
                Else
                    prnOBJ.ForeColor = Color.Black
                End If
            Else
                prnOBJ.ForeColor = Color.Black
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' CheckBox overload with the same elective rule.
    ''' </summary>
    Public Sub prnSColorSet(ByRef prnOBJ As CheckBox, ByRef SS As Integer)
        Try

            If gintSColorFlg = 1 Then
                If SS <= gintSJyugyo Then
                    prnOBJ.ForeColor = ColorTranslator.FromOle(Sentaku(SS).lngColor)
                Else
                    prnOBJ.ForeColor = Color.Black
                End If
            Else
                prnOBJ.ForeColor = Color.Black
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Brush version for electives, setting PBrush.
    ''' </summary>
    Public Sub prnSColorSet(ByRef prnOBJ As Object, ByRef SS As Integer)
        Try

            If gintSColorFlg = 1 Then
                If SS <= gintSJyugyo Then
                    PBrush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(Sentaku(SS).lngColor))
                Else
                    PBrush = Brushes.Black
                End If
            Else
                PBrush = Brushes.Black
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Uses the JUGYO colour when gintJColorFlg is exactly 1 and JJ is at most gintJyugyo. Any
    ''' other flag value gives black.
    ''' </summary>
    Public Sub prnJColorSet(ByRef prnOBJ As CheckBox, ByRef JJ As Integer)
        Try

            If gintJColorFlg = 1 Then
                If JJ <= gintJyugyo Then
                    prnOBJ.ForeColor = ColorTranslator.FromOle(JUGYO(JJ).lngColor)
                Else
                    prnOBJ.ForeColor = Color.Black
                End If
            Else
                prnOBJ.ForeColor = Color.Black
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Teacher colour goes into PBrush when gintTColorFlg is 1 and TT is at most gintTeach;
    ''' otherwise black.
    ''' </summary>
    Public Sub prnTColorSet(ByRef prnOBJ As Object, ByRef TT As Integer)
        Try

            If gintTColorFlg = 1 Then
                If TT <= gintTeach Then
                    PBrush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(Teach(TT).lngColor))
                Else
                    PBrush = Brushes.Black
                End If
            Else
                PBrush = Brushes.Black
            End If
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Here gintJColorFlg chooses whose colour the brush takes: 0 black, 1 class, 2 room, 3 lesson,
    ''' 4 teacher. Any other value leaves PBrush unchanged. No index is checked against its count,
    ''' so an out-of-range index throws, and the catch leaves PBrush as before.
    ''' </summary>
    Public Sub prnJColorSet(ByRef prnOBJ As Object, ByRef CC As Integer, ByRef RR As Integer, ByRef LL As Integer, ByRef TT As Integer)

        Try

            Select Case gintJColorFlg
                Case 0
                    PBrush = Brushes.Black
                Case 1
                    PBrush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(Class_Renamed(CC).lngColor))
                Case 2
                    PBrush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(Room(RR).lngColor))
                Case 3
                    PBrush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(Lesson(LL).lngColor))
                Case 4
                    PBrush = New System.Drawing.SolidBrush(ColorTranslator.FromOle(Teach(TT).lngColor))
            End Select
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

End Module

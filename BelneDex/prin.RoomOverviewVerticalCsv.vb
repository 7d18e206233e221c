' Writes the room timetable for the selected rooms to a comma-delimited text file, and draws the
' page frame, title, page number and day/period labels of the printed room list. Both the file
' writer and the print routine read the same selection table, WKintPrnOptRoom. Its element 0 holds
' the room count and elements 1 to that count hold indexes into the room data. NewPage and sEndDOC
' move a print job between pages through the shared page counter gintPrintPage, and they swap in a
' fresh PrintPageEventArgs and Graphics when a new sheet is started.
Option Strict Off
Option Explicit On

Imports vb = Microsoft.VisualBasic
Imports System.Drawing.Printing
Partial Module prin

    ''' <summary>
    ''' Small record of four integers; Clones returns a boxed memberwise copy, which, since every
    ''' field is an Integer, shares nothing with the source.
    ''' </summary>
    Public Structure tprnTBL
        Public iNum As Integer
        Public iJUN As Integer
        Public FLG As Integer
        Public iCNT As Integer
        Public Function Clones() As tprnTBL
            Return DirectCast(Me.MemberwiseClone(), tprnTBL)
        End Function
    End Structure


    ''' <summary>
    ''' Writes one header line, a room-name line and then, for each day and period, up to four
    ''' lines, one per enabled detail kind. Each of these lines starts with a label cell and adds
    ''' one cell per selected room. Write quotes each value and separates them with commas, so each
    ''' room becomes one column of the file.
    ''' </summary>
    Public Sub prnRomKekaRanTF()
        Dim PGNUM As Integer
        Dim strPathName As String
        Dim strFileName As String
        Dim intFNo As Integer
        Dim Row As Integer
        Dim kensaku As Integer
        Dim strMOJI As String
        Dim strMOJI1 As String
        Dim strMOJI2 As String
        Dim strMOJI3 As String
        Dim R_CNT As Integer
        Dim C_CNT As Integer
        Dim II As Integer
        Dim Cols As Integer
        Dim Rows As Integer
        Dim strFilePATH As String
        Dim SigenNUM As Integer
        strFilePATH = "教室一覧.txt"
        ' An empty path ends the routine before any file is opened, so nothing is written.
        strPathName = fstrGetPathName(-8, strFilePATH)      '書き込むファイルの指定    '20200427
        If strPathName = "" Then Exit Sub
        '20200419
        intLetters = gintLetters
        ' intLetters copies gintLetters except that 6 is replaced by 99.
        If gintLetters = 6 Then intLetters = 99
        strFileName = strPathName
        intFNo = FreeFile()
        ' Only FileOpen is covered by the handler, so Resume in the retry cases runs FileOpen
        ' again. Errors while writing close the file and are passed on.
        On Error GoTo IOErrRtn
        FileOpen(intFNo, strFileName, OpenMode.Output)
        On Error GoTo IOErrWrite
        WriteLine(intFNo, "＜教室の授業時間割一覧＞")
        Write(intFNo, "教室名 ")
        ' Element 0 holds the room count and elements 1 to that count hold indexes into Room, so a
        ' count of 0 leaves this header line with only its first cell.
        For Rows = 1 To WKintPrnOptRoom(0).iNum
            SigenNUM = WKintPrnOptRoom(Rows).iNum
            Write(intFNo, sPH & Trim(Room(SigenNUM).strName))
        Next
        WriteLine(intFNo, "")
        '----------------------------------------------
        '  時限に設定
        '----------------------------------------------
        For R_CNT = 1 To gintDay
            ' Day runs in the outer loop and period in the inner loop, so the file lists every
            ' period of day 1 before day 2.
            For C_CNT = 1 To gintHour
                II = R_CNT
                Cols = C_CNT
                PGNUM = (II - 1) * 8 + Cols
                ' Row is a slot from 1 to 4, and each gintRCflg entry names the slot it prints in.
                ' Slots are checked in the order of entries 1, 2, 4, 3, so two entries with the
                ' same slot print in that order. An entry outside 1 to 4 never prints. Example:
                ' gintRCflg = (1, 2, 0, 0) gives two lines per period: the label with fstrJSL
                ' values, then a blank label with fstrJST values.
                For Row = 1 To 4
                    If gintRCflg(1) = Row Then
                        If gintOBIFLG > 0 Then
                            '-----------------------------------
                            '  時限に設定
                            '-----------------------------------
                            If gintobiNum(II, Cols) > 0 And Row = 1 Then
                                Write(intFNo, CStr(gintobiNum(II, Cols)))
                            Else
                                Write(intFNo, " ")
                            End If
                        Else
                            If Row = 1 Then
                                If gintCSVDATE = 1 Then
                                    strMOJI = Trim(gstrCSVDATE(R_CNT)) & " " & Trim(gstrHour(C_CNT))
                                Else
                                    strMOJI = Trim(gstrDay(R_CNT)) & " " & Trim(gstrHour(C_CNT))
                                End If
                                Write(intFNo, strMOJI)
                            Else
                                Write(intFNo, " ")
                            End If
                        End If
                        ' One cell per selected room, taken from that room's DDHH entry for this
                        ' day and period and formatted by the function for this detail kind with
                        ' kensaku 2.
                        If WKintPrnOptRoom(0).iNum > 0 Then
                            For Rows = 1 To WKintPrnOptRoom(0).iNum
                                SigenNUM = WKintPrnOptRoom(Rows).iNum
                                kensaku = 2
                                strMOJI1 = fstrJSL(InRoom2020(SigenNUM).DDHH(II)(Cols), SigenNUM, kensaku)
                                Write(intFNo, sPH & Trim(strMOJI1))
                            Next
                        End If
                        WriteLine(intFNo, "")
                    End If
                    ' Same layout as the block above, but the room cells come from fstrJST.
                    If gintRCflg(2) = Row Then
                        If gintOBIFLG > 0 Then

                            '-----------------------------------
                            '  時限に設定
                            '-----------------------------------
                            If gintobiNum(II, Cols) > 0 And Row = 1 Then
                                Write(intFNo, CStr(gintobiNum(II, Cols)))
                            Else
                                Write(intFNo, " ")
                            End If
                        Else
                            If Row = 1 Then
                                If gintCSVDATE = 1 Then
                                    strMOJI = Trim(gstrCSVDATE(R_CNT)) & " " & Trim(gstrHour(C_CNT))
                                Else
                                    strMOJI = Trim(gstrDay(R_CNT)) & " " & Trim(gstrHour(C_CNT))
                                End If
                                Write(intFNo, strMOJI)
                            Else
                                Write(intFNo, " ")
                            End If
                        End If
                        If WKintPrnOptRoom(0).iNum > 0 Then
                            For Rows = 1 To WKintPrnOptRoom(0).iNum
                                SigenNUM = WKintPrnOptRoom(Rows).iNum
                                kensaku = 2
                                strMOJI2 = fstrJST(InRoom2020(SigenNUM).DDHH(II)(Cols), SigenNUM, kensaku)
                                Write(intFNo, sPH & Trim(strMOJI2))
                            Next
                        End If
                        WriteLine(intFNo, "")
                    End If
                    ' Same layout, with room cells from fstrJSC; this entry is tested before entry
                    ' 3.
                    If gintRCflg(4) = Row Then
                        If gintOBIFLG > 0 Then


                            '-----------------------------------
                            '  時限に設定
                            '-----------------------------------
                            If gintobiNum(II, Cols) > 0 And Row = 1 Then
                                Write(intFNo, CStr(gintobiNum(II, Cols)))
                            Else
                                Write(intFNo, " ")
                            End If
                        Else
                            If Row = 1 Then
                                If gintCSVDATE = 1 Then
                                    strMOJI = Trim(gstrCSVDATE(R_CNT)) & " " & Trim(gstrHour(C_CNT))
                                Else
                                    strMOJI = Trim(gstrDay(R_CNT)) & " " & Trim(gstrHour(C_CNT))
                                End If
                                Write(intFNo, strMOJI)
                            Else
                                Write(intFNo, " ")
                            End If
                        End If
                        If WKintPrnOptRoom(0).iNum > 0 Then
                            For Rows = 1 To WKintPrnOptRoom(0).iNum
                                SigenNUM = WKintPrnOptRoom(Rows).iNum
                                kensaku = 2
                                strMOJI3 = fstrJSC(InRoom2020(SigenNUM).DDHH(II)(Cols), SigenNUM, kensaku)
                                Write(intFNo, sPH & Trim(strMOJI3))
                            Next
                        End If
                        WriteLine(intFNo, "")
                    End If

                    ' Same layout, with room cells from fstrJJSS.
                    If gintRCflg(3) = Row Then
                        If gintOBIFLG > 0 Then

                            '-----------------------------------
                            '  時限に設定
                            '-----------------------------------
                            If gintobiNum(II, Cols) > 0 And Row = 1 Then
                                Write(intFNo, CStr(gintobiNum(II, Cols)))
                            Else
                                Write(intFNo, " ")
                            End If





                        Else
                            If Row = 1 Then
                                If gintCSVDATE = 1 Then
                                    strMOJI = Trim(gstrCSVDATE(R_CNT)) & " " & Trim(gstrHour(C_CNT))
                                Else
                                    strMOJI = Trim(gstrDay(R_CNT)) & " " & Trim(gstrHour(C_CNT))
                                End If
                                Write(intFNo, strMOJI)
                            Else
                                Write(intFNo, " ")
                            End If
                        End If
                        If WKintPrnOptRoom(0).iNum > 0 Then
                            For Rows = 1 To WKintPrnOptRoom(0).iNum
                                SigenNUM = WKintPrnOptRoom(Rows).iNum
                                kensaku = 2
                                strMOJI = fstrJJSS(InRoom2020(SigenNUM).DDHH(II)(Cols), SigenNUM, kensaku)
                                Write(intFNo, sPH & Trim(strMOJI))
                            Next
                        End If
                        WriteLine(intFNo, "")
                    End If
                Next Row
            Next C_CNT
        Next R_CNT
        '----------------------------------------------

        FileClose(intFNo)
        ' The completion message appears only when GBolTextFile is True; otherwise the export
        ' finishes silently.
        If GBolTextFile = True Then
            MsgBox(printEnd, , "終了")
        End If
        Exit Sub
' The file is closed before the error is rethrown, so the handle is released even though the
' caller sees the original exception.
IOErrWrite:
        Dim exWrite As Exception = Err.GetException()
        FileClose(intFNo)
        Throw exWrite
IOErrRtn:
        ' Each known I/O error number gets its own Japanese message; only 70 and 68/71 offer
        ' Retry. Every other case ends the routine after the message, and the file was never
        ' opened, so there is nothing to close.
        Select Case Err.Number
            Case 53
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
            Case 55
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
            Case 57
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.Exclamation, "エラー")
            Case 61
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")
            Case 70
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then Resume

            Case 68, 71
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then Resume
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
        End Select
    End Sub
    ''' <summary>
    ''' Draws the fixed parts of one page of the room list: the grid, the title, the page number,
    ''' the room-name heading and the day/period labels. Youbi is the first day shown on this page.
    ''' </summary>
    Private Sub prnRomKekaRanTM(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef Youbi As Integer)
        Dim A4Graphics As Graphics = PPEV.Graphics
        Dim RowMAX As Integer
        Dim Row As Integer
        Dim Cols As Integer
        Dim I As Integer
        Dim ヨッピ As Integer

        Row = 0
        ' A True comparison is -1 in Visual Basic, so subtracting it counts the enabled gintRPflg
        ' entries; that count is the number of text lines in each period cell.
        For I = 1 To 4
            Row = Row - (gintRPflg(I) > 0)
        Next
        ' Ceiling of rooms per page group. With 10 rooms and 4 per page: Int(2.5) = 2, and 10 Mod
        ' 4 = 2 > 0 gives True (-1), so RowMAX = 3.
        RowMAX = Int(WKintPrnOptRoom(0).iNum / gintPageClsSu) - (WKintPrnOptRoom(0).iNum Mod gintPageClsSu > 0)
        ' ヨッピ is the number of room columns on this page. With 10 rooms, 4 per page and RowMAX 3,
        ' page 3 (and 6, 9 and so on) gets 10 Mod 4 = 2 and the others get 4. With fewer rooms
        ' than the per-page limit, every page gets all of them.
        If gintPageClsSu <= WKintPrnOptRoom(0).iNum Then
            If gintPrintPage Mod RowMAX = 0 Then
                ヨッピ = WKintPrnOptRoom(0).iNum Mod gintPageClsSu
                If ヨッピ = 0 Then
                    ヨッピ = gintPageClsSu
                End If
            Else
                ヨッピ = gintPageClsSu

            End If
        Else
            ヨッピ = WKintPrnOptRoom(0).iNum
        End If

        ' The cell height passed here, gintzahyoY*Row+2, is the same period pitch that the label
        ' positions below use.
        Call SenDraw4(PPEV, kaishiSNG.Width, kaishiSNG.Height + gintzahyoY * 2, gintHour, gintzahyoX * gintLetters + 2, gintzahyoY * Row + 2, gintPageYobiSu, ヨッピ)
        PrintXY.X = gintzahyoX * 2
        PrintXY.Y = 0
        PrintXY = PrintXY + kaishiSNG
        '----------------------------------------------
        '  表題印刷
        '----------------------------------------------
        gBakFontSize = PFont.Size
        '20200323
        Do While PFont.Size * (Len(gstrTitles) + 12) * 1 > PPEV.PageBounds.Width * 0.8
            SetPFontSize(PFont.Size * 0.8F)
        Loop
        gHEADFontSize = PFont.Size
        ' With gintNNoPage 0 the heading and title are drawn; otherwise the title alone is drawn
        ' only when gintNNoPageN is nonzero.
        If gintNNoPage = 0 Then
            A4Graphics.DrawString("＜教室の授業一覧＞" & "    " & gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
        ElseIf gintNNoPage <> 0 And gintNNoPageN <> 0 Then
            A4Graphics.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If
        ' Margins are in hundredths of an inch, and the factor 0.254 turns them into millimetres.
        ' The page number then starts four fifths of the way across the width left after the left
        ' margin.
        PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 5 * 4 + PPEV.PageSettings.Margins.Left * 0.254
        PrintXY.Y = 0
        PrintXY = PrintXY + kaishiSNG
        If gintPrinter Then
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                A4Graphics.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If

        Else
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                A4Graphics.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
        End If
        ' Restoring the saved size makes the shrunken title font apply to the title and page
        ' number only.
        SetPFontSize(gBakFontSize)
        PrintXY.X = PPen.Width
        ' Labels start one line lower when each period cell holds more than one line, leaving room
        ' for the two-line label.
        If Row > 1 Then
            PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
        Else
            PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
        End If
        PrintXY = PrintXY + kaishiSNG
        '20200919
        If gintLetters > 2 Then
            SetPFontSize(gBakFontSize)
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageT <> 0) Then
                A4Graphics.DrawString("教室名", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Else
                A4Graphics.DrawString("　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
            SetPFontSize(gBakFontSize)
        End If
        For Cols = 1 To gintPageYobiSu
            '20200427
            If Cols + Youbi - 1 > gintDay Then
                Exit For
            End If

            For I = 1 To gintHour
                ' With h = gintzahyoY*Row+2, Y = (Cols-1)*gintHour*h + I*h + 2*gintzahyoY + 1.
                ' Example: gintzahyoY 10 and Row 2 give h 22; with day column 2, period 1 and 6
                ' periods, Y = 132 + 22 + 21 = 175 before the start offset.
                PrintXY.Y = (Cols - 1) * gintHour * (gintzahyoY * Row + 2) + (I) * (gintzahyoY * Row + 2) + gintzahyoY * 2 + 1
                If gintOBIFLG > 0 Then
                    '-----------------------------------
                    '  時限に設定
                    '-----------------------------------
                    Dim 時限 As Integer
                    時限 = gintobiNum(Youbi + Cols - 1, I)
                    If 時限 > 0 Then
                        ' In band mode only the band number is drawn, at a fixed horizontal
                        ' position, and periods without a band are left blank.
                        PrintXY.X = 1 + PFont.Size * gintLetters * 7
                        PrintXY = PrintXY + kaishiSNG
                        A4Graphics.DrawString(時限, PFont, PBrush, PrintXY.X, PrintXY.Y)

                    End If

                Else
                    ' With several lines per cell the date goes on one line and the period name on
                    ' the next, one gintzahyoY lower and indented by the day-name width.
                    If Row > 1 Then
                        PrintXY.X = 1
                        PrintXY = PrintXY + kaishiSNG
                        sYoubiDate(A4Graphics, Cols + Youbi - 1)
                        PrintXY.X = 1 + PFont.Size * gintLetters

                        PrintXY.Y = ((Cols - 1) * gintHour) * (gintzahyoY * Row + 2) + (I) * (gintzahyoY * Row + 2) + gintzahyoY * 3 + 1
                        PrintXY = PrintXY + kaishiSNG
                        A4Graphics.DrawString(Trim(gstrHour(I)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Else
                        PrintXY.X = 1
                        PrintXY = PrintXY + kaishiSNG
                        ' With a single line per cell, the shortened day name and the period name
                        ' share one string.
                        A4Graphics.DrawString(fstrMoji(gstrDay(Cols + Youbi - 1), gintLetters - 1, 1) & Trim(gstrHour(I)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                End If
            Next I
        Next Cols

    End Sub
    ''' <summary>
    ''' Marks the current page as the last one; any exception from the assignment is ignored.
    ''' </summary>
    Public Sub sEndDOC(ByRef PPEV As PrintPageEventArgs)
        Try
            PPEV.HasMorePages = False
        Catch Ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Advances gintPrintPage and reports whether the caller should keep drawing. PPEV and prnOBJ
    ''' are ByRef, so when a new sheet starts the caller gets the new page's event arguments and
    ''' Graphics.
    ''' </summary>
    Public Function NewPage(ByRef PPEV As PrintPageEventArgs, ByRef prnOBJ As Graphics) As Boolean
        If gintPrinter Then
            ' Pages before the From page are drawn on the same surface and then wiped white.
            ' Example: with pages 3 to 5, pages 1 and 2 are cleared, and the first sheet sent
            ' holds page 3.
            If gintPrintPage < gintPrintFrPage AndAlso gintPrintRange = PrintRange.SomePages Then
                gintPrintPage = gintPrintPage + 1
                PPEV.Graphics.Clear(Color.White)
                Return True
            ElseIf gintPrintPage >= gintPrintToPage AndAlso gintPrintRange = PrintRange.SomePages Then
                gintPrintPage = gintPrintPage + 1
                Return False
            Else
                '20200304
                gintPrintPage = gintPrintPage + 1
                ' Ends the current sheet through the print controller and begins the next one; the
                ' pen and print settings are then rebuilt for the new sheet.
                mdi2020.Instance.pdPrinter.PrintController.OnEndPage(mdi2020.Instance.pdPrinter, PPEV)
                prnOBJ = mdi2020.Instance.pdPrinter.PrintController.OnStartPage(mdi2020.Instance.pdPrinter, PPEV)
                ' Mono's printer controller draws the next page on the same Graphics and keeps the
                ' print job in PPEV itself, so PPEV is renewed only for a new Graphics.
                If prnOBJ IsNot PPEV.Graphics Then PPEV = New PrintPageEventArgs(prnOBJ, PPEV.MarginBounds, PPEV.PageBounds, PPEV.PageSettings.Clone)
                PPen = New System.Drawing.Pen(Drawing.Color.Black)
                Call prnInit(PPEV)
                Return True
            End If
        Else
            ' In preview, drawing stops once the requested page is reached, and gintMAXPage
            ' records one past it.
            If gintPrintPage = gintViewPage Then
                Call prnInit(PPEV)
                gintMAXPage = gintPrintPage + 1
                PPEV.HasMorePages = False
                Return False
            Else
                ' Other preview pages are ended and replaced with a fresh sheet, and the event
                ' arguments are always rebuilt around the new Graphics.
                gintPrintPage = gintPrintPage + 1
                PPEV.HasMorePages = False
                mdi2020.Instance.pdPrinter.PrintController.OnEndPage(mdi2020.Instance.pdPrinter, PPEV)
                prnOBJ = mdi2020.Instance.pdPrinter.PrintController.OnStartPage(mdi2020.Instance.pdPrinter, PPEV)
                PPEV = New PrintPageEventArgs(prnOBJ, PPEV.MarginBounds, PPEV.PageBounds, PPEV.PageSettings.Clone)
                Call prnInit(PPEV)
                PPen = New System.Drawing.Pen(Drawing.Color.Black)
                Return True
            End If
        End If
    End Function

End Module

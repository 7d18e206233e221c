' Renders the page header and row labels for the per-subject timetable printout, and writes the
' same timetable as a comma-separated text file. The print routine reads page state from
' module-level fields and the caller's first day index. It draws the grid through SenDraw4, then
' places the title, the page number and one label per day-period row. The export routine walks the
' selected subjects, builds up to four line kinds per period from InLesson2020 cells, and orders
' them by gintLPflg. Both routines share gintLPflg, gintHour and gintDay.
Imports System.Drawing.Printing

Partial Module prin2
    Private Sub prnLsnKekaRanTM(ByRef PPEV As PrintPageEventArgs, ByRef Youbi As Integer)
        Dim Ex As Integer, Ey As Integer, Eys As Integer
        Dim EX1 As Integer
        Dim G As Graphics = PPEV.Graphics
        ' TKG counts how many of the four line-kind flags are set, which is how many text lines
        ' each period row is tall. A True comparison is -1 in VB, so subtracting it adds one.
        Dim TKG As Integer = 0
        For EX1 = 1 To 4
            TKG = TKG - (gintLPflg(EX1) > 0)
        Next EX1
        Dim Bunsi As Integer
        ' Bunsi is the page count for the selected classes, found by ceiling division: 7 classes
        ' at 3 per page gives Int(7/3) = 2, minus (-1), which is 3.
        Bunsi = Int(WKintPrnOptLesson(0).iNum / gintPageClsSu) - (WKintPrnOptLesson(0).iNum Mod gintPageClsSu > 0)
        Dim Bclss1 As Integer

        ' Bclss1 is the number of classes on the current page. A page whose number is a multiple
        ' of Bunsi gets the remainder; other pages get gintPageClsSu. With 7 classes at 3 per
        ' page, pages 1 and 2 get 3 and page 3 gets 1. An exact fit such as 6 keeps 3 on the last
        ' page.
        If gintPageClsSu <= WKintPrnOptLesson(0).iNum Then
            If gintPrintPage Mod Bunsi <> 0 Then
                Bclss1 = gintPageClsSu
            Else
                Bclss1 = WKintPrnOptLesson(0).iNum Mod gintPageClsSu
                If Bclss1 = 0 Then Bclss1 = gintPageClsSu
            End If
        Else
            Bclss1 = WKintPrnOptLesson(0).iNum
        End If

        ' The grid is drawn first, two rows below the origin. Its cells are sized for gintLetters
        ' characters, and its row height is TKG lines plus 2.
        SenDraw4(PPEV, kaishiSNG.Width, kaishiSNG.Height + gintzahyoY * 2, gintHour, (gintzahyoX * gintLetters) + (2), ((gintzahyoY * TKG) + (2)), gintPageYobiSu, Bclss1)
        PrintXY.X = gintzahyoX * 2
        PrintXY.Y = 0
        PrintXY += kaishiSNG
        gBakFontSize = PFont.Size
        ' Shrinks the title font by 20% per pass until the estimated width fits in 80% of the page
        ' width. The estimate is the font size times the title length plus 12. The original size
        ' is kept in gBakFontSize and restored after the page number.
        Do While (PFont.Size * (Len(gstrTitles) + 12) * 1) > (PPEV.PageBounds.Width * 0.8)
            PFont = New Font(PFont.FontFamily, PFont.Size * 0.8F, PFont.Style)
        Loop
        gHEADFontSize = PFont.Size

        PrintXY.Y -= gintzahyoY
        ' In normal mode (gintNNoPage = 0) the fixed heading precedes the title. Otherwise the
        ' title alone is drawn, and only when gintNNoPageN is set.
        If gintNNoPage = 0 Then
            G.DrawString("＜科目の授業一覧＞" & "    " & gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
        ElseIf gintNNoPage <> 0 And gintNNoPageN <> 0 Then
            G.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If
        ' The page number goes at four fifths of the width left after removing twice the scaled
        ' side margin, then shifted right by that double margin.
        PrintXY.X = (PPEV.PageBounds.Width - (gintRPriterYokoyo / 0.254) * 2) / 5 * 4 + (gintRPriterYokoyo / 0.254) * 2
        PrintXY.Y = 0
        PrintXY += kaishiSNG
        ' Both branches draw the page number under the same condition: always in normal mode, and
        ' otherwise only when gintNNoPageP is set.
        If gintPrinter Then
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                G.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If

        Else
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                G.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
        End If
        PFont = New System.Drawing.Font(PFont.FontFamily, gBakFontSize, PFont.Style)
        PrintXY.X = 0
        ' The column-heading row sits one line lower when each period spans more than one line.
        If TKG > 1 Then
            PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
        Else
            PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
        End If
        PrintXY += kaishiSNG
        If gintLetters > 2 Then
            PFont = New System.Drawing.Font(PFont.FontFamily, gBakFontSize, PFont.Style)
            ' Outside normal mode, a full-width blank is drawn in place of the heading unless
            ' gintNNoPageT is set.
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageT <> 0) Then
                G.DrawString("科目名", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Else
                G.DrawString("　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
            PFont = New System.Drawing.Font(PFont.FontFamily, gBakFontSize, PFont.Style)
        End If
        ' Ey + Youbi - 1 is the absolute day index, so the loop stops at the first slot past
        ' gintDay.
        For Ey = 1 To gintPageYobiSu
            If Ey + Youbi - 1 > gintDay Then Exit For

            For Ex = 1 To gintHour
                If TKG > 1 Then
                    ' Row top is ((Ey-1)*gintHour + Ex) rows of height zahyoY*TKG+2. For example,
                    ' with gintHour=6, TKG=2, zahyoY=20, Ey=2 and Ex=3, this is 9*42 = 378, plus
                    ' 40 and twice the pen width.
                    PrintXY.Y = ((Ey - 1) * gintHour) * (gintzahyoY * TKG + 2) + (Ex * (gintzahyoY * TKG + 2)) + (gintzahyoY * 2) + (PPen.Width * 2)
                Else
                    PrintXY.Y = ((Ey - 1) * gintHour) * (gintzahyoY * TKG + 2) + (Ex * (gintzahyoY * TKG + 2)) + (gintzahyoY) + (PPen.Width * 2)
                End If
                ' When gintOBIFLG is set, the label is the number in gintobiNum for that day and
                ' period. Nothing is drawn for zero or less.
                If gintOBIFLG > 0 Then
                    Eys = gintobiNum(Ey + Youbi - 1, Ex)
                    If Eys > 0 Then
                        PrintXY.X = PFont.Size
                        PrintXY += kaishiSNG
                        G.DrawString(Eys, PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                Else
                    If TKG > 1 Then
                        PrintXY.X = PPen.Width
                        PrintXY += kaishiSNG
                        ' Multi-line rows put the day at the left via sYoubiDate. The period name
                        ' goes one line lower, past the gintLetters-wide day column.
                        Call sYoubiDate(G, Ey + Youbi - 1)
                        PrintXY.X = 1 + PFont.Size * gintLetters
                        PrintXY.Y = ((Ey - 1) * gintHour) * (gintzahyoY * TKG + 2) + (Ex * (gintzahyoY * TKG + 2)) + (gintzahyoY * 3) + (PPen.Width)
                        PrintXY += kaishiSNG
                        G.DrawString(Trim(gstrHour(Ex)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Else
                        PrintXY.Y = ((Ey - 1) * gintHour) * (gintzahyoY * TKG + 2) + (Ex * (gintzahyoY * TKG + 2)) + (gintzahyoY * 2) + (PPen.Width * 2)
                        PrintXY.X = PPen.Width
                        PrintXY += kaishiSNG
                        ' Single-line rows join part of the day name from fstrMoji with the
                        ' trimmed period name into one label.
                        G.DrawString(fstrMoji(gstrDay(Ey + Youbi - 1), gintLetters - 1, 1) & Trim(gstrHour(Ex)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                End If
            Next Ex
        Next Ey
    End Sub
    Public Sub prnLsnKekaDispF()
        Dim DataPath As String

        Dim Ey As Integer, Ec As Integer, el As Integer, Mss As Integer, Toiret As Integer
        Dim Lopss As Integer
        Dim TimeInFilr As String
        Dim Sk_Elem As Integer

        Dim ExKS As Integer
        Dim strJR() As String, strJC() As String, strJT() As String, strJJ() As String
        ReDim strJR(16), strJC(16), strJT(16), strJJ(16)
        DataPath = fstrGetPathName(-8, "科目時間割.txt")
        ' Leaves without writing anything when no output path is resolved.
        If DataPath = "" Then Exit Sub

        'ファイルへ出力
        intLetters = gintLetters
        If gintLetters = 6 Then intLetters = 99
        TimeInFilr = DataPath
        Dim FIC270 As Integer
        FIC270 = FreeFile()
        ' From here on, any error jumps to PSaveErrProc270, which reports it and closes the file.
        On Error GoTo PSaveErrProc270    'エラートラップの設定
        FileOpen(FIC270, TimeInFilr, OpenMode.Output)
        WriteLine(FIC270, "＜科目の授業時間割＞")

        ' Tyoui holds day headings indexed from 1. Only slots 1 to 12 are written to the heading
        ' line, and slots past gintDay stay empty.
        Dim Tyoui(16) As String
        Tyoui(0) = ""
        Tyoui(1) = ""
        Tyoui(2) = ""
        Tyoui(3) = ""
        Tyoui(4) = ""
        Tyoui(5) = ""
        Tyoui(6) = ""
        Tyoui(7) = ""
        Tyoui(8) = ""
        Tyoui(9) = ""
        Tyoui(10) = ""
        Tyoui(11) = ""
        Tyoui(12) = ""
        Tyoui(13) = ""
        Tyoui(14) = ""
        Tyoui(15) = ""
        Tyoui(16) = ""
        If (WKintPrnOptLesson(0).iNum > 0) Then
            ' Element 0 of WKintPrnOptLesson holds the count, and elements 1 onward hold subject
            ' indexes. A subject is exported only when its gintPrnOptLesson flag is 1.
            For ExKS = 1 To WKintPrnOptLesson(0).iNum
                Sk_Elem = WKintPrnOptLesson(ExKS).iNum
                If gintPrnOptLesson(Sk_Elem).FLG = 1 Then
                    Lopss = 0
                    WriteLine(FIC270, " ")
                    WriteLine(FIC270, "科目名", " " & Trim(Lesson(Sk_Elem).strName))
                    For Toiret = 1 To gintDay
                        ' gintCSVDATE = 1 selects date strings as column headings instead of day
                        ' names.
                        If gintCSVDATE = 1 Then Tyoui(Toiret) = gstrCSVDATE(Toiret) Else Tyoui(Toiret) = gstrDay(Toiret)
                    Next Toiret
                    WriteLine(FIC270, " ", Tyoui(1), Tyoui(2), Tyoui(3), Tyoui(4), Tyoui(5), Tyoui(6), Tyoui(7), Tyoui(8), Tyoui(9), Tyoui(10), Tyoui(11), Tyoui(12))
                    For el = 1 To gintHour
                        ' The cell arrays are cleared for each period, so a day left unfilled
                        ' cannot carry over the previous period's text.
                        Array.Clear(strJR, 0, strJR.Length)
                        Array.Clear(strJC, 0, strJC.Length)
                        Array.Clear(strJT, 0, strJT.Length)
                        Array.Clear(strJJ, 0, strJJ.Length)

                        For Ey = 1 To gintDay
                            Ec = (Ey - 1) * 8 + el
                            ' Lopss counts the cells whose first intNum is at least 1, giving the
                            ' total hours written after the subject's grid.
                            If InLesson2020(Sk_Elem).DDHH(Ey)(el).intNum(0) >= 1 Then
                                Lopss = Lopss + 1
                            End If
                            ' An intHOPT(1) below 29 formats the cell with the fstrJ functions.
                            ' Other values use the fstrS functions, which also take the subject
                            ' index and 3.
                            If InLesson2020(Sk_Elem).DDHH(Ey)(el).intHOPT(1) < 29 Then
                                strJR(Ey) = fstrJR(InLesson2020(Sk_Elem).DDHH(Ey)(el))
                                strJC(Ey) = fstrJC(InLesson2020(Sk_Elem).DDHH(Ey)(el))
                                strJT(Ey) = fstrJT(InLesson2020(Sk_Elem).DDHH(Ey)(el))
                                strJJ(Ey) = fstrJJ(InLesson2020(Sk_Elem).DDHH(Ey)(el))
                            Else
                                strJR(Ey) = fstrSR(InLesson2020(Sk_Elem).DDHH(Ey)(el), Sk_Elem, 3)
                                strJC(Ey) = fstrSC(InLesson2020(Sk_Elem).DDHH(Ey)(el), Sk_Elem, 3)
                                strJT(Ey) = fstrST(InLesson2020(Sk_Elem).DDHH(Ey)(el), Sk_Elem, 3)
                                strJJ(Ey) = fstrSS(InLesson2020(Sk_Elem).DDHH(Ey)(el), Sk_Elem, 3)

                            End If
                        Next Ey
                        ' Mss is the output line position, 1 to 4. Each kind is written where its
                        ' gintLPflg value equals Mss, so gintLPflg(2)=1 with gintLPflg(1)=2 puts
                        ' strJC first and strJT second. A kind matching no position is left out,
                        ' and kinds sharing a position follow the order JT, JC, JR, JJ.
                        For Mss = 1 To 4
                            If gintLPflg(1) = Mss Then
                                ' Write emits the leading field without ending the line. Only the
                                ' line in position 1 carries the period name; later lines start
                                ' with a blank field.
                                If Mss = 1 Then
                                    Write(FIC270, gstrHour(el))
                                Else
                                    Write(FIC270, " ")
                                End If
                                WriteLine(FIC270, strJT(1), strJT(2), strJT(3), strJT(4), strJT(5), strJT(6), strJT(7), strJT(8), strJT(9), strJT(10), strJT(11), strJT(12))
                            End If
                            If gintLPflg(2) = Mss Then
                                If Mss = 1 Then
                                    Write(FIC270, gstrHour(el))
                                Else
                                    Write(FIC270, " ")
                                End If
                                WriteLine(FIC270, strJC(1), strJC(2), strJC(3), strJC(4), strJC(5), strJC(6), strJC(7), strJC(8), strJC(9), strJC(10), strJC(11), strJC(12))
                            End If
                            If gintLPflg(4) = Mss Then
                                If Mss = 1 Then
                                    Write(FIC270, gstrHour(el))
                                Else
                                    Write(FIC270, " ")
                                End If
                                WriteLine(FIC270, strJR(1), strJR(2), strJR(3), strJR(4), strJR(5), strJR(6), strJR(7), strJR(8), strJR(9), strJR(10), strJR(11), strJR(12))
                            End If
                            If gintLPflg(3) = Mss Then
                                If Mss = 1 Then
                                    Write(FIC270, gstrHour(el))
                                Else
                                    Write(FIC270, " ")
                                End If
                                WriteLine(FIC270, strJJ(1), strJJ(2), strJJ(3), strJJ(4), strJJ(5), strJJ(6), strJJ(7), strJJ(8), strJJ(9), strJJ(10), strJJ(11), strJJ(12))
                            End If
                        Next Mss
                    Next el
                    WriteLine(FIC270, "合計時間", Lopss, " 時間")
                    ' Reset so the next subject's total starts from zero.
                    Lopss = 0
                End If
            Next ExKS
        End If
        FileClose(FIC270)
        ' GBolTextFile decides whether the completion message is shown.
        If GBolTextFile Then
            MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
        End If

        Exit Sub

PSaveErrProc270:
        'エラーの内容によって処理を分岐する
        Select Case Err.Number
            Case 53               'ファイルが見つからない
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")

            Case 55               'このファイルは既に使用されている
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.Exclamation, "エラー")

            Case 57               'デバイス I/O エラー
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.Exclamation, "エラー")

            Case 61               'ディスクの空き容量不足
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")

            Case 70               'アクセスが拒否
                ' Choosing Cancel falls through to closing the file and leaving.
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    Resume                    'エラーが発生したステートメントを再実行
                End If

            Case 71, 68           'ディスクが使用できない

                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    Resume                    'エラーが発生したステートメントを再実行
                End If

            Case 75, 76           '読み取り専用
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")

            Case Else             '保存の作業で何らかの問題が発生
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")

        End Select
        ' Errors while closing are ignored, so the handler always reaches its exit.
        On Error Resume Next
        FileClose(FIC270)

        Exit Sub


    End Sub

End Module

' Exports a class timetable listing to a text file (prnClsKekaRanF) and draws the title, page
' number, grid and column headings of one printed page of the same listing (prnClsKekaRanM). Both
' read shared globals: the day and hour counts, the gintOBIFLG switch that puts band numbers from
' gintobiNum in place of period names, and per-class cell data in InClass2020. prnClsKekaRanM runs
' once per page from a PrintPageEventArgs handler. It shrinks the shared PFont to fit the title
' and then restores it, but it leaves PFont replaced by a new font at gBakFontSize when
' gintLetters is above 2.
Imports System.Drawing.Printing
Partial Module prin

    Public Sub prnClsKekaRanF()
        Const conMode As Integer = -8

        Dim mymode As Integer = conMode

        Dim Folder As String
        Folder = fstrGetPathName(mymode, "クラス一覧.txt")

        ' An empty path from fstrGetPathName ends the sub before any file number is taken or file
        ' opened.
        If Folder = "" Then
            Exit Sub
        End If
        intLetters = gintLetters
        ' A letter count of 6 is mapped to 99; any other count is copied unchanged.
        If gintLetters = 6 Then intLetters = 99

        Dim fnum As Integer
        fnum = FreeFile()                       ' ファイル番号を取得する

        ' The handler is armed only around FileOpen, so Resume in the retry cases re-runs the
        ' open. After On Error GoTo 0, write errors are not routed to PROC_ERR.
        On Error GoTo PROC_ERR

        FileOpen(fnum, Folder, OpenMode.Output)
        On Error GoTo 0
        WriteLine(fnum, "＜クラスの授業時間割一覧＞")

        ' p holds one header cell per day and hour slot, so gintDay * gintHour must stay at most
        ' 255.
        Dim p(255) As String

        Dim iMAX As Integer

        Dim iZ As Integer
        Dim iNum As Integer

        Dim St1 As String
        Dim St2 As String
        Dim St5 As String
        Dim St6 As String
        For i As Integer = 0 To 255 Step 1
            p(i) = ""
        Next

        For IX As Integer = 1 To gintDay
            If gintCSVDATE = 1 Then
                ' Each day label goes into the first hour slot of its day, e.g. with gintHour 6,
                ' day 2 lands in p(7) and the other slots stay empty.
                p(1 + (IX - 1) * gintHour) = gstrCSVDATE(IX)
            Else
                p(1 + (IX - 1) * gintHour) = gstrDay(IX)
            End If
        Next

        ' The day-label row is written only when band numbers are off.
        If gintOBIFLG <= 0 Then
            Write(fnum, " ")

            iMAX = gintDay * gintHour
            For i As Integer = 1 To iMAX Step 1
                Write(fnum, p(i))
            Next
            WriteLine(fnum, "")
        End If

        For i As Integer = 0 To 255 Step 1
            p(i) = ""
        Next

        ' The second header row has one cell per day and hour: the band number (blank when not
        ' positive) or the period name.
        Write(fnum, " ")

        For d As Integer = 1 To gintDay Step 1
            For h As Integer = 1 To gintHour Step 1
                If gintOBIFLG > 0 Then
                    iZ = gintobiNum(d, h)
                    If iZ > 0 Then
                        Write(fnum, CStr(iZ))
                    Else
                        Write(fnum, " ")
                    End If
                Else
                    Write(fnum, gstrHour(h))
                End If
            Next
        Next

        WriteLine(fnum, "")   '行の終わり 

        ' Entry 0 of WKintPrnOptClass holds the count of selected classes, and entries 1 to that
        ' count hold the class indexes used in Class_Renamed and InClass2020.
        If WKintPrnOptClass(0).iNum > 0 Then
            For c As Integer = 1 To WKintPrnOptClass(0).iNum Step 1
                iNum = WKintPrnOptClass(c).iNum

                ' kkk is the output position from 1 to 4, and gintCCflg(1), (2), (4) and (3) give
                ' the position of each row kind. A row whose flag is outside 1 to 4 is never
                ' written, and rows sharing a flag are written in that checking order.
                For kkk As Integer = 1 To 4 Step 1

                    If gintCCflg(1) = kkk Then
                        ' Only the row in position 1 starts with the class name; later rows start
                        ' with the separator alone.
                        If kkk = 1 Then
                            Write(fnum, sPH & Trim(Class_Renamed(iNum).strName))
                        Else
                            Write(fnum, sPH)
                        End If

                        For d As Integer = 1 To gintDay Step 1
                            For h As Integer = 1 To gintHour Step 1
                                ' A first option value below 29 is formatted by the fstrJ*
                                ' function, and any other value by the fstrS* function, which also
                                ' receives the class index and 1.
                                If InClass2020(iNum).DDHH(d)(h).intHOPT(1) < 29 Then
                                    St1 = fstrJL(InClass2020(iNum).DDHH(d)(h))
                                Else
                                    St1 = fstrSL(InClass2020(iNum).DDHH(d)(h), iNum, 1)
                                End If

                                Write(fnum, sPH & Trim(St1))


                            Next
                        Next
                        WriteLine(fnum, "")   '行の終わり 
                    End If
                    If gintCCflg(2) = kkk Then
                        If kkk = 1 Then
                            Write(fnum, sPH & Trim(Class_Renamed(iNum).strName))
                        Else
                            Write(fnum, sPH)
                        End If
                        For d As Integer = 1 To gintDay Step 1
                            For h As Integer = 1 To gintHour Step 1
                                If InClass2020(iNum).DDHH(d)(h).intHOPT(1) < 29 Then
                                    St2 = fstrJT(InClass2020(iNum).DDHH(d)(h))
                                Else
                                    St2 = fstrST(InClass2020(iNum).DDHH(d)(h), iNum, 1)
                                End If

                                Write(fnum, sPH & Trim(St2))

                            Next
                        Next
                        WriteLine(fnum, "")   '行の終わり 
                    End If

                    If gintCCflg(4) = kkk Then
                        If kkk = 1 Then
                            Write(fnum, sPH & Trim(Class_Renamed(iNum).strName))
                        Else
                            Write(fnum, sPH)
                        End If
                        For d As Integer = 1 To gintDay Step 1
                            For h As Integer = 1 To gintHour Step 1
                                If InClass2020(iNum).DDHH(d)(h).intHOPT(1) < 29 Then
                                    St5 = fstrJR(InClass2020(iNum).DDHH(d)(h))
                                Else
                                    St5 = fstrSR(InClass2020(iNum).DDHH(d)(h), iNum, 1)
                                End If

                                Write(fnum, sPH & Trim(St5))

                            Next
                        Next
                        WriteLine(fnum, "")   '行の終わり 
                    End If
                    If gintCCflg(3) = kkk Then
                        If kkk = 1 Then
                            Write(fnum, sPH & Trim(Class_Renamed(iNum).strName))
                        Else
                            Write(fnum, sPH)
                        End If
                        For d As Integer = 1 To gintDay Step 1
                            For h As Integer = 1 To gintHour Step 1
                                If InClass2020(iNum).DDHH(d)(h).intHOPT(1) < 29 Then
                                    St6 = fstrJJ(InClass2020(iNum).DDHH(d)(h))
                                Else
                                    St6 = fstrSS(InClass2020(iNum).DDHH(d)(h), iNum, 1)
                                End If

                                Write(fnum, sPH & Trim(St6))

                            Next
                        Next
                        WriteLine(fnum, "")   '行の終わり 
                    End If
                Next
            Next
        End If

PROC_END:
        ' The normal path falls through to here, so the file is closed before the optional
        ' completion message.
        FileClose(fnum)                      ' ファイルを閉じる

        If GBolTextFile = True Then MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")

        Exit Sub

PROC_ERR:
        ' After an error in FileOpen, cases without a retry leave the sub without reaching
        ' PROC_END.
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
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                    Resume
                End If
            Case 68, 71
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                    Resume
                End If
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
        End Select
    End Sub

    ''' <summary>
    ''' Youbi is the first day drawn on this page and iNum the total class count used for paging.
    ''' </summary>
    Public Sub prnClsKekaRanM(ByRef PPEV As PrintPageEventArgs, ByRef Youbi As Integer, ByRef iNum As Integer)

        Dim GCell As Graphics = PPEV.Graphics
        Dim iKeta0 As Integer = 0
        Dim iDay As Integer
        For c As Integer = 1 To 4 Step 1
            ' A True comparison converts to -1, so negating it counts the positive gintCPflg
            ' entries, e.g. flags 1,0,2,0 give 2. The row height below scales with this count.
            iKeta0 += -(gintCPflg(c) > 0)
        Next

        ' The days per page are capped at the real day count.
        If gintPageYobiSu > gintDay Then
            iDay = gintDay
        Else
            iDay = gintPageYobiSu
        End If

        Dim Cs As Integer
        Dim Csz As Integer
        '総クラス数 
        Cs = iNum

        '総ページ数 
        Dim ps As Integer
        ' This is a ceiling division, because the remainder test adds 1 when it is True. For
        ' example, 23 classes at 10 per page give Int(2.3) - (-1) = 3 pages.
        ps = Int(Cs / gintPageClsSu) - (Cs Mod gintPageClsSu > 0)

        '一ページの座標配列数 
        If gintPageClsSu > Cs Then
            Csz = Cs
        Else
            ' Pages whose number is not a multiple of ps are full. For example, with 23 classes
            ' and 3 pages, page 3 gets 23 Mod 10 = 3 rows. An exact fit gives 0, which is reset to
            ' a full page.
            If gintPrintPage Mod ps <> 0 Then
                Csz = gintPageClsSu
            Else
                Csz = Cs Mod gintPageClsSu
                If Csz = 0 Then Csz = gintPageClsSu
            End If
        End If

        ' The grid starts two header rows below kaishiSNG, with cell width gintzahyoX *
        ' gintLetters + 2 and row height gintzahyoY * iKeta0 + 2.
        SenDraw3(PPEV, kaishiSNG.Width, kaishiSNG.Height + (gintzahyoY * 2), gintHour, (gintzahyoX * gintLetters) + 2, (gintzahyoY * iKeta0) + 2, iDay, Csz)

        PrintXY.X = gintzahyoX * 2
        PrintXY.Y = 0
        PrintXY += kaishiSNG


        gBakFontSize = PFont.Size
        Dim origFont As Font = PFont
        Dim oldFont As Font

        ' The title width is estimated as font size times (title length + 12) and the font is
        ' shrunk by 20% until that estimate fits in 80% of the page width. Intermediate fonts are
        ' disposed, and the original is kept for restoring.
        Do While PFont.Size * ((Len(gstrTitles)) + 12) * 1 > ((PPEV.PageBounds.Width * 0.8))
            oldFont = PFont
            PFont = New Font(PFont.FontFamily, PFont.Size * 0.8F, PFont.Style)
            If oldFont IsNot origFont Then oldFont.Dispose()
        Loop

        gHEADFontSize = PFont.Size


        If gintNNoPage = 0 Then
            GCell.DrawString("＜クラスの授業一覧＞" & "  " & gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
        ElseIf gintNNoPage <> 0 And gintNNoPageN <> 0 Then
            GCell.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If


        ' The page number starts four fifths of the way across the width left of the left margin,
        ' which is scaled by 0.254, and then that margin is added back.
        PrintXY.X = ((PPEV.PageBounds.Width - (PPEV.PageSettings.Margins.Left * 0.254)) / 5 * 4) + (PPEV.PageSettings.Margins.Left * 0.254)
        PrintXY.Y = 0
        PrintXY += kaishiSNG

        If gintPrinter = True Then
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                GCell.DrawString(CStr(gintPrintPage) & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
        Else
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                GCell.DrawString(CStr(gintPrintPage) & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
        End If


        ' The caller's font is put back so that the shrunk title size does not carry into later
        ' drawing.
        If PFont IsNot origFont Then
            PFont.Dispose()
            PFont = origFont
        End If


        Dim a1 As Integer
        Dim b As Integer
        Dim i As Integer
        Dim d As Integer

        b = 0
        ' Each day label is centred over its block of gintHour cells. For example, with cell width
        ' w and 6 hours, day block b starts its label at b*6*w + 3.5*w.
        If gintOBIFLG <= 0 Then
            For d = Youbi To Youbi + iDay - 1 Step 1
                If d > gintDay Then    ' 列数を超えていれば
                    Exit For           ' ループを抜ける
                End If
                PrintXY.X = (b * (gintzahyoX * gintLetters + 2) * gintHour) + (((gintzahyoX * gintLetters + 2) * (gintHour + 1)) / 2)
                PrintXY.Y = gintzahyoY

                PrintXY += kaishiSNG
                b += 1

                sYoubiDateM(GCell, d)
            Next
        End If
        PrintXY.X = 3
        ' The heading row sits one row lower when more than one row kind is printed, matching the
        ' taller grid rows.
        If iKeta0 > 1 Then
            PrintXY.Y = (gintzahyoY * 3) + (PPen.Width * 2)
        Else
            PrintXY.Y = (gintzahyoY * 2) + (PPen.Width * 2)
        End If
        PrintXY += kaishiSNG

        ' The class-name heading is drawn only for letter counts above 2, and a blank is drawn
        ' when page options hide it.
        If gintLetters > 2 Then
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageT <> 0) Then
                GCell.DrawString("ｸﾗｽ名", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Else
                GCell.DrawString("   　", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
            PFont = New Font(PFont.FontFamily, gBakFontSize, PFont.Style)

        End If

        Dim iObi As Integer
        For a1 = 1 To iDay Step 1
            For i = 1 To gintPrnHmax Step 1

                ' Day blocks here are gintPrnHmax cells wide, and each label sits half a cell into
                ' its column, shifted left by half a letter width.
                PrintXY.X = (((a1 - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax) + ((gintzahyoX * gintLetters + 2) * (i + 0.5))) + 1 - (gintzahyoX / 2)
                If iKeta0 > 1 Then
                    PrintXY.Y = (gintzahyoY * 3) + (PPen.Width * 2)
                Else
                    PrintXY.Y = (gintzahyoY * 2) + (PPen.Width * 2)
                End If

                PrintXY += kaishiSNG

                If gintOBIFLG > 0 Then
                    ' Band numbers are looked up only for days within gintDay, while period names
                    ' are drawn for every column.
                    If (Youbi + (a1 - 1)) <= gintDay Then
                        iObi = gintobiNum(Youbi + (a1 - 1), i)
                        If iObi > 0 Then
                            GCell.DrawString(CStr(iObi), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    End If
                Else
                    GCell.DrawString(Trim(gstrHour(i)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
            Next

        Next

    End Sub

End Module

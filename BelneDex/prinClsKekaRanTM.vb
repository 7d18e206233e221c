' Produces a class-by-class timetable in two forms: a comma-separated text file covering every day
' and period, and the header and row labels of one printed page of the same table. Both read
' shared module state: the selected class list in WKintPrnOptClass (count in element 0), the
' per-class slot data in InClass2020, and the day, period and band settings. The text export works
' on its own. The page routine must be called once per printed page, with gintPrintPage and the
' starting day Youbi already set for that page.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Partial Module prin
    Public Sub prnClsKekaRanTF()
        ' The path is fetched and ClassFileSet is run before the empty-path check, so ClassFileSet
        ' still runs when no path comes back.
        Dim strFN As String = fstrGetPathName(-8, "クラス一覧.txt")
        Call ClassFileSet()
        If strFN = "" Then Exit Sub
        ' gintLetters is copied into intLetters, except that 6 is replaced by 99.
        intLetters = gintLetters
        If gintLetters = 6 Then
            intLetters = 99
        End If
        Dim FN As String
        FN = strFN
        Dim FNo As Integer 'ファイルナンバー
        FNo = FreeFile()
        ' The handler covers only FileOpen; On Error GoTo 0 right after it means errors in the
        ' writing loop are not routed to ErrHND_Renamed.
        On Error GoTo ErrHND_Renamed

        FileOpen(FNo, FN, OpenMode.Output)
        On Error GoTo 0
        Dim hh As Integer
        Dim dd As Integer
        Dim k As Integer
        Dim i As Integer
        Dim strTMPC As String
        ' Write emits quoted, comma-separated fields and WriteLine ends the record, so each line
        ' of the file is one CSV row.
        WriteLine(FNo, "＜クラスの授業時間割一覧＞")
        ' Header row: a label cell, then one cell per selected class in selection order, each
        ' prefixed with sPH.
        Write(FNo, "ｸﾗｽ名 ")
        For k = 1 To WKintPrnOptClass(0).iNum
            i = WKintPrnOptClass(k).iNum
            Write(FNo, sPH & Trim(Class_Renamed(i).strName))
        Next
        WriteLine(FNo, "")
        For dd = 1 To gintDay
            For hh = 1 To gintHour
                Dim im As Integer
                Dim yy As Integer
                Dim xx As Integer
                xx = dd
                yy = hh
                Dim m As Integer
                ' Each day and period slot gives up to four rows. gintCCflg(1..4) holds the output
                ' position of each row kind (1 = fstrJL/SL, 2 = JT/ST, 4 = JR/SR, 3 = JJ/SS), and
                ' m walks positions 1 to 4. A kind whose flag is 0 or above 4 gets no row.
                ' Example: flags (1)=2, (2)=1, (3)=0, (4)=3 give the JT row first, then JL, then
                ' JR.
                For m = 1 To 4
                    If gintCCflg(1) = m Then
                        ' In band mode the first cell is the band number, and only on the
                        ' position-1 row when it is positive. Otherwise the position-1 row carries
                        ' the day (or CSV date) and period, and later rows get a blank cell. If no
                        ' flag equals 1, the slot has no label at all.
                        If gintOBIFLG > 0 Then
                            If (gintobiNum(xx, yy) > 0 And m = 1) Then
                                Write(FNo, CStr(gintobiNum(xx, yy)))
                            Else
                                Write(FNo, " ") '空白
                            End If
                        Else
                            If m = 1 Then
                                If gintCSVDATE = 1 Then
                                    Write(FNo, Trim(gstrCSVDATE(dd)) & " " & Trim(gstrHour(hh)))
                                Else
                                    Write(FNo, Trim(gstrDay(dd)) & " " & Trim(gstrHour(hh)))
                                End If
                            Else
                                Write(FNo, " ") '空白
                            End If
                        End If
                        If WKintPrnOptClass(0).iNum > 0 Then
                            For im = 1 To WKintPrnOptClass(0).iNum
                                i = WKintPrnOptClass(im).iNum
                                If InClass2020(i).DDHH(xx)(yy).intHOPT(1) < 29 Then
                                    strTMPC = fstrJL(InClass2020(i).DDHH(xx)(yy))
                                Else
                                    strTMPC = fstrSL(InClass2020(i).DDHH(xx)(yy), i, 1)
                                End If
                                Write(FNo, strTMPC)
                            Next
                        End If
                        WriteLine(FNo, "")
                    End If
                    ' Same row layout as above, with the second column formatter pair.
                    If gintCCflg(2) = m Then
                        If gintOBIFLG > 0 Then
                            If (gintobiNum(xx, yy) > 0 And m = 1) Then
                                Write(FNo, CStr(gintobiNum(xx, yy)))
                            Else
                                Write(FNo, " ") '空白
                            End If
                        Else
                            If m = 1 Then
                                If gintCSVDATE = 1 Then
                                    Write(FNo, Trim(gstrCSVDATE(dd)) & " " & Trim(gstrHour(hh)))
                                Else
                                    Write(FNo, Trim(gstrDay(dd)) & " " & Trim(gstrHour(hh)))
                                End If
                            Else
                                Write(FNo, " ") '空白
                            End If
                        End If
                        If WKintPrnOptClass(0).iNum > 0 Then
                            For im = 1 To WKintPrnOptClass(0).iNum
                                i = WKintPrnOptClass(im).iNum
                                If InClass2020(i).DDHH(xx)(yy).intHOPT(1) < 29 Then
                                    strTMPC = fstrJT(InClass2020(i).DDHH(xx)(yy))
                                Else
                                    strTMPC = fstrST(InClass2020(i).DDHH(xx)(yy), i, 1)
                                End If
                                Write(FNo, strTMPC)
                            Next
                        End If
                        WriteLine(FNo, "")
                    End If
                    ' Flag 4 is tested before flag 3. This only affects order if two flags share
                    ' the same position.
                    If gintCCflg(4) = m Then
                        If gintOBIFLG > 0 Then
                            If (gintobiNum(xx, yy) > 0 And m = 1) Then
                                Write(FNo, CStr(gintobiNum(xx, yy)))
                            Else
                                Write(FNo, " ") '空白
                            End If
                        Else
                            If m = 1 Then
                                If gintCSVDATE = 1 Then
                                    Write(FNo, Trim(gstrCSVDATE(dd)) & " " & Trim(gstrHour(hh)))
                                Else
                                    Write(FNo, Trim(gstrDay(dd)) & " " & Trim(gstrHour(hh)))
                                End If
                            Else
                                Write(FNo, " ") '空白
                            End If
                        End If
                        If WKintPrnOptClass(0).iNum > 0 Then
                            For im = 1 To WKintPrnOptClass(0).iNum
                                i = WKintPrnOptClass(im).iNum
                                If InClass2020(i).DDHH(xx)(yy).intHOPT(1) < 29 Then
                                    strTMPC = fstrJR(InClass2020(i).DDHH(xx)(yy))
                                Else
                                    strTMPC = fstrSR(InClass2020(i).DDHH(xx)(yy), i, 1)
                                End If
                                Write(FNo, strTMPC)
                            Next
                        End If
                        WriteLine(FNo, "")
                    End If
                    ' Same row layout, with the fstrJJ/fstrSS pair.
                    If gintCCflg(3) = m Then
                        If gintOBIFLG > 0 Then
                            If (gintobiNum(xx, yy) > 0 And m = 1) Then
                                Write(FNo, CStr(gintobiNum(xx, yy)))
                            Else
                                Write(FNo, " ") '空白
                            End If
                        Else
                            If m = 1 Then
                                If gintCSVDATE = 1 Then
                                    Write(FNo, Trim(gstrCSVDATE(dd)) & " " & Trim(gstrHour(hh)))
                                Else
                                    Write(FNo, Trim(gstrDay(dd)) & " " & Trim(gstrHour(hh)))
                                End If
                            Else
                                Write(FNo, " ") '空白
                            End If
                        End If
                        If WKintPrnOptClass(0).iNum > 0 Then
                            For im = 1 To WKintPrnOptClass(0).iNum
                                i = WKintPrnOptClass(im).iNum
                                If InClass2020(i).DDHH(xx)(yy).intHOPT(1) < 29 Then
                                    strTMPC = fstrJJ(InClass2020(i).DDHH(xx)(yy))
                                Else
                                    strTMPC = fstrSS(InClass2020(i).DDHH(xx)(yy), i, 1)
                                End If
                                Write(FNo, strTMPC)
                            Next
                        End If
                        WriteLine(FNo, "")
                    End If
                Next
            Next
        Next
        FileClose(FNo)
        ' The completion message appears only when GBolTextFile is True.
        If GBolTextFile = True Then
            MsgBox(printEnd, , "終了")
        End If
        Exit Sub

ErrHND_Renamed:
        ' Reached only from FileOpen. For most codes a message is shown and the sub ends with
        ' nothing written.
        Select Case Err.Number
            Case 53 '指定されたファイルが見つかりません
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 55 '指定されたファイルは既に開かれています/書き込み禁止に設定されています
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 57 'デバイス I/O エラー
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 61 '書き込みデバイス容量が足りません
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case 70 '書き込み禁止に設定されているため、ディスクへの書き込みができません
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                    ' Resume re-runs FileOpen, so Retry loops until the open succeeds or the user
                    ' cancels.
                    Resume
                End If
            Case 68, 71 'ディスクの準備ができていません / ディスクがありません
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                    Resume
                End If
            Case 75, 76 'そのパスは無効です / そのパスは見つかりません
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
        End Select
    End Sub
    ''' <summary>
    ''' Draws the fixed parts of one printed page: the grid, the title, the page number, the
    ''' class-name caption and the day and period labels down the left. Youbi is the day index shown
    ''' in the page's first day block.
    ''' </summary>
    Private Sub prnClsKekaRanTM(ByRef PPEV As Drawing.Printing.PrintPageEventArgs, ByRef Youbi As Integer)
        Dim e As Drawing.Graphics
        Dim kk As Integer
        Dim dd As Integer
        Dim yy As Integer
        Dim i As Integer
        Dim tmpP As Integer
        Dim tmpR As Integer
        Dim GYobi As Integer
        e = PPEV.Graphics
        GYobi = 0
        ' True is -1 in VB, so subtracting each comparison counts the gintCPflg entries above 0.
        ' That count is the number of text lines per period row.
        For i = 1 To 4
            GYobi = GYobi - (gintCPflg(i) > 0)
        Next
        ' Ceiling division giving the number of pages one full set of classes needs. Example: 10
        ' classes at 4 per page gives Int(2.5) = 2, plus 1 for the remainder, so 3 pages.
        tmpP = Int(WKintPrnOptClass(0).iNum / gintPageClsSu) - (WKintPrnOptClass(0).iNum Mod gintPageClsSu > 0)
        If gintPageClsSu <= WKintPrnOptClass(0).iNum Then
            ' Page numbers cycle through the class pages. Every page except each tmpP-th one holds
            ' a full gintPageClsSu classes, and each tmpP-th page holds the remainder. Example: 10
            ' classes, 4 per page, tmpP = 3 gives pages 1 and 2 four classes each, page 3 two, and
            ' page 4 four again. This branch also guarantees tmpP is at least 1 before the Mod.
            If gintPrintPage Mod tmpP <> 0 Then
                tmpR = gintPageClsSu
            Else
                tmpR = WKintPrnOptClass(0).iNum Mod gintPageClsSu
                If tmpR = 0 Then tmpR = gintPageClsSu
            End If
        Else
            tmpR = WKintPrnOptClass(0).iNum
        End If
        ' The grid starts two header rows below the origin. Columns are gintLetters characters
        ' wide plus 2, rows are GYobi lines tall plus 2, and tmpR class columns are passed.
        Call SenDraw4(PPEV, kaishiSNG.Width, kaishiSNG.Height + gintzahyoY * 2, gintHour, gintzahyoX * gintLetters + 2, gintzahyoY * GYobi + 2, gintPageYobiSu, tmpR)
        PrintXY.X = (gintzahyoX * 2)
        PrintXY.Y = 0
        PrintXY = PrintXY + kaishiSNG
        gBakFontSize = PFont.Size
        ' The title font is shrunk by 20% at a time until the title plus 12 characters' worth fits
        ' in 80% of the page width. gBakFontSize keeps the original size so it can be restored
        ' below.
        Do While PFont.Size * (Len(gstrTitles) + 12) * 1 > PPEV.PageBounds.Width * 0.8
            PFont = New Font(PFont.FontFamily, CSng(PFont.Size * 0.8), PFont.Style)
        Loop
        gHEADFontSize = PFont.Size
        ' gintNNoPage = 0 prints the fixed heading with the title. Otherwise the title alone
        ' appears only when gintNNoPageN is nonzero.
        If gintNNoPage = 0 Then
            e.DrawString("＜クラスの授業一覧＞" & "    " & gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
        ElseIf gintNNoPage <> 0 And gintNNoPageN <> 0 Then
            e.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If
        ' The page number sits four fifths of the way across the width left after the left margin.
        ' The margin is scaled by 0.254, the factor from hundredths of an inch to millimetres.
        PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 5 * 4 + PPEV.PageSettings.Margins.Left * 0.254
        PrintXY.Y = 0
        PrintXY = PrintXY + kaishiSNG
        If gintPrinter = True Then
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then e.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
        Else
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then e.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If
        PFont = New Font(PFont.FontFamily, gBakFontSize, PFont.Style)
        PrintXY.X = 3
        ' The caption drops one extra line when period rows have more than one line.
        If GYobi > 1 Then
            PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
        Else
            PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
        End If
        PrintXY = PrintXY + kaishiSNG
        ' The caption appears only when the label column is wider than two characters. Blanks are
        ' drawn when it is turned off.
        If gintLetters > 2 Then
            If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageT <> 0) Then
                e.DrawString("ｸﾗｽ名", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Else
                e.DrawString("   　", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
            PFont = New Font(PFont.FontFamily, gBakFontSize, PFont.Style)
        End If
        For dd = 1 To gintPageYobiSu
            ' Day blocks past the last day are skipped by leaving the sub, so the last page may
            ' hold fewer than gintPageYobiSu days.
            If dd + Youbi - 1 > gintDay Then Exit Sub
            For yy = 1 To gintHour
                ' Each day block is gintHour rows of height gintzahyoY*GYobi+2, below two header
                ' lines. Example: 6 periods, gintzahyoY = 10, GYobi = 2 gives a row height of 22,
                ' so day 2, period 1 lands at 132+22+20+1 = 175 before the origin offset.
                PrintXY.Y = (dd - 1) * gintHour * (gintzahyoY * GYobi + 2) + yy * (gintzahyoY * GYobi + 2) + gintzahyoY * 2 + 1
                If gintOBIFLG > 0 Then
                    kk = gintobiNum(Youbi + dd - 1, yy)
                    ' In band mode only positive band numbers are drawn, indented past the label
                    ' column.
                    If kk > 0 Then
                        PrintXY.X = 1 + PFont.Size * gintLetters
                        PrintXY = PrintXY + kaishiSNG
                        e.DrawString(CStr(kk), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                Else
                    ' With multi-line rows the day or date goes on the first line via sYoubiDate,
                    ' and the period name goes one line lower, indented past the label column.
                    If GYobi > 1 Then
                        PrintXY.X = 1
                        PrintXY = PrintXY + kaishiSNG
                        sYoubiDate(e, dd + Youbi - 1)
                        PrintXY.X = 1 + PFont.Size * gintLetters
                        PrintXY.Y = (dd - 1) * gintHour * (gintzahyoY * GYobi + 2) + yy * (gintzahyoY * GYobi + 2) + gintzahyoY * 3 + 1
                        PrintXY = PrintXY + kaishiSNG
                        e.DrawString(Trim(gstrHour(yy)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Else
                        PrintXY.X = 1
                        PrintXY = PrintXY + kaishiSNG
                        ' Single-line rows put the day text, cut by fstrMoji to gintLetters - 1,
                        ' and the period name together in one label.
                        e.DrawString(fstrMoji(gstrDay(dd + Youbi - 1), gintLetters - 1, 1) & Trim(gstrHour(yy)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                End If
            Next
        Next
    End Sub
End Module

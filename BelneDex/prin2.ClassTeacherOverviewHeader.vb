' Prints the header of one page of the class-and-teacher lesson grid: the title, the page number,
' the day labels and the per-period labels, after passing the grid size to SenDraw3T. The page's
' day count is the smaller of gintPageYobiSu and gintDay, and its row count comes from iNum + jnum
' split into pages of gintPageClsSu rows. PFont is shrunk only while the title is drawn and is
' reset to its saved size before the labels, so later drawing sees the original size.
Partial Module prin2
    Public Sub prnCTKekaRanM(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef Youbi As Integer, ByRef iNum As Integer, ByRef jnum As Integer)

        Dim e As System.Drawing.Graphics = PPEV.Graphics
        Dim gHYoubi As Integer

        Dim t12 As Integer

        Dim MaxHeader As Integer = 0

        Dim hh430 As Integer
        Dim MofH As Integer = 0
        Dim MofT1 As Integer
        ' CShort(True) is -1, so each subtraction adds one for every flag above zero; MofT1
        ' becomes the larger count, which sets both the header height and the label row.
        For hh430 = 1 To 4
            MaxHeader -= CShort(CBool(gintCPflg(hh430) > 0))
            MofH -= CShort(CBool(gintTPflg(hh430) > 0))
        Next
        MofT1 = MaxHeader
        If MofH > MofT1 Then
            MofT1 = MofH
        End If

        Dim ss As Integer
        If gintPageYobiSu > gintDay Then
            ss = gintDay
        Else
            ss = gintPageYobiSu
        End If
        Dim Pticks As Integer = iNum + jnum

        ' Ceiling division giving the number of pages the rows fill: 25 rows at 10 per page gives
        ' Int(2.5)=2 plus 1 for the remainder, so 3.
        t12 = CInt(Int(Pticks / gintPageClsSu) - CShort(CBool(Pticks Mod gintPageClsSu > 0)))
        Dim hh As Integer
        If gintPageClsSu > Pticks Then
            hh = Pticks
        Else
            ' Only the page whose number is a multiple of t12 holds the remainder; with 25 rows
            ' and 10 per page, page 3 gets 5 rows and the others get 10, while an exact fit keeps
            ' the full count.
            If gintPrintPage Mod t12 <> 0 Then
                hh = gintPageClsSu
            Else
                hh = Pticks Mod gintPageClsSu
                If hh = 0 Then hh = gintPageClsSu
            End If
        End If
        SenDraw3T(PPEV, kaishiSNG.Width - PPen.Width, kaishiSNG.Height + gintzahyoY * 2, gintHour, gintzahyoX * gintLetters + 2, gintzahyoY * MofT1 + 2, ss, hh)
        PrintXY.X = gintzahyoX * 2
        PrintXY.Y = 0
        PrintXY += kaishiSNG

        gBakFontSize = PFont.Size

        Dim shrunkFont As System.Drawing.Font = Nothing
        ' Estimates the title width as font size times (characters + 12) and cuts the size by 20%
        ' until it fits 80% of the page; 12pt with a 28-character title gives 480 against 440 and
        ' stops at 9.6pt.
        Do While PFont.Size * (Len(gstrTitles) + 12) * 1 > PPEV.PageBounds.Width * 0.8
            PFont = New System.Drawing.Font(PFont.FontFamily, PFont.Size * 0.8F, PFont.Style)
            ' Disposes only the fonts this loop created, never the incoming PFont.
            If shrunkFont IsNot Nothing Then shrunkFont.Dispose()
            shrunkFont = PFont
        Loop

        gHEADFontSize = PFont.Size
        If gintNNoPage = 0 Then
            e.DrawString("＜クラスと先生の授業一覧＞  " & gstrTitles & "", PFont, PBrush, PrintXY.X, PrintXY.Y)
        ElseIf gintNNoPage <> 0 And gintNNoPageN <> 0 Then
            e.DrawString("" & gstrTitles & "", PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If

        ' Places the page number four fifths across the page width left after removing both side
        ' margins.
        PrintXY.X = (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2) / 5 * 4 + gintRPriterYokoyo / 0.254 * 2
        PrintXY.Y = 0
        PrintXY += kaishiSNG
        If gintPrinter = True Then
            If gintNNoPage = 0 Or gintNNoPage <> 0 And gintNNoPageP <> 0 Then
                e.DrawString(CStr(gintPrintPage) & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
        Else
            If gintNNoPage = 0 Or gintNNoPage <> 0 And gintNNoPageP <> 0 Then
                e.DrawString(CStr(gintPrintPage) & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
        End If
        PFont = New System.Drawing.Font(PFont.FontFamily, gBakFontSize, PFont.Style)
        If shrunkFont IsNot Nothing Then shrunkFont.Dispose()
        Dim LL As Integer = 0
        If Not (gintOBIFLG > 0) Then
            For hH1 As Integer = Youbi To Youbi + ss - 1
                If hH1 > gintDay Then Exit For
                ' Centres each label over its day's block of gintHour columns, and the loop stops
                ' at gintDay.
                PrintXY.X = LL * (gintzahyoX * gintLetters + 2) * gintHour + (gintzahyoX * gintLetters + 2) * (gintHour + 1) / 2
                PrintXY.Y = gintzahyoY

                LL += 1
                PrintXY += kaishiSNG
                e.DrawString("(" + gstrDay(hH1) + ")", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Next
        End If
        PrintXY.X = 3
        If MofT1 > 1 Then
            PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
        Else
            PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
        End If
        PrintXY += kaishiSNG
        For ii As Integer = 1 To ss
            For jjj As Integer = 1 To gintPrnHmax
                ' Offsets by whole day blocks of gintPrnHmax columns, then by the period column's
                ' centre less half a character.
                PrintXY.X = (ii - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * (jjj + 0.5) + 1 - gintzahyoX / 2

                If MofT1 > 1 Then
                    PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
                Else
                    PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
                End If
                PrintXY += kaishiSNG
                ' When gintOBIFLG is set, cells show gintobiNum values for valid days, and zero or
                ' negative entries are left blank; otherwise they show the trimmed period names.
                If gintOBIFLG > 0 Then
                    If Youbi + ii - 1 <= gintDay Then
                        gHYoubi = gintobiNum(Youbi + ii - 1, jjj)
                        If gHYoubi > 0 Then
                            e.DrawString(CStr(gHYoubi), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If
                    End If
                Else

                    e.DrawString(Trim(gstrHour(jjj)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If

            Next jjj
        Next ii
    End Sub

End Module

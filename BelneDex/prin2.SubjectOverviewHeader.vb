' Draws the header of one page of the per-subject lesson listing. It works out how many day
' columns and class rows fit on this page and has SenDraw3 lay out the grid. It then writes the
' title, page number, day labels, subject caption and the period or band numbers. All positions
' are offsets from kaishiSNG, carried in the shared PrintXY.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module prin2
    Public Sub prnLsnKekaRanM(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef Youbi As Integer, ByRef iNum As Integer)

        Dim i As Integer, j As Integer, k As Integer
        Dim kk As Integer, YSuug As Integer, YoubiSuu As Integer
        Dim iClsNum As Integer, iObi As Integer
        Dim SnsTatetate As Integer

        With PPEV.Graphics
            SnsTatetate = 0
            For j = 1 To 4
                ' CShort(True) is -1, so subtracting counts the positive gintLPflg entries; more
                ' than one moves the captions down a row.
                SnsTatetate = SnsTatetate - CShort(gintLPflg(j) > 0)
            Next j
            If gintPageYobiSu > gintDay Then
                YoubiSuu = gintDay
            Else
                ' Shrinks the shared gintPageYobiSu itself so the page stops at the last day. For
                ' example, gintDay 5, 3 per page and Youbi 4: 7 > 6 gives 2, then 6 is not > 6, so
                ' two columns.
                Do While Youbi + gintPageYobiSu > gintDay + 1 AndAlso gintPageYobiSu > 1
                    gintPageYobiSu = gintPageYobiSu - 1
                Loop
                YoubiSuu = gintPageYobiSu
            End If
            ' kk is the pages needed for all rows, rounded up: iNum 25 with gintPageClsSu 10 gives
            ' 2 + 1 = 3.
            kk = VB.Int(iNum / gintPageClsSu) - CShort(iNum Mod gintPageClsSu > 0)
            If gintPageClsSu > iNum Then
                iClsNum = iNum
            Else
                ' Pages that are not a multiple of kk are full, and the kk-th takes the remainder.
                ' In that example, pages 1 and 2 have 10 rows and page 3 has 5.
                If gintPrintPage Mod kk <> 0 Then
                    iClsNum = gintPageClsSu
                Else
                    iClsNum = iNum Mod gintPageClsSu
                    If iClsNum = 0 Then iClsNum = gintPageClsSu
                End If
            End If
            Call SenDraw3(PPEV, kaishiSNG.Width, kaishiSNG.Height + gintzahyoY * 2, gintHour, gintzahyoX * gintLetters + 2, gintzahyoY * SnsTatetate + 2, YoubiSuu, iClsNum)
            PrintXY.X = gintzahyoX * 2: PrintXY.Y = 0: PrintXY += kaishiSNG
            gBakFontSize = PFont.Size
            ' Estimates the title width as font size times (characters + 12) and cuts the size by
            ' 20% until it fits in 80% of the page width.
            Do While PFont.Size * (Len(gstrTitles) + 12) * 1 > PPEV.PageBounds.Width * 0.8
                PFont = New Font(PFont.FontFamily, PFont.Size * 0.8F, PFont.Style)
            Loop
            gHEADFontSize = PFont.Size

            If gintNNoPage = 0 Then
                .DrawString("＜科目の授業一覧＞  " & gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
            ElseIf gintNNoPage <> 0 And gintNNoPageN <> 0 Then
                .DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If

            ' Puts the page number four fifths across the width left after two scaled margins,
            ' then adds those margins back.
            PrintXY.X = (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2) / 5 * 4 + gintRPriterYokoyo / 0.254 * 2
            PrintXY.Y = 0: PrintXY += kaishiSNG
            If gintPrinter Then
                If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                    .DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
            Else
                If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                    .DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
            End If

            ' Restores the size saved before the title was shrunk.
            PFont = New Font(PFont.FontFamily, gBakFontSize, PFont.Style)
            j = 0
            If gintOBIFLG <= 0 Then
                For i = Youbi To Youbi + YoubiSuu - 1
                    If i > gintDay Then Exit For
                    ' Centres each day label over its gintHour cells; j counts columns from zero,
                    ' separately from the day number i.
                    PrintXY.X = j * (gintzahyoX * gintLetters + 2) * gintHour + (gintzahyoX * gintLetters + 2) * (gintHour + 1) / 2
                    PrintXY.Y = gintzahyoY : PrintXY += kaishiSNG
                    j = j + 1
                    Call sYoubiDateM(PPEV.Graphics, i)
                Next i
            End If

            PrintXY.X = 0
            If SnsTatetate > 1 Then
                PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
            Else
                PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
            End If
            PrintXY += kaishiSNG

            PrintXY.X = PrintXY.X + PPen.Width
            ' The caption is written only when a cell holds more than two characters; full-width
            ' blanks keep its place when the flags hide it.
            If gintLetters > 2 Then
                PFont = New Font(PFont.FontFamily, gBakFontSize, PFont.Style)
                If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageT <> 0) Then
                    .DrawString("科目名", PFont, PBrush, PrintXY.X, PrintXY.Y)
                Else
                    .DrawString("　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
                PFont = New Font(PFont.FontFamily, gBakFontSize, PFont.Style)
            End If
            For YSuug = 1 To YoubiSuu
                For k = 1 To gintPrnHmax
                    ' k + 0.5 cells in, less half a character, places period k's label within its
                    ' cell.
                    PrintXY.X = (YSuug - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * (k + 0.5) + 1 - gintzahyoX / 2
                    If SnsTatetate > 1 Then
                        PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
                    Else
                        PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
                    End If
                    PrintXY += kaishiSNG
                    If gintOBIFLG > 0 Then
                        ' Bands are looked up only for days within gintDay, and a zero or negative
                        ' band leaves the column blank.
                        If (Youbi + YSuug - 1) <= gintDay Then
                            iObi = gintobiNum(Youbi + YSuug - 1, k)
                            If iObi > 0 Then
                                .DrawString(iObi, PFont, PBrush, PrintXY.X, PrintXY.Y)
                            End If
                        End If
                    Else
                        .DrawString(Trim(gstrHour(k)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                Next k
            Next YSuug
        End With
    End Sub
End Module

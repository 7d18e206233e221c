' Lays out printed pages as a grid of cells and prepares the row lists that fill them.
' SPrnDispSize runs first: it sets the shared grid globals (gintPrintCols, gintPrintRows,
' gintPrintNPP, gintPageSizeFlg2), the per-character sizes gintzahyoX/gintzahyoY and the font
' size. FprnDispPage and fprnDispPage2 then divide by and compare against those globals to pick
' each block's top-left corner (kaishiX, kaishiY) and call NewPage when a sheet is full. The
' sYoubiDate routines draw a header at PrintXY with PFont. The three count routines rebuild
' WKPrnTable, whose element 0 holds the row count, from a list of IDs.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module prin2
    Private NewP As Boolean

    ''' <summary>
    ''' Chooses the cell grid and font size for one printed sheet. With gintPageSizeFlg = 1 and a
    ''' positive gintPrintNPP, the cell count is fixed and the font is shrunk to fit. Otherwise the
    ''' font stays gintRFontSize and as many cells as fit are counted. Margins are divided by 0.254,
    ''' which turns millimetres into the hundredths of an inch PageBounds is measured in.
    ''' </summary>
    Public Sub SPrnDispSize(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef iLIneCNT As Integer, Optional ByVal SplitNum As Integer = 2)

        If gintPageSizeFlg = 1 And gintPrintNPP >= 1 Then
            ' One cell per sheet needs no split.
            If gintPageSizeFlg = 1 And gintPrintNPP = 1 Then
                gintPrintCols = 1
                gintPrintRows = 1
            ElseIf PPEV.PageBounds.Height > PPEV.PageBounds.Width Then
                ' Portrait splits across the width first. For example, gintPrintNPP = 6 with
                ' SplitNum = 2 gives 2 columns and 3 rows. CInt rounds halves to even, so 3 cells
                ' per page gives CInt(1.5) = 2 rows.
                gintPrintCols = SplitNum
                gintPrintRows = CInt(gintPrintNPP / gintPrintCols)
            Else
                ' Landscape swaps the roles: gintPrintNPP = 6 gives 2 rows and 3 columns.
                gintPrintRows = SplitNum
                gintPrintCols = CInt(gintPrintNPP / gintPrintRows)
            End If

            ' Width left for one cell (the page minus both side margins, split by the columns,
            ' minus one more gap and 2 units) divided by the character count across a cell:
            ' gintLetters per column over gintDay + 2 columns, plus pen and padding width. The
            ' result is the room per character.
            gintzahyoX = ((PPEV.PageBounds.Width - (gintRPriterYokoyo / 0.254F) * 2) / gintPrintCols - (gintRPriterYokoyo / 0.254F) - 2) / (gintLetters * (gintDay + 2) + PPen.Width + AddWidth)
            ' Same idea vertically: the height left after one margin per row and two outer
            ' margins, shared by the rows, then divided by the line count of a cell. That count is
            ' iLIneCNT lines per hour slot over gintHour + 2 slots, plus 3, plus gintPrintNPP,
            ' plus pen and padding.
            gintzahyoY = (PPEV.PageBounds.Height - gintPrintRows * (gintRPriterTateyo / 0.254) - gintRPriterTateyo / 0.254 * 2) / gintPrintRows / (iLIneCNT * (gintHour + 2) + 3 + gintPrintNPP + PPen.Width + AddWidth)
            ' The smaller per-character room decides the font so text fits both ways. The 1.333
            ' factor converts that room into the font size unit.
            If gintzahyoX > gintzahyoY Then
                gintIFontSize = gintzahyoY / 1.333F
            Else
                gintIFontSize = gintzahyoX / 1.333F
            End If
            prnInit(PPEV)

        Else
            prnInit(PPEV)

            ' Auto mode: how many whole cells fit across. Each cell is gintDay + 2 columns of
            ' gintLetters characters at gintRFontSize × 1.333 plus pen and padding, with one side
            ' margin between cells. Int floors the result.
            gintPrintCols = Int((PPEV.PageBounds.Width - (gintRPriterYokoyo / 0.254F * 2)) / ((gintLetters * gintRFontSize * 1.333F + PPen.Width + AddWidth) * (gintDay + 2) + (gintRPriterYokoyo / 0.254F)))
            ' A page too narrow for one full cell still gets one column, so later divisions by
            ' gintPrintCols never see zero.
            If gintPrintCols <= 0 Then
                gintPrintCols = 1
            End If

            ' How many whole cells fit down. Each needs 1.5 margins plus the text lines of
            ' gintHour + 2 slots and the pen width of each slot; two text lines are reserved at
            ' the page edges.
            gintPrintRows = Int((PPEV.PageBounds.Height - (gintRPriterTateyo / 0.254 * 2) - gintRFontSize * 1.333 * 2) / ((gintRPriterTateyo / 0.254 * 3 / 2) + gintRFontSize * 1.333 * (iLIneCNT * (gintHour + 2) + 3 + 1) + ((PPen.Width + AddWidth) * (gintHour + 2))))
            If gintPrintRows <= 0 Then
                gintPrintRows = 1
            End If

            gintPageSizeFlg2 = gintPrintCols * gintPrintRows

            gintPageSizeFlg2 = gintPrintCols * gintPrintRows

            ' In auto mode the cells per page come from what fits. gintPageSizeFlg2 keeps this
            ' product even if the next step collapses the grid.
            gintPrintNPP = gintPageSizeFlg2

            ' One or two cells are printed as a single cell per sheet. For example, 1 column × 2
            ' rows becomes 1 × 1 with gintPrintNPP = 1, while gintPageSizeFlg2 stays 2.
            If gintPrintNPP <= 2 Then
                gintPrintCols = 1
                gintPrintRows = 1
                gintPrintNPP = 1
            End If

            gintIFontSize = gintRFontSize

        End If

        ' In fixed mode gintPageSizeFlg2 becomes 4, 6 or 8 when gintPrintNPP is one of those, and
        ' 1 for any other count. fprnDispPage2 relies on these values to choose its half, third
        ' and quarter positions.
        If gintPageSizeFlg = 1 Then
            gintPageSizeFlg2 = 1
        End If
        If gintPageSizeFlg = 1 And gintPrintNPP = 4 Then
            gintPageSizeFlg2 = 4
        End If
        If gintPageSizeFlg = 1 And gintPrintNPP = 6 Then
            gintPageSizeFlg2 = 6
        End If
        If gintPageSizeFlg = 1 And gintPrintNPP = 8 Then
            gintPageSizeFlg2 = 8
        End If
    End Sub

    ''' <summary>
    ''' Places the cell for item number cntTTT (1-based) on the grid set by SPrnDispSize. It writes
    ''' the cell's corner to kaishiX/kaishiY, resets pageFlg and the two time totals for a new cell,
    ''' and starts a new sheet when the item is the first of the next sheet. The first call
    ''' (startFlg &lt;&gt; 1) only sets the margins and startFlg. It returns 0 when NewPage reports
    ''' printing is over, otherwise 1.
    ''' </summary>
    Public Function FprnDispPage(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef iLIneCNT As Integer, ByRef cntTTT As Integer, ByRef pageFlg As Integer, ByRef kaishiY As Integer, ByRef kaishiX As Integer, ByRef startFlg As Integer, ByRef totalJikan As Integer, ByRef tajikan As Integer) As Integer

        Dim e As Graphics
        Dim cntT As Integer
        Dim cntYY As Integer
        Dim cntXX As Integer
        Dim boNewBASEpage As Boolean


        e = PPEV.Graphics
        cntT = cntTTT

        cntYY = 0
        cntXX = 0
        ' Folds the item number into 1..gintPrintNPP + 1. With gintPrintNPP = 4, item 6 becomes 2
        ' and item 9 becomes 5.
        While cntT > gintPrintNPP + 1
            cntT = cntT - gintPrintNPP
        End While

        boNewBASEpage = False
        FprnDispPage = 0
        ' Only a folded value of gintPrintNPP + 1 gives a zero remainder here besides 1, so this
        ' flags the first item of each sheet after the first. With 4 per page these are items 5
        ' and 9.
        If (cntT - 1) Mod gintPrintNPP = 0 And cntT <> 1 Then
            boNewBASEpage = True
        End If
        ' Splits the position into a row count and a column index. With 2 columns, item 4 ends as
        ' row 1 and column 1, the bottom-right cell of a 2 × 2 sheet.
        While cntT > gintPrintCols
            cntT = cntT - gintPrintCols
            cntYY = cntYY + 1

        End While
        cntXX = cntT - 1

        If startFlg = 1 Then

            If boNewBASEpage = False Then
                pageFlg = 1
                totalJikan = 0
                tajikan = 0

                ' Column offset: the width minus one margin, divided evenly, times the column
                ' index, plus the left margin. On a width of 850 with a margin of 39 and 2
                ' columns, column 1 starts at 39 + 405.5 = 444.5, stored as an integer.
                kaishiX = (PPEV.PageBounds.Width - (gintRPriterYokoyo / 0.254)) / gintPrintCols * cntXX + gintRPriterYokoyo / 0.254
                ' Row offset works the same way but also reserves one character height
                ' (gintzahyoY) at the top and bottom.
                kaishiY = (PPEV.PageBounds.Height - (gintRPriterTateyo / 0.254 * 2) - (gintzahyoY * 2)) / gintPrintRows * (cntYY) + (gintRPriterTateyo / 0.254) + gintzahyoY

            Else
                kaishiY = PPEV.PageSettings.Margins.Top
                kaishiX = PPEV.PageSettings.Margins.Left
                'Newページ処理を入れる
                If Not NewPage(PPEV, e) Then
                    ' A False from NewPage ends printing, so the caller gets 0 and stops
                    ' requesting cells.
                    FprnDispPage = 0
                    Exit Function   '印刷終了
                End If
                ' pageFlg = 0 marks that this call started a sheet rather than a new cell.
                pageFlg = 0
                PrintXY.X = 0
                PrintXY.Y = 0
            End If
        Else

            ' The first call only anchors at the margins. Setting startFlg makes later calls take
            ' the placement path.
            kaishiX = PPEV.PageSettings.Margins.Left
            kaishiY = PPEV.PageSettings.Margins.Top
            startFlg = 1

        End If

        FprnDispPage = 1

    End Function

    '複数ページに渡る時の関数
    Public Function fprnDispPage2(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef iLIneCNT As Integer, ByRef cntTTT As Integer, ByRef pageFlg As Integer, ByRef kaishiY As Integer, ByRef kaishiX As Integer, ByRef startFlg As Integer, ByRef totalJikan As Integer, ByRef tajikan As Integer) As Integer
        ' Finds where the next block of a multi-block listing goes: further right on the same
        ' band, lower on the page, or on a new sheet. The choice depends on the grid size in
        ' gintPageSizeFlg2, orientation, the space left below PrintXY.Y and the block width
        ' (gintPrnDmax + 2) × (gintzahyoX × gintLetters + 2). Like FprnDispPage, it returns 0 only
        ' when NewPage ends printing.
        Dim e As Graphics
        e = PPEV.Graphics
        Dim iZekki As Integer


        iZekki = 0

        fprnDispPage2 = 0

        ' In landscape with a fixed 4, 6 or 8 grid, iZekki = 1 marks an item that starts a new row
        ' of cells but not a new sheet. For example, items 3 and 7 with 4 per page. This pushes
        ' the block down instead of across.
        If PPEV.PageBounds.Height < PPEV.PageBounds.Width Then
            If gintPageSizeFlg = 1 And gintPrintNPP = 4 And cntTTT Mod 2 = 1 And cntTTT Mod 4 <> 1 Then

                iZekki = 1
            ElseIf gintPageSizeFlg = 1 And gintPrintNPP = 6 And cntTTT Mod 3 = 1 And cntTTT Mod 6 <> 1 Then

                iZekki = 1
            ElseIf gintPageSizeFlg = 1 And gintPrintNPP = 8 And cntTTT Mod 4 = 1 And cntTTT Mod 8 <> 1 Then
                iZekki = 1
            End If
        End If

        ' iZekki = 2 marks the first item of each sheet (item mod gintPrintNPP = 1) in fixed mode.
        ' This forces a new page below, because the rightward move requires iZekki = 0.
        If gintPageSizeFlg = 1 And gintPrintNPP = 4 And cntTTT Mod 4 = 1 Then

            iZekki = 2
        ElseIf gintPageSizeFlg = 1 And gintPrintNPP = 6 And cntTTT Mod 6 = 1 Then

            iZekki = 2
        ElseIf gintPageSizeFlg = 1 And gintPrintNPP = 8 And cntTTT Mod 8 = 1 Then

            iZekki = 2
        End If
        If startFlg = 1 Then
            ' A new position is needed when iZekki = 2, or when iZekki = 0 and either the height
            ' left under PrintXY.Y is below the block height or the page holds a single auto-sized
            ' cell. The block height is gintPrnHmax + 1 slots of iLIneCNT lines plus a tail that
            ' grows by 2, 3 or 4 lines for 4, 6 and 8 grids, because a VB True converts to -1 and
            ' is negated here.
            If iZekki = 2 Or (iZekki = 0 And ((PPEV.PageBounds.Height - PrintXY.Y + 2 * PPEV.PageSettings.Margins.Top) - gintzahyoY < ((gintPrnHmax + 1) * (gintzahyoY * iLIneCNT + 2) + (gintzahyoY * (6 - iLIneCNT + -(gintPageSizeFlg2 = 4) * 2 + -(gintPageSizeFlg2 = 6) * 3 + -(gintPageSizeFlg2 = 8) * 4))) + 1 Or (gintPageSizeFlg = 0 And gintPageSizeFlg2 = 1))) Then
                pageFlg = 1
                totalJikan = 0
                tajikan = 0

                ' Moves right only if two more block widths still fit past kaishiX. Otherwise the
                ' sheet is finished.
                If iZekki = 0 And PPEV.PageBounds.Width + PPEV.PageSettings.Margins.Left > (gintPrnDmax + 2) * (gintzahyoX * gintLetters + 2) * 2 + kaishiX Then
                    If PPEV.PageBounds.Height > PPEV.PageBounds.Width Then
                        If gintPageSizeFlg2 = 4 Or gintPageSizeFlg2 = 6 Or gintPageSizeFlg2 = 8 Then
                            ' Portrait grids of 4, 6 or 8 have two columns, so the second column
                            ' starts at half the width.
                            kaishiX = PPEV.PageBounds.Width / 2
                        Else
                            kaishiX = kaishiX + ((gintPrnDmax + 2) * (gintzahyoX * gintLetters + 2))
                        End If
                    Else
                        If gintPageSizeFlg2 = 4 Then
                            kaishiX = PPEV.PageBounds.Width / 2
                        ElseIf gintPageSizeFlg2 = 6 Then
                            If kaishiX > 0 Then
                                ' Landscape 6-up has three columns: a positive kaishiX moves to
                                ' two thirds, otherwise to one third.
                                kaishiX = PPEV.PageBounds.Width / 3 * 2
                            Else
                                kaishiX = PPEV.PageBounds.Width / 3
                            End If

                        ElseIf gintPageSizeFlg2 = 8 Then

                            ' Landscape 8-up has four columns: from past a quarter the block moves
                            ' to three quarters, from any positive position to the half, otherwise
                            ' to the first quarter.
                            If kaishiX > PPEV.PageBounds.Width / 4 Then
                                kaishiX = PPEV.PageBounds.Width / 4 * 3

                            ElseIf kaishiX > 0 Then
                                kaishiX = PPEV.PageBounds.Width / 4 * 2
                            Else
                                kaishiX = PPEV.PageBounds.Width / 4

                            End If

                        Else
                            kaishiX = kaishiX + ((gintPrnDmax + 2) * (gintzahyoX * gintLetters + 2))
                        End If
                    End If

                Else
                    ' No room right or below, or a forced break, so the block starts a new sheet
                    ' at the margins.
                    kaishiY = PPEV.PageSettings.Margins.Top
                    kaishiX = PPEV.PageSettings.Margins.Left
                    'Newページ処理を入れる
                    If Not NewPage(PPEV, e) Then
                        fprnDispPage2 = 0
                        Exit Function   '印刷終了
                    End If


                    pageFlg = 0
                    PrintXY.X = 0
                    PrintXY.Y = 0
                End If
            Else
                ' Enough height remains (or iZekki = 1), so the block stays on this sheet. pageFlg
                ' and the time totals are still reset for the new block.
                pageFlg = 1
                totalJikan = 0
                tajikan = 0
                If PPEV.PageBounds.Height > PPEV.PageBounds.Width Then
                    ' Portrait drops to a lower band when no two block widths fit to the right, or
                    ' when an odd item is placed on a 4, 6 or 8 grid.
                    If (PPEV.PageBounds.Width + PPEV.PageSettings.Margins.Left < (gintPrnDmax + 2) * (gintzahyoX * gintLetters + 2) * 2 + kaishiX) Or (gintPageSizeFlg2 >= 4 And cntTTT Mod 2 = 1) Then

                        If gintPageSizeFlg2 = 4 Then
                            ' The lower band of a 4-up portrait sheet starts one character height
                            ' below the middle.
                            kaishiY = (PPEV.PageBounds.Height / 2) + gintzahyoY
                        ElseIf gintPageSizeFlg2 = 6 Then
                            ' 6-up portrait uses thirds: below the middle it goes to two thirds,
                            ' otherwise to one third.
                            If PrintXY.Y > PPEV.PageBounds.Height / 2 Then
                                kaishiY = PPEV.PageBounds.Height / 3 * 2
                            Else
                                kaishiY = PPEV.PageBounds.Height / 3
                            End If
                        ElseIf gintPageSizeFlg2 = 8 Then
                            ' 8-up portrait uses quarters, chosen from where the last line was
                            ' printed minus one character height.
                            If PrintXY.Y - gintzahyoY >= PPEV.PageBounds.Height / 2 Then
                                kaishiY = PPEV.PageBounds.Height / 4 * 3
                            ElseIf PrintXY.Y - gintzahyoY >= PPEV.PageBounds.Height / 4 Then
                                kaishiY = PPEV.PageBounds.Height / 4 * 2
                            Else
                                kaishiY = PPEV.PageBounds.Height / 4
                            End If
                        Else
                            ' Ungridded pages simply continue one character height under the last
                            ' printed line.
                            kaishiY = (PrintXY.Y + gintzahyoY)
                        End If
                        kaishiX = PPEV.PageSettings.Margins.Left
                    Else
                        ' Otherwise the block moves right, to the half for 4, 6 or 8 grids or by
                        ' one block width.
                        If gintPageSizeFlg2 = 4 Or gintPageSizeFlg2 = 6 Or gintPageSizeFlg2 = 8 Then
                            kaishiX = PPEV.PageBounds.Width / 2
                        Else
                            kaishiX = kaishiX + ((gintPrnDmax + 2) * (gintzahyoX * gintLetters + 2))
                        End If

                    End If

                Else
                    ' And binds tighter than Or here. The block drops when the width runs out or
                    ' when the item starts a row: item mod 2 for 4-up, mod 3 for 6-up, mod 4 for
                    ' 8-up.
                    If PPEV.PageBounds.Width + PPEV.PageSettings.Margins.Left < (gintPrnDmax + 2) * (gintzahyoX * gintLetters + 2) * 2 + kaishiX Or gintPageSizeFlg2 = 4 And cntTTT Mod 2 = 1 Or gintPageSizeFlg2 = 6 And cntTTT Mod 3 = 1 Or gintPageSizeFlg2 = 8 And cntTTT Mod 4 = 1 Then

                        If gintPageSizeFlg2 = 4 Or gintPageSizeFlg2 = 6 Or gintPageSizeFlg2 = 8 Then
                            ' Landscape grids of 4, 6 or 8 have two rows, so the lower row starts
                            ' just under the middle.
                            kaishiY = (PPEV.PageBounds.Height / 2) + gintzahyoY
                        Else
                            kaishiY = (PrintXY.Y + gintzahyoY)
                        End If

                        kaishiX = PPEV.PageSettings.Margins.Left

                    Else
                        ' Column steps for landscape grids mirror the rightward moves used above.
                        If gintPageSizeFlg2 = 4 Then
                            kaishiX = PPEV.PageBounds.Width / 2
                        ElseIf gintPageSizeFlg2 = 6 Then
                            If kaishiX > 0 Then
                                kaishiX = PPEV.PageBounds.Width / 3 * 2
                            Else
                                kaishiX = PPEV.PageBounds.Width / 3
                            End If
                        ElseIf gintPageSizeFlg2 = 8 Then
                            If kaishiX > PPEV.PageBounds.Width / 4 Then
                                kaishiX = PPEV.PageBounds.Width / 4 * 3
                            ElseIf kaishiX > 0 Then
                                kaishiX = PPEV.PageBounds.Width / 4 * 2
                            Else
                                kaishiX = PPEV.PageBounds.Width / 4
                            End If

                        Else
                            kaishiX = kaishiX + ((gintPrnDmax + 2) * (gintzahyoX * gintLetters + 2))
                        End If

                    End If
                End If
            End If

        Else
            ' First call: anchor at the margins and mark the layout as started.
            kaishiX = PPEV.PageSettings.Margins.Left
            kaishiY = PPEV.PageSettings.Margins.Top
            startFlg = 1

        End If
        fprnDispPage2 = 1
    End Function


    ''' <summary>
    ''' Draws the column header for day index yobi at PrintXY. With gintPrintDATE = 1 it draws the
    ''' date text, shrinking the font so it fits gintLetters characters. Otherwise it draws the
    ''' trimmed day name, centred with full-width spaces and passed through fstrMoji.
    ''' </summary>
    Public Sub sYoubiDate(ByRef prnOBJ As Graphics, ByRef yobi As Integer)
        Dim mojiTALL As Object
        Dim strMoji As String
        Dim strBack As String

        If gintPrintDATE = 1 Then
            strMoji = gstrPrintDATE(yobi)
            mojiTALL = PFont.Size
            Dim orgFont As Font = PFont
            ' The font scales by gintLetters over 5 or over 3. With gintLetters = 2 and a
            ' 5-character date at size 10, the second test applies and the size becomes 10 × 2 / 3
            ' ≈ 6.7.
            If Len(strMoji) > 5 And gintLetters < 5 Then
                PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / 5, PFont.Style)
            ElseIf Len(strMoji) > 2 And gintLetters < 3 Then
                PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / 3, PFont.Style)
            End If
            prnOBJ.DrawString(strMoji, PFont, PBrush, PrintXY.X, PrintXY.Y)
            ' The shrunken font is a new object, so it is disposed and the shared PFont is
            ' restored for later drawing.
            If PFont IsNot orgFont Then
                PFont.Dispose()
                PFont = orgFont
            End If
        Else
            ' The pad length (gintLetters − length) / 2 is a Double that Left rounds half to even.
            ' With gintLetters = 4 and a 1-character name this is 1.5, giving 2 full-width spaces.
            If gintLetters - 1 > Len(Trim(gstrDay(yobi))) Then
                strBack = Left("　　　　　　　　　　", (gintLetters - Len(Trim(gstrDay(yobi)))) / 2)
            Else
                strBack = ""
            End If
            strMoji = Trim(gstrDay(yobi))

            ' Cells only one or two characters wide cut the name to that width.
            If gintLetters < 3 And gintLetters > 0 Then
                strMoji = Left(strMoji, gintLetters)
            End If
            prnOBJ.DrawString(strBack + fstrMoji(strMoji, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If

    End Sub

    ''' <summary>
    ''' Compact header: draws either the date text or the day name in brackets, indented from
    ''' PrintXY by spaces taken from a string that alternates half-width and full-width spaces.
    ''' </summary>
    Public Sub sYoubiDateM(ByRef prnOBJ As Graphics, ByRef yobi As Integer)
        Dim strMoji As String

        If gintPrintDATE = 1 Then
            If gintLetters - 1 > Len(Trim(gstrPrintDATE(yobi))) Then
                ' With gintLetters = 8 and a 5-character date, (8 − 1 − 5) / 2 = 1, so one
                ' half-width space is prefixed. A count of 2 adds a half-width and a full-width
                ' space.
                strMoji = Left(" 　 　 　 　 　 ", (gintLetters - 1 - Len(Trim(gstrPrintDATE(yobi)))) / 2)
                prnOBJ.DrawString(strMoji + Trim(gstrPrintDATE(yobi)), PFont, PBrush, PrintXY.X, PrintXY.Y)
            Else
                prnOBJ.DrawString(Trim(gstrPrintDATE(yobi)), PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
        Else

            ' The indent here is also sized from the date text's length, not the bracketed day
            ' name that is drawn.
            If gintLetters - 1 > Len(Trim(gstrPrintDATE(yobi))) Then
                strMoji = Left(" 　 　 　 　 　 ", (gintLetters - 1 - Len(Trim(gstrPrintDATE(yobi)))) / 2)
                prnOBJ.DrawString(strMoji + "(" + gstrDay(yobi) + ")", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Else
                prnOBJ.DrawString("(" + gstrDay(yobi) + ")", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one output row per lesson line needed by each ID listed in
    ''' wkPTable(1..wkPTable(0).iNum), matching IDs against CRLT(...).intC. For each day × hour slot
    ''' it counts that ID's lessons. The busiest slot's count becomes the number of rows, numbered
    ''' 1..n in iCNT, and an ID with no lessons still gets one row. The same rows are written to
    ''' WKPrnTable and WKPrnTableC, with element 0 holding the total.
    ''' </summary>
    Public Sub sPCLSJCount(ByRef wkPTable As tprnTBL())
        Dim cnt As Integer
        Dim iKlass As Integer

        ' Both tables are reset before the early exit so a previous result never survives a new
        ' call.
        ReDim WKPrnTable(1)
        ReDim WKPrnTableC(1)
        WKPrnTable(0).iNum = 0
        WKPrnTableC(0).iNum = 0

        Dim kcnt As Integer
        Dim intMAX As Integer
        Dim gcnt As Integer
        Dim i As Integer
        Dim cntW As Integer
        Dim maxW As Integer, pointZ As Integer
        Dim kintDay As Integer, jntHour As Integer
        Dim kintJyugyo As Integer, kintSJyugyo As Integer
        cntW = 0
        ' An empty list leaves WKPrnTable and WKPrnTableC with a count of 0.
        If wkPTable(0).iNum <= 0 Then
            Exit Sub
        End If
        For i = 1 To wkPTable(0).iNum
            iKlass = wkPTable(i).iNum
            kcnt = 0
            maxW = 0
            ' Every slot from day 1..gintDay and hour 1..gintHour is checked separately, and kcnt
            ' is cleared after each slot.
            For kintDay = 1 To gintDay
                For jntHour = 1 To gintHour
                    For kintJyugyo = 1 To gintJyugyo
                        ' A regular lesson counts once for each of its (day, hour) pairs that
                        ' equals the current slot.
                        If JUGYO(kintJyugyo).CRLT(0).intC = iKlass Then
                            intMAX = JUGYO(kintJyugyo).numMAX
                            gcnt = 1
                            While gcnt <= intMAX
                                If kintDay = JUGYO(kintJyugyo).intDnum(gcnt) And jntHour = JUGYO(kintJyugyo).intHnum(gcnt) Then
                                    kcnt = kcnt + 1
                                End If
                                gcnt = gcnt + 1
                            End While
                        End If

                    Next

                    ' For each elective group, pointZ records the first of the group's time
                    ' entries at this slot that the ID is flagged ○ for.
                    For kintSJyugyo = 1 To gintSJyugyo
                        pointZ = 0
                        For cnt = 1 To Sentaku(kintSJyugyo).intCRLTMAX
                            If Sentaku(kintSJyugyo).CRLT(cnt).intC = iKlass Then
                                For gcnt = 1 To Sentaku(kintSJyugyo).numMAX
                                    If kintDay = Sentaku(kintSJyugyo).intDnum(gcnt) And jntHour = Sentaku(kintSJyugyo).intHnum(gcnt) And Mid(Sentaku(kintSJyugyo).CRLT(cnt).jFlg, gcnt, 1) = "○" Then
                                        pointZ = gcnt
                                        ' The GoTo leaves both inner loops at the first match, so
                                        ' one group adds to the count at most once per slot.
                                        GoTo enb
                                    End If
                                Next gcnt
                            End If
                        Next
enb:
                        ' Counts every member of the group flagged ○ at that time entry, not only
                        ' members belonging to this ID.
                        If pointZ > 0 Then
                            For cnt = 1 To Sentaku(kintSJyugyo).intCRLTMAX
                                If Mid(Sentaku(kintSJyugyo).CRLT(cnt).jFlg, pointZ, 1) = "○" Then

                                    kcnt = kcnt + 1

                                End If
                            Next
                        End If
                    Next
                    ' maxW keeps the largest per-slot count, so rows cover the busiest slot.
                    If kcnt > maxW Then 'Check Lesson Max Koma
                        maxW = kcnt
                    End If
                    kcnt = 0
                Next
            Next
            If maxW > 0 Then
                ' The tables grow once per ID, keeping one spare element past the last row. For
                ' example, maxW = 2 for ID 7 appends (7, 1) and (7, 2).
                ReDim Preserve WKPrnTable(cntW + maxW + 1)
                ReDim Preserve WKPrnTableC(cntW + maxW + 1)
                For kintJyugyo = 1 To maxW
                    cntW = cntW + 1
                    WKPrnTable(cntW).iNum = iKlass
                    WKPrnTableC(cntW).iNum = iKlass
                    WKPrnTable(cntW).iCNT = kintJyugyo
                    WKPrnTableC(cntW).iCNT = kintJyugyo
                Next
            Else
                ' An ID with no lessons still gets a single row so it appears in the printout.
                cntW = cntW + 1
                ReDim Preserve WKPrnTable(cntW + 1)
                ReDim Preserve WKPrnTableC(cntW + 1)

                WKPrnTable(cntW).iNum = iKlass
                WKPrnTableC(cntW).iNum = iKlass
                WKPrnTable(cntW).iCNT = 1
                WKPrnTableC(cntW).iCNT = 1

            End If
            maxW = 0
        Next
        ' Element 0 carries the row count that callers loop to.
        WKPrnTable(0).iNum = cntW
        WKPrnTableC(0).iNum = cntW
    End Sub

    ''' <summary>
    ''' Same row building as sPCLSJCount, but it matches CRLT(...).intL and fills only WKPrnTable.
    ''' </summary>
    Public Sub sPLSNJCount(ByRef wkPTable As tprnTBL())
        Dim cnt As Integer
        Dim iKlass As Integer

        ReDim WKPrnTable(1)
        WKPrnTable(0).iNum = 0

        Dim kcnt As Integer
        Dim intMAX As Integer
        Dim gcnt As Integer
        Dim i As Integer
        Dim cntW As Integer
        Dim maxW As Integer, pointZ As Integer
        Dim kintDay As Integer, jntHour As Integer
        Dim kintJyugyo As Integer, kintSJyugyo As Integer
        cntW = 0
        If wkPTable(0).iNum <= 0 Then
            Exit Sub
        End If
        For i = 1 To wkPTable(0).iNum
            iKlass = wkPTable(i).iNum
            kcnt = 0
            maxW = 0
            For kintDay = 1 To gintDay
                For jntHour = 1 To gintHour
                    For kintJyugyo = 1 To gintJyugyo
                        ' Regular lessons are matched on CRLT(0).intL.
                        If JUGYO(kintJyugyo).CRLT(0).intL = iKlass Then
                            intMAX = JUGYO(kintJyugyo).numMAX
                            gcnt = 1
                            While gcnt <= intMAX
                                If kintDay = JUGYO(kintJyugyo).intDnum(gcnt) And jntHour = JUGYO(kintJyugyo).intHnum(gcnt) Then
                                    kcnt = kcnt + 1
                                End If
                                gcnt = gcnt + 1
                            End While
                        End If

                    Next

                    For kintSJyugyo = 1 To gintSJyugyo
                        pointZ = 0
                        For cnt = 1 To Sentaku(kintSJyugyo).intCRLTMAX
                            ' Elective members are matched on intL, and all ○-flagged members at
                            ' the found entry are counted.
                            If Sentaku(kintSJyugyo).CRLT(cnt).intL = iKlass Then
                                For gcnt = 1 To Sentaku(kintSJyugyo).numMAX
                                    If kintDay = Sentaku(kintSJyugyo).intDnum(gcnt) And jntHour = Sentaku(kintSJyugyo).intHnum(gcnt) And Mid(Sentaku(kintSJyugyo).CRLT(cnt).jFlg, gcnt, 1) = "○" Then
                                        pointZ = gcnt
                                        GoTo enb
                                    End If
                                Next gcnt
                            End If
                        Next
enb:
                        If pointZ > 0 Then
                            For cnt = 1 To Sentaku(kintSJyugyo).intCRLTMAX
                                If Mid(Sentaku(kintSJyugyo).CRLT(cnt).jFlg, pointZ, 1) = "○" Then

                                    kcnt = kcnt + 1

                                End If
                            Next
                        End If
                    Next
                    If kcnt > maxW Then 'Check Lesson Max Koma
                        maxW = kcnt
                    End If
                    kcnt = 0
                Next
            Next
            If maxW > 0 Then
                For kintJyugyo = 1 To maxW
                    cntW = cntW + 1
                    ' The array grows by one element per row, keeping a spare element past the
                    ' last row.
                    ReDim Preserve WKPrnTable(cntW + 1)
                    WKPrnTable(cntW).iNum = iKlass
                    WKPrnTable(cntW).iCNT = kintJyugyo
                Next
            Else
                cntW = cntW + 1
                ReDim Preserve WKPrnTable(cntW + 1)
                WKPrnTable(cntW).iNum = iKlass
                WKPrnTable(cntW).iCNT = 1

            End If
            maxW = 0
        Next
        ' Element 0 holds the number of rows written.
        WKPrnTable(0).iNum = cntW
    End Sub

    ''' <summary>
    ''' Same row building as sPLSNJCount, but it matches CRLT(...).intR.
    ''' </summary>
    Public Sub sPROMJCount(ByRef wkPTable As tprnTBL())
        Dim cnt As Integer
        Dim iKlass As Integer

        ReDim WKPrnTable(1)
        WKPrnTable(0).iNum = 0

        Dim kcnt As Integer
        Dim intMAX As Integer
        Dim gcnt As Integer
        Dim i As Integer
        Dim cntW As Integer
        Dim maxW As Integer, pointZ As Integer
        Dim kintDay As Integer, jntHour As Integer
        Dim kintJyugyo As Integer, kintSJyugyo As Integer
        cntW = 0
        If wkPTable(0).iNum <= 0 Then
            Exit Sub
        End If
        For i = 1 To wkPTable(0).iNum
            iKlass = wkPTable(i).iNum
            kcnt = 0
            maxW = 0
            For kintDay = 1 To gintDay
                For jntHour = 1 To gintHour
                    For kintJyugyo = 1 To gintJyugyo
                        ' Regular lessons are matched on CRLT(0).intR.
                        If JUGYO(kintJyugyo).CRLT(0).intR = iKlass Then
                            intMAX = JUGYO(kintJyugyo).numMAX
                            gcnt = 1
                            While gcnt <= intMAX
                                If kintDay = JUGYO(kintJyugyo).intDnum(gcnt) And jntHour = JUGYO(kintJyugyo).intHnum(gcnt) Then
                                    kcnt = kcnt + 1
                                End If
                                gcnt = gcnt + 1
                            End While
                        End If

                    Next

                    For kintSJyugyo = 1 To gintSJyugyo
                        pointZ = 0
                        For cnt = 1 To Sentaku(kintSJyugyo).intCRLTMAX
                            ' Elective members are matched on intR before the ○ flags at that time
                            ' entry are counted.
                            If Sentaku(kintSJyugyo).CRLT(cnt).intR = iKlass Then
                                For gcnt = 1 To Sentaku(kintSJyugyo).numMAX
                                    If kintDay = Sentaku(kintSJyugyo).intDnum(gcnt) And jntHour = Sentaku(kintSJyugyo).intHnum(gcnt) And Mid(Sentaku(kintSJyugyo).CRLT(cnt).jFlg, gcnt, 1) = "○" Then
                                        pointZ = gcnt
                                        GoTo enb
                                    End If
                                Next gcnt
                            End If
                        Next
enb:
                        If pointZ > 0 Then
                            For cnt = 1 To Sentaku(kintSJyugyo).intCRLTMAX
                                If Mid(Sentaku(kintSJyugyo).CRLT(cnt).jFlg, pointZ, 1) = "○" Then

                                    kcnt = kcnt + 1

                                End If
                            Next
                        End If
                    Next
                    If kcnt > maxW Then 'Check Lesson Max Koma
                        maxW = kcnt
                    End If
                    kcnt = 0
                Next
            Next
            If maxW > 0 Then
                For kintJyugyo = 1 To maxW
                    cntW = cntW + 1
                    ' The array grows one element per row, as in sPLSNJCount.
                    ReDim Preserve WKPrnTable(cntW + 1)
                    WKPrnTable(cntW).iNum = iKlass
                    WKPrnTable(cntW).iCNT = kintJyugyo
                Next
            Else
                cntW = cntW + 1
                ReDim Preserve WKPrnTable(cntW + 1)
                WKPrnTable(cntW).iNum = iKlass
                WKPrnTable(cntW).iCNT = 1

            End If
            maxW = 0
        Next
        ' The row total goes to element 0 for the caller.
        WKPrnTable(0).iNum = cntW
    End Sub

End Module

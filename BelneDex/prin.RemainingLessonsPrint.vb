' Renders the remaining-pieces (残り駒) list onto one PrintPageEventArgs page: a title and headings,
' one row per NOKORI entry, then a grand total and an optional comment line. prnNokoriKeka reads
' all its data from module-level state. Each NOKORI row points into Sentaku or JUGYO for the
' lesson name, and into Teach, Lesson, Class_Renamed and Room for the four name columns.
' gintprnRYAKU picks both the column spacing and which name variant is printed. Position, font and
' brush live in the shared PrintXY, PFont and PBrush, which prnInit, NewPage and the prn*ColorSet
' helpers also use; prnInit must return 0 before any drawing, and sEndDOC closes the job only for
' real printing.
Imports System.Drawing.Printing

Partial Module prin


#Region "印刷"
    '******************************************************************************
    '　機能　　　　 : 残り駒の印刷
    '****************************************************************************/
    Public Sub prnNokoriKeka(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef ViewPage As Integer)

        ' s walks the NOKORI entries from 1, and X is the page's Graphics that every DrawString
        ' below draws on.
        Dim s As Integer
        Dim X As System.Drawing.Graphics

        X = PPEV.Graphics
        ' Any run-time error from here on jumps to prnError, which shows printErr and ends the
        ' routine; the Graphics fetch above runs before this handler is installed.
        On Error GoTo prnError
        ' The page counter restarts at 1 on each call, and the report's font size gintRFontSize
        ' becomes the shared gintIFontSize that every PFont rebuild below reads.
        gintPrintPage = 1
        gintIFontSize = gintRFontSize

        Dim ret As Integer
        ' A nonzero result from prnInit ends the routine before anything is drawn, so no header,
        ' rows or totals appear.
        ret = prnInit(PPEV)
        If ret <> 0 Then Exit Sub

        ' The font keeps the family and style already in PFont and only its size changes; for
        ' example, gintIFontSize 10 with PMRacio 1.5 gives a 15-point font.
        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
        Dim i As Integer

        ' i is the row index on the current page: each row's Y is gintzahyoY * i, each column's X
        ' is a multiple of gintzahyoX, and both are then shifted by kaishiSNG.
        i = 0

        PBrush = Brushes.Black

        PrintXY.X = gintzahyoX
        PrintXY.Y = gintzahyoY * i
        PrintXY = PrintXY + kaishiSNG
        X.DrawString("＜残り駒＞", PFont, PBrush, PrintXY.X, PrintXY.Y)
        ' The page number sits two thirds of the way across the width left after the left margin,
        ' then moves right by that margin. Margins are in hundredths of an inch and 0.254 scales
        ' them to millimetres. With a width of 827 and a left margin of 100, the margin becomes
        ' 25.4, (827 - 25.4) / 3 * 2 = 534.4, and X is 559.8.
        PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 3 * 2 + PPEV.PageSettings.Margins.Left * 0.254
        PrintXY.Y = gintzahyoY * i
        PrintXY = PrintXY + kaishiSNG
        ' The first page shows gintPrintPage when printing and a literal 1 otherwise; because
        ' gintPrintPage was just set to 1, both branches print the same number here.
        If gintPrinter = True Then
            X.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
        Else
            X.DrawString(1 & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If

        ' Row 1 holds the column headings, so data rows start at row 2.
        i = i + 1
        PrintXY.X = gintzahyoX * 0
        PrintXY.Y = gintzahyoY * i
        PrintXY = PrintXY + kaishiSNG
        X.DrawString("授業ＩＤ", PFont, PBrush, PrintXY.X, PrintXY.Y)
        PrintXY.X = gintzahyoX * 8
        PrintXY.Y = gintzahyoY * i
        PrintXY = PrintXY + kaishiSNG
        X.DrawString("選択授業", PFont, PBrush, PrintXY.X, PrintXY.Y)

        ' gintprnRYAKU selects the layout. Value 0 spaces the teacher, subject, class and room
        ' columns 8 units apart from 16 to 40, value 1 spaces them 5 apart (16 to 31), and value 2
        ' spaces them 4 apart (16 to 28). Any other value draws none of these four headings, and
        ' the matching data columns below are skipped as well.
        Select Case gintprnRYAKU
            Case 0
                PrintXY.X = gintzahyoX * 16
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("先生名　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 24
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("科目名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 32
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("クラス名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 40
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("教室名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Case 1
                PrintXY.X = gintzahyoX * 16
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("先生名　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 21
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("科目名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 26
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("クラス名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 31
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("教室名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Case 2
                PrintXY.X = gintzahyoX * 16
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("先生名　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 20
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("科目名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 24
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("クラス名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 28
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("教室名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
        End Select

        ' NOKORI(0).intNum holds the entry count and entries are numbered from 1; with a count of
        ' 0 the loop body never runs and the report goes straight to the total line.
        For s = 1 To NOKORI(0).intNum

            ' A new page is requested once i reaches gintprnRowALL - 3, which keeps the last rows
            ' free for the total and comment. With gintprnRowALL 40, the check at i = 36 passes,
            ' so row 37 is the last data row, the total lands on row 38 and the comment on row 39.
            If (gintprnRowALL - 3) <= i Then
                NewP = NewPage(PPEV, X)
                ' When NewPage returns False during real printing, the routine stops only if a
                ' page range is selected and gintPrintPage has passed gintPrintToPage; otherwise
                ' it falls through and redraws the header. For non-printer output, a False result
                ' returns at once, with no total line.
                If NewP = False And gintPrinter = True Then
                    If gintPrintRange = PrintRange.SomePages Then   '特定ページの時
                        If gintPrintPage > gintPrintToPage Then
                            Exit Sub
                        End If
                    End If
                ElseIf NewP = False Then
                    Exit Sub
                End If
                ' After NewPage the font is rebuilt from gintIFontSize and PMRacio, the brush is
                ' reset to black and i goes back to 0. This lets the new page's title, page number
                ' and headings repeat the first page's layout.
                PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)

                PBrush = Brushes.Black
                i = 0
                PrintXY.X = gintzahyoX
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("＜残り駒＞", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 3 * 2 + PPEV.PageSettings.Margins.Left * 0.254
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                If gintPrinter = True Then
                    X.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                Else
                    ' Continuation pages print gintPrintPage in both branches, so the number shown
                    ' is whatever that shared counter holds after NewPage.
                    X.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If

                i = i + 1
                PrintXY.X = gintzahyoX * 0
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("授業ＩＤ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 8
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                X.DrawString("選択授業", PFont, PBrush, PrintXY.X, PrintXY.Y)

                Select Case gintprnRYAKU
                    Case 0
                        PrintXY.X = gintzahyoX * 16
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        X.DrawString("先生名　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = gintzahyoX * 24
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        X.DrawString("科目名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = gintzahyoX * 32
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        X.DrawString("クラス名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = gintzahyoX * 40
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        X.DrawString("教室名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Case 1
                        PrintXY.X = gintzahyoX * 16
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        X.DrawString("先生名　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = gintzahyoX * 21
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        X.DrawString("科目名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = gintzahyoX * 26
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        X.DrawString("クラス名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = gintzahyoX * 31
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        X.DrawString("教室名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Case 2
                        PrintXY.X = gintzahyoX * 16
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        X.DrawString("先生名　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = gintzahyoX * 20
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        X.DrawString("科目名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = gintzahyoX * 24
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        X.DrawString("クラス名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = gintzahyoX * 28
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        X.DrawString("教室名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                End Select
            End If

            ' The row index advances before each entry, so the first entry after a header lands on
            ' row 2.
            i = i + 1
            ' Ktype 1 marks an entry with subject selection: its name comes from
            ' Sentaku(intNum).JName at position intJ, and a second column shows the Sentaku name.
            ' Any other Ktype is treated as no selection and reads JUGYO(intNum) instead.
            If NOKORI(s).Ktype = 1 Then   '1:科目選択あり0:なし
                PBrush = Brushes.Black
                PrintXY.X = gintzahyoX * 0
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                ' prnJColorSet receives the class, room, subject and teacher indices stored in
                ' CRLT(intJ) for this selection, and runs on the same Graphics before the lesson
                ' name is drawn.
                prnJColorSet(X, Sentaku(NOKORI(s).intNum).CRLT(NOKORI(s).intJ).intC, Sentaku(NOKORI(s).intNum).CRLT(NOKORI(s).intJ).intR, Sentaku(NOKORI(s).intNum).CRLT(NOKORI(s).intJ).intL, Sentaku(NOKORI(s).intNum).CRLT(NOKORI(s).intJ).intT)
                X.DrawString(Trim(Sentaku(NOKORI(s).intNum).JName(NOKORI(s).intJ)), PFont, PBrush, PrintXY.X, PrintXY.Y)

                PrintXY.X = gintzahyoX * 8
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                ' Column 8, the selection name, appears only for Ktype 1 entries; rows without
                ' selection leave it blank.
                prnSColorSet(X, NOKORI(s).intNum)
                X.DrawString(Trim(Sentaku(NOKORI(s).intNum).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                ' Each name column calls its own prn*ColorSet with the entry's index before
                ' drawing. Layout 0 prints strName, layout 1 strName1 and layout 2 strName2 of
                ' Teach, Lesson, Class_Renamed and Room, matching the spacing chosen for the
                ' headings.
                Select Case gintprnRYAKU
                    Case 0
                        PrintXY.X = gintzahyoX * 16
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnTColorSet(X, NOKORI(s).intT)
                        X.DrawString(Trim(Teach(NOKORI(s).intT).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 24
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnLColorSet(X, NOKORI(s).intL)
                        X.DrawString(Trim(Lesson(NOKORI(s).intL).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 32
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnCColorSet(X, NOKORI(s).intC)
                        X.DrawString(Trim(Class_Renamed(NOKORI(s).intC).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 40
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnRColorSet(X, NOKORI(s).intR)
                        X.DrawString(Trim(Room(NOKORI(s).intR).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Case 1
                        PrintXY.X = gintzahyoX * 16
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnTColorSet(X, NOKORI(s).intT)
                        X.DrawString(Trim(Teach(NOKORI(s).intT).strName1), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 21
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnLColorSet(X, NOKORI(s).intL)
                        X.DrawString(Trim(Lesson(NOKORI(s).intL).strName1), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 26
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnCColorSet(X, NOKORI(s).intC)
                        X.DrawString(Trim(Class_Renamed(NOKORI(s).intC).strName1), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 31
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnRColorSet(X, NOKORI(s).intR)
                        X.DrawString(Trim(Room(NOKORI(s).intR).strName1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Case 2
                        PrintXY.X = gintzahyoX * 16
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnTColorSet(X, NOKORI(s).intT)
                        X.DrawString(Trim(Teach(NOKORI(s).intT).strName2), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 20
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnLColorSet(X, NOKORI(s).intL)
                        X.DrawString(Trim(Lesson(NOKORI(s).intL).strName2), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 24
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnCColorSet(X, NOKORI(s).intC)
                        X.DrawString(Trim(Class_Renamed(NOKORI(s).intC).strName2), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 28
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnRColorSet(X, NOKORI(s).intR)
                        X.DrawString(Trim(Room(NOKORI(s).intR).strName2), PFont, PBrush, PrintXY.X, PrintXY.Y)
                End Select
                ' The brush goes back to black after every row, so the next row, or the total line
                ' after the loop, starts from black.
                PBrush = Brushes.Black
            Else    '科目選択なし
                PrintXY.X = gintzahyoX * 0
                PrintXY.Y = gintzahyoY * i
                PrintXY = PrintXY + kaishiSNG
                ' Rows without selection always take their color indices from CRLT(0) of the JUGYO
                ' entry, since there is no intJ to index by.
                prnJColorSet(X, JUGYO(NOKORI(s).intNum).CRLT(0).intC, JUGYO(NOKORI(s).intNum).CRLT(0).intR, JUGYO(NOKORI(s).intNum).CRLT(0).intL, JUGYO(NOKORI(s).intNum).CRLT(0).intT)
                X.DrawString(Trim(JUGYO(NOKORI(s).intNum).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                ' These are the same column positions and name variants as the selection branch,
                ' so both kinds of row line up under one set of headings.
                Select Case gintprnRYAKU
                    Case 0
                        PrintXY.X = gintzahyoX * 16
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnTColorSet(X, NOKORI(s).intT)
                        X.DrawString(Trim(Teach(NOKORI(s).intT).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 24
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnLColorSet(X, NOKORI(s).intL)
                        X.DrawString(Trim(Lesson(NOKORI(s).intL).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 32
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnCColorSet(X, NOKORI(s).intC)
                        X.DrawString(Trim(Class_Renamed(NOKORI(s).intC).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 40
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnRColorSet(X, NOKORI(s).intR)
                        X.DrawString(Trim(Room(NOKORI(s).intR).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Case 1
                        PrintXY.X = gintzahyoX * 16
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnTColorSet(X, NOKORI(s).intT)
                        X.DrawString(Trim(Teach(NOKORI(s).intT).strName1), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 21
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnLColorSet(X, NOKORI(s).intL)
                        X.DrawString(Trim(Lesson(NOKORI(s).intL).strName1), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 26
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnCColorSet(X, NOKORI(s).intC)
                        X.DrawString(Trim(Class_Renamed(NOKORI(s).intC).strName1), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 31
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnRColorSet(X, NOKORI(s).intR)
                        X.DrawString(Trim(Room(NOKORI(s).intR).strName1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Case 2
                        PrintXY.X = gintzahyoX * 16
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnTColorSet(X, NOKORI(s).intT)
                        X.DrawString(Trim(Teach(NOKORI(s).intT).strName2), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 20
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnLColorSet(X, NOKORI(s).intL)
                        X.DrawString(Trim(Lesson(NOKORI(s).intL).strName2), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 24
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnCColorSet(X, NOKORI(s).intC)
                        X.DrawString(Trim(Class_Renamed(NOKORI(s).intC).strName2), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 28
                        PrintXY.Y = gintzahyoY * i
                        PrintXY = PrintXY + kaishiSNG
                        prnRColorSet(X, NOKORI(s).intR)
                        X.DrawString(Trim(Room(NOKORI(s).intR).strName2), PFont, PBrush, PrintXY.X, PrintXY.Y)
                End Select
                PBrush = Brushes.Black
            End If
        Next
        ' The total line is written one row below the last entry with no page-break check; the
        ' three rows reserved by the break test leave room for it and the comment.
        i = i + 1
        PrintXY.X = gintzahyoX * 4
        PrintXY.Y = gintzahyoY * i
        PrintXY = PrintXY + kaishiSNG

        ' The label starts at column 4 and its value at column 14 on the same row.
        X.DrawString("残り駒の総合計数", PFont, PBrush, PrintXY.X, PrintXY.Y)

        PrintXY.X = gintzahyoX * 14
        PrintXY.Y = gintzahyoY * i
        PrintXY = PrintXY + kaishiSNG
        ' The printed total comes from gintNOKORI, not from counting the rows drawn above.
        X.DrawString(CStr(gintNOKORI), PFont, PBrush, PrintXY.X, PrintXY.Y)

        ' When gintCMTFlg is 1, the comment gstrCMT goes on the next row at the left edge plus
        ' kaishiSNG, always in black.
        If gintCMTFlg = 1 Then
            i = i + 1
            PrintXY.X = 0
            PrintXY.Y = gintzahyoY * i
            PrintXY = PrintXY + kaishiSNG

            X.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        End If
        ' Only real printing ends the document through sEndDOC and announces completion; other
        ' output returns with nothing further.
        If gintPrinter = True Then
            sEndDOC(PPEV)
            MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        End If
        ' Exit Sub keeps a normal finish from running into the error handler below.
        Exit Sub
prnError:
        ' Errors are reported with the shared printErr text under a printer-error title, and the
        ' routine then ends without calling sEndDOC.
        MsgBox(printErr, MsgBoxStyle.OkOnly, "プリンタエラー")


    End Sub
#End Region

End Module

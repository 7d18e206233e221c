' Prints weekly timetable grids, one per teacher, onto a print page, with each cell showing the
' lessons for that day and period. The routine counts how many text rows each cell needs from
' gintTPflg and sizes the layout with SPrnDispSize. Then, for each teacher listed in
' WKintPrnOptTeach, it lets FprnDispPage position the table. It draws the headings, the grid, the
' cells, the diagonal marks and a line with the total hours. Module-level drawing state (PFont,
' PBrush, PrintXY and the gint* settings) is shared with the helper routines; fonts are swapped
' and restored around each part. The routine ends with sEndDOC, and a retry/cancel handler catches
' errors raised while drawing.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Partial Module prin2
    ''' <summary>
    ''' Draws every selected teacher's table onto PPEV's page, replacing PFont several times along
    ''' the way and restoring its size after each teacher.
    ''' </summary>
    Public Sub prnTeaKekaDispC(ByRef PPEV As PrintPageEventArgs, ByRef ViewPage As Integer)


        Dim Ew As Single
        Dim sen As Integer
        Dim Di As Integer
        Dim Hj As Integer
        Dim page, eY, eX As Integer
        Dim t1, t2, Date1 As Integer
        Dim starT As Integer
        Dim i As Integer
        Dim Dh As Integer
        Dim j As Integer
        Dim jugyoNum, KKKNum As Integer
        Dim Hn As Integer
        Dim Farst As Integer
        Dim Tnum1, Dn As Integer
        Dim FaceGrf As Graphics
        Dim Zenki As Integer
        Dim Koki As Integer
        Dim sgmStar As String
        Dim intSENszFlg As Integer
        Dim c1, c2 As Integer
        Dim c As Integer
        'Err Handling
        FaceGrf = PPEV.Graphics
        On Error GoTo printErr
        Ew = PFont.Size
        gintPrintPage = 1
        ' sen becomes the number of gintTPflg(1..4) entries above zero, which is the number of
        ' text rows per cell. A true comparison is -1 in VB, so subtracting it adds one; for
        ' example, flags 1,2,0,3 give sen = 3.
        sen = 0
        '2段枠
        For i = 1 To 4 : sen = sen - (gintTPflg(i) > 0)
        Next i

        ' The layout is sized from the row count before any teacher is drawn, because every cell
        ' height below is gintzahyoY * sen + 2.
        SPrnDispSize(PPEV, sen, 2)

        page = 0 ' ページ(縦)
        Dim line As Integer
        ' Drawing starts at the top margin. eY then moves down through the title rows, and every
        ' later Y coordinate is measured from it.
        eY = PPEV.PageSettings.Margins.Top
        eX = 0

        ' Entry 0 of WKintPrnOptTeach holds the count of selected teachers. Entries 1 to that
        ' count each hold a teacher index, so a count of 0 skips all tables.
        If WKintPrnOptTeach(0).iNum > 0 Then
            For Di = 1 To WKintPrnOptTeach(0).iNum
                ' line is the teacher index used for Teach, InTeach2020 and HnTeach2020 and in the
                ' Sentaku CRLT matches.
                line = WKintPrnOptTeach(Di).iNum
                ' FprnDispPage is given the row count, the position in the list and the layout
                ' variables. When it returns 0, no further teachers are drawn.
                If FprnDispPage(PPEV, sen, Di, page, eY, Date1, eX, Zenki, Koki) = 0 Then Exit For
                FaceGrf = PPEV.Graphics
                If page = 0 Then
                    ' With a page width of 827 and gintRPriterYokoyo of 10, the doubled term is
                    ' about 78.74, so the title starts at (827 - 78.74) / 6 + 78.74, about 203.4.
                    PrintXY.X = (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2) / 6 + gintRPriterYokoyo / 0.254 * 2
                    PrintXY.Y = eY
                    PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
Retry1:
                    ' The title font shrinks by a fifth until the title's character count times
                    ' the font size fits in 80% of the page width. For example, 40 characters at
                    ' size 20 on width 827 gives 800, which is over 661.6, so the size drops to 16
                    ' and 640 fits. An empty title never shrinks.
                    If Len(gstrTitles) * PFont.Size * 1.0 > PPEV.PageBounds.Width * 0.8 Then
                        PFont = New Font(PFont.FontFamily, PFont.Size * 0.8F, PFont.Style)
                        GoTo Retry1
                    End If
                    ' The fitted title size is kept so that the totals line can later be drawn at
                    ' the same size.
                    gHEADFontSize = PFont.Size
                    ' The shared title is drawn here only when gintKobetu is 0; with gintKobetu at
                    ' 1, each teacher's table gets its own title further down. In both cases, a
                    ' nonzero gintNNoPage hides the title unless gintNNoPageN is also set.
                    If gintKobetu = 0 Then
                        If gintNNoPage = 0 Or
                            (gintNNoPage <> 0 And gintNNoPageN <> 0) Then
                            FaceGrf.DrawString(gstrTitles, PFont, PBrush,
                                PrintXY.X, PrintXY.Y)
                        End If
                    End If
                    ' The page label uses half the base font size and is placed at four fifths of
                    ' the printable width; with the numbers above, that is about 677.3.
                    PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio * 0.5F, PFont.Style)
                    PrintXY.X = (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2) / 5 * 4 + gintRPriterYokoyo / 0.254 * 2
                    PrintXY.Y = eY
                    If gintPrinter Then
                        If gintNNoPage = 0 Or
                            (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                            FaceGrf.DrawString(gintPrintPage & "ページ", PFont, PBrush,
                                 PrintXY.X, PrintXY.Y)
                        End If
                    Else
                        If gintNNoPage = 0 Or
                            (gintNNoPage <> 0 And gintNNoPageP <> 0) Then
                            FaceGrf.DrawString(gintPrintPage & "ページ", PFont, PBrush,
                                 PrintXY.X, PrintXY.Y)
                        End If
                    End If

                    ' A multi-row cell layout reserves a full row height below the headings, while
                    ' a single-row layout reserves only half of one.
                    If sen > 1 Then
                        eY = eY + gintzahyoY
                    Else
                        eY = eY + gintzahyoY / 2 + 0
                    End If

                    PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)

                End If
                ' The grid is drawn from the left edge Date1 and one row below eY. Cells are
                ' gintzahyoX * gintLetters + 2 wide and gintzahyoY * sen + 2 high.
                senDraw2(PPEV, Date1, eY + gintzahyoY, gintPrnDmax, gintPrnHmax,
                    gintzahyoX * gintLetters + 2, gintzahyoY * sen + 2)
                ' In per-teacher mode, the title goes one row above this table.
                If gintKobetu = 1 And
                    (gintNNoPage = 0 Or
                    (gintNNoPage <> 0 And gintNNoPageN <> 0)) Then
                    PrintXY.X = Date1 + gintzahyoX
                    PrintXY.Y = eY - gintzahyoY
                    FaceGrf.DrawString(gstrTitles, PFont, PBrush,
                           PrintXY.X, PrintXY.Y)
                End If
                PrintXY.X = Date1 + gintzahyoX
                PrintXY.Y = eY
                ' c adds a third of a row as top padding when three quarters of a row is taller
                ' than the font plus 2. For example, gintzahyoY = 30 and gintIFontSize = 12 give
                ' 22.5 > 14, so c = 10 (9.9 rounded on conversion to Integer). A row of 15 with
                ' font 10 gives 11.25 < 12, so c = 0.
                If gintzahyoY * 0.75 > gintIFontSize * 1 + 2 Then
                    c = gintzahyoY * 0.33
                Else
                    c = 0
                End If

                ' The caption needs more than 17 character widths across the day columns; for
                ' example, 3 letters times 6 days is 18. After the caption, X moves to 9.5 columns
                ' right of Date1, where the name label starts.
                If gintLetters * gintPrnDmax > 17 And
                    (gintNNoPage = 0) Then
                    FaceGrf.DrawString("<先生の時間割>", PFont,
                      PBrush, PrintXY.X, PrintXY.Y)
                    PrintXY.X = Date1 + gintzahyoX * 0.5
                    PrintXY.X =
                        PrintXY.X + gintzahyoX * 9
                    PrintXY.Y = eY
                End If
                '氏名表示----------------------------------------------------------
                If gintLetters * gintPrnDmax > 7 Then


                    ' When the name label is suppressed, full-width spaces are drawn instead. The
                    ' teacher name still starts four columns further right either way.
                    If gintNNoPage = 0 Or
                        (gintNNoPage <> 0 And gintNNoPageT <> 0) Then
                        FaceGrf.DrawString("先生名  ", PFont,
                            PBrush, PrintXY.X, PrintXY.Y)
                    Else
                        FaceGrf.DrawString("　　　  ", PFont,
                            PBrush, PrintXY.X, PrintXY.Y)
                    End If
                    PrintXY.X =
                    PrintXY.X + gintzahyoX * 4
                End If

                ' prnTColorSet sets the drawing colour for this teacher before the name is drawn.
                prnTColorSet(FaceGrf, line)
                ' gintprnRYAKUM chooses which of the three stored names is printed; any value
                ' other than 0, 1 or 2 prints no name.
                Select Case gintprnRYAKUM
                    Case 0
                        FaceGrf.DrawString(
                            Trim(Teach(line).strName), PFont,
                            PBrush, PrintXY.X, PrintXY.Y)
                    Case 1
                        FaceGrf.DrawString(
                            Trim(Teach(line).strName1), PFont,
                            PBrush, PrintXY.X, PrintXY.Y)
                    Case 2
                        FaceGrf.DrawString(
                            Trim(Teach(line).strName2), PFont,
                            PBrush, PrintXY.X, PrintXY.Y)
                End Select
                ' Column 0 is the hour-label column, so day Dn starts one cell width per day to
                ' the right. With Date1 = 50 and a cell width of 38, day 2 starts at 127.
                For Dn = 1 To gintPrnDmax
                    PrintXY.X = Date1 +
                                Dn * (gintzahyoX * gintLetters + 2) + 1

                    If sen > 1 Then
                        PrintXY.Y = gintzahyoY * 2 +
                                 2 + eY
                    Else
                        PrintXY.Y = gintzahyoY +
                                 2 + eY + c
                    End If
                    sYoubiDate(FaceGrf, Dn)
                Next Dn

                ' Each hour label sits in the label column, down one cell height per period. With
                ' a cell height of 47, eY = 100, gintzahyoY = 15 and sen > 1, period 1 is at 47 +
                ' 100 + 30 + 1 = 178.
                For Hj = 1 To gintPrnHmax
                    PrintXY.X = Date1 +
                               gintzahyoX * 0.35 * gintLetters
                    If sen > 1 Then
                        PrintXY.Y =
                        (gintzahyoY * sen + 2) * Hj +
                        eY + gintzahyoY * 2 + 1
                    Else
                        PrintXY.Y =
                        (gintzahyoY * sen + 2) * Hj +
                        eY + gintzahyoY + 1 + c
                    End If

                    FaceGrf.DrawString(
                        Trim(gstrHour(Hj)), PFont, PBrush,
                        PrintXY.X, PrintXY.Y)
                Next Hj

                ' Only the first entry of each cell's intNum, intKnum and intHOPT arrays is read
                ' here. Of the intNum array, entry 0 is used as well, to decide whether the cell
                ' is counted in the totals.
                For Dn = 1 To gintPrnDmax
                    For Hn = 1 To gintPrnHmax
                        Farst = (Dn - 1) * 8 + Hn

                        ' An intHOPT(1) value above 29 sends the cell through the Sentaku tables
                        ' instead of the Jugyo and Lesson tables. The same flag also selects the
                        ' first argument of sItteModosiTZN.
                        If InTeach2020(line).DDHH(Dn)(Hn).intHOPT(1) > 29 Then
                            intSENszFlg = 1
                        Else
                            intSENszFlg = 0
                        End If

                        jugyoNum = InTeach2020(line).DDHH(Dn)(Hn).intNum(1)
                        Tnum1 = InTeach2020(line).DDHH(Dn)(Hn).intKnum(1)

                        ' A cell is drawn only when fintCMPInHnDDHH returns nonzero for the
                        ' teacher's InTeach2020 and HnTeach2020 entries at this day and period.
                        ' When it returns zero, the cell stays empty, has no star and is not
                        ' counted.
                        KKKNum = fintCMPInHnDDHH(InTeach2020(line), HnTeach2020(line), Dn, Hn)
                        If KKKNum <> 0 Then

                            ' The star text comes from the cell's intHOPT(1) value. starT is
                            ' passed to FontBI, which runs before any cell text is drawn; PFont is
                            ' set back to Regular style after the cell.
                            sgmStar = fstrKakuStar(InTeach2020(line).DDHH(Dn)(Hn).intHOPT(1))
                            starT = ItteModosi.sItteModosiTZN(intSENszFlg + 1, jugyoNum, 0, Dn, Hn, False, 0)

                            FontBI(starT)

                            ' A cell whose intNum(0) is at least 1 adds one hour to Zenki or Koki,
                            ' depending on whether fintLjikanT returns 1 or 2; any other result is
                            ' not counted. Otherwise, a "×" is drawn at the cell's top left
                            ' without the padding c.
                            If InTeach2020(line).DDHH(Dn)(Hn).intNum(0) >= 1 Then
                                Select Case fintLjikanT(InTeach2020(line).DDHH(Dn)(Hn), line)
                                    Case 1
                                        Zenki = Zenki + 1
                                    Case 2
                                        Koki = Koki + 1
                                End Select
                            Else
                                PrintXY.X = Dn * (gintzahyoX * gintLetters + 2) + Date1 + 1

                                PrintXY.Y = Hn * (gintzahyoY * sen + 2) _
                                    + gintzahyoY + eY + 1
                                FaceGrf.DrawString("×",
                                    PFont, PBrush, PrintXY.X, PrintXY.Y)
                            End If

                            ' Row j of a cell shows whichever item's gintTPflg value equals j.
                            ' With flags 1, 2, 0, 3, row 1 is the subject, row 2 the class and row
                            ' 3 the room. Two flags with the same value draw on the same row.
                            For j = 1 To sen
                                ' Item 1 is the subject. With the Sentaku flag and gintSenflg both
                                ' set, subSenPRN draws it with kind 2. Otherwise it comes from the
                                ' Sentaku name, or from the Lesson that the Jugyo entry's CRLT(0)
                                ' points to.
                                If gintTPflg(1) = j Then
                                    PrintXY.X = Dn * (gintzahyoX * gintLetters + 2) +
                                        Date1 + 0.5
                                    ' Row j of period Hn is one cell height per period down, plus
                                    ' j row heights, plus the padding c. For example, Hn = 1, j =
                                    ' 2, cell height 47, eY = 100, row 15 and c = 0 give 178.
                                    PrintXY.Y = Hn * (gintzahyoY * sen + 2) +
                                        gintzahyoY * j + eY + 1 + c
                                    subPrnStar(FaceGrf, sgmStar)
                                    If intSENszFlg = 1 And gintSenflg = 1 Then
                                        subSenPRN(PPEV, (gintzahyoY + 2),
                                                  jugyoNum, 2, Tnum1, 1, line)
                                    Else
                                        If intSENszFlg = 1 Then
                                            prnSColorSet(FaceGrf,
                                                jugyoNum)
                                            ' gintprnRYAKU picks the full name or one of the two
                                            ' alternative names, in the same way for every item
                                            ' below; any value other than 0, 1 or 2 draws no text.
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    FaceGrf.DrawString(fstrMoji(Sentaku(
                                                    jugyoNum).strName, gintLetters, 1), PFont,
                                                     PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    FaceGrf.DrawString(fstrMoji(Sentaku(
                                                    jugyoNum).strName1, gintLetters, 1), PFont,
                                                     PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    FaceGrf.DrawString(fstrMoji(Sentaku(
                                                    jugyoNum).strName2, gintLetters, 1), PFont,
                                                     PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                        Else
                                            prnLColorSet(FaceGrf,
                                            Jugyo(jugyoNum).CRLT(0).intL)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    FaceGrf.DrawString(fstrMoji(Lesson(
                                            Jugyo(jugyoNum).CRLT(0).intL).strName, gintLetters, 1), PFont,
                                             PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    FaceGrf.DrawString(fstrMoji(Lesson(
                                            Jugyo(jugyoNum).CRLT(0).intL).strName1, gintLetters, 1), PFont,
                                             PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    FaceGrf.DrawString(fstrMoji(Lesson(
                                            Jugyo(jugyoNum).CRLT(0).intL).strName2, gintLetters, 1), PFont,
                                             PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                        End If
                                    End If
                                End If
                                ' Item 2 is the class. For a Sentaku cell, the first CRLT entry
                                ' whose intT is this teacher and whose jFlg has "○" at position
                                ' Tnum1 supplies it. If no entry matches, only the star is drawn.
                                If gintTPflg(2) = j Then
                                    PrintXY.X = Dn * (gintzahyoX * gintLetters + 2) +
                                    Date1 + 0.5
                                    PrintXY.Y = Hn * (gintzahyoY * sen + 2) +
                                      gintzahyoY * j + eY + 1 + c

                                    subPrnStar(FaceGrf, sgmStar)
                                    If intSENszFlg = 1 And gintSenflg = 1 Then
                                        subSenPRN(PPEV, (gintzahyoY + 2), jugyoNum, 3, Tnum1, 1, line)
                                    Else
                                        If intSENszFlg = 1 Then

                                            For i = 1 To Sentaku(jugyoNum).intCRLTMAX
                                                If Sentaku(jugyoNum).
                                                        CRLT(i).intT = line And
                                                        Mid(Sentaku(jugyoNum).CRLT(i).jFlg, Tnum1, 1) = "○" Then

                                                    prnCColorSet(FaceGrf,
                                                        Sentaku(jugyoNum).CRLT(i).intC)

                                                    Select Case gintprnRYAKU
                                                        Case 0
                                                            FaceGrf.DrawString(fstrMoji(Class_Renamed(
                                                            Sentaku(jugyoNum).CRLT(i).intC).strName, gintLetters, 1), PFont,
                                                            PBrush, PrintXY.X, PrintXY.Y)
                                                        Case 1
                                                            FaceGrf.DrawString(fstrMoji(Class_Renamed(
                                                            Sentaku(jugyoNum).CRLT(i).intC).strName1, gintLetters, 1), PFont,
                                                            PBrush, PrintXY.X, PrintXY.Y)
                                                        Case 2
                                                            FaceGrf.DrawString(fstrMoji(Class_Renamed(
                                                            Sentaku(jugyoNum).CRLT(i).intC).strName2, gintLetters, 1), PFont,
                                                            PBrush, PrintXY.X, PrintXY.Y)
                                                    End Select
                                                    ' Only the first matching CRLT entry is printed, so
                                                    ' later matches for the same teacher are ignored.
                                                    Exit For
                                                End If
                                            Next i
                                        Else
                                            ' A plain lesson always takes its class from CRLT(0)
                                            ' of the Jugyo entry.
                                            prnCColorSet(FaceGrf,
                                                Jugyo(jugyoNum).CRLT(0).intC)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    FaceGrf.DrawString(fstrMoji(Class_Renamed(
                                            Jugyo(jugyoNum).CRLT(0).intC).strName, gintLetters, 1), PFont,
                                             PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    FaceGrf.DrawString(fstrMoji(Class_Renamed(
                                            Jugyo(jugyoNum).CRLT(0).intC).strName1, gintLetters, 1), PFont,
                                             PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    FaceGrf.DrawString(fstrMoji(Class_Renamed(
                                            Jugyo(jugyoNum).CRLT(0).intC).strName2, gintLetters, 1), PFont,
                                             PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                        End If
                                    End If
                                End If
                                ' Item 4 is the room. It uses the same choice between subSenPRN,
                                ' the Sentaku CRLT search and Jugyo CRLT(0) as the class row, with
                                ' subSenPRN kind 4.
                                If gintTPflg(4) = j Then

                                    PrintXY.X = Dn * (gintzahyoX * gintLetters + 2) +
                                    Date1 + 0.5
                                    PrintXY.Y = Hn * (gintzahyoY * sen + 2) +
                                      gintzahyoY * j + eY + 1 + c
                                    subPrnStar(FaceGrf, sgmStar)
                                    If intSENszFlg = 1 And gintSenflg = 1 Then
                                        subSenPRN(PPEV, (gintzahyoY + 2), jugyoNum, 4, Tnum1, 1, line)
                                    Else
                                        If intSENszFlg = 1 Then
                                            For i = 1 To Sentaku(jugyoNum).intCRLTMAX
                                                If Sentaku(jugyoNum).
                                                        CRLT(i).intT = line And
                                                         Mid(Sentaku(jugyoNum).CRLT(i).jFlg, Tnum1, 1) = "○" Then
                                                    prnRColorSet(FaceGrf,
                                                        Sentaku(jugyoNum).CRLT(i).intR)
                                                    Select Case gintprnRYAKU
                                                        Case 0
                                                            FaceGrf.DrawString(fstrMoji(Room(
                                                        Sentaku(jugyoNum).CRLT(i).intR).strName, gintLetters, 1), PFont,
                                                         PBrush, PrintXY.X, PrintXY.Y)
                                                        Case 1
                                                            FaceGrf.DrawString(fstrMoji(Room(
                                                        Sentaku(jugyoNum).CRLT(i).intR).strName1, gintLetters, 1), PFont,
                                                         PBrush, PrintXY.X, PrintXY.Y)
                                                        Case 2
                                                            FaceGrf.DrawString(fstrMoji(Room(
                                                        Sentaku(jugyoNum).CRLT(i).intR).strName2, gintLetters, 1), PFont,
                                                         PBrush, PrintXY.X, PrintXY.Y)
                                                    End Select
                                                    Exit For
                                                End If
                                            Next i
                                        Else
                                            prnRColorSet(FaceGrf,
                                            Jugyo(jugyoNum).CRLT(0).intR)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    FaceGrf.DrawString(fstrMoji(Room(
                                            Jugyo(jugyoNum).CRLT(0).intR).strName, gintLetters, 1), PFont,
                                             PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    FaceGrf.DrawString(fstrMoji(Room(
                                            Jugyo(jugyoNum).CRLT(0).intR).strName1, gintLetters, 1), PFont,
                                             PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    FaceGrf.DrawString(fstrMoji(Room(
                                            Jugyo(jugyoNum).CRLT(0).intR).strName2, gintLetters, 1), PFont,
                                             PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                        End If
                                    End If
                                End If
                                ' Item 3 is the lesson name itself, and it has no subSenPRN path.
                                ' A Sentaku cell prints JName at the same index i as the matched
                                ' CRLT entry, coloured from that entry's class, room, subject and
                                ' teacher.
                                If gintTPflg(3) = j Then
                                    PrintXY.X = Dn * (gintzahyoX * gintLetters + 2) +
                                      Date1 + 0.5
                                    PrintXY.Y = Hn * (gintzahyoY * sen + 2) +
                                      gintzahyoY * j + eY + 1 + c
                                    subPrnStar(FaceGrf, sgmStar)
                                    If intSENszFlg = 1 Then
                                        For i = 1 To Sentaku(jugyoNum).intCRLTMAX
                                            If Sentaku(jugyoNum).
                                                    CRLT(i).intT = line And
                                                     Mid(Sentaku(jugyoNum).CRLT(i).jFlg, Tnum1, 1) = "○" Then
                                                prnJColorSet(FaceGrf,
                                                     Sentaku(jugyoNum).CRLT(i).intC, Sentaku(jugyoNum).CRLT(i).intR,
                                                     Sentaku(jugyoNum).CRLT(i).intL, Sentaku(jugyoNum).CRLT(i).intT)
                                                FaceGrf.DrawString(fstrMoji(Sentaku(
                                                    jugyoNum).JName(i), gintLetters, 1), PFont,
                                                     PBrush, PrintXY.X, PrintXY.Y)
                                                Exit For
                                            End If
                                        Next i
                                    Else
                                        prnJColorSet(FaceGrf,
                                         Jugyo(jugyoNum).CRLT(0).intC, Jugyo(jugyoNum).CRLT(0).intR,
                                         Jugyo(jugyoNum).CRLT(0).intL, Jugyo(jugyoNum).CRLT(0).intT)
                                        FaceGrf.DrawString(fstrMoji(Jugyo(
                                        jugyoNum).strName, gintLetters, 1), PFont,
                                         PBrush, PrintXY.X, PrintXY.Y)

                                    End If

                                End If
                            Next j

                            ' The bold or italic font set for this cell is replaced with a Regular
                            ' one of the same point size. The old Font object is disposed only
                            ' after PFont no longer refers to it.
                            Dim prevFont As Font = PFont
                            PFont = New Font(PFont.FontFamily, PFont.SizeInPoints,
                                                             FontStyle.Regular)
                            prevFont.Dispose()
                        End If
                    Next Hn
                Next Dn

                ' When gintPrintNaname is 0, a diagonal is drawn through each cell whose iNM value
                ' for this teacher is 0 or above 89, regardless of the cell's lessons.
                If gintPrintNaname = 0 Then

                    For Dn = 1 To gintPrnDmax
                        For Hn = 1 To gintPrnHmax
                            Farst = (Dn - 1) * 8 + Hn
                            Hj = Hn
                            Dh = Dn
                            If Teach(line).iOPT.iNM(Dh, Hj) > 89 Or
                                Teach(line).iOPT.iNM(Dh, Hj) = 0 _
                                Or Farst = 0 Then
                                ' The line runs from the cell's top-left corner to its
                                ' bottom-right corner. With Date1 = 50, width 38, eY = 100, row 15
                                ' and height 47, day 2 and period 1 give (126, 162) to (164, 209).
                                c1 = (gintzahyoX * gintLetters + 2) * Dn + Date1
                                c2 = (Dn + 1) * (gintzahyoX * gintLetters + 2) + Date1
                                t1 = eY + gintzahyoY +
                                        Hn * (gintzahyoY * sen + 2)
                                t2 = eY + gintzahyoY +
                                        (Hn + 1) * (gintzahyoY * sen + 2)
                                FaceGrf.DrawLine(PPen, c1, t1, c2, t2)
                            End If
                        Next Hn
                    Next Dn
                End If

                ' The grid is drawn a second time, after the cell text and diagonals, so its lines
                ' lie over them.
                senDraw2(PPEV, Date1, eY + gintzahyoY, gintPrnDmax, gintPrnHmax,
                    gintzahyoX * gintLetters + 2, gintzahyoY * sen + 2)

                ' The body font size is saved so that it can be restored after the totals line,
                ' which uses the title's size.
                gBakFontSize = PFont.Size
                PFont = New Font(PFont.FontFamily, gHEADFontSize, PFont.Style)
                PrintXY.X = Date1 + gintzahyoX
                ' The totals line is placed in the row below the last period: with 6 periods,
                ' height 47, row 15 and eY = 100, that is 7 * 47 + 15 + 100 + 1 = 445.
                PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * sen + 2) +
                                gintzahyoY + eY + 1
                If gintNNoPage = 0 Then FaceGrf.DrawString("合計", PFont, PBrush,
                    PrintXY.X, PrintXY.Y)

                PrintXY.X = Date1 + gintzahyoX * 4
                PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * sen + 2) +
                            gintzahyoY + eY + 1
                ' Koki is shown as a second figure only when it is nonzero. With gintNNoPage set,
                ' a single space is drawn in place of the totals.
                If Koki = 0 Then
                    If gintNNoPage = 0 Then
                        FaceGrf.DrawString(Zenki & " 時間", PFont, PBrush,
                            PrintXY.X, PrintXY.Y)
                    Else
                        FaceGrf.DrawString(" ", PFont, PBrush,
                            PrintXY.X, PrintXY.Y)
                    End If

                Else
                    If gintNNoPage = 0 Then
                        FaceGrf.DrawString(Zenki & " 時間　＋他　" & Koki & " 時間", PFont, PBrush,
                            PrintXY.X, PrintXY.Y)
                    Else
                        FaceGrf.DrawString(" ", PFont, PBrush,
                            PrintXY.X, PrintXY.Y)
                    End If

                End If
                ' In per-teacher mode with gintCMTFlg set, the comment is printed one row below
                ' each table's totals. Otherwise, only the point below the table is stored in
                ' PrEndXY, with an extra row when gintPrintNPP is above 1.
                If (gintKobetu = 1 And gintCMTFlg = 1) Then
                    PBrush = Brushes.Black
                    PrintXY.X = Date1 + gintzahyoX
                    PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * sen + 2) +
                                gintzahyoY * 2 + eY + 1
                    FaceGrf.DrawString(gstrCMT, PFont, Brushes.Black,
                              PrintXY.X, PrintXY.Y)
                Else
                    If gintPrintNPP > 1 Then
                        PrEndXY = New PointF(kaishiSNG.Width + gintzahyoX, (gintPrnHmax + 1) * (gintzahyoY * sen + 2) +
                            gintzahyoY * 3 + eY + 1)
                    Else
                        PrEndXY = New PointF(kaishiSNG.Width + gintzahyoX, (gintPrnHmax + 1) * (gintzahyoY * sen + 2) +
                            gintzahyoY * 2 + eY + 1)
                    End If

                End If
                ' With gintPageSizeFlg2 at or below zero, two single spaces are drawn at the last
                ' PrintXY position.
                If gintPageSizeFlg2 <= 0 Then
                    FaceGrf.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    FaceGrf.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)

                End If
                ' The body font size is restored and both hour counters are reset, so each
                ' teacher's totals count only that teacher's cells.
                PFont = New Font(PFont.FontFamily, gBakFontSize, PFont.Style)
                Koki = 0
                Zenki = 0
            Next Di

        End If
        ' In shared mode, the comment is drawn once, at the PrEndXY stored after the last table
        ' drawn.
        If gintKobetu = 0 And gintCMTFlg = 1 Then
            PBrush = Brushes.Black
            FaceGrf.DrawString(gstrCMT, PFont, PBrush, PrEndXY.X, PrEndXY.Y)
        End If
        ' sEndDOC is reached only after the loop completes. A message confirms the end only when
        ' gintPrinter is set.
        sEndDOC(PPEV)
        If gintPrinter Then
            MsgBox("印刷が終了しました", , "印刷終了")
        End If


        ' Exit Sub keeps normal completion from running into the error handler below.
        Exit Sub
printErr:
        ' Any error raised while drawing shows a Retry/Cancel box.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Cancel : GoTo CANCEL
            ' Resume runs the failing statement again, so an error that keeps happening shows the
            ' box again.
            Case MsgBoxResult.Retry : Resume
        End Select
        Exit Sub
' Cancel leaves the routine without calling sEndDOC or showing the finished message.
CANCEL:
        If gintPrinter Then
        End If
    End Sub


End Module

' Prints class timetables onto a print page, one block per class listed in WKintPrnOptClass, with
' a title and page label, day headers, hour labels, and up to four stacked text rows in each cell,
' then a total count and an optional comment. Before the loop, prnJIKANSize and SPrnDispSize set
' the layout from the count of enabled row kinds. Drawing state lives in shared module fields such
' as PFont, PBrush and PrintXY, and in grid units such as gintzahyoX, gintzahyoY and gintLetters.
' FprnDispPage runs before each class to place it on the page and can end the loop early. Any
' runtime error goes to a Retry/Cancel printer-error dialog.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Drawing.Printing
Partial Module prin2
    ''' <summary>
    ''' PPEV supplies the Graphics and the page bounds and margins used for every coordinate below.
    ''' </summary>
    Public Sub prnClsKekaDispC(ByRef PPEV As PrintPageEventArgs, ByRef ViewPage As Integer)

        ' TelPrint indexes Sentaku or JUGYO for the current cell. TeaPrint counts the class's
        ' occupied cells and becomes the printed total, then is reset for each class.
        Dim TelPrint As Integer
        ' TelWPrint is 1 when the cell's intHOPT(1) is above 29, which routes name lookups to the
        ' Sentaku table instead of JUGYO.
        Dim TelWPrint As Integer
        Dim TeaPrint As Integer
        Dim TeaWPrint As Integer

        Dim g As Graphics = PPEV.Graphics
        ' Any error from here to the end, including inside called drawing routines, jumps to
        ' Err_Renamed.
        On Error GoTo Err_Renamed
        Dim KINX As Integer, KINY As Integer, KIDX As Integer, KIDY As Integer
        Dim KOUX As Integer, KOUY As Integer, KODX As Integer, KODY As Integer
        Dim SAVesize As Single, SIX As Integer
        Dim ii As Integer, jj As Integer, kk As Integer
        Dim C As Integer
        SAVesize = PFont.Size
        Dim KaiT As Integer, Kai As Integer
        ' Page numbering starts from 1 on every call, and the page label below shows this value.
        gintPrintPage = 1
        Dim PrnDisp As Integer
        PrnDisp = 0
        For ii = 1 To 4
            ' A True comparison is -1 in VB, so subtracting it adds one, and PrnDisp becomes the
            ' number of the four row kinds with a positive gintCPflg. For example, flags 1,2,0,3
            ' give PrnDisp = 3, and each cell is then three rows tall.
            PrnDisp = PrnDisp - (gintCPflg(ii) > 0)
        Next ii
        ' With gintPageSizeFlg = 1 the sizing is left to prnJIKANSize. Otherwise the item font
        ' size is simply taken from gintRFontSize.
        If gintPageSizeFlg = 1 Then
            Call prnJIKANSize(PrnDisp, PPEV)
        Else
            gintIFontSize = gintRFontSize
        End If
        Call SPrnDispSize(PPEV, PrnDisp, 2) '印刷　クラス　枚数調整２
        ' INTAREA, dtop, JJJJ and PageY are handed to FprnDispPage for every class. JJJJ is the
        ' horizontal origin added to all X positions and dtop the vertical origin, and INTAREA = 0
        ' triggers the page header.
        Dim INTAREA As Integer = 0
        Dim dtop As Integer = PPEV.PageSettings.Margins.Top
        Dim JikanY As Integer
        Dim JJJJ As Integer = 0
        Dim PageY As Integer = 0
        JikanY = 0
        Dim iSIGen As Integer
        Dim strSIGen As String
        ' Entry 0 of WKintPrnOptClass holds the count, and entries 1 to that count hold the class
        ' indices to print.
        For KaiT = 1 To WKintPrnOptClass(0).iNum
            Kai = WKintPrnOptClass(KaiT).iNum
            ' A zero result stops printing the remaining classes. Control still reaches sEndDOC
            ' after the loop.
            If FprnDispPage(PPEV, PrnDisp, KaiT, INTAREA, dtop, JJJJ, PageY, TeaPrint, TeaWPrint) = 0 Then
                Exit For
            End If
            ' The Graphics is read again from PPEV after the placement call, so drawing uses the
            ' event's current surface.
            g = PPEV.Graphics
            If INTAREA = 0 Then
                '当該日、時、分、次当該日、時、分
                'タイトル
                PrintXY.X = (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2) / 6 + gintRPriterYokoyo / 0.254 * 2
                PrintXY.Y = dtop
10:             PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                ' Font size times character count serves as a rough width estimate. Each pass
                ' shrinks the font by 20% until the estimate fits within 80% of the page width.
                ' For example, size 20 with 40 characters gives 800, more than 661.6 on an
                ' 827-wide page, so the size drops to 16 and 640 fits.
                Do While CDbl(PFont.Size * Len(gstrTitles) * 1) > PPEV.PageBounds.Width * 0.8
                    PFont = New Font(PFont.FontFamily, PFont.Size * 0.8F, PFont.Style)
                Loop
                ' The final title size is kept so the total and comment lines at the bottom can be
                ' printed at the same size.
                gHEADFontSize = PFont.Size
                If gintKobetu = 0 Then
                    ' And binds tighter than Or here, so the test reads gintNNoPage = 0 Or
                    ' (gintNNoPage <> 0 And gintNNoPageN <> 0).
                    If gintNNoPage = 0 Or gintNNoPage <> 0 And gintNNoPageN <> 0 Then
                        g.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                End If
                ' The page label uses half the item font size and sits four fifths of the way
                ' across the usable width.
                PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio * 0.5F, PFont.Style)
                PrintXY.X = (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2) / 5 * 4 + gintRPriterYokoyo / 0.254 * 2
                PrintXY.Y = dtop
                If gintPrinter Then
                    If gintNNoPage = 0 Or gintNNoPage <> 0 And gintNNoPageP <> 0 Then
                        g.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                Else
                    If gintNNoPage = 0 Or gintNNoPage <> 0 And gintNNoPageP <> 0 Then
                        g.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                End If
                ' The header pushes the grid origin down a full row when cells have several row
                ' kinds, and half a row otherwise.
                If PrnDisp > 1 Then
                    dtop = CInt(dtop + gintzahyoY)
                Else
                    dtop = CInt(dtop + gintzahyoY / 2)
                End If
                ' The normal item font is restored after the smaller page-label font.
                PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
            End If
            ' Each cell is gintLetters character units plus 2 wide and PrnDisp rows plus 2 tall.
            ' The grid starts one row below dtop.
            senDraw2(PPEV, JJJJ, dtop + gintzahyoY, gintDay, gintHour, gintzahyoX * gintLetters + 2, gintzahyoY * PrnDisp + 2)
            '時間割の縦罫線
            If gintKobetu = 1 And (gintNNoPage = 0 Or gintNNoPage <> 0 And gintNNoPageN <> 0) Then
                PrintXY.X = JJJJ + gintzahyoX
                PrintXY.Y = dtop - gintzahyoY
                g.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
            'クラスの曜日時間ここから行う
            PrintXY.X = JJJJ + gintzahyoX
            PrintXY.Y = dtop
            ' An extra third-of-a-row offset is used only when three quarters of a row is taller
            ' than the font size plus 2. For example, row 30 and font 10 give 22.5 > 12, so JikanY
            ' = CInt(9.9) = 10.
            If gintzahyoY * 0.75 > gintIFontSize * 1 + 2 Then
                JikanY = CInt(gintzahyoY * 0.33)
            Else
                JikanY = 0
            End If

            ' On wide grids (letters times days above 17), a heading is drawn and the label
            ' position is shifted nine units to the right.
            If gintLetters * gintDay > 17 And gintNNoPage = 0 Then
                g.DrawString("<クラスの時間割>", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = JJJJ + gintzahyoX * 0.5
                PrintXY.Y = dtop
                PrintXY.X += gintzahyoX * 9
            End If
            ' The label is drawn only when letters times days is above 7. In hidden mode, spaces
            ' take its place.
            If gintLetters * gintDay > 7 Then
                If gintNNoPage = 0 Or gintNNoPage <> 0 And gintNNoPageT <> 0 Then
                    g.DrawString("クラス名  ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                Else
                    g.DrawString("　　　　  ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
            End If
            PrintXY.X += gintzahyoX * 4
            Call prnCColorSet(g, Kai)
            ' gintprnRYAKUM picks one of three name forms. Any value other than 0, 1 or 2 draws no
            ' class name.
            Select Case gintprnRYAKUM
                Case 0
                    g.DrawString(Trim(Define.Class_Renamed(Kai).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                Case 1
                    g.DrawString(Trim(Define.Class_Renamed(Kai).strName1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                Case 2
                    g.DrawString(Trim(Define.Class_Renamed(Kai).strName2), PFont, PBrush, PrintXY.X, PrintXY.Y)
            End Select
            '●曜日
            For ii = 1 To gintDay
                ' Column ii starts at JJJJ plus ii cell widths, which leaves column 0 for hour
                ' labels. For example, gintzahyoX 10 and gintLetters 4 give width 42, so day 2
                ' starts at JJJJ + 85.
                PrintXY.X = JJJJ + ii * (gintzahyoX * gintLetters + 2) + 1
                ' With more than one row kind, the day headers sit two rows below dtop. Otherwise
                ' they sit one row down plus JikanY.
                If PrnDisp > 1 Then
                    PrintXY.Y = gintzahyoY * 2 + 2 + dtop
                Else
                    PrintXY.Y = gintzahyoY + 2 + dtop + JikanY
                End If
                Call sYoubiDate(g, ii)
            Next ii
            '時間軸
            For jj = 1 To gintHour
                PrintXY.X = JJJJ + gintzahyoX * 0.35 * gintLetters
                If PrnDisp > 1 Then
                    ' Hour jj's label sits at the top of grid row jj: jj row heights plus the
                    ' header offset below dtop.
                    PrintXY.Y = (gintzahyoY * PrnDisp + 2) * jj + dtop + gintzahyoY * 2 + 1
                Else
                    PrintXY.Y = (gintzahyoY * PrnDisp + 2) * jj + dtop + gintzahyoY + 1 + JikanY
                End If
                g.DrawString(Trim(gstrHour(jj)), PFont, PBrush, PrintXY.X, PrintXY.Y)
            Next jj
            '授業を書く
            For ii = 1 To gintDay
                For jj = 1 To gintHour
                    kk = (ii - 1) * 8 + jj
                    ' The count is taken before the comparison check, so occupied cells count
                    ' toward the total even when nothing is drawn for them.
                    If InClass2020(Kai).DDHH(ii)(jj).intNum(0) >= 1 Then
                        TeaPrint += 1
                    End If
                    If InClass2020(Kai).DDHH(ii)(jj).intHOPT(1) > 29 Then
                        TelWPrint = 1 '繰り返し
                    Else
                        TelWPrint = 0 '繰り返し
                    End If
                    TelPrint = InClass2020(Kai).DDHH(ii)(jj).intNum(1) '授業No
                    SIX = InClass2020(Kai).DDHH(ii)(jj).intKnum(1) '時間のインデックス
                    ' A cell's contents are drawn only when fintCMPInHnDDHH returns nonzero for
                    ' this class's InClass2020 and HnClass2020 at this day and hour. C is reused
                    ' as a loop counter inside, which is harmless because the test has already
                    ' been evaluated.
                    C = fintCMPInHnDDHH(InClass2020(Kai), HnClass2020(Kai), ii, jj)  '反映  比較
                    If C Then
                        ' The marker text comes from intHOPT(1) and is drawn by subPrnStar before
                        ' each row kind.
                        strSIGen = fstrKakuStar(InClass2020(Kai).DDHH(ii)(jj).intHOPT(1))
                        ' The value from sItteModosiTZN goes to FontBI, which sets the font for
                        ' all text in this cell.
                        iSIGen = sItteModosiTZN(TelWPrint + 1, TelPrint, 0, ii, jj, False, 0)
                        Call FontBI(CType(iSIGen, Short))
                        ' An empty slot (intNum(0) not above 0) gets a "×" in the first row
                        ' position, without the JikanY offset.
                        If InClass2020(Kai).DDHH(ii)(jj).intNum(0) <= 0 Then
                            PrintXY.X = ii * (gintzahyoX * gintLetters + 2) + JJJJ + 1
                            PrintXY.Y = jj * (gintzahyoY * PrnDisp + 2) + gintzahyoY + dtop + 1
                            g.DrawString("×", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        End If

                        ' KIDY walks the row slots 1 to PrnDisp. Each kind draws in the slot given
                        ' by its gintCPflg entry, checked in the order 1, 2, 4, 3. A flag of 0 or
                        ' above PrnDisp never matches, and two kinds sharing a number draw at the
                        ' same spot.
                        For KIDY = 1 To PrnDisp
                            If gintCPflg(1) = KIDY Then
                                PrintXY.X = ii * (gintzahyoX * gintLetters + 2) + JJJJ + 0.5
                                ' A slot's Y is the top of row jj plus KIDY row units. For
                                ' example, jj = 1, gintzahyoY = 30 and PrnDisp = 2 give a row
                                ' height of 62, so KIDY = 2 lands at dtop + 62 + 60 + 1 + JikanY.
                                PrintXY.Y = jj * (gintzahyoY * PrnDisp + 2) + gintzahyoY * KIDY + dtop + 1 + JikanY
                                Call subPrnStar(g, strSIGen)
                                ' When gintSenflg = 1, Sentaku cells are handed to subSenPRN with
                                ' kind code 2 here. Codes 1 and 4 are used in the slots below.
                                If TelWPrint = 1 And gintSenflg = 1 Then '繰り返し 
                                    Call subSenPRN(PPEV, gintzahyoY + 2, TelPrint, 2, SIX, 3, Kai) 'C, R, L, T
                                Else 'Class
                                    If TelWPrint = 1 Then
                                        Call prnSColorSet(g, TelPrint)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                g.DrawString(fstrMoji(Sentaku(TelPrint).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                g.DrawString(fstrMoji(Sentaku(TelPrint).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                g.DrawString(fstrMoji(Sentaku(TelPrint).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    Else
                                        ' A JUGYO entry's CRLT(0) supplies the lesson index for
                                        ' both the colour and the name.
                                        Call prnLColorSet(g, JUGYO(TelPrint).CRLT(0).intL)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                g.DrawString(fstrMoji(Lesson(JUGYO(TelPrint).CRLT(0).intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                g.DrawString(fstrMoji(Lesson(JUGYO(TelPrint).CRLT(0).intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                g.DrawString(fstrMoji(Lesson(JUGYO(TelPrint).CRLT(0).intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                            End If
                            If gintCPflg(2) = KIDY Then
                                PrintXY.X = ii * (gintzahyoX * gintLetters + 2) + JJJJ + 0.5
                                PrintXY.Y = jj * (gintzahyoY * PrnDisp + 2) + gintzahyoY * KIDY + dtop + 1 + JikanY
                                Call subPrnStar(g, strSIGen)
                                If TelWPrint = 1 And gintSenflg = 1 Then '繰り返し 
                                    Call subSenPRN(PPEV, gintzahyoY + 2, TelPrint, 1, SIX, 3, Kai) 'C, R, L, T
                                Else 'Class
                                    If TelWPrint = 1 Then
                                        ' Only the first CRLT entry whose intC is this class and
                                        ' whose jFlg has "○" at position SIX is drawn. With no
                                        ' such entry, this row stays blank.
                                        For C = 1 To Sentaku(TelPrint).intCRLTMAX
                                            If Sentaku(TelPrint).CRLT(C).intC = Kai And Mid(Sentaku(TelPrint).CRLT(C).jFlg, SIX, 1) = "○" Then
                                                Call prnTColorSet(g, Sentaku(TelPrint).CRLT(C).intT)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        g.DrawString(fstrMoji(Teach(Sentaku(TelPrint).CRLT(C).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        g.DrawString(fstrMoji(Teach(Sentaku(TelPrint).CRLT(C).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        g.DrawString(fstrMoji(Teach(Sentaku(TelPrint).CRLT(C).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next C
                                    Else
                                        Call prnTColorSet(g, JUGYO(TelPrint).CRLT(0).intT)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                g.DrawString(fstrMoji(Teach(JUGYO(TelPrint).CRLT(0).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                g.DrawString(fstrMoji(Teach(JUGYO(TelPrint).CRLT(0).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                g.DrawString(fstrMoji(Teach(JUGYO(TelPrint).CRLT(0).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                            End If
                            ' The gintCPflg(4) slot shows the room, found the same way as the
                            ' teacher above.
                            If gintCPflg(4) = KIDY Then
                                PrintXY.X = ii * (gintzahyoX * gintLetters + 2) + JJJJ + 0.5
                                PrintXY.Y = jj * (gintzahyoY * PrnDisp + 2) + gintzahyoY * KIDY + dtop + 1 + JikanY
                                Call subPrnStar(g, strSIGen)
                                If TelWPrint = 1 And gintSenflg = 1 Then '繰り返し 
                                    Call subSenPRN(PPEV, gintzahyoY + 2, TelPrint, 4, SIX, 3, Kai) 'C, R, L, T
                                Else 'Class
                                    If TelWPrint = 1 Then
                                        For C = 1 To Sentaku(TelPrint).intCRLTMAX
                                            If Sentaku(TelPrint).CRLT(C).intC = Kai And Mid(Sentaku(TelPrint).CRLT(C).jFlg, SIX, 1) = "○" Then
                                                Call prnRColorSet(g, Sentaku(TelPrint).CRLT(C).intR)
                                                Select Case gintprnRYAKU
                                                    Case 0
                                                        g.DrawString(fstrMoji(Room(Sentaku(TelPrint).CRLT(C).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 1
                                                        g.DrawString(fstrMoji(Room(Sentaku(TelPrint).CRLT(C).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                    Case 2
                                                        g.DrawString(fstrMoji(Room(Sentaku(TelPrint).CRLT(C).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                End Select
                                                Exit For
                                            End If
                                        Next
                                    Else
                                        Call prnRColorSet(g, JUGYO(TelPrint).CRLT(0).intR)
                                        Select Case gintprnRYAKU
                                            Case 0
                                                g.DrawString(fstrMoji(Room(JUGYO(TelPrint).CRLT(0).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 1
                                                g.DrawString(fstrMoji(Room(JUGYO(TelPrint).CRLT(0).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Case 2
                                                g.DrawString(fstrMoji(Room(JUGYO(TelPrint).CRLT(0).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        End Select
                                    End If
                                End If
                            End If
                            ' The gintCPflg(3) slot has no subSenPRN branch, so it draws even when
                            ' gintSenflg = 1. Sentaku cells use JName at the matched entry, and
                            ' the colour takes all four indices.
                            If gintCPflg(3) = KIDY Then
                                PrintXY.X = ii * (gintzahyoX * gintLetters + 2) + JJJJ + 0.5
                                PrintXY.Y = jj * (gintzahyoY * PrnDisp + 2) + gintzahyoY * KIDY + dtop + 1 + JikanY
                                Call subPrnStar(g, strSIGen)
                                If TelWPrint = 1 Then '繰り返し
                                    For C = 1 To Sentaku(TelPrint).intCRLTMAX
                                        If Sentaku(TelPrint).CRLT(C).intC = Kai And Mid(Sentaku(TelPrint).CRLT(C).jFlg, SIX, 1) = "○" Then
                                            Call prnJColorSet(g, Sentaku(TelPrint).CRLT(C).intC, Sentaku(TelPrint).CRLT(C).intR, Sentaku(TelPrint).CRLT(C).intL, Sentaku(TelPrint).CRLT(C).intT)
                                            g.DrawString(fstrMoji(Sentaku(TelPrint).JName(C), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Exit For
                                        End If
                                    Next C
                                Else
                                    Call prnJColorSet(g, JUGYO(TelPrint).CRLT(0).intC, JUGYO(TelPrint).CRLT(0).intR, JUGYO(TelPrint).CRLT(0).intL, JUGYO(TelPrint).CRLT(0).intT)
                                    g.DrawString(fstrMoji(JUGYO(TelPrint).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                End If
                            End If
                        Next KIDY
                    End If
                Next jj
            Next ii
            ' When gintPrintNaname = 0, every cell whose iNM value is 0 or above 89 gets a
            ' diagonal line.
            If gintPrintNaname = 0 Then
                For ii = 1 To gintPrnDmax
                    For jj = 1 To gintPrnHmax
                        kk = (ii - 1) * 8 + jj
                        KIDX = ii
                        KIDY = jj
                        If (Define.Class_Renamed(Kai).iOPT.iNM(KIDX, KIDY) > 89) Or _
                            (Define.Class_Renamed(Kai).iOPT.iNM(KIDX, KIDY) = 0) Or (kk = 0) Then
                            ' The diagonal runs from the cell's top-left corner to its
                            ' bottom-right corner, using the same column and row geometry as the
                            ' text.
                            KODX = CInt((gintzahyoX * gintLetters + 2) * ii + JJJJ)
                            KOUX = CInt((ii + 1) * (gintzahyoX * gintLetters + 2) + JJJJ)
                            KODY = CInt(dtop + gintzahyoY + (jj) * (gintzahyoY * PrnDisp + 2))
                            KOUY = CInt(dtop + gintzahyoY + (jj + 1) * (gintzahyoY * PrnDisp + 2))
                            g.DrawLine(PPen, KODX, KODY, KOUX, KOUY)
                        End If
                    Next jj
                Next ii
            End If
            '画面の罫線
            senDraw2(PPEV, JJJJ, dtop + gintzahyoY, gintPrnDmax, gintPrnHmax, gintzahyoX * gintLetters + 2, gintzahyoY * PrnDisp + 2)
            ' The item font size is saved so it can be restored after the footer is drawn at the
            ' title size.
            gBakFontSize = PFont.Size
            PFont = New Font(PFont.FontFamily, gHEADFontSize, PFont.Style)

            '合計数の表示
            PrintXY.X = JJJJ + gintzahyoX
            ' The footer sits just below grid row gintPrnHmax.
            PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * PrnDisp + 2) + gintzahyoY + dtop + 1
            If gintNNoPage = 0 Then
                g.DrawString("合計", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
            PrintXY.X = JJJJ + gintzahyoX * 4
            PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * PrnDisp + 2) + gintzahyoY + dtop + 1
            If gintNNoPage = 0 Then
                g.DrawString(TeaPrint & " 時間", PFont, PBrush, PrintXY.X, PrintXY.Y)
            Else
                g.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
            ' The comment prints for every class in individual mode. Otherwise it prints only
            ' after the last class, or, when gintPageSizeFlg = 1, after every gintPrintNPP-th
            ' class. For example, with gintPrintNPP = 3 it prints after classes 3, 6 and so on,
            ' plus the last.
            If (gintKobetu = 1 And gintCMTFlg = 1) OrElse (gintKobetu = 0 And gintCMTFlg = 1 AndAlso (KaiT = WKintPrnOptClass(0).iNum OrElse (gintPageSizeFlg = 1 AndAlso KaiT Mod gintPrintNPP = 0))) Then
                PrintXY.X = JJJJ + gintzahyoX
                PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * PrnDisp + 2) + gintzahyoY * 2 + dtop + 1
                If gintKobetu = 0 And gintCMTFlg = 1 Then
                    ' In combined mode, X starts from kaishiSNG.Width, and Y drops one more row
                    ' when several classes share a page.
                    PrintXY.X = kaishiSNG.Width + gintzahyoX * 1
                    If gintPrintNPP > 1 Then
                        PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * PrnDisp + 2) + gintzahyoY * 3 + dtop + 1
                    Else
                        PrintXY.Y = (gintPrnHmax + 1) * (gintzahyoY * PrnDisp + 2) + gintzahyoY * 2 + dtop + 1
                    End If
                End If
                ' PBrush stays black after this, so later text uses black until something
                ' reassigns it.
                PBrush = Brushes.Black
                g.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
            End If
            If gintPageSizeFlg2 <= 0 Then
                g.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                g.DrawString(" ", PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
            PFont = New Font(PFont.FontFamily, gBakFontSize, PFont.Style)
            ' The count is reset so the next class's total starts from zero.
            TeaPrint = 0
        Next KaiT
        ' This also runs when FprnDispPage ends the loop early.
        Call sEndDOC(PPEV)
        If gintPrinter Then
            MsgBox("印刷が終了しました", , "印刷終了")
        End If
        Exit Sub
Err_Renamed:
        ' Cancel leaves through Exit_Renamed without calling sEndDOC.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Cancel
                GoTo Exit_Renamed
            Case MsgBoxResult.Retry
                ' Resume re-executes the statement that failed, so a persistent error brings the
                ' dialog back until Cancel is chosen.
                Resume
        End Select
        Exit Sub
Exit_Renamed:
        If gintPrinter Then
        End If
    End Sub
End Module

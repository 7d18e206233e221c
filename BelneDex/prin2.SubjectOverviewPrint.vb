' Prints a timetable grid with one row per selected lesson and a column for each period of each
' day, fitting as many days across the page as its width allows. It first sizes the layout from
' the page bounds and shared globals. It then walks day blocks in an outer loop and lessons in an
' inner loop, starting a new page when the rows overflow or a new day block begins, and redraws
' the page header through subHutoLsn and prnLsnKekaRanM each time. Each cell stacks up to four
' label lines (teacher, class, lesson name, room) in the order set by gintLPflg, taken from JUGYO
' for ordinary entries and from Sentaku when the entry's option code is above 29. The shared PFont
' is shrunk for long names and restored after each draw, and the run ends with an optional comment
' and sEndDOC.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Partial Module prin2
	
	Public Sub prnLsnKekaRan(ByRef PPEV As PrintPageEventArgs, ByRef ViewPage As Integer)

        ' Any runtime error jumps to the Retry/Cancel handler at the end of the routine.
        On Error GoTo prnLsnKekaRan_Err
        Dim G As System.Drawing.Graphics
        G = PPEV.Graphics
        gintPrintPage = 1
        Dim RYAKU As String
        Dim intDay, iLflg, intT, intC, kflg, yobiflg As Integer

		Dim intD As Integer
		Dim S As String
		Dim wLsnMax As Integer
        Dim iLsn As Integer
        Dim j As Integer
        Dim iFS As Single
        Dim pFS As Single

        ' Counts how many of the four label kinds are switched on: CShort(True) is -1, so
        ' subtracting it adds one for each gintLPflg(j) > 0. With teacher and room enabled, iLflg
        ' = 2, and each lesson row is two text lines high.
        iLflg = 0
        For j = 1 To 4
            iLflg = iLflg - CShort(gintLPflg(j) > 0)
        Next

		' WKintPrnOptLesson(0).iNum holds how many lessons are selected, and entries 1 to iNum
		' hold the lesson numbers.
		wLsnMax = WKintPrnOptLesson(0).iNum
		If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            PrnItiranSize(wLsnMax, iLflg, PPEV)
        Else
            gintIFontSize = gintRFontSize
        End If
		' A nonzero result from prnInit ends the routine before anything is drawn. PFont is first
		' rebuilt at its current size.
		If prnInit(PPEV) <> 0 Then
            pFS = PFont.Size
            PFont = New Font(PFont.FontFamily, pFS, PFont.Style)
            Exit Sub
        End If
        pFS = PFont.Size

        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' Works out how many days fit across the page. The margin is divided by 0.254 to
            ' convert millimetres into the hundredths of an inch used by PageBounds, and it is
            ' taken off both sides. One label column is also removed. The rest is divided by the
            ' cell width and by the periods per day, with 0.001 added to absorb float error.
            ' Example: width 1169, margin 10 gives 78.74, label 40, cell 42, 6 periods:
            ' (1169-78.74-40)/42/6 ≈ 4.17, so 4 days.
            gintPageYobiSu = Int((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2 - (gintzahyoX * gintLetters)) / (gintzahyoX * gintLetters + 2) / gintHour + 0.001)
        Else
            gintPageYobiSu = Int((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2 - (gintzahyoX * gintLetters)) / (gintzahyoX * gintLetters + 2) / gintHour + 0.001)
        End If
        ' At least one day per page is forced so the Step in the outer loop is never zero.
        If gintPageYobiSu = 0 Then gintPageYobiSu = 1
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' Rows per page is the height left after the margins and three header lines, divided
            ' by the row height (iLflg lines plus 2), minus one. This branch rounds with CInt,
            ' while the other branch truncates with Int.
            gintPageClsSu = CInt((PPEV.PageBounds.Height - gintRPriterTateyo / 0.254 * 2 - (gintzahyoY * 3) - 1) / (gintzahyoY * (iLflg) + 2)) - 1
        Else
            gintPageClsSu = Int((PPEV.PageBounds.Height - gintRPriterTateyo / 0.254 * 2 - (gintzahyoY * 3) - 1) / (gintzahyoY * (iLflg) + 2)) - 1
        End If
        If gintPageClsSu = 0 Then gintPageClsSu = 1

        Dim iNewLsn As Integer
		kflg = 0
		iNewLsn = 0
        Dim i As Integer

		Dim iXKern As Integer

        Dim LSNnum As Integer

        Dim iYobi, intHD, intH, intGKn As Integer
        Dim iRet As Integer

        ' Each pass covers one block of gintPageYobiSu days. Every block prints all lessons again,
        ' so the days run across the pages in sequence.
        For i = 1 To Define.gintDay Step gintPageYobiSu
            ' iXKern is the row index on the current page and decides the Y position of everything
            ' drawn for the lesson.
            iXKern = 0
            For iLsn = 1 To WKintPrnOptLesson(0).iNum
                LSNnum = WKintPrnOptLesson(iLsn).iNum
                iXKern = iXKern + 1
                ' The very first row only sets iNewLsn and draws the header. After that, a page
                ' break happens when the row would pass gintPageClsSu or when kflg marks the start
                ' of a new day block.
                If iNewLsn = 1 Then
                    If gintPageClsSu < iXKern Or kflg = 1 Then
                        NewP = NewPage(PPEV, G)
                        ' If NewPage returns False on a real printer, the routine only finishes
                        ' when a page range is set and the page counter has passed
                        ' gintPrintToPage. In preview it finishes at gintMAXPage and otherwise
                        ' returns without reaching sEndDOC.
                        If (NewP = False And gintPrinter = True) Then
                            If gintPrintRange = PrintRange.SomePages Then
                                If gintPrintPage > gintPrintToPage Then
                                    GoTo MsgPrin
                                End If
                            End If
                        ElseIf (NewP = False And gintPrinter = False) Then
                            If gintPrintPage = gintMAXPage Then
                                GoTo MsgPrin
                            Else
                                Exit Sub
                            End If
                        End If
                        ' After the break, layout state is reset and the row counter restarts at
                        ' 1, so the lesson that overflowed becomes the first row of the new page
                        ' under a fresh header.
                        iRet = prnInit(PPEV)
                        PrintXY.X = 0
                        PrintXY.Y = 0
                        kflg = 0
                        iXKern = 1

                        subHutoLsn(iLsn)
                        prnLsnKekaRanM(PPEV, i, WKintPrnOptLesson(0).iNum)
                    End If
                Else
                    iNewLsn = 1
                    subHutoLsn(iLsn)
                    prnLsnKekaRanM(PPEV, i, WKintPrnOptLesson(0).iNum)
                End If
                ' The row label column starts at X = 2, before the kaishiSNG offset is added.
                PrintXY.X = 2

                Call prnLColorSet(G, LSNnum)

                iFS = PFont.Size
                ' gintprnRYAKUM picks which of the three lesson name variants labels the row.
                Select Case gintprnRYAKUM
                    Case 0
                        RYAKU = Trim$(Define.Lesson(LSNnum).strName)
                    Case 1
                        RYAKU = Trim(Define.Lesson(LSNnum).strName1)
                    Case 2
                        RYAKU = Trim(Define.Lesson(LSNnum).strName2)
                End Select

                ' A name longer than gintLetters has its font scaled down so it fits the label
                ' width. For example, 6 characters with gintLetters = 4 gives size × 4/6.
                If gintLetters < Len(RYAKU) Then
                    PFont = New Font(PFont.FontFamily, PFont.Size * gintLetters / Len(RYAKU), PFont.Style)
                End If
                ' Row Y is iXKern × row height, plus two header lines. Subtracting (new size − old
                ' size) moves a shrunk label down by the amount it shrank.
                PrintXY.Y = iXKern * (gintzahyoY * (iLflg) + 2) + 2 - (PFont.Size - iFS) * 1 + (gintzahyoY * 2)
                ' kaishiSNG is the page origin offset. It is added to every computed position just
                ' before drawing.
                PrintXY = PrintXY + kaishiSNG
                G.DrawString(RYAKU, PFont, PBrush, PrintXY.X, PrintXY.Y)
                PFont = New Font(PFont.FontFamily, iFS, PFont.Style)

                ' The room name is drawn lower in the label column only when more than one label
                ' line is enabled. PFont has already been reset to iFS here, so the
                ' size-difference term is zero unless the room name shrinks the font afterwards.
                If iLflg > 1 Then
                    PrintXY.X = 1
                    PrintXY.Y = iXKern * (gintzahyoY * (iLflg) + 2) + (gintzahyoY * 3) + 1 - (PFont.Size - iFS) * 1 + (gintzahyoY * 2)
                    If gintLetters < Len(Trim$(Define.Room(Define.Lesson(LSNnum).intRoom).strName)) Then
                        PFont = New Font(PFont.FontFamily, iFS * gintLetters / Len(Trim$(Define.Room(Define.Lesson(LSNnum).intRoom).strName)), PFont.Style)
                    End If
                    PrintXY = PrintXY + kaishiSNG
                    G.DrawString(Trim$(Define.Room(Define.Lesson(LSNnum).intRoom).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If

                PFont = New Font(PFont.FontFamily, iFS, PFont.Style)

                intD = 0

                ' intD counts columns on this page, starting at 1, while iYobi is the absolute
                ' day. The loop stops early on the last, partial block when iYobi passes gintDay.
                For iYobi = i To i + gintPageYobiSu - 1
                    intHD = iYobi
                    If intHD > Define.gintDay Then Exit For
                    intD = intD + 1

                    For intH = 1 To Define.gintHour

                        intDay = (intHD - 1) * 8 + intH
                        ' An option code above 29 sends this cell through the Sentaku tables
                        ' instead of JUGYO. yobiflg + 1 is also passed to sItteModosiTZN.
                        If Define2.InLesson2020(LSNnum).DDHH(intHD)(intH).intHOPT(1) > 29 Then
                            yobiflg = 1
                        Else
                            yobiflg = 0
                        End If


                        intT = Define2.InLesson2020(LSNnum).DDHH(intHD)(intH).intNum(1)
                        intC = Define2.InLesson2020(LSNnum).DDHH(intHD)(intH).intKnum(1)

                        ' The marker string built from the option code is drawn at every label
                        ' line of the cell through subPrnStar.
                        S = fstrKakuStar(Define2.InLesson2020(LSNnum).DDHH(intHD)(intH).intHOPT(1))

                        iRet = sItteModosiTZN(yobiflg + 1, intT, 0, intHD, intH, False, 0)
                        Call FontBI(iRet)

                        ' intGKn is the vertical line slot within the row. gintLPflg(k) names the
                        ' slot where label kind k goes: 1 teacher, 2 class, 4 room, 3 lesson name.
                        For intGKn = 1 To iLflg
                            If gintLPflg(1) = intGKn Then
                                ' Cell X is the earlier day columns (intD − 1) × cell width ×
                                ' gintPrnHmax, plus intH cell widths, plus 1. Example: cell width
                                ' 42, gintPrnHmax 6, intD 2, intH 3 gives 252 + 126 + 1 = 379.
                                PrintXY.X = ((intD - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax) + (gintzahyoX * gintLetters + 2) * intH + 1
                                PrintXY.Y = iXKern * (gintzahyoY * (iLflg) + 2) + (gintzahyoY * (intGKn - 1)) + 2 + (gintzahyoY * 2)
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(G, S)

                                ' When gintSenflg is 1, drawing for these entries is handed to
                                ' subSenPRN. Otherwise the loop below draws one name itself.
                                If yobiflg = 1 And gintSenflg = 1 Then
                                    subSenPRN(PPEV, (gintzahyoY + 2), intT, 1, intC, 2, LSNnum)

                                ElseIf yobiflg = 1 Then
                                    ' Draws only the first Sentaku entry that belongs to this
                                    ' lesson and has "○" at character position intC of jFlg. If
                                    ' none matches, only the marker appears in that slot.
                                    For j = 1 To Sentaku(intT).intCRLTMAX
                                        If Sentaku(intT).CRLT(j).intL = LSNnum And Mid(Sentaku(intT).CRLT(j).jFlg, intC, 1) = "○" Then
                                            Call prnTColorSet(G, Sentaku(intT).CRLT(j).intT)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    G.DrawString(fstrMoji(Teach(Sentaku(intT).CRLT(j).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    G.DrawString(fstrMoji(Teach(Sentaku(intT).CRLT(j).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    G.DrawString(fstrMoji(Teach(Sentaku(intT).CRLT(j).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                            Exit For
                                        End If
                                    Next
                                Else
                                    ' Ordinary entries always take the first CRLT record of
                                    ' JUGYO(intT).
                                    Call prnTColorSet(G, JUGYO(intT).CRLT(0).intT)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            G.DrawString(fstrMoji(Teach(JUGYO(intT).CRLT(0).intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            G.DrawString(fstrMoji(Teach(JUGYO(intT).CRLT(0).intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            G.DrawString(fstrMoji(Teach(JUGYO(intT).CRLT(0).intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select

                                End If
                            End If
                            ' This block places the class label with the same geometry as the
                            ' teacher block. The subSenPRN call uses selector 3.
                            If gintLPflg(2) = intGKn Then
                                PrintXY.X = ((intD - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax) + (gintzahyoX * gintLetters + 2) * intH + 1
                                PrintXY.Y = iXKern * (gintzahyoY * (iLflg) + 2) + (gintzahyoY * (intGKn - 1)) + 2 + (gintzahyoY * 2)
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(G, S)
                                If yobiflg = 1 And gintSenflg = 1 Then
                                    subSenPRN(PPEV, (gintzahyoY + 2), intT, 3, intC, 2, LSNnum)

                                ElseIf yobiflg = 1 Then
                                    For j = 1 To Sentaku(intT).intCRLTMAX
                                        If Sentaku(intT).CRLT(j).intL = LSNnum And Mid(Sentaku(intT).CRLT(j).jFlg, intC, 1) = "○" Then
                                            Call prnCColorSet(G, Sentaku(intT).CRLT(j).intC)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    G.DrawString(fstrMoji(Class_Renamed(Sentaku(intT).CRLT(j).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    G.DrawString(fstrMoji(Class_Renamed(Sentaku(intT).CRLT(j).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    G.DrawString(fstrMoji(Class_Renamed(Sentaku(intT).CRLT(j).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                            Exit For
                                        End If
                                    Next
                                Else
                                    Call prnCColorSet(G, JUGYO(intT).CRLT(0).intC)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            G.DrawString(fstrMoji(Class_Renamed(JUGYO(intT).CRLT(0).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            G.DrawString(fstrMoji(Class_Renamed(JUGYO(intT).CRLT(0).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            G.DrawString(fstrMoji(Class_Renamed(JUGYO(intT).CRLT(0).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select

                                End If
                            End If
                            ' This block places the room label in the slot given by gintLPflg(4),
                            ' with the same branch structure.
                            If gintLPflg(4) = intGKn Then
                                PrintXY.X = ((intD - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax) + (gintzahyoX * gintLetters + 2) * intH + 1
                                PrintXY.Y = iXKern * (gintzahyoY * (iLflg) + 2) + (gintzahyoY * (intGKn - 1)) + 2 + (gintzahyoY * 2)
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(G, S)
                                If yobiflg = 1 And gintSenflg = 1 Then
                                    subSenPRN(PPEV, (gintzahyoY + 2), intT, 3, intC, 2, LSNnum)

                                ElseIf yobiflg = 1 Then
                                    For j = 1 To Sentaku(intT).intCRLTMAX
                                        If Sentaku(intT).CRLT(j).intL = LSNnum And Mid(Sentaku(intT).CRLT(j).jFlg, intC, 1) = "○" Then
                                            Call prnRColorSet(G, Sentaku(intT).CRLT(j).intR)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    G.DrawString(fstrMoji(Room(Sentaku(intT).CRLT(j).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    G.DrawString(fstrMoji(Room(Sentaku(intT).CRLT(j).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    G.DrawString(fstrMoji(Room(Sentaku(intT).CRLT(j).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                            Exit For
                                        End If
                                    Next
                                Else
                                    Call prnRColorSet(G, JUGYO(intT).CRLT(0).intR)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            G.DrawString(fstrMoji(Room(JUGYO(intT).CRLT(0).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            G.DrawString(fstrMoji(Room(JUGYO(intT).CRLT(0).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            G.DrawString(fstrMoji(Room(JUGYO(intT).CRLT(0).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select

                                End If
                            End If
                            ' The lesson-name slot has no subSenPRN branch. Here Sentaku entries
                            ' always use the "○" scan and draw the JName of the matching entry.
                            If gintLPflg(3) = intGKn Then
                                PrintXY.X = ((intD - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax) + (gintzahyoX * gintLetters + 2) * intH + 1
                                PrintXY.Y = iXKern * (gintzahyoY * (iLflg) + 2) + (gintzahyoY * (intGKn - 1)) + 2 + (gintzahyoY * 2)
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(G, S)
                                If yobiflg = 1 Then
                                    For j = 1 To Sentaku(intT).intCRLTMAX
                                        If Sentaku(intT).CRLT(j).intL = LSNnum And Mid(Sentaku(intT).CRLT(j).jFlg, intC, 1) = "○" Then
                                            Call prnJColorSet(G, Sentaku(intT).CRLT(j).intC, Sentaku(intT).CRLT(j).intR, Sentaku(intT).CRLT(j).intL, Sentaku(intT).CRLT(j).intT)
                                            G.DrawString(fstrMoji(Sentaku(intT).JName(j), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Exit For
                                        End If
                                    Next
                                Else
                                    ' The colour is chosen from all four parts of the record
                                    ' (class, room, lesson, teacher).
                                    Call prnJColorSet(G, JUGYO(intT).CRLT(0).intC, JUGYO(intT).CRLT(0).intR, JUGYO(intT).CRLT(0).intL, JUGYO(intT).CRLT(0).intT)
                                    G.DrawString(fstrMoji(JUGYO(intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                End If
                            End If
                        Next intGKn
                        ' PFont is rebuilt at its current point size with only the configured bold
                        ' and italic flags.
                        PFont = New Font(PFont.FontFamily, PFont.SizeInPoints, CType(IIf(gstrRFontBold, FontStyle.Bold, 0) Or IIf(gstrRFontItalic, FontStyle.Italic, 0), FontStyle))
                    Next intH
                Next iYobi
            Next iLsn
            ' Marks the end of a day block so the first lesson of the next block forces a new
            ' page.
            kflg = 1
        Next i

MsgPrin: '----------------------------------------------------------------------------------
        ' The closing comment text gstrCMT is drawn only when gintCMTFlg is 1 and gintKobetu is 0,
        ' at the left offset and just below the last drawn position.
        If gintCMTFlg = 1 And gintKobetu = 0 Then
            G.DrawString("", PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
            PrintXY.Y = PrintXY.Y - (gintzahyoY / 2) + 1 + (gintzahyoY * 2)
            PrintXY.X = kaishiSNG.Width
            G.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        End If

        ' Every path that reaches the MsgPrin label, whether by finishing the loops or by jumping
        ' there on a page limit, calls sEndDOC. A message box follows only for real printing.
        Call sEndDOC(PPEV)
        If gintPrinter = True Then
            MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        End If
        Exit Sub

prnLsnKekaRan_Err:
		' Retry runs the failed statement again with Resume. Cancel leaves through the exit label,
		' which does nothing more.
		Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
			Case MsgBoxResult.Cancel
				GoTo prnLsnKekaRan_Exit
			Case MsgBoxResult.Retry
				Resume 
		End Select
		Exit Sub
		
prnLsnKekaRan_Exit: 
		If gintPrinter = True Then
		End If
	End Sub
End Module

' Paints one cell of the timetable grid, choosing between the top-left corner, the header row (j =
' 0), the header column (i = 0) and body cells. For a body cell it maps the column through
' intNarabiD and intNarabiH to a slot pair (istn6, istn7), and the row through TENAOSI.TenatblVI
' to one teacher, class, room or lesson. It then reads that slot from the matching In...2020 table
' and resolves the booked JUGYO or Sentaku record into the shared iCC, iRR_Renamed, iLL and iTT
' indexes. Those indexes drive the ClsO background, the overlay lines for masks, warnings,
' selection and drag state, and the text lines enabled by the Check1 boxes. Every drawing call
' targets the passed GRP, and layout comes from shared values such as Xdiff, Ydiff, aida, Xstart
' and Ystart, which this method reads but never sets.
Option Strict Off
Option Explicit On
Partial Public Class frmTenav3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' i is the grid column and j the grid row, with 0 meaning the header in each direction. Each
    ''' call draws one cell, so the caller repeats it for every (i, j) it wants painted. Shared
    ''' fields such as iXdiff, jYdiff, IntDateOfGstrDay and the iCC/iRR_Renamed/iLL/iTT group are
    ''' left holding this cell's values when the method returns.
    ''' </summary>
    Public Sub Disp1(ByVal i As Integer, ByVal j As Integer, ByVal rmgNum As Integer, ByVal GRP As System.Drawing.Graphics) 'rmgNum 部屋番号
        '
        '-- 20210328 added expression -- ↓
        Dim s1 As Object
        '-- 20210328 added expression -- ↑

        '------------- 20170319A added Expression ------------- ↓
        Dim strSK As String
        '------------- 20170319A added Expression ------------- ↑

        Dim k As Integer
        ' iTeach is set from crltNumV for every row kind. iClass, iRoom and iLesson are set only
        ' for rows of their own kind and otherwise stay at 0. The mask and selection tests further
        ' down compare all four, so a row of one kind leaves the other three at 0.
        Dim iTeach As Integer
        Dim iClass As Integer
        Dim iRoom As Integer
        Dim iLesson As Integer

        ' Passed to fWatchJ or fWatchS. Its StatFLG is reset to 0 before those calls and read
        ' afterwards to pick the amber (4 to 6) or red (7 to 9) outline.
        Dim tblSJ As AIgogo.tblHYOUKA
        ' Describes the booked slot for this cell: slot pair, JUGYO or Sentaku number, intJnum,
        ' intKnum, and intSJ (1 for the JUGYO path, 2 for the Sentaku path). It is compared with
        ' TENAOSI.TeDDS and TENAOSI.TeBlue to decide the highlight outlines.
        Dim tblSS As TENAOSI.tblTEIAN

        ' Slot pair for the column. istn6 indexes gstrDay and istn7 indexes gstrHour in the header
        ' row, and both index every iNM and DDHH table. The parity of istn6 also alternates the
        ' body outline between white and black.
        Dim istn6 As Integer
        Dim istn7 As Integer

        ' iRgmo is the column's position in intNarabiD/intNarabiH, and iHH is the row's position
        ' in TENAOSI.TenatblVI. Both are derived from i and j plus the scroll offsets.
        Dim iRgmo As Integer
        Dim iHH As Integer

        ' Result of ItteModosi.sItteModosiTZN for the booked record. A positive value, combined
        ' with gintItteView > 0, adds a blue outline to the cell.
        Dim iRESU As Integer
        ' Holds the booked JUGYO number (iJJ) or Sentaku number (iSS), or 0 when the slot is
        ' empty. It is passed to sItteModosiTZN and to the three mask-check functions.
        Dim iksjflg As Integer
        ' iKincj takes intNum(0) only when that value is above 1, and it sizes the count badge.
        ' iflg keeps the raw intHOPT(1) code and intKincj keeps intKnum(1); both are passed to the
        ' mask checks.
        Dim iKincj As Integer
        ' 0 when the cell does not match the TeDDS selection. 1 when the number and the
        ' JUGYO/Sentaku kind match. 2 when intJnum also matches.
        Dim iHantei As Integer
        Dim iflg As Integer
        Dim intKincj As Integer

        ' Vertical offset of the next text line inside a body cell. Each enabled line adds Ydiff /
        ' iLcnt, and the Integer type rounds the step. For example, Ydiff 40 and iLcnt 3 give
        ' 13.33, stored as 13, so the lines sit at +0, +13 and +26.
        Dim igyou As Integer
        ' First holds the raw slot code from iNM or intHOPT. It is then remapped into an index
        ' into ClsO for PRcaMaker.
        Dim shifter As Integer

        ' cMx/cMy are the header cell size less one pen width, so the border stays inside the
        ' cell. cPx/cPy are the text anchor passed to PSTRMaker.
        Dim cMx As Single
        Dim cMy As Single
        Dim cPx As Single
        Dim cPy As Single
        ' Pen width used for every outline and line in this method.
        Dim LW As Single = 2
        ' Any runtime error, such as an index outside one of the tables below, continues at the
        ' next statement instead of aborting the paint. A cell can therefore come out partly drawn
        ' rather than raising an error.
        On Error Resume Next
        ' Floors the font size input at 0.1, which also catches a NaN P1FS because the comparison
        ' is then False. The size is P1FS × GSngSysFntHRatio × gintFontRatiov2 / 13.33; for
        ' example, 10 × 1 × 20 / 13.33 gives about 15.
        If Not P1FS > 0.1F Then
            Me.Pic1.Font = New Font(Pic1.Font.FontFamily, 0.1F * Define.GSngSysFntHRatio * Define.gintFontRatiov2 / 13.33F)
        Else
            Me.Pic1.Font = New Font(Pic1.Font.FontFamily, P1FS * Define.GSngSysFntHRatio * Define.gintFontRatiov2 / 13.33F)
        End If

        ' Top-left corner cell. It gets only the light-gray RGB(240,240,240) background, a
        ' QBColor(8) gray outline and a POLNMaker stroke across the same box. The end points are
        ' Xdiff - aida and Ydiff - aida, which leaves an aida gap on the right and bottom.
        If i = 0 And j = 0 Then
            Call FenteRio.PRFLMaker(GRP, 0, 0, Xdiff - aida, Ydiff - aida, RGB(240, 240, 240))
            Call FenteRio.PRLNMaker(GRP, 0, 0, Xdiff - aida, Ydiff - aida, QBColor(8), LW)
            Call FenteRio.POLNMaker(GRP, 0, 0, Xdiff - aida, Ydiff - aida, QBColor(8), LW)
        Else

            ' Clears the per-cell flags so that nothing from the previous cell leaks into the
            ' tests below. Later drawing relies on iksjflg, iflg, iHantei and iKincj being 0
            ' unless this cell sets them.
            Call siCRLTJSClear()
            iksjflg = 0
            iflg = 0
            iHantei = 0
            iKincj = 0

            ' iXdiff and jYdiff are not declared here, so they are shared with the rest of the
            ' form. For example, i = 3 with Xdiff = 40 puts the cell's left edge at x = 120.
            iXdiff = i * Xdiff
            jYdiff = j * Ydiff

            ' With SplitFlg set, every cell is drawn at the origin of GRP instead of at its grid
            ' offset.
            If SplitFlg Then
                iXdiff = 0
                jYdiff = 0
            End If


            ' A single pen is recoloured for each outline below. It is disposed before each early
            ' Exit Sub and once more after the outline step.
            Dim slnCol As Pen = New Pen(Color.Gray, LW)
            cMx = Xdiff - LW
            cMy = Ydiff - LW

            ' Header cells get the light-gray background first, sized by cMx/cMy so the pen stroke
            ' drawn next stays inside the cell.
            If i = 0 Or j = 0 Then
                Dim hdrBrush As SolidBrush = New SolidBrush(ColorTranslator.FromOle(RGB(240, 240, 240)))
                GRP.FillRectangle(hdrBrush, iXdiff, jYdiff, cMx, cMy)
                hdrBrush.Dispose()

                ' Highlights one header-column cell in lime green when j equals HeaderOFGy. A
                ' HeaderOFGy of 0 or less disables it. The box is inset by the pen width on the
                ' left and top, and its width shrinks by two pen widths. For example, Xdiff 40 and
                ' LW 2 give x + 2 and width 34.
                If i = 0 And j = HeaderOFGy And HeaderOFGy > 0 Then

                    slnCol.Color = Color.LimeGreen

                    GRP.DrawRectangle(slnCol, iXdiff + slnCol.Width, jYdiff + slnCol.Width, cMx - slnCol.Width * 2, cMy - slnCol.Width)
                ElseIf j = 0 And i = HeaderOfGx And HeaderOfGx > 0 Then

                    slnCol.Color = Color.LimeGreen

                    ' Same highlight for the header-row cell at i = HeaderOfGx. Here it is the
                    ' height that shrinks by two pen widths instead of the width.
                    GRP.DrawRectangle(slnCol, iXdiff + slnCol.Width, jYdiff + slnCol.Width, cMx - slnCol.Width, cMy - slnCol.Width * 2)
                Else
                    GRP.DrawRectangle(slnCol, iXdiff, jYdiff, cMx, cMy)

                End If
            End If
            ' A True comparison converts to -1 here, so for i ≠ 0 this gives i + Xstart - 1, and
            ' for i = 0 it gives 0. For example, i = 3 with Xstart = 2 gives (1 - 3 - 2) × -1 = 4.
            iRgmo = (1 - i - Xstart) * (i <> 0)
            ' The column position selects the slot pair. Header-column calls (i = 0) always read
            ' entry 0.
            istn6 = intNarabiD(iRgmo)
            istn7 = intNarabiH(iRgmo)

            ' Row position computed the same way: j + Ystart - 1 for j ≠ 0, and 0 for the header
            ' row.
            iHH = (1 - j - Ystart) * (j <> 0)


            ' Rows outside 0..TenatblVICnt (both ends inclusive) draw nothing beyond the header
            ' background already painted. The pen is disposed before leaving.
            If iHH < 0 Or iHH > TENAOSI.TenatblVICnt Then
                slnCol.Dispose()
                Exit Sub
            End If

            ' crltNumV is loaded into iTeach for every row kind. Because of this, each bound check
            ' below effectively tests crltNumV against the count for that row's kind.
            iTeach = TENAOSI.TenatblVI(iHH).crltNumV

            ' crltV selects the table the row shows: 4 Teach, 1 Class_Renamed, 2 Room, 3 Lesson. A
            ' row number above the matching gint count, or a column position above 224, ends the
            ' call.
            If TENAOSI.TenatblVI(iHH).crltV = 4 Then
                iTeach = TENAOSI.TenatblVI(iHH).crltNumV
                If iTeach > gintTeach Or iRgmo > 224 Then
                    slnCol.Dispose()
                    Exit Sub
                End If
            ElseIf TENAOSI.TenatblVI(iHH).crltV = 1 Then
                iClass = TENAOSI.TenatblVI(iHH).crltNumV
                If iTeach > gintClass Or iRgmo > 224 Then
                    slnCol.Dispose()
                    Exit Sub
                End If
            ElseIf TENAOSI.TenatblVI(iHH).crltV = 2 Then
                iRoom = TENAOSI.TenatblVI(iHH).crltNumV
                If iTeach > gintRoom Or iRgmo > 224 Then
                    slnCol.Dispose()
                    Exit Sub
                End If
            ElseIf TENAOSI.TenatblVI(iHH).crltV = 3 Then
                iLesson = TENAOSI.TenatblVI(iHH).crltNumV
                If iTeach > gintLesson Or iRgmo > 224 Then
                    slnCol.Dispose()
                    Exit Sub
                End If
            End If

            ' Body outlines use white for even istn6 and black for odd, which alternates the grid
            ' colour per istn6 group. The header column uses the cMx width and the header row the
            ' cMy height.
            If i > 0 And j > 0 And istn6 Mod 2 = 0 Then
                slnCol.Color = Color.White
                GRP.DrawRectangle(slnCol, iXdiff, jYdiff, Xdiff, Ydiff)
            ElseIf i <> 0 And j <> 0 Then
                slnCol.Color = Color.Black
                GRP.DrawRectangle(slnCol, iXdiff, jYdiff, Xdiff, Ydiff)

            ElseIf i = 0 Then
                slnCol.Color = Color.Black
                GRP.DrawRectangle(slnCol, iXdiff, jYdiff, cMx, Ydiff)
            ElseIf j = 0 Then
                slnCol.Color = Color.Black
                GRP.DrawRectangle(slnCol, iXdiff, jYdiff, Xdiff, cMy)
            End If

            slnCol.Dispose()


            ' A negative column position arises when i + Xstart - 1 < 0. Such a cell, or one with
            ' a negative row number, is painted as an empty cell: QBColor(15) white fill with a
            ' QBColor(8) gray border. None of the content drawing below runs for it.
            If iRgmo < 0 Or iTeach < 0 Then

                Call FenteRio.PRFLMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff - aida, jYdiff + Ydiff - aida, QBColor(15))
                Call FenteRio.PRLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff - aida, jYdiff + Ydiff - aida, QBColor(8), LW)
            Else
                ' Reset so that the warning outlines below react only to what fWatchJ or fWatchS
                ' report for this cell.
                tblSJ.StatFLG = 0
                ' Teacher row. The slot is read only when the teacher's iNM code for (istn6,
                ' istn7) is 1, 9 or 57; any other code leaves shifter as the raw iNM value for the
                ' palette step.
                If iRgmo > 0 And TENAOSI.TenatblVI(iHH).crltV = 4 Then
                    iTeach = TENAOSI.TenatblVI(iHH).crltNumV
                    shifter = Teach(iTeach).iOPT.iNM(istn6, istn7)

                    If shifter = 1 Or shifter = 9 Or shifter = 57 Then

                        ' intHOPT(1) > 0 marks a booked entry. Index 1 of intHOPT, intNum, intJnum
                        ' and intKnum describes that booking, while intNum(0) supplies the count.
                        If InTeach2020(iTeach).DDHH(istn6)(istn7).intHOPT(1) > 0 Then

                            If InTeach2020(iTeach).DDHH(istn6)(istn7).intNum(0) > 1 Then
                                iKincj = InTeach2020(iTeach).DDHH(istn6)(istn7).intNum(0)
                            End If

                            '-------------------------------------------------------------201704341630---------------
                            iflg = InTeach2020(iTeach).DDHH(istn6)(istn7).intHOPT(1)

                            ' From here on, shifter holds the booking code. The Select below
                            ' handles only codes 10–13 and 20–23 (JUGYO) and 30–33 and 40–43
                            ' (Sentaku). Any other code leaves iSJ, iSS, iJJ and the four index
                            ' fields at whatever values they already hold.
                            shifter = InTeach2020(iTeach).DDHH(istn6)(istn7).intHOPT(1)

                            tblSS.intDDD = istn6
                            tblSS.intDHH = istn7

                            tblSS.intJnum = InTeach2020(iTeach).DDHH(istn6)(istn7).intJnum(1)
                            tblSS.intKnum = InTeach2020(iTeach).DDHH(istn6)(istn7).intKnum(1)
                            intKincj = InTeach2020(iTeach).DDHH(istn6)(istn7).intKnum(1)
                            tblSS.intNum = InTeach2020(iTeach).DDHH(istn6)(istn7).intNum(1)

                            ' The booking is always described as one slot long here.
                            tblSS.intLEN = 1

                            Select Case shifter '-------------------------------------------------201704341630---------------
                                ' JUGYO path. The class, room, lesson and teacher shown in the
                                ' cell come from the record's first CRLT entry, index 0.
                                Case 10, 11, 12, 13, 20, 21, 22, 23
                                    iSJ = 1
                                    iSS = 0
                                    iJJ = InTeach2020(iTeach).DDHH(istn6)(istn7).intNum(1)
                                    iksjflg = iJJ
                                    iCC = JUGYO(iJJ).CRLT(0).intC
                                    iRR_Renamed = JUGYO(iJJ).CRLT(0).intR
                                    iLL = JUGYO(iJJ).CRLT(0).intL
                                    iTT = JUGYO(iJJ).CRLT(0).intT
                                    tblSS.intSJ = iSJ
                                    s1 = fWatchJ(tblSS, tblSJ)

                                ' Sentaku path. The record has several CRLT entries, so the loop
                                ' below picks the one belonging to this teacher.
                                Case 30, 31, 32, 33, 40, 41, 42, 43

                                    iSJ = 2
                                    iJJ = 0
                                    iSS = InTeach2020(iTeach).DDHH(istn6)(istn7).intNum(1)
                                    iksjflg = iSS

                                    ' Finds the first entry whose intT is this teacher and whose
                                    ' jFlg has "○" at the 1-based character position intKnum(1).
                                    ' For example, intKnum(1) = 3 tests the third character.
                                    For k = 1 To Sentaku(iSS).intCRLTMAX

                                        If iTeach = Sentaku(iSS).CRLT(k).intT And _
                                            Mid(New String(Sentaku(iSS).CRLT(k).jFlg), InTeach2020(iTeach).DDHH(istn6)(istn7).intKnum(1), 1) = "○" Then

                                            Exit For

                                        End If


                                    Next k
                                    ' If no entry matches, the loop leaves k at intCRLTMAX + 1,
                                    ' and this clamps it to the last entry. For example, with
                                    ' intCRLTMAX = 3 and no match, k goes from 4 to 3.
                                    If k > Sentaku(iSS).intCRLTMAX Then
                                        k = Sentaku(iSS).intCRLTMAX
                                    End If

                                    iCC = Sentaku(iSS).CRLT(k).intC
                                    iRR_Renamed = Sentaku(iSS).CRLT(k).intR
                                    iLL = Sentaku(iSS).CRLT(k).intL
                                    iTT = Sentaku(iSS).CRLT(k).intT

                                    tblSS.intSJ = iSJ
                                    s1 = fWatchS(tblSS, tblSJ)


                            End Select

                            ' Compares the booking with the TeDDS selection. A match on number and
                            ' kind gives 1, and a further match on intJnum gives 2. iHantei drives
                            ' the pink outline later.
                            If TENAOSI.TeDDS.sJJ = tblSS.intNum And TENAOSI.TeDDS.sSJ = tblSS.intSJ Then
                                iHantei = 1
                                If TENAOSI.TeDDS.sjNUM = tblSS.intJnum Then
                                    iHantei = 2
                                End If
                            End If
                            ' The result is only tested for being positive, which together with
                            ' gintItteView adds the blue outline.
                            iRESU = ItteModosi.sItteModosiTZN(iSJ, iksjflg, 0, istn6, istn7, False, 0)

                        Else


                            ' The code allowed reading, but the slot has no booking. The shared
                            ' cell fields are cleared and iksjflg is zeroed, so the mask checks
                            ' see an empty slot.
                            siCRLTJSClear()
                            iksjflg = 0
                        End If

                    End If

                ElseIf iRgmo > 0 And TENAOSI.TenatblVI(iHH).crltV = 3 Then
                    ' Lesson row. It follows the same steps as the teacher row, but reads Lesson
                    ' and InLesson2020 and matches Sentaku entries on intL.
                    iLesson = TENAOSI.TenatblVI(iHH).crltNumV
                    shifter = Lesson(iLesson).iOPT.iNM(istn6, istn7)

                    If shifter = 1 Or shifter = 9 Or shifter = 57 Then

                        If InLesson2020(iLesson).DDHH(istn6)(istn7).intHOPT(1) > 0 Then

                            If InLesson2020(iLesson).DDHH(istn6)(istn7).intNum(0) > 1 Then
                                iKincj = InLesson2020(iLesson).DDHH(istn6)(istn7).intNum(0)
                            End If

                            iflg = InLesson2020(iLesson).DDHH(istn6)(istn7).intHOPT(1)

                            shifter = InLesson2020(iLesson).DDHH(istn6)(istn7).intHOPT(1)

                            tblSS.intDDD = istn6
                            tblSS.intDHH = istn7

                            tblSS.intJnum = InLesson2020(iLesson).DDHH(istn6)(istn7).intJnum(1)
                            tblSS.intKnum = InLesson2020(iLesson).DDHH(istn6)(istn7).intKnum(1)
                            intKincj = InLesson2020(iLesson).DDHH(istn6)(istn7).intKnum(1)
                            tblSS.intNum = InLesson2020(iLesson).DDHH(istn6)(istn7).intNum(1)

                            tblSS.intLEN = 1

                            Select Case shifter
                                Case 10, 11, 12, 13, 20, 21, 22, 23


                                    iSJ = 1
                                    iSS = 0
                                    iJJ = InLesson2020(iLesson).DDHH(istn6)(istn7).intNum(1)
                                    iksjflg = iJJ
                                    iCC = JUGYO(iJJ).CRLT(0).intC
                                    iRR_Renamed = JUGYO(iJJ).CRLT(0).intR
                                    iLL = JUGYO(iJJ).CRLT(0).intL
                                    iTT = JUGYO(iJJ).CRLT(0).intT

                                    tblSS.intSJ = iSJ
                                    s1 = fWatchJ(tblSS, tblSJ)


                                Case 30, 31, 32, 33, 40, 41, 42, 43

                                    iSJ = 2

                                    iJJ = 0
                                    iSS = InLesson2020(iLesson).DDHH(istn6)(istn7).intNum(1)
                                    iksjflg = iSS

                                    For k = 1 To Sentaku(iSS).intCRLTMAX

                                        ' The Sentaku entry is chosen by lesson number instead of
                                        ' teacher number, with the same "○" test on jFlg.
                                        If iLesson = Sentaku(iSS).CRLT(k).intL And _
                                            Mid(New String(Sentaku(iSS).CRLT(k).jFlg), InLesson2020(iLesson).DDHH(istn6)(istn7).intKnum(1), 1) = "○" Then
                                            Exit For

                                        End If

                                    Next k
                                    If k > Sentaku(iSS).intCRLTMAX Then
                                        k = Sentaku(iSS).intCRLTMAX
                                    End If

                                    iCC = Sentaku(iSS).CRLT(k).intC
                                    iRR_Renamed = Sentaku(iSS).CRLT(k).intR
                                    iLL = Sentaku(iSS).CRLT(k).intL
                                    iTT = Sentaku(iSS).CRLT(k).intT

                                    tblSS.intSJ = iSJ
                                    s1 = fWatchS(tblSS, tblSJ)


                            End Select

                            If TENAOSI.TeDDS.sJJ = tblSS.intNum And TENAOSI.TeDDS.sSJ = tblSS.intSJ Then
                                iHantei = 1
                                If TENAOSI.TeDDS.sjNUM = tblSS.intJnum Then
                                    iHantei = 2
                                End If
                            End If
                            iRESU = ItteModosi.sItteModosiTZN(iSJ, iksjflg, 0, istn6, istn7, False, 0)

                        Else
                            siCRLTJSClear()
                            iksjflg = 0
                        End If

                    Else

                        ' When the lesson's iNM code is not 1, 9 or 57, only iLL is cleared. The
                        ' other index fields keep their values.
                        iLL = 0
                    End If

                ElseIf iRgmo > 0 And TENAOSI.TenatblVI(iHH).crltV = 2 Then
                    ' Room row. Unlike the teacher and lesson rows, the intNum(0) count is read
                    ' before the booking test, so the badge count is taken even when
                    ' intHOPT(kankari) is 0.
                    iRoom = TENAOSI.TenatblVI(iHH).crltNumV
                    ' Booking index used for every DDHH array in this branch; it is fixed at 1.
                    Dim kankari As Integer = 1

                    shifter = Room(iRoom).iOPT.iNM(istn6, istn7)

                    If shifter = 1 Or shifter = 9 Or shifter = 57 Then

                        If InRoom2020(iRoom).DDHH(istn6)(istn7).intNum(0) > 1 Then
                            iKincj = InRoom2020(iRoom).DDHH(istn6)(istn7).intNum(0)
                        End If

                        If InRoom2020(iRoom).DDHH(istn6)(istn7).intHOPT(kankari) > 0 Then

                            iflg = InRoom2020(iRoom).DDHH(istn6)(istn7).intHOPT(kankari)

                            shifter = InRoom2020(iRoom).DDHH(istn6)(istn7).intHOPT(kankari)

                            tblSS.intDDD = istn6
                            tblSS.intDHH = istn7

                            tblSS.intJnum = InRoom2020(iRoom).DDHH(istn6)(istn7).intJnum(kankari)
                            tblSS.intKnum = InRoom2020(iRoom).DDHH(istn6)(istn7).intKnum(kankari)
                            intKincj = InRoom2020(iRoom).DDHH(istn6)(istn7).intKnum(kankari)

                            tblSS.intNum = InRoom2020(iRoom).DDHH(istn6)(istn7).intNum(kankari)

                            tblSS.intLEN = 1


                            Select Case shifter
                                Case 10, 11, 12, 13, 20, 21, 22, 23

                                    iSJ = 1
                                    iSS = 0
                                    iJJ = InRoom2020(iRoom).DDHH(istn6)(istn7).intNum(kankari)
                                    iksjflg = iJJ
                                    iCC = JUGYO(iJJ).CRLT(0).intC
                                    iRR_Renamed = JUGYO(iJJ).CRLT(0).intR
                                    iLL = JUGYO(iJJ).CRLT(0).intL
                                    iTT = JUGYO(iJJ).CRLT(0).intT

                                    tblSS.intSJ = iSJ
                                    s1 = fWatchJ(tblSS, tblSJ)


                                Case 30, 31, 32, 33, 40, 41, 42, 43

                                    iSJ = 2

                                    iJJ = 0

                                    iSS = InRoom2020(iRoom).DDHH(istn6)(istn7).intNum(kankari)
                                    iksjflg = iSS
                                    ' Counts how many of entries 1..kankari point at a different
                                    ' Sentaku number. With kankari = 1 and iSS taken from
                                    ' intNum(1), iKaburi stays 0, so isuukei - iKaburi is 1.
                                    Dim isuukei As Integer = kankari
                                    Dim iKaburi As Integer = 0
                                    For k = 1 To kankari
                                        If InRoom2020(iRoom).DDHH(istn6)(istn7).intNum(k) <> iSS Then
                                            iKaburi = iKaburi + 1

                                        End If
                                    Next k

                                    For k = 1 To Sentaku(iSS).intCRLTMAX
                                        ' Because that difference is 1, the test fails, and each
                                        ' pass of this loop uses the Else branch: it matches the
                                        ' entry whose intR is this room and whose jFlg has "○" at
                                        ' position intKnum(1).
                                        If isuukei - iKaburi > 1 Then
                                            If InRoom2020(iRR_Renamed).DDHH(istn6)(istn7).intJnum(kankari) = _
                                                InRoom2020(iRoom).DDHH(istn6)(istn7).intJnum(kankari - 1) And _
                                                Mid(New String(Sentaku(iSS).CRLT(k).jFlg), InRoom2020(iRoom).DDHH(istn6)(istn7).intKnum(kankari), 1) = "○" Then
                                                isuukei = isuukei - 1
                                            ElseIf iRR_Renamed = Sentaku(iSS).CRLT(k).intR And _
                                                Mid(New String(Sentaku(iSS).CRLT(k).jFlg), InRoom2020(iRR_Renamed).DDHH(istn6)(istn7).intKnum(kankari), 1) = "○" Then
                                                Exit For
                                            End If

                                        Else
                                            If iRoom = Sentaku(iSS).CRLT(k).intR And _
                                                       Mid(New String(Sentaku(iSS).CRLT(k).jFlg), InRoom2020(iRoom).DDHH(istn6)(istn7).intKnum(kankari), 1) = "○" Then
                                                Exit For
                                            End If
                                        End If
                                    Next k
                                    If k > Sentaku(iSS).intCRLTMAX Then

                                        k = Sentaku(iSS).intCRLTMAX
                                    End If

                                    iCC = Sentaku(iSS).CRLT(k).intC
                                    iRR_Renamed = Sentaku(iSS).CRLT(k).intR
                                    iLL = Sentaku(iSS).CRLT(k).intL
                                    iTT = Sentaku(iSS).CRLT(k).intT

                                    tblSS.intSJ = iSJ
                                    s1 = fWatchS(tblSS, tblSJ)


                            End Select

                            If TENAOSI.TeDDS.sJJ = tblSS.intNum And TENAOSI.TeDDS.sSJ = tblSS.intSJ Then
                                iHantei = 1
                                If TENAOSI.TeDDS.sjNUM = tblSS.intJnum Then
                                    iHantei = 2
                                End If
                            End If
                            iRESU = ItteModosi.sItteModosiTZN(iSJ, iksjflg, 0, istn6, istn7, False, 0)

                        Else
                            siCRLTJSClear()
                            iksjflg = 0
                        End If

                    End If

                ElseIf iRgmo >= 0 And TENAOSI.TenatblVI(iHH).crltV = 1 Then
                    ' Class row. Unlike the other three kinds, it accepts iRgmo = 0, which is what
                    ' a header-column call (i = 0) yields, so such a call also reads slot entry 0
                    ' for the class. Here the count is read before the booking test, as in the
                    ' room row.
                    iClass = TENAOSI.TenatblVI(iHH).crltNumV
                    shifter = Class_Renamed(iClass).iOPT.iNM(istn6, istn7)
                    If shifter = 1 Or shifter = 9 Or shifter = 57 Then

                        If InClass2020(iClass).DDHH(istn6)(istn7).intNum(0) > 1 Then
                            iKincj = InClass2020(iClass).DDHH(istn6)(istn7).intNum(0)
                        End If

                        If InClass2020(iClass).DDHH(istn6)(istn7).intHOPT(1) > 0 Then

                            iflg = InClass2020(iClass).DDHH(istn6)(istn7).intHOPT(1)

                            shifter = InClass2020(iClass).DDHH(istn6)(istn7).intHOPT(1)

                            tblSS.intDDD = istn6
                            tblSS.intDHH = istn7

                            tblSS.intJnum = InClass2020(iClass).DDHH(istn6)(istn7).intJnum(1)
                            tblSS.intKnum = InClass2020(iClass).DDHH(istn6)(istn7).intKnum(1)
                            intKincj = InClass2020(iClass).DDHH(istn6)(istn7).intKnum(1)
                            tblSS.intNum = InClass2020(iClass).DDHH(istn6)(istn7).intNum(1)

                            tblSS.intLEN = 1

                            Select Case shifter
                                Case 10, 11, 12, 13, 20, 21, 22, 23

                                    iSJ = 1
                                    iSS = 0
                                    iJJ = InClass2020(iClass).DDHH(istn6)(istn7).intNum(1)
                                    iksjflg = iJJ
                                    iCC = JUGYO(iJJ).CRLT(0).intC
                                    iRR_Renamed = JUGYO(iJJ).CRLT(0).intR
                                    iLL = JUGYO(iJJ).CRLT(0).intL
                                    iTT = JUGYO(iJJ).CRLT(0).intT
                                    tblSS.intSJ = iSJ
                                    s1 = fWatchJ(tblSS, tblSJ)


                                Case 30, 31, 32, 33, 40, 41, 42, 43
                                    iSJ = 2
                                    iJJ = 0
                                    iSS = InClass2020(iClass).DDHH(istn6)(istn7).intNum(1)
                                    iksjflg = iSS

                                    For k = 1 To Sentaku(iSS).intCRLTMAX

                                        ' The Sentaku entry is chosen by class number, with the
                                        ' same "○" test on jFlg.
                                        If iClass = Sentaku(iSS).CRLT(k).intC And _
                                            Mid(New String(Sentaku(iSS).CRLT(k).jFlg), InClass2020(iClass).DDHH(istn6)(istn7).intKnum(1), 1) = "○" Then

                                            Exit For

                                        End If

                                    Next k
                                    If k > Sentaku(iSS).intCRLTMAX Then
                                        k = Sentaku(iSS).intCRLTMAX
                                    End If

                                    iCC = Sentaku(iSS).CRLT(k).intC
                                    iRR_Renamed = Sentaku(iSS).CRLT(k).intR
                                    iLL = Sentaku(iSS).CRLT(k).intL
                                    iTT = Sentaku(iSS).CRLT(k).intT

                                    tblSS.intSJ = iSJ
                                    s1 = fWatchS(tblSS, tblSJ)


                            End Select

                            If TENAOSI.TeDDS.sJJ = tblSS.intNum And TENAOSI.TeDDS.sSJ = tblSS.intSJ Then
                                iHantei = 1
                                If TENAOSI.TeDDS.sjNUM = tblSS.intJnum Then
                                    iHantei = 2
                                End If
                            End If
                            iRESU = ItteModosi.sItteModosiTZN(iSJ, iksjflg, 0, istn6, istn7, False, 0)

                        Else
                            siCRLTJSClear()
                            iksjflg = 0
                        End If

                    End If
                End If

                ' Body drawing runs only for cells inside the grid with a positive column
                ' position.
                If iRgmo > 0 And i > 0 And j > 0 Then

                    '---------------------------------2/13------------------     ------------------------

                    Select Case shifter


                        ' Remaps the slot code to a ClsO index. 10 → 2, 11–13 → 58, 20 → 6, 21–23
                        ' → 62, 30 → 3, 31–33 → 59, 40 → 4, 41–43 → 60, 90–91 → 41, 99 → 49. Codes
                        ' 0–9, 24–29 and any unlisted code such as 57 are used unchanged.
                        Case 0
                        Case 1

                        Case 2

                        Case 3

                        Case 4, 5, 6, 7, 8, 9

                        Case 10
                            shifter = 2

                        Case 11, 12, 13
                            shifter = 58

                        Case 20

                            shifter = 6

                        Case 21, 22, 23
                            shifter = 62
                        Case 24, 25, 26, 27, 28, 29

                        Case 30
                            shifter = 3

                        Case 31, 32, 33
                            shifter = 59

                        Case 40
                            shifter = 4

                        Case 41, 42, 43
                            shifter = 60

                        Case 90, 91
                            shifter = 41

                        Case 99
                            shifter = 49

                    End Select

                    ' Draws a black vertical line just left of the cell (x - 2) at the first istn7
                    ' slot of every istn6 group after the first. This visually separates the
                    ' groups.
                    If istn7 = 1 And istn6 > 1 Then
                        Call FenteRio.POLNMaker(GRP, iXdiff - 2, jYdiff, iXdiff - 2, jYdiff + Ydiff, RGB(0, 0, 0), LW)
                    End If

                    ' Paints the cell background from the ClsO entry chosen above. The width is
                    ' Xdiff plus 0.85 of aida, so the fill reaches into the gap to the next
                    ' column.
                    Call FenteRio.PRcaMaker(ClsO(shifter), GRP, iXdiff, jYdiff, Xdiff + aida * 0.85, Ydiff)


                    ' gintMASK.iNM(0, 0) acts as a master switch. When it is on, a slot whose own
                    ' entry is positive gets a red line from the cell's top-left to its
                    ' bottom-right.
                    If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(istn6, istn7) > 0 Then

                        Call FenteRio.POLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff + aida, jYdiff + Ydiff, RGB(255, 0, 0), LW)
                    End If
                    ' Repeats the parity outline after the background fill. The fill drawn on top
                    ' would otherwise cover the outline from the grid step.
                    If i > 0 And j > 0 Then
                        If istn6 Mod 2 = 0 Then
                            Call FenteRio.PRLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff, jYdiff + Ydiff, RGB(255, 255, 255), LW)
                        Else
                            Call FenteRio.PRLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff, jYdiff + Ydiff, RGB(0, 0, 0), LW)
                        End If
                    End If

                    ' A nonzero teacher mask check draws the opposite diagonal, top-right to
                    ' bottom-left, so together with the slot mask the cell can show an X. The
                    ' ElseIf keeps iTeach within Teach before optMASK is read.
                    If fTeachMASKCheck(iksjflg, iflg, intKincj) <> 0 Then
                        Call FenteRio.POLNMaker(GRP, iXdiff + Xdiff + aida, jYdiff, iXdiff, jYdiff + Ydiff, RGB(255, 0, 0), LW)
                    ElseIf iTeach <= gintTeach Then
                        If gintTeachMASK > 0 And Teach(iTeach).optMASK > 0 And TENAOSI.TenatblVI(iHH).crltV = 4 Then
                            Call FenteRio.POLNMaker(GRP, iXdiff + Xdiff + aida, jYdiff, iXdiff, jYdiff + Ydiff, RGB(255, 0, 0), LW)
                        End If
                    End If
                    ' Class and lesson masks both draw the same horizontal red line across the
                    ' middle of the cell. Each has the same fallback on the row's own optMASK,
                    ' applied only when the row is of that kind.
                    If fClassMASKCheck(iksjflg, iflg, intKincj) <> 0 Then
                        Call FenteRio.POLNMaker(GRP, iXdiff + Xdiff + aida, jYdiff + Ydiff / 2, iXdiff, jYdiff + Ydiff / 2, RGB(255, 0, 0), LW)
                    ElseIf iClass <= gintClass Then
                        If gintClassMASK > 0 And Class_Renamed(iClass).optMASK > 0 And TENAOSI.TenatblVI(iHH).crltV = 1 Then
                            Call FenteRio.POLNMaker(GRP, iXdiff + Xdiff + aida, jYdiff + Ydiff / 2, iXdiff, jYdiff + Ydiff / 2, RGB(255, 0, 0), LW)
                        End If
                    End If
                    If fLessonMASKCheck(iksjflg, iflg, intKincj) <> 0 Then
                        Call FenteRio.POLNMaker(GRP, iXdiff + Xdiff + aida, jYdiff + Ydiff / 2, iXdiff, jYdiff + Ydiff / 2, RGB(255, 0, 0), LW)
                    ElseIf iLesson <= gintLesson Then
                        If gintLessonMASK > 0 And Lesson(iLesson).optMASK > 0 And TENAOSI.TenatblVI(iHH).crltV = 3 Then
                            Call FenteRio.POLNMaker(GRP, iXdiff + Xdiff + aida, jYdiff + Ydiff / 2, iXdiff, jYdiff + Ydiff / 2, RGB(255, 0, 0), LW)
                        End If
                    End If

                    ' Blue outline for bookings that sItteModosiTZN reported as positive, shown
                    ' only while gintItteView is on.
                    If gintItteView > 0 And iRESU > 0 Then

                        Call FenteRio.PRLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff - LW, jYdiff + Ydiff - LW, RGB(0, 0, 255), LW)

                    End If

                    ' With gintJOHOV at 0, the StatFLG left in tblSJ picks an amber outline for
                    ' 4–6 or a red outline for 7–9. Other values add nothing.
                    If gintJOHOV = 0 Then

                        Select Case tblSJ.StatFLG
                            Case 4, 5, 6
                                Call FenteRio.PRLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff - LW, jYdiff + Ydiff - LW, RGB(240, 200, 0), LW)
                            Case 7, 8, 9
                                Call FenteRio.PRLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff - LW, jYdiff + Ydiff - LW, RGB(255, 10, 0), LW)
                        End Select
                    End If

                    ' These overlays appear only while Pic1DGI or frmTenall2's Pic3DGI equals
                    ' PictIcnDrg or PictIcnMou.
                    If Pic1DGI.Equals(PictIcnDrg) Or frmTenall2.Instance.Pic3DGI.Equals(PictIcnDrg) Or Pic1DGI.Equals(PictIcnMou) Or frmTenall2.Instance.Pic3DGI.Equals(PictIcnMou) Then
                        If iHantei > 0 Then


                            Call FenteRio.PRLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff - LW, jYdiff + Ydiff - LW, RGB(250, 100, 250), LW)

                        End If
                        ' A black outline marks a Sentaku booking that matches the TeDDS selection
                        ' on number and intJnum. A TeDDS.sJJ of 0 never qualifies.
                        If TENAOSI.TeDDS.sSJ = 2 And iSS = TENAOSI.TeDDS.sJJ And TENAOSI.TeDDS.sjNUM = tblSS.intJnum And TENAOSI.TeDDS.sJJ > 0 Then


                            Call FenteRio.PRLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff, jYdiff + Ydiff, RGB(0, 0, 0), LW)

                        End If

                        ' The overlay is drawn only on rows whose own entity equals the TeDDS
                        ' entity of the same kind. Teacher rows compare sTT, class rows sCC, room
                        ' rows sRR and lesson rows sLL.
                        If (TENAOSI.TeDDS.sTT = iTeach And TENAOSI.TenatblVI(iHH).crltV = 4) Or (TENAOSI.TeDDS.sCC = iClass And TENAOSI.TenatblVI(iHH).crltV = 1) Or (TENAOSI.TeDDS.sRR = iRoom And TENAOSI.TenatblVI(iHH).crltV = 2) Or (TENAOSI.TeDDS.sLL = iLesson And TENAOSI.TenatblVI(iHH).crltV = 3) Then
                            shifter = TENAOSI.TenaARI.iNM(istn6, istn7)

                            ' Turns the TenaARI code for the slot into a ClsO index for the
                            ' quarter-cell marker. Codes not listed, such as 41 or 50, are used as
                            ' the index unchanged.
                            Select Case TENAOSI.TenaARI.iNM(istn6, istn7)
                                Case 0
                                    shifter = 10

                                Case 10, 11

                                    shifter = 33

                                Case 20, 22

                                    If TENAOSI.TeachTeNaMode = 2 Or TENAOSI.TeachTeNaMode = 5 Then
                                        shifter = 18
                                    Else
                                        shifter = 26
                                    End If

                                Case 21

                                    shifter = 25

                                Case 24

                                    If TENAOSI.TeachTeNaMode = 2 Or TENAOSI.TeachTeNaMode = 5 Then
                                        shifter = 22
                                    Else
                                        ' Outside modes 2 and 5, this writes 21 back into the
                                        ' shared TenaARI table. Later redraws of the slot
                                        ' therefore take the Case 21 path and get the same index,
                                        ' 25.
                                        TENAOSI.TenaARI.iNM(istn6, istn7) = 21
                                        shifter = 25
                                    End If

                                Case 25

                                    shifter = 6

                                Case 27

                                    ' Index 18 requires mode 2 or 5 and also gintOSIDASI = 0.
                                    ' Otherwise index 3 is used.
                                    If (TENAOSI.TeachTeNaMode = 2 Or TENAOSI.TeachTeNaMode = 5) And gintOSIDASI = 0 Then
                                        shifter = 18
                                    Else
                                        shifter = 3
                                    End If


                                Case 30, 31, 32, 33
                                    shifter = 34

                                Case 35
                                    shifter = 35
                                Case 36
                                    shifter = 34
                                Case 37
                                    shifter = 34
                                Case 38
                                    shifter = 34
                                Case 39
                                    shifter = 34
                                Case 40
                                    shifter = 34
                                Case 42
                                    shifter = 34
                                Case 43
                                    shifter = 34

                                Case 51
                                    shifter = 24
                                Case 52
                                    shifter = 24
                                Case 53
                                    shifter = 24
                                Case 54
                                    shifter = 24


                                Case 62, 63
                                    shifter = 5
                                Case 99
                                    shifter = 0
                            End Select
                            ' Every slot except the TeDDS source slot (sDD, sHH) gets the marker
                            ' in its lower-right quarter. For example, Xdiff 40, aida 2 and Ydiff
                            ' 30 give a box at x + 21, y + 15, sized 20 × 15.
                            If istn6 <> TENAOSI.TeDDS.sDD Or istn7 <> TENAOSI.TeDDS.sHH Then
                                Call FenteRio.PRcaMaker(ClsO(shifter), GRP, iXdiff + Xdiff / 2 + aida / 2, jYdiff + Ydiff / 2, (Xdiff + aida) / 2 - 1, Ydiff / 2)
                                ' Reset after use, so no later step in this call reuses the marker
                                ' index.
                                shifter = 0
                                If iHantei > 0 Then

                                    Call FenteRio.PRLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff - LW, jYdiff + Ydiff - LW, RGB(250, 100, 250), LW)
                                End If
                            Else

                                ' The source slot itself gets a plain black outline instead of the
                                ' marker.
                                Call FenteRio.PRLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff - LW, jYdiff + Ydiff - LW, RGB(0, 0, 0), LW)
                            End If
                        End If
                    End If
                End If

                ' Header row. It repeats the slot mask line, then writes the istn7 label
                ' vertically centred, or the gintobiNum value when prin.gintOBIFLG is positive.
                If j = 0 Then
                    If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(istn6, istn7) > 0 Then

                        Call FenteRio.POLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff + aida, jYdiff + Ydiff, RGB(255, 0, 0), LW)
                    End If

                    cPx = iXdiff + aida * 2
                    cPy = jYdiff + Ydiff / 2
                    Pic1.ForeColor = ColorTranslator.FromOle(0)
                    If Not prin.gintOBIFLG > 0 Then
                        Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, gstrHour(istn7))
                    Else
                        Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, CStr(prin.gintobiNum(istn6, istn7)))
                    End If

                    ' IntDateOfGstrDay takes the istn6 of the previous column, position iRgmo - 1.
                    ' The test below then detects where a new istn6 group starts.
                    If iRgmo > 0 And istn6 > 0 Then
                        IntDateOfGstrDay = intNarabiD(iRgmo - 1)
                    End If

                    ' The istn6 label is written at the top of the first istn7 slot, the first
                    ' visible column, or wherever istn6 changes. For example, columns with istn6
                    ' 1, 1, 2 get labels on the first and third. With gintOBIFLG set, "帯" is
                    ' written instead.
                    If istn7 = 1 Or i = 1 Or istn6 <> IntDateOfGstrDay Then
                        cPx = iXdiff + aida * 2
                        cPy = jYdiff + aida
                        If Not prin.gintOBIFLG > 0 Then
                            Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, gstrDay(istn6))
                        Else
                            Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, "帯")
                        End If
                    End If

                ElseIf i = 0 Then
                    ' Header column, teacher row. A red diagonal is drawn when the global teacher
                    ' mask is on and the teacher's optMASK is exactly 1. The body cells instead
                    ' accept any positive optMASK.
                    If TENAOSI.TenatblVI(iHH).crltV = 4 Then
                        iTeach = TENAOSI.TenatblVI(iHH).crltNumV
                        If gintTeachMASK > 0 And Teach(iTeach).optMASK = 1 Then
                            Call FenteRio.POLNMaker(GRP, iXdiff + Xdiff + aida, jYdiff, iXdiff, jYdiff + Ydiff, RGB(255, 0, 0), LW)
                        End If
                        cPx = iXdiff + aida
                        cPy = jYdiff + aida
                        ' The name is drawn in black unless the kind's colour flag is set. In that
                        ' case the record's lngColor, an OLE colour value, is used.
                        If gintTColorFlg = 0 Then
                            Pic1.ForeColor = ColorTranslator.FromOle(0)
                        Else
                            Pic1.ForeColor = ColorTranslator.FromOle(Teach(iTeach).lngColor)
                        End If
                        Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Teach(iTeach).strName))
                        ' When iLcnt is positive, a kind label is written in the lower half of the
                        ' header cell, under the name.
                        If iLcnt > 0 Then
                            cPx = iXdiff + aida
                            cPy = jYdiff + aida + Ydiff / 2
                            Pic1.ForeColor = ColorTranslator.FromOle(0)
                            Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, "(先生)")
                        End If
                    ElseIf TENAOSI.TenatblVI(iHH).crltV = 2 Then
                        ' Room, class and lesson names start half an aida from the left edge,
                        ' while teacher names start a full aida in.
                        cPx = iXdiff + aida / 2
                        cPy = jYdiff + aida
                        iRoom = TENAOSI.TenatblVI(iHH).crltNumV
                        If gintRColorFlg = 0 Then
                            Pic1.ForeColor = ColorTranslator.FromOle(0)
                        Else
                            Pic1.ForeColor = ColorTranslator.FromOle(Room(iRoom).lngColor)
                        End If
                        Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Room(iRoom).strName))
                        If iLcnt > 0 Then
                            cPx = iXdiff + aida
                            cPy = jYdiff + aida + Ydiff / 2
                            Pic1.ForeColor = ColorTranslator.FromOle(0)
                            Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, "(教室)")
                        End If
                    ElseIf TENAOSI.TenatblVI(iHH).crltV = 1 Then
                        iClass = TENAOSI.TenatblVI(iHH).crltNumV
                        cPx = iXdiff + aida / 2
                        cPy = jYdiff + aida
                        If gintCColorFlg = 0 Then
                            Pic1.ForeColor = ColorTranslator.FromOle(0)
                        Else
                            Pic1.ForeColor = ColorTranslator.FromOle(Class_Renamed(iClass).lngColor)
                        End If
                        Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Class_Renamed(iClass).strName))
                        If iLcnt > 0 Then
                            cPx = iXdiff + aida
                            cPy = jYdiff + aida + Ydiff / 2
                            Pic1.ForeColor = ColorTranslator.FromOle(0)
                            Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, "(ｸﾗｽ)")
                        End If
                    ElseIf TENAOSI.TenatblVI(iHH).crltV = 3 Then
                        iLesson = TENAOSI.TenatblVI(iHH).crltNumV
                        cPx = iXdiff + aida / 2
                        cPy = jYdiff + aida
                        If gintLColorFlg = 0 Then
                            Pic1.ForeColor = ColorTranslator.FromOle(0)
                        Else
                            Pic1.ForeColor = ColorTranslator.FromOle(Lesson(iLesson).lngColor)
                        End If
                        Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Lesson(iLesson).strName))
                        If iLcnt > 0 Then
                            cPx = iXdiff + aida
                            cPy = jYdiff + aida + Ydiff / 2
                            Pic1.ForeColor = ColorTranslator.FromOle(0)
                            Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, "(科目)")
                        End If
                    End If
                Else
                    ' Body text. Each line enabled by a Check1 box is written one step lower, and
                    ' the order is Check1(0), Check1(1), Check1(3), Check1(2).
                    igyou = 0
                    If TENAOSI.TenatblVI(iHH).crltV = 4 Then
                        ' On teacher rows, the first line is the booked class, iCC, because the
                        ' teacher is already given by the row.
                        If Check1(0).CheckState = CheckState.Checked Then
                            cPx = iXdiff + aida / 2
                            cPy = jYdiff + aida / 2
                            If gintCColorFlg = 0 Then
                                Pic1.ForeColor = ColorTranslator.FromOle(0)
                            Else
                                Pic1.ForeColor = ColorTranslator.FromOle(Class_Renamed(iCC).lngColor)
                            End If
                            Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Class_Renamed(iCC).strName))
                            igyou = Ydiff / iLcnt
                        End If
                        ' The subject line uses fstrSSName when the booking went through the
                        ' Sentaku path (iSJ = 2); otherwise it uses the Lesson name from iLL.
                        If Check1(1).CheckState = CheckState.Checked Then
                            cPx = iXdiff + aida / 2
                            cPy = jYdiff + aida / 2 + igyou
                            If iSJ = 2 Then
                                If gintSColorFlg = 0 Then
                                    Pic1.ForeColor = ColorTranslator.FromOle(0)
                                Else
                                    Pic1.ForeColor = ColorTranslator.FromOle(Sentaku(iSS).lngColor)
                                End If
                                Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, MainAndSub.fstrSSName(iSS, tblSS.intJnum, iTT, 0, 0))
                            Else
                                If gintLColorFlg = 0 Then
                                    Pic1.ForeColor = ColorTranslator.FromOle(0)
                                Else
                                    Pic1.ForeColor = ColorTranslator.FromOle(Lesson(iLL).lngColor)
                                End If
                                Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Lesson(iLL).strName))
                            End If
                            igyou = igyou + Ydiff / iLcnt
                        End If
                        ' This block runs only for teacher rows, so the Not crltV = 2 test is
                        ' always True here and the room line is written.
                        If Check1(3).CheckState = CheckState.Checked Then
                            If Not TENAOSI.TenatblVI(iHH).crltV = 2 Then
                                cPx = iXdiff + aida / 2
                                cPy = jYdiff + aida / 2 + igyou
                                If gintRColorFlg = 0 Then
                                    Pic1.ForeColor = ColorTranslator.FromOle(0)
                                Else
                                    Pic1.ForeColor = ColorTranslator.FromOle(Room(iRR_Renamed).lngColor)
                                End If
                                Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Room(iRR_Renamed).strName))
                                igyou = igyou + Ydiff / iLcnt
                            Else
                                cPx = iXdiff + aida / 2
                                cPy = jYdiff + aida / 2 + igyou
                                If gintCColorFlg = 0 Then
                                    Pic1.ForeColor = ColorTranslator.FromOle(0)
                                Else
                                    Pic1.ForeColor = ColorTranslator.FromOle(Class_Renamed(iCC).lngColor)
                                End If
                                Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Class_Renamed(iCC).strName))
                                igyou = igyou + Ydiff / iLcnt
                            End If
                        End If
                        Pic1.ForeColor = ColorTranslator.FromOle(0)
                        ' The Sentaku name uses k as the search loop above left it, so it names
                        ' the same CRLT entry the cell's indexes came from.
                        If Check1(2).CheckState = CheckState.Checked Then
                            cPx = iXdiff + aida / 2
                            cPy = jYdiff + aida / 2 + igyou
                            If iSJ = 2 Then
                                ' gintJColorFlg picks the colour source: 0 black, 1 class, 2 room,
                                ' 3 lesson, 4 teacher, and any other value the Sentaku or JUGYO
                                ' record's own colour.
                                Select Case gintJColorFlg
                                    Case 0
                                        Pic1.ForeColor = ColorTranslator.FromOle(0)
                                    Case 1
                                        Pic1.ForeColor = ColorTranslator.FromOle(Class_Renamed(Sentaku(iSS).CRLT(k).intC).lngColor)
                                    Case 2
                                        Pic1.ForeColor = ColorTranslator.FromOle(Room(Sentaku(iSS).CRLT(k).intR).lngColor)
                                    Case 3
                                        Pic1.ForeColor = ColorTranslator.FromOle(Lesson(Sentaku(iSS).CRLT(k).intL).lngColor)
                                    Case 4
                                        Pic1.ForeColor = ColorTranslator.FromOle(Teach(Sentaku(iSS).CRLT(k).intT).lngColor)
                                    Case Else
                                        Pic1.ForeColor = ColorTranslator.FromOle(Sentaku(iSS).lngColor)
                                End Select
                                Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Sentaku(iSS).JName(k)))
                            Else
                                Select Case gintJColorFlg
                                    Case 0
                                        Pic1.ForeColor = ColorTranslator.FromOle(0)
                                    Case 1
                                        Pic1.ForeColor = ColorTranslator.FromOle(Class_Renamed(JUGYO(iJJ).CRLT(0).intC).lngColor)
                                    Case 2
                                        Pic1.ForeColor = ColorTranslator.FromOle(Room(JUGYO(iJJ).CRLT(0).intR).lngColor)
                                    Case 3
                                        Pic1.ForeColor = ColorTranslator.FromOle(Lesson(JUGYO(iJJ).CRLT(0).intL).lngColor)
                                    Case 4
                                        Pic1.ForeColor = ColorTranslator.FromOle(Teach(JUGYO(iJJ).CRLT(0).intT).lngColor)
                                    Case Else
                                        Pic1.ForeColor = ColorTranslator.FromOle(JUGYO(iJJ).lngColor)
                                End Select
                                Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(JUGYO(iJJ).strName))
                            End If
                            igyou = igyou + Ydiff / iLcnt
                        End If
                    Else
                        ' Rows other than teachers. The first line shows the booked teacher, iTT,
                        ' in place of the class.
                        If Check1(0).CheckState = CheckState.Checked Then
                            cPx = iXdiff + aida / 2
                            cPy = jYdiff + aida / 2
                            If gintTColorFlg = 0 Then
                                Pic1.ForeColor = ColorTranslator.FromOle(0)
                            Else
                                Pic1.ForeColor = ColorTranslator.FromOle(Teach(iTT).lngColor)
                            End If
                            Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Teach(iTT).strName))
                            igyou = Ydiff / iLcnt
                        End If
                        If Check1(1).CheckState = CheckState.Checked Then
                            cPx = iXdiff + aida / 2
                            cPy = jYdiff + aida / 2 + igyou
                            If iSJ = 2 Then
                                If gintSColorFlg = 0 Then
                                    Pic1.ForeColor = ColorTranslator.FromOle(0)
                                Else
                                    Pic1.ForeColor = ColorTranslator.FromOle(Sentaku(iSS).lngColor)
                                End If
                                ' fstrSSName receives iCC in the fourth argument here, where the
                                ' teacher-row call passes iTT in the third.
                                Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, MainAndSub.fstrSSName(iSS, tblSS.intJnum, 0, iCC, 0))
                            Else
                                If gintLColorFlg = 0 Then
                                    Pic1.ForeColor = ColorTranslator.FromOle(0)
                                Else
                                    Pic1.ForeColor = ColorTranslator.FromOle(Lesson(iLL).lngColor)
                                End If
                                Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Lesson(iLL).strName))
                            End If
                            igyou = igyou + Ydiff / iLcnt
                        End If
                        If Check1(3).CheckState = CheckState.Checked Then
                            ' On room rows, the room is already given by the row, so this line
                            ' shows the booked class instead.
                            If Not TENAOSI.TenatblVI(iHH).crltV = 2 Then
                                cPx = iXdiff + aida / 2
                                cPy = jYdiff + aida / 2 + igyou
                                If gintRColorFlg = 0 Then
                                    Pic1.ForeColor = ColorTranslator.FromOle(0)
                                Else
                                    Pic1.ForeColor = ColorTranslator.FromOle(Room(iRR_Renamed).lngColor)
                                End If
                                Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Room(iRR_Renamed).strName))
                                igyou = igyou + Ydiff / iLcnt
                            Else
                                cPx = iXdiff + aida / 2
                                cPy = jYdiff + aida / 2 + igyou
                                If gintCColorFlg = 0 Then
                                    Pic1.ForeColor = ColorTranslator.FromOle(0)
                                Else
                                    Pic1.ForeColor = ColorTranslator.FromOle(Class_Renamed(iCC).lngColor)
                                End If
                                Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Class_Renamed(iCC).strName))
                                igyou = igyou + Ydiff / iLcnt
                            End If
                        End If
                        If Check1(2).CheckState = CheckState.Checked Then
                            cPx = iXdiff + aida / 2
                            cPy = jYdiff + aida / 2 + igyou
                            If iSJ = 2 Then
                                Select Case gintJColorFlg
                                    Case 0
                                        Pic1.ForeColor = ColorTranslator.FromOle(0)
                                    Case 1
                                        Pic1.ForeColor = ColorTranslator.FromOle(Class_Renamed(Sentaku(iSS).CRLT(k).intC).lngColor)
                                    Case 2
                                        Pic1.ForeColor = ColorTranslator.FromOle(Room(Sentaku(iSS).CRLT(k).intR).lngColor)
                                    Case 3
                                        Pic1.ForeColor = ColorTranslator.FromOle(Lesson(Sentaku(iSS).CRLT(k).intL).lngColor)
                                    Case 4
                                        Pic1.ForeColor = ColorTranslator.FromOle(Teach(Sentaku(iSS).CRLT(k).intT).lngColor)
                                    Case Else
                                        Pic1.ForeColor = ColorTranslator.FromOle(Sentaku(iSS).lngColor)
                                End Select
                                Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(Sentaku(iSS).JName(k)))
                            Else
                                Select Case gintJColorFlg
                                    Case 0
                                        Pic1.ForeColor = ColorTranslator.FromOle(0)
                                    Case 1
                                        Pic1.ForeColor = ColorTranslator.FromOle(Class_Renamed(JUGYO(iJJ).CRLT(0).intC).lngColor)
                                    Case 2
                                        Pic1.ForeColor = ColorTranslator.FromOle(Room(JUGYO(iJJ).CRLT(0).intR).lngColor)
                                    Case 3
                                        Pic1.ForeColor = ColorTranslator.FromOle(Lesson(JUGYO(iJJ).CRLT(0).intL).lngColor)
                                    Case 4
                                        Pic1.ForeColor = ColorTranslator.FromOle(Teach(JUGYO(iJJ).CRLT(0).intT).lngColor)
                                    Case Else
                                        Pic1.ForeColor = ColorTranslator.FromOle(JUGYO(iJJ).lngColor)
                                End Select
                                Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, Trim(JUGYO(iJJ).strName))
                            End If
                            igyou = igyou + Ydiff / iLcnt
                        End If
                    End If
                End If


                If i > 0 And j > 0 Then
                    ' And binds tighter than Or, so this reads (iTT = 0 And iCC <> 0) Or
                    ' (iRR_Renamed = 0 And iCC <> 0). A class with no teacher or no room gets a
                    ' black outline.
                    If iTT = 0 And iCC <> 0 Or iRR_Renamed = 0 And iCC <> 0 Then


                        Call FenteRio.PRLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff - LW, jYdiff + Ydiff - LW, RGB(0, 0, 0), LW)


                    End If

                End If

                ' When the count is above 1 and gintOPTDBLV is 1, black bars are drawn along the
                ' right and bottom edges, and the count is written near the top-right corner.
                If iKincj > 1 And gintOPTDBLV = 1 Then
                    Call FenteRio.PRFLMaker(GRP, iXdiff + Xdiff - aida * 2, jYdiff, iXdiff + Xdiff + aida, jYdiff + Ydiff, RGB(0, 0, 0))
                    Call FenteRio.PRFLMaker(GRP, iXdiff, jYdiff + Ydiff - aida * 2, iXdiff + Xdiff - aida, jYdiff + Ydiff, RGB(0, 0, 0))
                    strSK = CStr(iKincj)
                    If iKincj > 9 Then
                        strSK = "*"
                    End If
                    ' The badge is placed one text-line step (Ydiff / iLcnt) left of the right
                    ' edge and half an aida below the top.
                    cPx = iXdiff + Xdiff + aida / 2 - Ydiff / iLcnt
                    cPy = aida / 2 + jYdiff
                    Pic1.ForeColor = ColorTranslator.FromOle(0)
                    Call FenteRio.PSTRMaker(cPx, cPy, Pic1.Font, Pic1.ForeColor, GRP, strSK)
                End If

                ' Blue outline when the booking equals TENAOSI.TeBlue in number, kind and intJnum.
                ' A TeBlue.sJJ of 0 never matches.
                If TENAOSI.TeBlue.sJJ = tblSS.intNum And TENAOSI.TeBlue.sSJ = tblSS.intSJ And TENAOSI.TeBlue.sJJ <> 0 And TENAOSI.TeBlue.sjNUM = tblSS.intJnum Then
                    Call FenteRio.PRLNMaker(GRP, iXdiff, jYdiff, iXdiff + Xdiff - LW, jYdiff + Ydiff - LW, RGB(0, 0, 255), LW)
                End If

            End If
        End If
    End Sub

End Class

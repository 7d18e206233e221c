Option Strict Off
Option Explicit On

Partial Public Class frmTenall2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the remaining-pieces strip Pic3: iNokoriDisp cells of equal width, from NOKORI(Nstart)
    ''' on. Pic3_MouseDown and Pic3_MouseMove find the piece under the mouse by that width. n > 0
    ''' makes n the first piece shown (the Hbar2 value); 0 redraws from the current Nstart.
    ''' </summary>
    Private Sub Disp0(ByVal n As Integer)
        Dim k, s, code As Integer
        Dim w, h As Single
        Dim Fnt As Font
        Dim ColorS As Color
        Dim strS As String
        Dim iGomi, iSS_T As Integer

        If n > 0 Then Nstart = n
        ' A fresh bitmap of Pic3's current size, so a resized strip is drawn whole.
        If Not ClsP(Pic3) Then Exit Sub
        w = Pic3.Width / iNokoriDisp
        h = Pic3.Height

        Using g As Graphics = Graphics.FromImage(Pic3.Image)
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
            For k = 0 To iNokoriDisp - 1
                s = Nstart + k
                If s > NOKORI(0).intNum Then Exit For

                ' Each cell looks like the drag icon Pic3_MouseDown makes of it: the colour of
                ' code 10 (lesson) or 30 (elective), plus 2 for a linked lesson, with the teacher,
                ' the subject (or elective) and the class on three lines.
                If NOKORI(s).Ktype = 0 Then code = 10 Else code = 30
                If NOKORI(s).intLEN > 1 Then code = code + 2
                Call GnumSort(code)
                If code <> 0 Then Call PRcaMaker(ClsO(code), g, k * w, 0, w, h)

                Fnt = CFontSize(Pic3.Font, h / 58.0F * gintFontRatio)
                If gintTColorFlg = 0 Then ColorS = ColorTranslator.FromOle(0) Else ColorS = ColorTranslator.FromOle(Teach(NOKORI(s).intT).lngColor)
                strS = Trim(Teach(NOKORI(s).intT).strName)
                If strS.Length >= 4 Then Fnt = NFontSize(Fnt, Fnt.SizeInPoints / strS.Length * 3)
                Call PSTRMaker(k * w + 1, 1, Fnt, ColorS, g, strS)

                Fnt = CFontSize(Pic3.Font, h / 58.0F * gintFontRatio)
                If NOKORI(s).Ktype = 0 Then
                    If gintLColorFlg = 0 Then ColorS = ColorTranslator.FromOle(0) Else ColorS = ColorTranslator.FromOle(Lesson(NOKORI(s).intL).lngColor)
                    strS = Trim(Lesson(NOKORI(s).intL).strName)
                Else
                    If gintSColorFlg = 0 Then ColorS = ColorTranslator.FromOle(0) Else ColorS = ColorTranslator.FromOle(Sentaku(NOKORI(s).intNum).lngColor)
                    strS = fstrSSName(NOKORI(s).intNum, NOKORI(s).intJnum, NOKORI(s).intT, iSS_T, iGomi)
                End If
                If strS.Length >= 5 Then Fnt = CFontSize(Fnt, w / strS.Length)
                Call PSTRMaker(k * w + 1, h / 3.0F, Fnt, ColorS, g, strS)

                Fnt = CFontSize(Pic3.Font, h / 58.0F * gintFontRatio)
                If gintCColorFlg = 0 Then ColorS = ColorTranslator.FromOle(0) Else ColorS = ColorTranslator.FromOle(Class_Renamed(NOKORI(s).intC).lngColor)
                strS = Trim(Class_Renamed(NOKORI(s).intC).strName)
                If strS.Length > 4 Then Fnt = CFontSize(Fnt, (w - 1) / 18 / 3 * gintFontRatio * 3 / strS.Length)
                Call PSTRMaker(k * w + 1, h / 3.0F * 2.0F, Fnt, ColorS, g, strS)

                ' The piece last picked (TeBlue) gets the blue frame the drag icon carries.
                If TeBlue.sJJ <> 0 And TeBlue.sJJ = NOKORI(s).intNum And TeBlue.sjNUM = NOKORI(s).intJnum Then
                    Call PRLNMaker(g, k * w + 1, 1, (k + 1) * w - 1, h - 1, RGB(0, 0, 255), 2)
                Else
                    Call PRLNMaker(g, k * w, 0, (k + 1) * w, h, QBColor(8), 1)
                End If
            Next k
        End Using
        Pic3.Refresh()
    End Sub

    ''' <summary>
    ''' Draws column yy of the helper strip Pic2, whose columns follow Pic1's. Its first row is
    ''' class j (teacher view) or teacher j (class and room views), the one subSDisp was given.
    ''' With the four-row display (gintDisp2 = 1) the next three rows show the other classes or
    ''' teachers that subiCTNSet last put in iCTN.
    ''' </summary>
    Private Sub Disp2(ByVal yy As Integer, ByVal j As Integer, ByVal g As Graphics)
        Dim r, k As Integer
        Dim Rows(3) As Integer
        Dim HGy As Integer = HeaderOFGy

        Rows(0) = j
        r = 0
        For k = 1 To 8
            If r < 3 * gintDisp2 And iCTN(k) > 0 And iCTN(k) <> j Then
                r = r + 1
                Rows(r) = iCTN(k)
            End If
        Next k

        ' Disp1 draws each row. Disp2Row gives it the row in place of Option1's, and SplitFlg
        ' draws the cell at the origin of g, which is moved onto the strip's cell. HeaderOFGy is
        ' Pic1's pointer row, so it is put aside meanwhile.
        HeaderOFGy = 0
        SplitFlg = True
        For r = 0 To 3 * gintDisp2
            g.TranslateTransform(yy * Xdiff, r * Ydiff)
            g.FillRectangle(New SolidBrush(Pic2.BackColor), 0, 0, Xdiff, Ydiff)
            Disp2Row = Rows(r)
            If Disp2Row > 0 Then Disp1(yy, 1, 0, g)
            g.ResetTransform()
        Next r
        Disp2Row = 0
        SplitFlg = False
        HeaderOFGy = HGy
        Pic2.Invalidate()
    End Sub

    ''' <summary>
    ''' Picks up the lesson under the mouse into TeDDS (and TeMigi for the popup menus), builds the
    ''' drag cursor from the cell and keeps the press point in Xon and Yon. Rows are teachers,
    ''' classes or room slots as Option1 chooses; sTC records 0, 1 or 2. Pic1_MouseUp also calls
    ''' it for a right click, before it shows popITIRAN.
    ''' </summary>
    Private Sub Pic1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseDown
        ' CInt(True) is -1, so Abs turns a held Shift key into 1 and anything else into 0.
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim GTC, Gn As Integer
        Dim ou As Integer
        Dim GSJNO As Integer
        Dim GKFG As Integer
        Dim GKK As Integer
        Dim CMN As Integer
        Dim CMR, KK, CMK, JNK As Integer
        Dim RAN As Integer

        ' Both the source and destination records start empty on each press, so every early exit
        ' leaves nothing picked up.
        Call sTeTCRTClear(TeDDS)
        Call sTeTCRTClear(TeDDD)

        TeDDS.sSJ = 0
        TeMigi = TenaDDSClones(TeDDS)

        ' Int floors the pixel position to a cell; negative positions clamp to 0.
        curOptLesxMS = Int(X / Xdiff)
        If curOptLesxMS < 0 Then curOptLesxMS = 0

        curOptLesyMS = Int(Y / Ydiff)
        ' Column 0 maps to index 0. Any other column c reads index c + Xstart - 1, because
        ' CShort(True) is -1.
        TeDDS.sDD = intNarabiD((1 - curOptLesxMS - Xstart) * CShort(curOptLesxMS <> 0))
        TeDDS.sHH = intNarabiH((1 - curOptLesxMS - Xstart) * CShort(curOptLesxMS <> 0))

        If TeDDS.sDD < 0 Then TeDDS.sDD = 0
        If TeDDS.sHH < 0 Then TeDDS.sHH = 0
        ' When the grid mask is in use, a masked cell ends the press here, before Xon, Yon or any
        ' lesson is recorded.
        If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(TeDDS.sDD, TeDDS.sHH) > 0 Then GoTo lDDHHSET

        Xon = CInt(X)
        Yon = CInt(Y)

        TeDDS.Shift = Shift
        TeDDD.Shift = Shift

        If (_Option1_0.Checked) Then

            TeDDS.sTC = 0

            ' Row 0 gives 0 and fails the range check below, as do rows past the last teacher.
            TeDDS.sTT = (1 - curOptLesyMS - Ystart) * CShort(curOptLesyMS <> 0)
            TeMigi = TenaDDSClones(TeDDS)

            If TeDDS.sTT < 1 Or TeDDS.sTT > gintTeach Then

                TeDDS.sTT = 0
                GoTo lDDHHSET

            Else

                ' An empty cell, with zero at intNum(0), ends the press with nothing picked.
                If InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(0) = 0 Then
                    Call sTeTCRTClear(TeDDS)
                    GoTo lDDHHSET
                End If

                ' intHOPT(1) picks the handling. 0 ends the press. Below 19 picks a plain lesson.
                ' 30 to 38 picks a selection-group lesson. 19 to 29 and 39 to 48 only fill TeMigi
                ' and then clear both records, so no drag starts. 49 and above clear the records
                ' and end the press.
                If InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) = 0 Then
                    Call sTeTCRTClear(TeDDS)
                    GoTo lDDHHSET
                ElseIf InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 19 Then
                    TeDDS.sJJ = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    Call sTeJJCRSTSet(TeDDS)
                    TeMigi = TenaDDSClones(TeDDS)
                ElseIf InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) > 29 And InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 39 Then
                    TeDDS.sJJ = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    ' This takes the first group entry for this teacher whose jFlg character at
                    ' position intKnum is "○".
                    For Gn = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                        If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(Gn).intT And Mid(New String(Sentaku(TeDDS.sJJ).CRLT(Gn).jFlg), InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1), 1) = "○" Then
                            Exit For
                        End If
                    Next Gn

                    ' When no entry matches, the loop leaves Gn one past intCRLTMAX, so entry 1 is
                    ' used.
                    If Gn > Sentaku(TeDDS.sJJ).intCRLTMAX Then Gn = 1
                    Call sTeSSCRSTSet(TeDDS, Gn)
                    TeMigi = TenaDDSClones(TeDDS)
                Else
                    If InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 29 Then
                        TeDDS.sJJ = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                        TeDDS.sjNUM = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                        TeDDS.sKnum = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                        TeDDS.sOPT = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                        Call sTeJJCRSTSet(TeDDS)
                        ' TeMigi keeps the filled-in record for the popup menus before both
                        ' records are cleared.
                        TeMigi = TenaDDSClones(TeDDS)
                        Call sTeTCRTClear(TeDDS)
                        Call sTeTCRTClear(TeDDD)
                        GoTo lDDHHSET
                    ElseIf InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 49 Then
                        TeDDS.sJJ = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                        TeDDS.sjNUM = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                        TeDDS.sKnum = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                        TeDDS.sOPT = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                        For Gn = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                            If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(Gn).intT And Mid(New String(Sentaku(TeDDS.sJJ).CRLT(Gn).jFlg), InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1), 1) = "○" Then
                                Exit For
                            End If
                        Next Gn

                        If Gn > Sentaku(TeDDS.sJJ).intCRLTMAX Then Gn = 1
                        Call sTeSSCRSTSet(TeDDS, Gn)
                        TeMigi = TenaDDSClones(TeDDS)
                        Call sTeTCRTClear(TeDDS)
                        Call sTeTCRTClear(TeDDD)
                        GoTo lDDHHSET
                    Else
                        '○ではない
                        Call sTeTCRTClear(TeDDS)
                        Call sTeTCRTClear(TeDDD)
                        GoTo lDDHHSET
                    End If
                End If

                GSJNO = TeDDS.sJJ
                GKFG = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
            End If

        ElseIf (_Option1_1.Checked) Then '組

            TeDDS.sTC = 1

            TeDDS.sCC = (1 - curOptLesyMS - Ystart) * CShort(curOptLesyMS <> 0)
            TeMigi = TenaDDSClones(TeDDS)

            If TeDDS.sCC < 1 Or TeDDS.sCC > gintClass Then
                Call sTeTCRTClear(TeDDS)
                GoTo lDDHHSET
            Else
                If InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(0) = 0 Then
                    Call sTeTCRTClear(TeDDS)
                    GoTo lDDHHSET
                End If

                ' This uses the same intHOPT bands and group search as the teacher view, matched
                ' on class instead of teacher.
                If InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 19 Then
                    TeDDS.sJJ = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    Call sTeJJCRSTSet(TeDDS)
                    TeMigi = TenaDDSClones(TeDDS)
                ElseIf InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) > 29 And InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 39 Then
                    TeDDS.sJJ = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    For Gn = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                        If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(Gn).intC And Mid(New String(Sentaku(TeDDS.sJJ).CRLT(Gn).jFlg), InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1), 1) = "○" Then
                            Exit For
                        End If
                    Next Gn

                    If Gn > Sentaku(TeDDS.sJJ).intCRLTMAX Then Gn = 1
                    Call sTeSSCRSTSet(TeDDS, Gn)
                    TeMigi = TenaDDSClones(TeDDS)
                Else
                    If InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 29 Then
                        TeDDS.sJJ = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                        TeDDS.sjNUM = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                        TeDDS.sKnum = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                        TeDDS.sOPT = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                        Call sTeJJCRSTSet(TeDDS)
                        TeMigi = TenaDDSClones(TeDDS)
                        Call sTeTCRTClear(TeDDS)
                        Call sTeTCRTClear(TeDDD)
                        GoTo lDDHHSET
                    ElseIf InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 49 Then
                        TeDDS.sJJ = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                        TeDDS.sjNUM = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                        TeDDS.sKnum = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                        TeDDS.sOPT = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                        For Gn = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                            If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(Gn).intC And Mid(New String(Sentaku(TeDDS.sJJ).CRLT(Gn).jFlg), InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1), 1) = "○" Then
                                Exit For
                            End If
                        Next Gn

                        If Gn > Sentaku(TeDDS.sJJ).intCRLTMAX Then Gn = 1
                        Call sTeSSCRSTSet(TeDDS, Gn)
                        TeMigi = TenaDDSClones(TeDDS)
                        Call sTeTCRTClear(TeDDS)
                        Call sTeTCRTClear(TeDDD)
                        GoTo lDDHHSET
                    Else
                        '○ではない
                        Call sTeTCRTClear(TeDDS)
                        Call sTeTCRTClear(TeDDD)
                        GoTo lDDHHSET
                    End If
                End If

                GSJNO = TeDDS.sJJ
                GKFG = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
            End If

        Else

            TeDDS.sTC = 2

            ' Room rows are the room slots of vRoomNo, counted by vRoomNo(0, 0).
            If ((1 - curOptLesyMS - Ystart) * CShort(curOptLesyMS <> 0)) > vRoomNo(0, 0) Then
                Call sTeTCRTClear(TeDDS)
                GoTo lDDHHSET
            Else
                ' Row r reads index r + Ystart - 1 of vRoomNo. Its first column gives the room,
                ' and its second gives the slot GKK inside that room's period cell. GKK indexes
                ' intNum, intHOPT and the other per-slot arrays below.
                GTC = vRoomNo(1, (1 - curOptLesyMS - Ystart) * CShort(curOptLesyMS <> 0))
                GKK = vRoomNo(2, (1 - curOptLesyMS - Ystart) * CShort(curOptLesyMS <> 0))

                TeDDS.sRR = GTC
                TeDDS.sRk = GKK
                TeMigi = TenaDDSClones(TeDDS)

                If TeDDS.sRR < 1 Or TeDDS.sRR > gintRoom Then
                    Call sTeTCRTClear(TeDDS)
                    GoTo lDDHHSET
                Else
                    If InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(0) = 0 Then
                        Call sTeTCRTClear(TeDDS)
                        GoTo lDDHHSET
                    End If

                    If InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK) < 19 Then
                        TeDDS.sJJ = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(GKK)
                        TeDDS.sjNUM = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(GKK)
                        TeDDS.sKnum = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(GKK)
                        TeDDS.sOPT = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK)
                        Call sTeJJCRSTSet(TeDDS)
                        TeMigi = TenaDDSClones(TeDDS)
                    ElseIf InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK) > 29 And InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK) < 39 Then
                        TeDDS.sJJ = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(GKK)

                        Gn = TeDDS.sJJ
                        TeDDS.sjNUM = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(GKK)
                        TeDDS.sKnum = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(GKK)
                        TeDDS.sOPT = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK)

                        CMR = TeDDS.sDD
                        CMK = TeDDS.sHH
                        KK = GKK

                        CMN = 0
                        ' CMN counts the slots 1 to GKK that hold another group, so KK - CMN is
                        ' how many of them hold this group.
                        For JNK = 1 To GKK
                            If InRoom2020(GTC).DDHH(CMR)(CMK).intNum(JNK) <> Gn Then CMN = CMN + 1
                        Next JNK

                        For RAN = 1 To Sentaku(Gn).intCRLTMAX
                            ' While that count exceeds 1 and slot GKK - 1 carries the same number,
                            ' each "○" entry lowers KK instead of ending the search, so earlier
                            ' entries are passed over rather than chosen.
                            If (KK - CMN) > 1 Then
                                If TeDDS.sjNUM = InRoom2020(GTC).DDHH(CMR)(CMK).intJnum(GKK - 1) And Mid(New String(Sentaku(Gn).CRLT(RAN).jFlg), TeDDS.sKnum, 1) = "○" Then
                                    KK = KK - 1
                                ElseIf GTC = Sentaku(Gn).CRLT(RAN).intR And Mid(New String(Sentaku(Gn).CRLT(RAN).jFlg), TeDDS.sKnum, 1) = "○" Then
                                    Exit For
                                End If
                            Else
                                If GTC = Sentaku(Gn).CRLT(RAN).intR And Mid(New String(Sentaku(Gn).CRLT(RAN).jFlg), TeDDS.sKnum, 1) = "○" Then
                                    Exit For
                                End If
                            End If
                        Next RAN

                        ' Unlike the teacher and class views, a failed search here falls back to
                        ' the last entry, not the first.
                        If RAN > Sentaku(Gn).intCRLTMAX Then RAN = Sentaku(Gn).intCRLTMAX

                        ' The room view gives no teacher, class or lesson, so they are taken from
                        ' the chosen entry. The filter checks below read sTT, sCC and sLL.
                        TeDDS.JNO = RAN
                        TeDDS.sTT = Sentaku(Gn).CRLT(RAN).intT
                        TeDDS.sCC = Sentaku(Gn).CRLT(RAN).intC
                        TeDDS.sLL = Sentaku(Gn).CRLT(RAN).intL

                        Call sTeSSCRSTSet(TeDDS, RAN)
                        TeMigi = TenaDDSClones(TeDDS)
                    Else
                        If InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK) < 29 Then
                            TeDDS.sJJ = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(GKK)
                            TeDDS.sjNUM = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(GKK)
                            TeDDS.sKnum = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(GKK)
                            TeDDS.sOPT = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK)
                            Call sTeJJCRSTSet(TeDDS)
                            TeMigi = TenaDDSClones(TeDDS)
                            Call sTeTCRTClear(TeDDS)
                            Call sTeTCRTClear(TeDDD)
                            GoTo lDDHHSET
                        ElseIf InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK) < 49 Then
                            TeDDS.sJJ = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(GKK)
                            TeDDS.sjNUM = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(GKK)
                            TeDDS.sKnum = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(GKK)
                            TeDDS.sOPT = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK)

                            For Gn = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                If TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(Gn).intR And Mid(New String(Sentaku(TeDDS.sJJ).CRLT(Gn).jFlg), InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(GKK), 1) = "○" Then
                                    Exit For
                                End If
                            Next Gn

                            If Gn > Sentaku(TeDDS.sJJ).intCRLTMAX Then Gn = 1
                            Call sTeSSCRSTSet(TeDDS, Gn)
                            TeMigi = TenaDDSClones(TeDDS)
                            Call sTeTCRTClear(TeDDS)
                            Call sTeTCRTClear(TeDDD)
                            GoTo lDDHHSET
                        Else
                            '○ではない
                            Call sTeTCRTClear(TeDDS)
                            Call sTeTCRTClear(TeDDD)
                            GoTo lDDHHSET
                        End If
                    End If

                    GSJNO = TeDDS.sJJ
                    GKFG = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK)

                End If
            End If
        End If

        ' With a filter active, a lesson cannot be picked up if the filter function rejects it or
        ' if its teacher, class or subject has optMASK 1.
        If gintTeachMASK = 1 Then
            If (fTeachMASKCheck(GSJNO, GKFG, TeDDS.sKnum) > 0) Or Teach(TeDDS.sTT).optMASK = 1 Then
                TeDDD.sTT = 0
                Call sTeTCRTClear(TeDDS)

                GoTo lDDHHSET
            End If
        End If
        If gintClassMASK = 1 Then
            If (fClassMASKCheck(GSJNO, GKFG, TeDDS.sKnum) > 0) Or Class_Renamed(TeDDS.sCC).optMASK = 1 Then
                TeDDD.sCC = 0
                Call sTeTCRTClear(TeDDS)

                GoTo lDDHHSET
            End If
        End If
        If gintLessonMASK = 1 Then
            If (fLessonMASKCheck(GSJNO, GKFG, TeDDS.sKnum) > 0) Or Lesson(TeDDS.sLL).optMASK = 1 Then
                TeDDD.sLL = 0
                Call sTeTCRTClear(TeDDS)

                GoTo lDDHHSET
            End If
        End If

        ' sLEN is the lesson's length in periods: the count of entries in the group's period list
        ' with the same number as sjNUM. sSJ = 1 reads JUGYO; any other value reads Sentaku.
        TeDDS.sLEN = 0
        If TeDDS.sSJ = 1 Then
            For ou = 1 To JUGYO(TeDDS.sJJ).numMAX
                If TeDDS.sjNUM = JUGYO(TeDDS.sJJ).intJnum(ou) Then TeDDS.sLEN = TeDDS.sLEN + 1
            Next ou
        Else
            For ou = 1 To Sentaku(TeDDS.sJJ).numMAX
                If TeDDS.sjNUM = Sentaku(TeDDS.sJJ).intJnum(ou) Then TeDDS.sLEN = TeDDS.sLEN + 1
            Next ou
        End If

        TeMigi.sLEN = TeDDS.sLEN

        ' A press on a later period of a multi-period lesson moves sHH back to the lesson's first
        ' period. For example, sHH 5, sjNUM 1 and sKnum 3 give 3. The result never drops below 0.
        If (TeDDS.sLEN > 1) And (TeDDS.sjNUM <> TeDDS.sKnum) Then
            TeDDS.sHH = TeDDS.sHH + TeDDS.sjNUM - TeDDS.sKnum

            If (TeDDS.sHH < 0) Then TeDDS.sHH = 0
            TeMigi.sHH = TeDDS.sHH

            If Not TeDDS.Shift > 1 Then
                TeDDS.sKnum = TeDDS.sjNUM
                TeMigi.sKnum = TeDDS.sjNUM
            End If
        End If

        ' The icon is one cell drawn at cursor size. SplitFlg is True only while it is drawn.
        ' The system's cursor size: a Cursor's own Size is 0 x 0 under Mono.
        DispIcn = New System.Drawing.Bitmap(SystemInformation.CursorSize.Width, SystemInformation.CursorSize.Height)
        GRPICN = System.Drawing.Graphics.FromImage(DispIcn)
        SplitFlg = True

        GRPICN.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias

        Dim GXDF, GYDF, GPFS As Single

        GXDF = Xdiff
        GYDF = Ydiff
        GPFS = P1FS

        ' Disp1 draws with the grid cell size and font size, so these are swapped for the cursor
        ' size while the icon is drawn and restored afterwards.
        Xdiff = SystemInformation.CursorSize.Width
        Ydiff = SystemInformation.CursorSize.Height

        ' The font scales with the height, using the saved cell height.
        P1FS = (P1FS * Ydiff) / GYDF

        Call Disp1(curOptLesxMS, curOptLesyMS, 0, GRPICN)
        Call IcnMakeT2(NewIcn, DispIcn, Me)

        Xdiff = GXDF
        Ydiff = GYDF
        P1FS = GPFS

        GRPICN.Dispose()
        SplitFlg = False

' Every early exit jumps here, skipping the drag icon.
lDDHHSET:
    End Sub

End Class

' Turns a mouse press on the Pic1 grid into a selected timetable cell. The pixel position becomes
' a column and a row. The column maps to a day and hour, and the row maps to an entry of
' InTeach2020, InClass2020 or InRoom2020, chosen by which _Option1 button is checked. The cell's
' slot data is copied into the shared TeDDS record, TeMigi is reassigned from it at each stage,
' and TENAOSI routines clear or complete TeDDS and TeDDD. A press on an empty, out-of-range or
' masked cell, or one whose intHOPT code is outside the accepted ranges, jumps to lDDHHSET with
' TeDDS cleared. Otherwise the entry's length is counted, the hour is moved to the start of a
' multi-element block, and the cell is redrawn at cursor size so FenteRio.IcnMakeT2 can build
' NewIcn.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmTenav2
	Inherits System.Windows.Forms.Form
    Private Sub _Pic1_0_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseDown
        Dim Button As Integer = eventArgs.Button \ &H100000
        ' Shift is 1 while the Shift key is held and 0 otherwise: the comparison gives True (-1)
        ' or False (0), and Abs turns -1 into 1.
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim Index As Integer = eventSender.Tag
        Dim GTC, Gn As Integer

        Dim ou As Integer
        Dim GSJNO As Integer
        Dim GKFG As Integer
        Dim GKK As Integer

        ' Both records start empty so nothing from the previous press survives; each branch below
        ' fills only the fields its table provides.
        Call TENAOSI.sTeTCRTClear(TeDDS)
        Call TENAOSI.sTeTCRTClear(TeDDD)

        TeDDS.sSJ = 0
        TeMigi = TeDDS

        Dim CMN, CMNO As Integer
        Dim CMR, KK, CMK, JNK As Integer
        Dim RAN, BI As Integer

        CMN = 0
        CMNO = 0


        BI = 1

        ' Column index from the pixel position: with Xdiff = 30, X = 95 gives column 3. Negative
        ' results clamp to 0.
        curOptLesxMS = Int(X / Xdiff)
        If curOptLesxMS < 0 Then curOptLesxMS = 0

        curOptLesyMS = Int(Y / Ydiff)
        ' For any nonzero column c, (1 - c - Xstart) * CShort(c <> 0) equals c + Xstart - 1,
        ' because CShort(True) is -1. Column 0 gives 0. For example, column 3 with Xstart = 2
        ' reads intNarabiD(4) and intNarabiH(4). Rows use the same formula with Ystart.
        TeDDS.sDD = intNarabiD((1 - curOptLesxMS - Xstart) * CShort(curOptLesxMS <> 0))
        TeDDS.sHH = intNarabiH((1 - curOptLesxMS - Xstart) * CShort(curOptLesxMS <> 0))

        If TeDDS.sDD < 0 Then TeDDS.sDD = 0
        If TeDDS.sHH < 0 Then TeDDS.sHH = 0
        ' Masking is on when iNM(0,0) is nonzero; a positive mask value for this day and hour then
        ' ends the press before Xon, Yon or Shift are recorded.
        If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(TeDDS.sDD, TeDDS.sHH) > 0 Then GoTo lDDHHSET

        Xon = CInt(X)
        Yon = CInt(Y)


        TeDDS.Shift = Shift
        TeDDD.Shift = Shift

        ' sTC records which table was read: 0 for InTeach2020, 1 for InClass2020, 2 for
        ' InRoom2020.
        If (_Option1_0.Checked) Then

            TeDDS.sTC = 0

            ' A row of 0 maps to 0, which fails the 1..gintTeach range check below and ends the
            ' press.
            TeDDS.sTT = (1 - curOptLesyMS - Ystart) * CShort(curOptLesyMS <> 0)
            TeMigi = TeDDS

            '校時並べ替え用（仮）
            If TeDDS.sTT < 1 Or TeDDS.sTT > gintTeach Then

                TeDDS.sTT = 0
                GoTo lDDHHSET

            Else

                ' A zero in intNum(0) ends the press with TeDDS cleared; all later tests in this
                ' branch read slot 1.
                If InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(0) = 0 Then
                    Call TENAOSI.sTeTCRTClear(TeDDS)
                    GoTo lDDHHSET
                End If

                ' intHOPT(1) chooses the handling. A value of 0 ends the press. Below 19, the
                ' entry is copied and completed by sTeJJCRSTSet. From 30 to 38, it is completed
                ' from a Sentaku CRLT entry. From 19 to 28, and for 29 or 39 to 48, it is
                ' completed in the same two ways and then cleared. Values of 49 and above are
                ' cleared at once. So 35 continues and 45 ends.
                If InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) = 0 Then
                    Call TENAOSI.sTeTCRTClear(TeDDS)
                    GoTo lDDHHSET
                ElseIf InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 19 Then
                    TeDDS.sJJ = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    Call TENAOSI.sTeJJCRSTSet(TeDDS)
                    TeMigi = TeDDS
                ElseIf InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) > 29 And InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 39 Then
                    TeDDS.sJJ = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    ' Finds the first CRLT entry of Sentaku(sJJ) whose intT is this row and whose
                    ' jFlg character at position intKnum(1) is "○". If no entry matches, the loop
                    ' leaves Gn at intCRLTMAX + 1, and the next line resets it to 1, so entry 1 is
                    ' used.
                    For Gn = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                        If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(Gn).intT And Mid(New String(Sentaku(TeDDS.sJJ).CRLT(Gn).jFlg), InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1), 1) = "○" Then
                            Exit For
                        End If
                    Next Gn

                    If Gn > Sentaku(TeDDS.sJJ).intCRLTMAX Then Gn = 1
                    Call TENAOSI.sTeSSCRSTSet(TeDDS, Gn)
                    TeMigi = TeDDS
                Else
                    If InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 29 Then
                        TeDDS.sJJ = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                        TeDDS.sjNUM = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                        TeDDS.sKnum = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                        TeDDS.sOPT = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                        ' TeMigi is reassigned from the completed record; then TeDDS and TeDDD are
                        ' cleared and the press ends without building an icon.
                        Call TENAOSI.sTeJJCRSTSet(TeDDS)
                        TeMigi = TeDDS
                        Call TENAOSI.sTeTCRTClear(TeDDS)
                        Call TENAOSI.sTeTCRTClear(TeDDD)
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
                        Call TENAOSI.sTeSSCRSTSet(TeDDS, Gn)
                        TeMigi = TeDDS
                        Call TENAOSI.sTeTCRTClear(TeDDS)
                        Call TENAOSI.sTeTCRTClear(TeDDD)
                        GoTo lDDHHSET
                    Else
                        '○ではない
                        Call TENAOSI.sTeTCRTClear(TeDDS)
                        Call TENAOSI.sTeTCRTClear(TeDDD)
                        GoTo lDDHHSET
                    End If
                End If

                ' GSJNO and GKFG are read by the mask checks after the branches; only presses that
                ' reach this point set them.
                GSJNO = TeDDS.sJJ
                GKFG = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
            End If

        ElseIf (_Option1_1.Checked) Then '組

            TeDDS.sTC = 1

            ' The row maps to a class index the same way as in the InTeach2020 branch, using
            ' Ystart.
            TeDDS.sCC = (1 - curOptLesyMS - Ystart) * CShort(curOptLesyMS <> 0)
            TeMigi = TeDDS

            '校時並べ替え用（仮）
            If TeDDS.sCC < 1 Or TeDDS.sCC > gintClass Then
                Call TENAOSI.sTeTCRTClear(TeDDS)
                GoTo lDDHHSET
            Else
                If InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(0) = 0 Then
                    Call TENAOSI.sTeTCRTClear(TeDDS)
                    GoTo lDDHHSET
                End If

                ' Unlike the InTeach2020 branch, there is no separate test for intHOPT(1) = 0, so
                ' 0 falls into this below-19 case.
                If InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 19 Then
                    TeDDS.sJJ = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    Call TENAOSI.sTeJJCRSTSet(TeDDS)
                    TeMigi = TeDDS
                ElseIf InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) > 29 And InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 39 Then
                    TeDDS.sJJ = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    For Gn = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                        ' Matches CRLT entries on intC, the class index, instead of intT.
                        If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(Gn).intC And Mid(New String(Sentaku(TeDDS.sJJ).CRLT(Gn).jFlg), InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1), 1) = "○" Then
                            Exit For
                        End If
                    Next Gn

                    If Gn > Sentaku(TeDDS.sJJ).intCRLTMAX Then Gn = 1
                    Call TENAOSI.sTeSSCRSTSet(TeDDS, Gn)
                    TeMigi = TeDDS
                Else
                    If InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 29 Then
                        TeDDS.sJJ = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                        TeDDS.sjNUM = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                        TeDDS.sKnum = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                        TeDDS.sOPT = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                        Call TENAOSI.sTeJJCRSTSet(TeDDS)
                        TeMigi = TeDDS
                        Call TENAOSI.sTeTCRTClear(TeDDS)
                        Call TENAOSI.sTeTCRTClear(TeDDD)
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
                        Call TENAOSI.sTeSSCRSTSet(TeDDS, Gn)
                        TeMigi = TeDDS
                        Call TENAOSI.sTeTCRTClear(TeDDS)
                        Call TENAOSI.sTeTCRTClear(TeDDD)
                        GoTo lDDHHSET
                    Else
                        '○ではない
                        Call TENAOSI.sTeTCRTClear(TeDDS)
                        Call TENAOSI.sTeTCRTClear(TeDDD)
                        GoTo lDDHHSET
                    End If
                End If

                GSJNO = TeDDS.sJJ
                GKFG = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
            End If

        Else

            TeDDS.sTC = 2


            ' Only the upper bound of the row is checked here; a row of 0 reads column 0 of
            ' vRoomNo and is then caught by the sRR range check.
            If ((1 - curOptLesyMS - Ystart) * CShort(curOptLesyMS <> 0)) > gintRoom Then
                Call TENAOSI.sTeTCRTClear(TeDDS)
                GoTo lDDHHSET
            Else
                ' vRoomNo gives, for a grid row, the InRoom2020 index (first subscript 1) and a
                ' slot index (first subscript 2). GKK selects which slot of intNum, intJnum,
                ' intKnum and intHOPT the rest of this branch reads.
                GTC = vRoomNo(1, (1 - curOptLesyMS - Ystart) * CShort(curOptLesyMS <> 0))
                GKK = vRoomNo(2, (1 - curOptLesyMS - Ystart) * CShort(curOptLesyMS <> 0))

                TeDDS.sRR = GTC
                TeDDS.sRk = GKK
                TeMigi = TeDDS

                If TeDDS.sRR < 1 Or TeDDS.sRR > gintRoom Then
                    Call TENAOSI.sTeTCRTClear(TeDDS)
                    GoTo lDDHHSET
                Else
                    If InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(0) = 0 Then
                        Call TENAOSI.sTeTCRTClear(TeDDS)
                        GoTo lDDHHSET
                    End If

                    If InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK) < 19 Then
                        TeDDS.sJJ = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(GKK)
                        TeDDS.sjNUM = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(GKK)
                        TeDDS.sKnum = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(GKK)
                        TeDDS.sOPT = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK)
                        Call TENAOSI.sTeJJCRSTSet(TeDDS)
                        TeMigi = TeDDS
                    ElseIf InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK) > 29 And InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK) < 39 Then
                        ' For codes 30 to 38, this branch finds the CRLT entry itself and also
                        ' copies that entry's intT, intC and intL into sTT, sCC and sLL.
                        TeDDS.sJJ = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(GKK)

                        Gn = TeDDS.sJJ
                        TeDDS.sjNUM = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(GKK)
                        TeDDS.sKnum = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(GKK)
                        TeDDS.sOPT = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK)

                        CMR = TeDDS.sDD
                        CMK = TeDDS.sHH
                        KK = GKK

                        ' CMN counts the slots 1 to GKK whose entry is not Gn, so GKK - CMN is how
                        ' many of those slots hold Gn. For example, slots [5, 7, 5] with Gn = 5
                        ' and GKK = 3 give CMN = 1 and 2 matching slots.
                        CMN = 0
                        For JNK = 1 To GKK
                            If InRoom2020(GTC).DDHH(CMR)(CMK).intNum(JNK) <> Gn Then CMN = CMN + 1
                        Next JNK

                        ' While more than one matching slot remains (KK - CMN > 1), a "○" entry is
                        ' consumed by decrementing KK whenever slot GKK - 1 has the same jNUM.
                        ' This lets a later slot skip an entry already used by an earlier one.
                        ' Once only one remains, the first "○" entry whose intR is room GTC ends
                        ' the search.
                        For RAN = 1 To Sentaku(Gn).intCRLTMAX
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

                        ' Without a match, RAN ends at intCRLTMAX + 1 and is pulled back to the
                        ' last entry, whereas the other branches fall back to entry 1.
                        If RAN > Sentaku(Gn).intCRLTMAX Then RAN = Sentaku(Gn).intCRLTMAX

                        TeDDS.JNO = RAN
                        TeDDS.sTT = Sentaku(Gn).CRLT(RAN).intT
                        TeDDS.sCC = Sentaku(Gn).CRLT(RAN).intC
                        TeDDS.sLL = Sentaku(Gn).CRLT(RAN).intL

                        Call TENAOSI.sTeSSCRSTSet(TeDDS, RAN)
                        TeMigi = TeDDS
                    Else
                        If InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK) < 29 Then
                            TeDDS.sJJ = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(GKK)
                            TeDDS.sjNUM = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(GKK)
                            TeDDS.sKnum = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(GKK)
                            TeDDS.sOPT = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK)
                            Call TENAOSI.sTeJJCRSTSet(TeDDS)
                            TeMigi = TeDDS
                            Call TENAOSI.sTeTCRTClear(TeDDS)
                            Call TENAOSI.sTeTCRTClear(TeDDD)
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
                            Call TENAOSI.sTeSSCRSTSet(TeDDS, Gn)
                            TeMigi = TeDDS
                            Call TENAOSI.sTeTCRTClear(TeDDS)
                            Call TENAOSI.sTeTCRTClear(TeDDD)
                            GoTo lDDHHSET
                        Else
                            '○ではない
                            Call TENAOSI.sTeTCRTClear(TeDDS)
                            Call TENAOSI.sTeTCRTClear(TeDDD)
                            GoTo lDDHHSET
                        End If
                    End If

                    GSJNO = TeDDS.sJJ
                    GKFG = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(GKK)

                End If
            End If
        End If

        ' Each mask runs only when its global flag is 1. A positive check or an optMASK of 1 on
        ' the selected Teach, Class_Renamed or Lesson entry zeroes that field of TeDDD, clears
        ' TeDDS and ends the press. The first rejecting mask wins.
        If gintTeachMASK = 1 Then
            If (fTeachMASKCheck(GSJNO, GKFG, TeDDS.sKnum) > 0) Or Teach(TeDDS.sTT).optMASK = 1 Then
                TeDDD.sTT = 0
                Call TENAOSI.sTeTCRTClear(TeDDS)

                GoTo lDDHHSET
            End If
        End If
        If gintClassMASK = 1 Then
            If (fClassMASKCheck(GSJNO, GKFG, TeDDS.sKnum) > 0) Or Class_Renamed(TeDDS.sCC).optMASK = 1 Then
                TeDDD.sCC = 0
                Call TENAOSI.sTeTCRTClear(TeDDS)

                GoTo lDDHHSET
            End If
        End If
        If gintLessonMASK = 1 Then
            If (fLessonMASKCheck(GSJNO, GKFG, TeDDS.sKnum) > 0) Or Lesson(TeDDS.sLL).optMASK = 1 Then
                TeDDD.sLL = 0
                Call TENAOSI.sTeTCRTClear(TeDDS)

                GoTo lDDHHSET
            End If
        End If

        ' sLEN counts the entries of sJJ whose intJnum equals sjNUM. sSJ was set to 0 at entry, so
        ' JUGYO is counted only if a TENAOSI call has set it to 1; otherwise Sentaku is counted.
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

        ' TeMigi carries the same count as TeDDS.
        TeMigi.sLEN = TeDDS.sLEN

        If (TeDDS.sLEN = 0) Then TeDDS.sLEN = TeDDS.sLEN

        ' When more than one element shares this jNUM and the pressed one differs from sjNUM, the
        ' hour moves by sjNUM - sKnum. For example, hour 5 with sjNUM 1 and sKnum 3 becomes hour
        ' 3. Results below 0 clamp to 0.
        If (TeDDS.sLEN > 1) And (TeDDS.sjNUM <> TeDDS.sKnum) Then
            TeDDS.sHH = TeDDS.sHH + TeDDS.sjNUM - TeDDS.sKnum

            If (TeDDS.sHH < 0) Then TeDDS.sHH = 0
            TeMigi.sHH = TeDDS.sHH

            ' Shift was set to 0 or 1 above. Unless it exceeds 1, sKnum is set to sjNUM in both
            ' records, so the selection starts from that element.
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

        ' Disp1 draws with the shared Xdiff, Ydiff and P1FS. They are saved here, set to the
        ' cursor size for the icon, and restored afterwards; the column and row math at the top of
        ' this handler relies on the original values.
        GXDF = Xdiff
        GYDF = Ydiff
        GPFS = P1FS

        Xdiff = SystemInformation.CursorSize.Width
        Ydiff = SystemInformation.CursorSize.Height

        ' The font size scales with the cell height: P1FS 12 with an old Ydiff of 40 and a
        ' 32-pixel cursor becomes 12 * 32 / 40 = 9.6.
        P1FS = (P1FS * Ydiff) / GYDF

        ' Draws the pressed column and row into the cursor-sized bitmap; IcnMakeT2 then builds
        ' NewIcn from DispIcn.
        Call Disp1(curOptLesxMS, curOptLesyMS, 0, GRPICN)
        Call FenteRio.IcnMakeT2(NewIcn, DispIcn, Me)

        Xdiff = GXDF
        Ydiff = GYDF
        P1FS = GPFS


        ' Only the Graphics object is disposed; DispIcn stays assigned to its field.
        GRPICN.Dispose()
        SplitFlg = False

' Every rejected press jumps here and skips the icon build, so on those paths this handler leaves
' NewIcn, Xdiff, Ydiff and P1FS untouched.
lDDHHSET:
    End Sub



End Class

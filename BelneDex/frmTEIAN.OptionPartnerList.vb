' Builds and draws a list of placements that clash with one proposed placement under the
' option-partner table. sMesMAKEabc puts the proposal in TENAOSI.TeOSI(1) at the selected day and
' hour (selDD, selHH). It reads Define.gintOPTKam for the partner lesson codes of the proposal's
' lesson. It then scans Define2.InClass2020 on that day and appends a matching placement found
' there, with its source day and hour, to TENAOSI.TeOSI. It draws entries 2 onward as rows on
' Picture2 and records the teacher, lesson, class and room codes it shows in TENAOSI.TenatblV. It
' may grow Picture2 and the form, and it resets TENAOSI.TeOSIMAX to 0 when it finishes.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Public Class frmTEIAN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills TENAOSI.TeOSI from sTeianO and the shared timetable, then draws the list. Both depend
    ''' on the form's selDD and selHH, so set those before calling. sTeianO.intSJ picks the path: 1
    ''' reads the proposal from Define.JUGYO and 2 from Define.Sentaku. Any other value leaves only
    ''' entry 1, so just the header line is drawn. sTeianO is ByRef, but the shown code only reads
    ''' it.
    ''' </summary>
    Private Sub sMesMAKEabc(ByRef sTeianO As TENAOSI.tblTEIAN)
        Dim TenTMP(50) As TENAOSI.tblTEIAN
        Dim tmpX As Single
        Dim tmpY As Single
        Dim i As Integer
        Dim k As Integer
        Dim kk As Integer
        Dim kJ As Integer
        Dim kC As Integer
        Dim DD As Integer
        Dim II As Integer
        Dim Kam As Integer
        Dim LEN As Integer
        Dim KTR As Integer
        Dim H0 As Integer
        Dim H1 As Integer
        Dim SYo As Integer
        Dim j As Integer
        Dim bA As Integer
        Dim bB As Integer
        Dim bC As Integer
        Dim bJ As Integer
        Dim bJk As Integer
        Dim bJn As Integer
        Dim bE As Integer
        Dim bF As Integer
        Dim bG As Integer
        Dim bI As Integer
        Dim bK As Integer
        Dim blnALLOK As Integer
        Dim intOPTKamS(100) As Integer
        Dim intOPTKamR(100) As Integer
        Dim v1 As Integer
        Dim sShori As Integer
        Dim bL As Single
        Dim bM As Single
        Dim blnGOKAI As Integer

        ' Starts from the current form height, so the resize at the end does nothing unless a row
        ' ran past Picture2's bottom edge during drawing.
        sShori = Me.Height

        ' The partner arrays are cleared before filling because only slots 1..bI are ever read.
        ' Slot 0 is never used, so each array holds up to 100 partner slots.
        Call System.Array.Clear(intOPTKamS, 0, intOPTKamS.Length)
        Call System.Array.Clear(intOPTKamR, 0, intOPTKamR.Length)

        ' The ReDim without Preserve drops any earlier list. TeOSIMAX is 1 at this point, so the
        ' array is sized 0..2, which leaves one spare slot past the last used entry.
        TENAOSI.TeOSIMAX = 1
        ReDim TENAOSI.TeOSI(TENAOSI.TeOSIMAX + 1)
        ' Entry 1 always holds the proposal itself, placed at the selected day and hour. The
        ' drawing loop starts at entry 2, so this entry gets no row of its own.
        TENAOSI.TeOSI(1) = sTeianO.Clones
        TENAOSI.TeOSI(1).intDDD = selDD
        TENAOSI.TeOSI(1).intDHH = selHH

        ' These start from the proposal's own fields. bE is the proposal's length in hours; when
        ' it is 0, it is worked out below by counting table entries.
        KTR = sTeianO.intLEN
        bA = sTeianO.intNum
        bJ = sTeianO.intNum
        bJn = sTeianO.intJnum
        bJk = sTeianO.intKnum
        bE = sTeianO.intLEN
        ' Path for a proposal in Define.JUGYO. Only CRLT(0) is read, so this placement has a
        ' single class, room, lesson and teacher.
        If sTeianO.intSJ = 1 Then
            bA = sTeianO.intNum
            ' SYo is the class index used later to open Define2.InClass2020. LEN is the lesson
            ' code that is looked up in the option-partner table.
            SYo = Define.JUGYO(bA).CRLT(0).intC
            KTR = Define.JUGYO(bA).CRLT(0).intR
            LEN = Define.JUGYO(bA).CRLT(0).intL
            k = Define.JUGYO(bA).CRLT(0).intT

            ' blnGOKAI is reset here and set to 1 on the first match. Every loop below exits as
            ' soon as it is 1, so this path appends at most one entry.
            blnGOKAI = 0
            ' The partner lookup and the timetable scan run only when Define.gintABC is 1.
            ' Otherwise the list keeps only the proposal.
            If Define.gintABC = 1 Then

                bI = 0
                v1 = LEN
                '授業のオプションの制約を受ける講座のオプションの相手講座をセット
                For i = 1 To Define.gintOPTKamMAX
                    ' Rows whose first column is 0 or less are skipped entirely, even when the
                    ' lesson appears in column 2 or 3. Each row that names LEN in column 1, 2 or 3
                    ' adds one slot. The slot takes its S value and optional R value from that
                    ' row's columns, and R is 0 when no second value applies.
                    If Define.gintOPTKam(1, i) > 0 Then
                        If Define.gintOPTKam(1, i) = LEN Then
                            '第１番目
                            If Define.gintOPTKam(2, i) > 0 Then
                                bI = bI + 1
                                intOPTKamS(bI) = Define.gintOPTKam(2, i)
                                If Define.gintOPTKam(3, i) > 0 Then
                                    intOPTKamR(bI) = Define.gintOPTKam(3, i)
                                Else
                                    intOPTKamR(bI) = 0
                                End If
                            ElseIf Define.gintOPTKam(3, i) > 0 Then
                                bI = bI + 1
                                intOPTKamS(bI) = Define.gintOPTKam(3, i)
                                intOPTKamR(bI) = 0
                            End If
                        ElseIf Define.gintOPTKam(2, i) = LEN Then
                            '第２番目
                            If Define.gintOPTKam(1, i) > 0 Then
                                bI = bI + 1
                                intOPTKamS(bI) = Define.gintOPTKam(1, i)
                                If Define.gintOPTKam(3, i) > 0 Then
                                    intOPTKamR(bI) = Define.gintOPTKam(3, i)
                                Else
                                    intOPTKamR(bI) = 0
                                End If
                            ElseIf Define.gintOPTKam(2, i) > 0 Then
                                bI = bI + 1
                                intOPTKamS(bI) = Define.gintOPTKam(2, i)
                                intOPTKamR(bI) = 0
                            End If
                        ElseIf Define.gintOPTKam(3, i) = LEN Then
                            '第３番目
                            If Define.gintOPTKam(1, i) > 0 Then
                                bI = bI + 1
                                intOPTKamS(bI) = Define.gintOPTKam(1, i)
                                If Define.gintOPTKam(2, i) > 0 Then
                                    intOPTKamR(bI) = Define.gintOPTKam(2, i)
                                Else
                                    intOPTKamR(bI) = 0
                                End If
                            ElseIf Define.gintOPTKam(2, i) > 0 Then
                                bI = bI + 1
                                intOPTKamS(bI) = Define.gintOPTKam(2, i)
                                intOPTKamR(bI) = 0
                            End If
                        End If
                    End If
                    ' Stops at 100 slots because the partner arrays end at index 100. Any matching
                    ' rows after that are ignored.
                    If bI = 100 Then
                        Exit For
                    End If
                Next i
            End If

            ' When the proposal's length is 0, it counts the Define.JUGYO(bA) entries whose
            ' intJnum equals bJn. For example, three matching entries give bE = 3.
            If bE = 0 Then
                For i = 1 To Define.JUGYO(bA).numMAX
                    If bJn = Define.JUGYO(bA).intJnum(i) Then
                        bE = bE + 1
                    End If
                Next i
            End If
            ' This fallback keeps the excluded window below at least one hour wide when no entries
            ' match.
            If bE = 0 Then
                bE = 1
            End If
            bB = selDD
            If Define.gintABC = 1 Then
                If bI > 0 Then
                    ' Scans every hour of the selected day, and for each hour tries every partner
                    ' slot against all placements in that cell.
                    For j = 1 To Define.gintHour
                        For i = 1 To bI
                            ' Element 0 of each cell's intNum array holds the number of placements
                            ' in the cell, and the placements sit at indices 1..count.
                            If Define2.InClass2020(SYo).DDHH(bB)(j).intNum(0) > 0 Then
                                ' Hours covered by the proposal itself are skipped. With selHH = 3
                                ' and bE = 2, hours 3 and 4 are excluded and every other hour of
                                ' the day is checked.
                                If j < selHH Or j > selHH + bE - 1 Then
                                    For kk = 1 To Define2.InClass2020(SYo).DDHH(bB)(j).intNum(0)
                                        H0 = Define2.InClass2020(SYo).DDHH(bB)(j).intNum(kk)

                                        ' intHOPT chooses the table: codes 10–13 and 20–23 mean
                                        ' the placement number indexes Define.JUGYO, and codes
                                        ' 30–33 and 40–43 mean it indexes Define.Sentaku. Any
                                        ' other code is ignored.
                                        Select Case Define2.InClass2020(SYo).DDHH(bB)(j).intHOPT(kk)
                                            Case 10, 11, 12, 13, 20, 21, 22, 23
                                                Kam = Define.JUGYO(H0).CRLT(0).intL
                                                ' A placement matches when its lesson code equals
                                                ' either the S or the R value of the current partner
                                                ' slot.
                                                If Kam = intOPTKamS(i) Or Kam = intOPTKamR(i) Then
                                                    TENAOSI.TeOSIMAX = TENAOSI.TeOSIMAX + 1
                                                    ' The array is grown one entry at a time, and
                                                    ' Preserve keeps the entries already filled. It
                                                    ' keeps the same one-slot spare past TeOSIMAX.
                                                    ReDim Preserve TENAOSI.TeOSI(TENAOSI.TeOSIMAX + 1)
                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum = Define2.InClass2020(SYo).DDHH(bB)(j).intNum(kk)
                                                    ' In VB a True comparison converts to -1. So a code
                                                    ' above 29 gives 1 - (-1) = 2 (Sentaku), and a lower
                                                    ' code gives 1 - 0 = 1 (JUGYO), which matches the
                                                    ' split in the Select Case.
                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSJ = 1 - CShort(Define2.InClass2020(SYo).DDHH(bB)(j).intHOPT(kk) > 29)
                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intJnum = Define2.InClass2020(SYo).DDHH(bB)(j).intJnum(kk)
                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intKnum = Define2.InClass2020(SYo).DDHH(bB)(j).intKnum(kk)
                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN = 0
                                                    H1 = 0
                                                    ' The matched placement's length is the number of
                                                    ' entries in its own table that share its intJnum.
                                                    ' H1 keeps the intHnum of the first such entry.
                                                    If TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSJ = 1 Then
                                                        For kJ = 1 To Define.JUGYO(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).numMAX
                                                            If Define.JUGYO(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intJnum(kJ) = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intJnum Then
                                                                If H1 = 0 Then
                                                                    H1 = Define.JUGYO(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intHnum(kJ)
                                                                End If
                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN + 1
                                                            End If
                                                        Next kJ
                                                    Else
                                                        For kJ = 1 To Define.Sentaku(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).numMAX
                                                            If Define.Sentaku(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intJnum(kJ) = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intJnum Then
                                                                If H1 = 0 Then
                                                                    H1 = Define.Sentaku(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intHnum(kJ)
                                                                End If
                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN + 1
                                                            End If
                                                        Next kJ
                                                    End If

                                                    ' The source day and hour are where the clash was
                                                    ' found. The destination and selection fields are
                                                    ' zeroed, which makes the drawing leave the
                                                    ' destination columns blank for this entry.
                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSDD = bB
                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSHH = j
                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intDDD = 0
                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intDHH = 0
                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intRSel = 0
                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intRR = 0
                                                    blnGOKAI = 1
                                                End If
                                            Case 30, 31, 32, 33, 40, 41, 42, 43
                                                ' A Sentaku placement can have several CRLT entries.
                                                ' It matches if any of their lesson codes equals a
                                                ' partner code, and only the first match adds an
                                                ' entry.
                                                For kC = 1 To Define.Sentaku(H0).intCRLTMAX
                                                    Kam = Define.Sentaku(H0).CRLT(kC).intL
                                                    If Kam = intOPTKamS(i) Or Kam = intOPTKamR(i) Then
                                                        TENAOSI.TeOSIMAX = TENAOSI.TeOSIMAX + 1
                                                        ReDim Preserve TENAOSI.TeOSI(TENAOSI.TeOSIMAX + 1)
                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum = Define2.InClass2020(SYo).DDHH(bB)(j).intNum(kk)
                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSJ = 1 - CShort(Define2.InClass2020(SYo).DDHH(bB)(j).intHOPT(kk) > 29)
                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intJnum = Define2.InClass2020(SYo).DDHH(bB)(j).intJnum(kk)
                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intKnum = Define2.InClass2020(SYo).DDHH(bB)(j).intKnum(kk)
                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN = 0
                                                        H1 = 0
                                                        If TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSJ = 1 Then
                                                            For kJ = 1 To Define.JUGYO(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).numMAX
                                                                If Define.JUGYO(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intJnum(kJ) = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intJnum Then
                                                                    If H1 = 0 Then
                                                                        H1 = Define.JUGYO(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intHnum(kJ)
                                                                    End If
                                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN + 1
                                                                End If
                                                            Next kJ
                                                        Else
                                                            For kJ = 1 To Define.Sentaku(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).numMAX
                                                                If Define.Sentaku(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intJnum(kJ) = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intJnum Then
                                                                    If H1 = 0 Then
                                                                        H1 = Define.Sentaku(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intHnum(kJ)
                                                                    End If
                                                                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN + 1
                                                                End If
                                                            Next kJ
                                                        End If

                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSDD = selDD
                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSHH = j
                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intDDD = 0
                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intDHH = 0
                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intRSel = 0
                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intRR = 0
                                                        blnGOKAI = 1
                                                    End If
                                                    ' This exit stops the remaining CRLT entries from
                                                    ' adding a second copy of the same placement.
                                                    If blnGOKAI = 1 Then
                                                        Exit For
                                                    End If
                                                Next kC
                                        End Select
                                        ' These exits leave the kk, i and j loops in turn once a
                                        ' match is recorded, so nothing else on the day is
                                        ' examined.
                                        If blnGOKAI = 1 Then
                                            Exit For
                                        End If
                                    Next kk
                                End If
                            End If
                            If blnGOKAI = 1 Then
                                Exit For
                            End If
                        Next i
                        If blnGOKAI = 1 Then
                            Exit For
                        End If
                    Next j
                End If
            End If
        ElseIf sTeianO.intSJ = 2 Then

            i = sTeianO.intKnum

            '選択の競合をみる
            bJ = sTeianO.intNum

            ' The length is counted from Define.Sentaku(bJ) here, with no fallback to 1. If
            ' nothing matches, bE stays 0, the flag loops run zero times, and no entry is
            ' appended.
            If bE = 0 Then
                For i = 1 To Define.Sentaku(bJ).numMAX
                    If bJn = Define.Sentaku(bJ).intJnum(i) Then
                        bE = bE + 1
                    End If

                Next i
            End If
            ' Only CRLT entries that are flagged for at least one of the proposal's hours take
            ' part in the scan.
            For bC = 1 To Define.Sentaku(bJ).intCRLTMAX

                bK = 0
                For j = 1 To bE
                    ' Mid is 1-based and reads one character of jFlg per hour. With bJk = 2 and bE
                    ' = 2, characters 2 and 3 are checked, and a "○" in either sets bK.
                    If Microsoft.VisualBasic.Mid(Define.Sentaku(bJ).CRLT(bC).jFlg, bJk + j - 1, 1) = "○" Then
                        bK = 1
                    End If
                Next j

                If bK = 1 Then

                    SYo = Define.Sentaku(bJ).CRLT(bC).intC
                    KTR = Define.Sentaku(bJ).CRLT(bC).intR
                    LEN = Define.Sentaku(bJ).CRLT(bC).intL
                    k = Define.Sentaku(bJ).CRLT(bC).intT

                    '空き状況取得
                    If SYo <= 0 Then
                        ' A CRLT with class index 0 or less ends the whole bC loop, so later CRLT
                        ' entries are not examined at all.
                        Exit For
                    End If

                    If Define.gintABC = 1 Then


                        ' The partner slots are rebuilt for each qualifying CRLT from its own
                        ' lesson code. Slots left from a previous CRLT beyond the new bI are not
                        ' read.
                        bI = 0
                        v1 = LEN
                        '授業のオプションの制約を受ける講座のオプションの相手講座をセット
                        For i = 1 To Define.gintOPTKamMAX
                            If Define.gintOPTKam(1, i) > 0 Then
                                If Define.gintOPTKam(1, i) = LEN Then
                                    '第１番目
                                    If Define.gintOPTKam(2, i) > 0 Then
                                        bI = bI + 1
                                        intOPTKamS(bI) = Define.gintOPTKam(2, i)
                                        If Define.gintOPTKam(3, i) > 0 Then
                                            intOPTKamR(bI) = Define.gintOPTKam(3, i)
                                        Else
                                            intOPTKamR(bI) = 0
                                        End If
                                    ElseIf Define.gintOPTKam(3, i) > 0 Then
                                        bI = bI + 1
                                        intOPTKamS(bI) = Define.gintOPTKam(3, i)
                                        intOPTKamR(bI) = 0
                                    End If
                                ElseIf Define.gintOPTKam(2, i) = LEN Then
                                    '第２番目
                                    If Define.gintOPTKam(1, i) > 0 Then
                                        bI = bI + 1
                                        intOPTKamS(bI) = Define.gintOPTKam(1, i)
                                        If Define.gintOPTKam(3, i) > 0 Then
                                            intOPTKamR(bI) = Define.gintOPTKam(3, i)
                                        Else
                                            intOPTKamR(bI) = 0
                                        End If
                                    ElseIf Define.gintOPTKam(2, i) > 0 Then
                                        bI = bI + 1
                                        intOPTKamS(bI) = Define.gintOPTKam(2, i)
                                        intOPTKamR(bI) = 0
                                    End If
                                ElseIf Define.gintOPTKam(3, i) = LEN Then
                                    '第３番目
                                    If Define.gintOPTKam(1, i) > 0 Then
                                        bI = bI + 1
                                        intOPTKamS(bI) = Define.gintOPTKam(1, i)
                                        If Define.gintOPTKam(2, i) > 0 Then
                                            intOPTKamR(bI) = Define.gintOPTKam(2, i)
                                        Else
                                            intOPTKamR(bI) = 0
                                        End If
                                    ElseIf Define.gintOPTKam(2, i) > 0 Then
                                        bI = bI + 1
                                        intOPTKamS(bI) = Define.gintOPTKam(2, i)
                                        intOPTKamR(bI) = 0
                                    End If
                                End If
                            End If
                            If bI = 100 Then
                                Exit For
                            End If
                        Next i

                    End If

                    bB = selDD

                    ' Here every hour is tried as a start hour bF, and the excluded window moves
                    ' with it, unlike the JUGYO path, which fixes the window at selHH.
                    For bF = 1 To Define.gintHour

                        For II = 1 To bE

                            ' The same flag character is tested for each hour offset II. Only
                            ' flagged offsets lead to a scan.
                            If Microsoft.VisualBasic.Mid(Define.Sentaku(bJ).CRLT(bC).jFlg, bJk + II - 1, 1) = "○" Then

                                kJ = bF + II - 1

                                If Define.gintABC = 1 Then
                                    ' The scan covers the classes of all CRLT entries of the
                                    ' proposal, not only the flagged one. SYo is overwritten with
                                    ' each class index in turn.
                                    For bG = 1 To Define.Sentaku(bJ).intCRLTMAX
                                        SYo = Define.Sentaku(bJ).CRLT(bG).intC

                                        If bI > 0 Then

                                            For j = 1 To Define.gintHour
                                                For i = 1 To bI
                                                    If Define2.InClass2020(SYo).DDHH(bB)(j).intNum(0) > 0 Then
                                                        ' With bF = 2 and bE = 2, hours 2 and 3 are skipped
                                                        ' for this pass.
                                                        If j < bF Or j > bF + bE - 1 Then
                                                            For kk = 1 To Define2.InClass2020(SYo).DDHH(bB)(j).intNum(0)

                                                                H0 = Define2.InClass2020(SYo).DDHH(bB)(j).intNum(kk)

                                                                Select Case Define2.InClass2020(SYo).DDHH(bB)(j).intHOPT(kk)
                                                                    Case 10, 11, 12, 13, 20, 21, 22, 23
                                                                        Kam = Define.JUGYO(H0).CRLT(0).intL
                                                                        If Kam = intOPTKamS(i) Or Kam = intOPTKamR(i) Then
                                                                            TENAOSI.TeOSIMAX = TENAOSI.TeOSIMAX + 1
                                                                            ' This is the same append as in the JUGYO path.
                                                                            ' intSJ again comes from whether the code is above
                                                                            ' 29.
                                                                            ReDim Preserve TENAOSI.TeOSI(TENAOSI.TeOSIMAX + 1)
                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum = Define2.InClass2020(SYo).DDHH(bB)(j).intNum(kk)
                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSJ = 1 - CShort(Define2.InClass2020(SYo).DDHH(bB)(j).intHOPT(kk) > 29)
                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intJnum = Define2.InClass2020(SYo).DDHH(bB)(j).intJnum(kk)
                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intKnum = Define2.InClass2020(SYo).DDHH(bB)(j).intKnum(kk)
                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN = 0
                                                                            H1 = 0
                                                                            If TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSJ = 1 Then
                                                                                For kJ = 1 To Define.JUGYO(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).numMAX
                                                                                    If Define.JUGYO(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intJnum(kJ) = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intJnum Then
                                                                                        If H1 = 0 Then
                                                                                            H1 = Define.JUGYO(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intHnum(kJ)
                                                                                        End If
                                                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN + 1
                                                                                    End If
                                                                                Next kJ
                                                                            Else
                                                                                For kJ = 1 To Define.Sentaku(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).numMAX
                                                                                    If Define.Sentaku(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intJnum(kJ) = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intJnum Then
                                                                                        If H1 = 0 Then
                                                                                            H1 = Define.Sentaku(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intHnum(kJ)
                                                                                        End If
                                                                                        TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN + 1
                                                                                    End If
                                                                                Next kJ
                                                                            End If

                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSDD = bB
                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSHH = j
                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intDDD = 0
                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intDHH = 0
                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intRSel = 0
                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intRR = 0
                                                                            blnGOKAI = 1
                                                                        End If
                                                                    Case 30, 31, 32, 33, 40, 41, 42, 43
                                                                        For kC = 1 To Define.Sentaku(H0).intCRLTMAX
                                                                            Kam = Define.Sentaku(H0).CRLT(kC).intL
                                                                            If Kam = intOPTKamS(i) Or Kam = intOPTKamR(i) Then
                                                                                TENAOSI.TeOSIMAX = TENAOSI.TeOSIMAX + 1
                                                                                ReDim Preserve TENAOSI.TeOSI(TENAOSI.TeOSIMAX + 1)
                                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum = Define2.InClass2020(SYo).DDHH(bB)(j).intNum(kk)
                                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSJ = 1 - CShort(Define2.InClass2020(SYo).DDHH(bB)(j).intHOPT(kk) > 29)
                                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intJnum = Define2.InClass2020(SYo).DDHH(bB)(j).intJnum(kk)
                                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intKnum = Define2.InClass2020(SYo).DDHH(bB)(j).intKnum(kk)
                                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN = 0
                                                                                H1 = 0
                                                                                If TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSJ = 1 Then
                                                                                    For kJ = 1 To Define.JUGYO(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).numMAX
                                                                                        If Define.JUGYO(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intJnum(kJ) = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intJnum Then
                                                                                            If H1 = 0 Then
                                                                                                H1 = Define.JUGYO(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intHnum(kJ)
                                                                                            End If
                                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN + 1
                                                                                        End If
                                                                                    Next kJ
                                                                                Else
                                                                                    For kJ = 1 To Define.Sentaku(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).numMAX
                                                                                        If Define.Sentaku(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intJnum(kJ) = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intJnum Then
                                                                                            If H1 = 0 Then
                                                                                                H1 = Define.Sentaku(TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intNum).intHnum(kJ)
                                                                                            End If
                                                                                            TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN = TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intLEN + 1
                                                                                        End If
                                                                                    Next kJ
                                                                                End If

                                                                                ' The source day is bB, which was set from selDD for
                                                                                ' this scan.
                                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSDD = bB
                                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intSHH = j
                                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intDDD = 0
                                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intDHH = 0
                                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intRSel = 0
                                                                                TENAOSI.TeOSI(TENAOSI.TeOSIMAX).intRR = 0
                                                                                blnGOKAI = 1

                                                                            End If
                                                                            If blnGOKAI = 1 Then
                                                                                Exit For
                                                                            End If
                                                                        Next kC

                                                                End Select
                                                                If blnGOKAI = 1 Then
                                                                    Exit For
                                                                End If

                                                            Next kk

                                                        End If
                                                    End If
                                                    If blnGOKAI = 1 Then
                                                        Exit For
                                                    End If

                                                Next i
                                                If blnGOKAI = 1 Then
                                                    Exit For
                                                End If
                                            Next j
                                        End If
                                        If blnGOKAI = 1 Then
                                            Exit For
                                        End If
                                    Next bG
                                End If

                            End If

                            If blnGOKAI = 1 Then
                                Exit For
                            End If
                        Next II

                        ' The exits end the bF loop but not the bC loop, so later qualifying CRLT
                        ' entries are still scanned and may append further entries.
                        If blnGOKAI = 1 Then
                            Exit For
                        End If
                    Next bF
                End If

            Next bC

        End If

        '=================================================================================
        '一旦、今の表示をクリア
        Call Picture1_Paint(Picture1)

        ' bL is one column unit and bM is the row height, both scaled by the system font ratio. A
        ' 10 pt font with a ratio of 1 gives bL = 12 and bM = 12.5.
        bL = Picture2.Font.SizeInPoints * 1.2F / Define.GSngSysFntHRatio
        bM = Picture2.Font.SizeInPoints * 1.25F / Define.GSngSysFntHRatio

        ' The list of codes shown in the rows is rebuilt from empty on every call.
        TENAOSI.TenatblVCnt = 0
        Dim bmp As System.Drawing.Bitmap
        Dim gr As System.Drawing.Graphics
        ' Drawing goes to an off-screen bitmap. It starts from a copy of Picture2's current image
        ' if there is one, otherwise from a blank bitmap of Picture2's size. It is assigned back
        ' at the end.
        If Picture2.Image Is Nothing Then
            bmp = New System.Drawing.Bitmap(Picture2.Width, Picture2.Height)
        Else
            bmp = CType(Picture2.Image.Clone, System.Drawing.Bitmap)
        End If
        gr = System.Drawing.Graphics.FromImage(bmp)

        ' The header goes on row 3, at y = 2 * bM (25 with bM = 12.5). Each entry's rows follow
        ' below it.
        j = 3
        tmpX = 0
        tmpY = (j - 1) * bM
        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)

        ' bA is overwritten for each JUGYO entry before it is used.
        bA = TENAOSI.TeOSI(1).intNum

        Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, "同じ日に授業できない科目を同じ日に配置しないオプションの授業：")

        ' Entry 1 is the proposal, so only the appended entries get rows. When nothing was
        ' appended, TeOSIMAX is 1 and the loop does not run.
        For DD = 2 To TENAOSI.TeOSIMAX

            If TENAOSI.TeOSI(DD).intSJ = 1 Then
                j = j + 1
                tmpX = 0
                tmpY = (j - 1) * bM
                ' When the next row would pass Picture2's bottom edge, sShori records a form
                ' height with room for one more row. Picture2 gets a new blank image, and the work
                ' so far is copied onto it.
                If j * bM > Picture2.ClientSize.Height Then
                    sShori = Me.Height + bM * (j + 1) - Picture2.ClientSize.Height
                    ' Picture2's height is taken from the form's current height minus a margin
                    ' scaled by the font ratio. The form itself is resized only at the end, from
                    ' sShori.
                    Picture2.Height = Me.Height - 208 / Define.GSngSysFntHRatio
                    Picture2.Image = New System.Drawing.Bitmap(Picture2.Width, Picture2.Height)
                    Using grTmp As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Picture2.Image)
                        Call grTmp.DrawImage(bmp, 0, 0, bmp.Width, bmp.Height)
                    End Using
                    ' The old Graphics and bitmap are disposed, and drawing continues on a copy of
                    ' the enlarged image, so later rows use the new size.
                    gr.Dispose()
                    bmp.Dispose()
                    bmp = CType(Picture2.Image.Clone, System.Drawing.Bitmap)
                    gr = System.Drawing.Graphics.FromImage(bmp)
                End If

                Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)

                bA = TENAOSI.TeOSI(DD).intNum

                ' Rows are numbered from 1 because entry 2 is the first one drawn. DD = 2 gives
                ' "001", and the name is cut to width 5 by fSTRNW.
                Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, String.Format("{0:000}", (DD - 1)) & ": " & MainAndSub.fSTRNW(Define.JUGYO(bA).strName, 5))

                ' Draws one row per hour of the placement's length. The name and number appear
                ' only on the first of these rows.
                For II = 1 To TENAOSI.TeOSI(DD).intLEN

                    ' Row II of the entry sits at row j + II - 1. With j = 4, II = 1 draws at y =
                    ' 3 * bM and II = 2 at 4 * bM.
                    tmpY = (j + II - 2) * bM

                    ' The mark at column 8 appears on every row of a placement longer than one
                    ' hour.
                    If TENAOSI.TeOSI(DD).intLEN > 1 Then
                        tmpX = bL * 8
                        If Define.gintTEIANColor = 1 Then
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(80, 80, 255))
                        End If
                        Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, "連")
                    End If

                    tmpX = bL * 9

                    ' With no source day and hour, nothing is drawn in the source columns, and the
                    ' colour is forced back to black whatever the colour setting.
                    If TENAOSI.TeOSI(DD).intSDD = 0 And TENAOSI.TeOSI(DD).intSHH = 0 Then
                        If Define.gintTEIANColor = 1 Then
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 80, 0))
                        Else
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        End If
                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    Else
                        ' The colour table is used only for day and hour indices 1 to 32. Other
                        ' values, or the colour setting being off, fall back to black.
                        If Define.gintTEIANColor = 1 And TENAOSI.TeOSI(DD).intSDD > 0 And TENAOSI.TeOSI(DD).intSDD < 33 Then
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.glngColorTBL(TENAOSI.TeOSI(DD).intSDD))
                        Else
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        End If
                        tmpX = bL * 10
                        Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, MainAndSub.fSTRNW(Define.gstrDay(TENAOSI.TeOSI(DD).intSDD), 2))
                        If Define.gintTEIANColor = 1 And TENAOSI.TeOSI(DD).intSHH > 0 And TENAOSI.TeOSI(DD).intSHH < 33 Then
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.glngColorTBL(TENAOSI.TeOSI(DD).intSHH))
                        Else
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        End If
                        tmpX = bL * 12.5
                        ' Each row shows the hour shifted by its offset. With intSHH = 3, row II =
                        ' 2 shows the label for hour 4.
                        Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, MainAndSub.fSTRNW(Define.gstrHour(TENAOSI.TeOSI(DD).intSHH + II - 1), 2))

                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If

                    tmpX = bL * 16.5
                    ' The destination day and hour are zeroed for every appended entry. These rows
                    ' therefore leave the destination columns blank and only set the colour that
                    ' the teacher column then overwrites.
                    If TENAOSI.TeOSI(DD).intDDD = 0 And TENAOSI.TeOSI(DD).intDHH = 0 Then
                        If Define.gintTEIANColor = 1 Then
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 80, 0))
                        Else
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        End If
                    Else
                        If Define.gintTEIANColor = 1 And TENAOSI.TeOSI(DD).intDDD > 0 And TENAOSI.TeOSI(DD).intDDD < 33 Then
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.glngColorTBL(TENAOSI.TeOSI(DD).intDDD))
                        Else
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        End If
                        tmpX = bL * 17.5
                        Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, MainAndSub.fSTRNW(Define.gstrDay(TENAOSI.TeOSI(DD).intDDD), 2))
                        tmpX = bL * 20
                        If Define.gintTEIANColor = 1 And TENAOSI.TeOSI(DD).intDHH > 0 And TENAOSI.TeOSI(DD).intDHH < 33 Then
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.glngColorTBL(TENAOSI.TeOSI(DD).intDHH))
                        Else
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        End If
                        Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, MainAndSub.fSTRNW(Define.gstrHour(TENAOSI.TeOSI(DD).intDHH + II - 1), 2))
                    End If

                    ' Called with the current count plus 5 before this row adds up to four codes
                    ' (teacher, lesson, class and room).
                    Call TENAOSI.TenatblReDim(TENAOSI.TenatblVCnt + 5)

                    ' Teacher, lesson, class and room all come from CRLT(0) of the entry, so every
                    ' row of a multi-hour entry repeats the same four names.
                    tmpX = bL * 21
                    If Define.gintTColorFlg = 1 And Define.gintTEIANColor = 1 Then
                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Teach(Define.JUGYO(bA).CRLT(0).intT).lngColor)
                    Else
                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If
                    Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, "　" & MainAndSub.fSTRNW(Define.Teach(Define.JUGYO(bA).CRLT(0).intT).strName, 4))
                    ' The teacher code (kind 4) is recorded only when it is above 0. The lesson
                    ' (kind 3) and the class (kind 1) are always recorded, and the room (kind 2)
                    ' only when it is above 0.
                    If Define.JUGYO(bA).CRLT(0).intT > 0 Then
                        TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 4
                        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = Define.JUGYO(bA).CRLT(0).intT
                    End If

                    tmpX = bL * 26
                    If Define.gintLColorFlg = 1 And Define.gintTEIANColor = 1 Then
                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Lesson(Define.JUGYO(bA).CRLT(0).intL).lngColor)
                    Else
                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If
                    Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, "　" & MainAndSub.fSTRNW(Define.Lesson(Define.JUGYO(bA).CRLT(0).intL).strName, 4))
                    TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                    TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 3
                    TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = Define.JUGYO(bA).CRLT(0).intL

                    tmpX = bL * 32
                    If Define.gintCColorFlg = 1 And Define.gintTEIANColor = 1 Then
                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Class_Renamed(Define.JUGYO(bA).CRLT(0).intC).lngColor)
                    Else
                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If
                    Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, "　" & MainAndSub.fSTRNW(Define.Class_Renamed(Define.JUGYO(bA).CRLT(0).intC).strName, 4))
                    TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                    TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 1
                    TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = Define.JUGYO(bA).CRLT(0).intC

                    tmpX = bL * 36
                    If Define.gintRColorFlg = 1 And Define.gintTEIANColor = 1 Then
                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Room(Define.JUGYO(bA).CRLT(0).intR).lngColor)
                    Else
                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If
                    Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, "　" & MainAndSub.fSTRNW(Define.Room(Define.JUGYO(bA).CRLT(0).intR).strName, 4))
                    If Define.JUGYO(bA).CRLT(0).intR > 0 Then
                        TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 2
                        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = Define.JUGYO(bA).CRLT(0).intR
                    End If


                Next II

                ' This moves j to the entry's last drawn row, so the next entry's increment starts
                ' below it. With j = 4 and a length of 2, j becomes 5 and the next entry starts on
                ' row 6.
                j = j + TENAOSI.TeOSI(DD).intLEN - 1

            ElseIf TENAOSI.TeOSI(DD).intSJ = 2 Then

                bJ = TENAOSI.TeOSI(DD).intNum
                ' pX moves through 0, 1 and 2 for each Sentaku entry. The first row drawn gets the
                ' number and name, the second gets the "(選択)" tag, and later rows get nothing in
                ' that column.
                pX = 0
                For II = 1 To TENAOSI.TeOSI(DD).intLEN
                    ' kJ is the jFlg position for this hour, counted from the entry's intKnum.
                    ' With intKnum = 3, II = 2 reads character 4.
                    kJ = TENAOSI.TeOSI(DD).intKnum + II - 1
                    ' blnALLOK is reset for each hour. That way the consecutive mark and the day
                    ' and hour columns are drawn once per hour, on the first flagged CRLT row.
                    blnALLOK = 0

                    For i = 1 To Define.Sentaku(bJ).intCRLTMAX
                        ' Each CRLT entry flagged "○" for this hour gets its own row, showing that
                        ' CRLT's teacher, lesson, class and room.
                        If Microsoft.VisualBasic.Mid(Define.Sentaku(bJ).CRLT(i).jFlg, kJ, 1) = "○" Then
                            j = j + 1
                            tmpX = 0
                            tmpY = (j - 1) * bM
                            If j * bM > Picture2.ClientSize.Height Then
                                sShori = Me.Height + bM * (j + 1) - Picture2.ClientSize.Height
                                Picture2.Height = Me.Height - 208 / Define.GSngSysFntHRatio
                                Picture2.Image = New System.Drawing.Bitmap(Picture2.Width, Picture2.Height)
                                Using grTmp As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Picture2.Image)
                                    Call grTmp.DrawImage(bmp, 0, 0, bmp.Width, bmp.Height)
                                End Using
                                gr.Dispose()
                                bmp.Dispose()
                                bmp = CType(Picture2.Image.Clone, System.Drawing.Bitmap)
                                gr = System.Drawing.Graphics.FromImage(bmp)
                            End If
                            Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                            ' The pX = 1 test comes before the pX = 0 block. As a result, the tag
                            ' lands on the row after the name row, never on the same row.
                            If pX = 1 Then
                                tmpX = bL * 3
                                If Define.gintTEIANColor = 1 Then
                                    Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(200, 100, 0))
                                End If
                                Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, "(選択)")
                                pX = 2
                            End If

                            If pX = 0 Then
                                Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                                Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, String.Format("{0:000}", (DD - 1)) & ": ")

                                If Define.gintSColorFlg = 1 And Define.gintTEIANColor = 1 Then
                                    Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Sentaku(bJ).lngColor)
                                Else
                                    Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                                End If
                                tmpX = bL * 2
                                Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, MainAndSub.fSTRNW(Define.Sentaku(bJ).strName, 5))

                                pX = 1
                            End If

                            If blnALLOK = 0 Then
                                blnALLOK = 1
                                If TENAOSI.TeOSI(DD).intLEN > 1 Then
                                    tmpX = bL * 8
                                    If Define.gintTEIANColor = 1 Then
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(80, 80, 255))
                                    Else
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                                    End If
                                    Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, "連")
                                End If

                                tmpX = bL * 9

                                If TENAOSI.TeOSI(DD).intSDD = 0 And TENAOSI.TeOSI(DD).intSHH = 0 Then
                                    If Define.gintTEIANColor = 1 Then
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 80, 0))
                                    Else
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                                    End If
                                    Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                                Else
                                    If Define.gintTEIANColor = 1 And TENAOSI.TeOSI(DD).intSDD > 0 And TENAOSI.TeOSI(DD).intSDD < 33 Then
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.glngColorTBL(TENAOSI.TeOSI(DD).intSDD))
                                    Else
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                                    End If
                                    tmpX = bL * 10
                                    Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, MainAndSub.fSTRNW(Define.gstrDay(TENAOSI.TeOSI(DD).intSDD), 2))
                                    If Define.gintTEIANColor = 1 And TENAOSI.TeOSI(DD).intSHH > 0 And TENAOSI.TeOSI(DD).intSHH < 33 Then
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.glngColorTBL(TENAOSI.TeOSI(DD).intSHH))
                                    Else
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                                    End If
                                    tmpX = bL * 12.5
                                    ' The source hour label is shifted by II, as in the JUGYO
                                    ' rows, but it appears only on the first CRLT row of each
                                    ' hour.
                                    Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, MainAndSub.fSTRNW(Define.gstrHour(TENAOSI.TeOSI(DD).intSHH + II - 1), 2))

                                    Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                                End If

                                tmpX = bL * 16.5
                                If TENAOSI.TeOSI(DD).intDDD = 0 And TENAOSI.TeOSI(DD).intDHH = 0 Then
                                    If Define.gintTEIANColor = 1 Then
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(255, 80, 0))
                                    Else
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                                    End If
                                Else
                                    If Define.gintTEIANColor = 1 And TENAOSI.TeOSI(DD).intDDD > 0 And TENAOSI.TeOSI(DD).intDDD < 33 Then
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.glngColorTBL(TENAOSI.TeOSI(DD).intDDD))
                                    Else
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                                    End If
                                    tmpX = bL * 17.5
                                    Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, MainAndSub.fSTRNW(Define.gstrDay(TENAOSI.TeOSI(DD).intDDD), 2))
                                    tmpX = bL * 20
                                    If Define.gintTEIANColor = 1 And TENAOSI.TeOSI(DD).intDHH > 0 And TENAOSI.TeOSI(DD).intDHH < 33 Then
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.glngColorTBL(TENAOSI.TeOSI(DD).intDHH))
                                    Else
                                        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                                    End If
                                    Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, MainAndSub.fSTRNW(Define.gstrHour(TENAOSI.TeOSI(DD).intDHH + II - 1), 2))
                                End If
                            End If
                            ' The same code recording as for JUGYO rows, but taken from the
                            ' flagged CRLT(i): teacher and room only when above 0, lesson and
                            ' class always.
                            Call TENAOSI.TenatblReDim(TENAOSI.TenatblVCnt + 5)
                            tmpX = bL * 21
                            If Define.gintTColorFlg = 1 And Define.gintTEIANColor = 1 Then
                                Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Teach(Define.Sentaku(bJ).CRLT(i).intT).lngColor)
                            Else
                                Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                            End If
                            Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, "　" & MainAndSub.fSTRNW(Define.Teach(Define.Sentaku(bJ).CRLT(i).intT).strName, 4))
                            If Define.Sentaku(bJ).CRLT(i).intT > 0 Then
                                TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                                TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 4
                                TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = Define.Sentaku(bJ).CRLT(i).intT
                            End If

                            tmpX = bL * 26
                            If Define.gintLColorFlg = 1 And Define.gintTEIANColor = 1 Then
                                Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Lesson(Define.Sentaku(bJ).CRLT(i).intL).lngColor)
                            Else
                                Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                            End If
                            Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, "　" & MainAndSub.fSTRNW(Define.Lesson(Define.Sentaku(bJ).CRLT(i).intL).strName, 4))

                            TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                            TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 3
                            TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = Define.Sentaku(bJ).CRLT(i).intL

                            tmpX = bL * 32
                            If Define.gintCColorFlg = 1 And Define.gintTEIANColor = 1 Then
                                Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Class_Renamed(Define.Sentaku(bJ).CRLT(i).intC).lngColor)
                            Else
                                Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                            End If
                            Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, "　" & MainAndSub.fSTRNW(Define.Class_Renamed(Define.Sentaku(bJ).CRLT(i).intC).strName, 4))
                            TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                            TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 1
                            TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = Define.Sentaku(bJ).CRLT(i).intC

                            tmpX = bL * 36
                            If Define.gintRColorFlg = 1 And Define.gintTEIANColor = 1 Then
                                Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Room(Define.Sentaku(bJ).CRLT(i).intR).lngColor)
                            Else
                                Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                            End If
                            Call FenteRio.PSTRMaker(tmpX, tmpY, Picture2.Font, Picture2.ForeColor, gr, "　" & MainAndSub.fSTRNW(Define.Room(Define.Sentaku(bJ).CRLT(i).intR).strName, 4))
                            If Define.Sentaku(bJ).CRLT(i).intR > 0 Then
                                TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                                TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 2
                                TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = Define.Sentaku(bJ).CRLT(i).intR
                            End If
                        End If
                    Next i
                Next II
            End If
        Next DD

        ' When the related viewer setting is on, any open "frmTeianV" child of the MDI parent is
        ' closed and sCom7Enabled(0) is called. chldCHK is an Object, so Name and Close are
        ' resolved at run time under Option Strict Off.
        If Define.gintTEIANV = 1 Then
            Dim chldCHK As Object
            For Each chldCHK In mdi2020.Instance.MdiChildren
                If chldCHK.Name = "frmTeianV" Then
                    chldCHK.Close()
                    Call sCom7Enabled(0)
                    Exit For
                End If
            Next chldCHK
        End If

        ' Only the count is reset. The TeOSI contents stay in the array until the next call's
        ' ReDim replaces them.
        TENAOSI.TeOSIMAX = 0

        ' The Graphics is released before the bitmap is cloned into Picture2. The clone is
        ' assigned so that the working bitmap can be disposed right after.
        gr.Dispose()
        Picture2.Image = bmp.Clone
        bmp.Dispose()

        Picture2.Refresh()

        ' Applies the height recorded when rows overflowed. With no overflow, sShori still equals
        ' the starting height and the form is left alone.
        If Me.Height <> sShori Then
            Me.Height = sShori
        End If

    End Sub
End Class

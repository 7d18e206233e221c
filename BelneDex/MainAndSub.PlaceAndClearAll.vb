' Checks, clears and re-places the lesson records held in the shared JUGYO and Sentaku arrays. It
' also rebuilds the module-wide counters gintKOMA and gintNOKORI and the error counts errJUGYO and
' AIgogo.errSJUGYO. sJSoutALL looks for blank class, room, subject or teacher ids and reports them
' in the log form's text box. For records it accepts, it replays slots whose intHOPT is above a
' threshold through sJSetKakutei or sJSetKakutei2 and clears the day and hour of the rest.
' sJSoutAllZ empties the slots, while SETAllJUGYOSub and SETAllSJYUSub give each record a fresh
' iOPT grid cloned from gintKihon.iNM and pass its slots to the fixed or ordinary set routines.
' SsortNokori reorders NOKORI by one of four key pairs, and sfrmPaintALL passes the visible MDI
' children to FrmTHREAD.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.Math


Partial Module MainAndSub
    ''' <summary>
    ''' Both loops here are 1-based: ordinary lessons are JUGYO(1..gintJyugyo) and grouped lessons
    ''' are Sentaku(1..gintSJyugyo).
    ''' </summary>
    Public Sub sJSoutALL()

        Dim intCnt As Integer

        ' The four counters are zeroed first, so the totals left after this sub come from this
        ' pass alone.
        errJUGYO = 0
        AIgogo.errSJUGYO = 0
        gintKOMA = 0
        gintNOKORI = 0
        If gintJyugyo > 0 Then
            For intCnt = 1 To gintJyugyo
                ' Ordinary lessons are checked only through CRLT(0). A class, room, subject or
                ' teacher id of 0 marks the record as an error.
                If JUGYO(intCnt).CRLT(0).intC = 0 Or JUGYO(intCnt).CRLT(0).intR = 0 Or JUGYO(intCnt).CRLT(0).intL = 0 Or JUGYO(intCnt).CRLT(0).intT = 0 Then 'エラー
                    errJUGYO = errJUGYO + 1
                    ' Names of the missing fields are appended straight to the log text, while
                    ' strTMP collects the fields that are set. strName only records that a missing
                    ' name was already written, so later ones get a leading "、". Example: row 5
                    ' has class and teacher blank, room R1 and subject S1, and the log gets
                    ' "クラス、先生が未設定(空白)の授業があります（5行目： 教室=R1：科目=S1）".
                    Dim strTMP As String
                    Dim strName As String
                    strTMP = ""
                    strName = ""
                    If JUGYO(intCnt).CRLT(0).intC = 0 Then
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "クラス"
                        strName = "A"
                    Else
                        strTMP = "クラス=" & Trim(Class_Renamed(JUGYO(intCnt).CRLT(0).intC).strName)
                    End If
                    If JUGYO(intCnt).CRLT(0).intR = 0 Then
                        If strName = "" Then
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "教室"
                            strName = "A"
                        Else
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、教室"
                        End If

                    Else
                        ' The "：" separator is added only when strTMP already holds a field, so
                        ' the first field that is set has none.
                        If strTMP = "" Then
                            strTMP = strTMP & "教室=" & Trim(Room(JUGYO(intCnt).CRLT(0).intR).strName)
                        Else
                            strTMP = strTMP & "：教室=" & Trim(Room(JUGYO(intCnt).CRLT(0).intR).strName)
                        End If
                    End If
                    If JUGYO(intCnt).CRLT(0).intL = 0 Then
                        If strName = "" Then
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "科目"
                            strName = "A"
                        Else
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、科目"
                        End If
                    Else
                        If strTMP = "" Then
                            strTMP = strTMP & "科目=" & Trim(Lesson(JUGYO(intCnt).CRLT(0).intL).strName)
                        Else
                            strTMP = strTMP & "：科目=" & Trim(Lesson(JUGYO(intCnt).CRLT(0).intL).strName)
                        End If
                    End If
                    If JUGYO(intCnt).CRLT(0).intT = 0 Then
                        If strName = "" Then
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "先生"
                            strName = "A"
                        Else
                            fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、先生"
                        End If
                    Else
                        If strTMP = "" Then
                            strTMP = strTMP & "先生=" & Trim(Teach(JUGYO(intCnt).CRLT(0).intT).strName)
                        Else
                            strTMP = strTMP & "：先生=" & Trim(Teach(JUGYO(intCnt).CRLT(0).intT).strName)
                        End If
                    End If
                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "が未設定(空白)の授業があります（" & intCnt & "行目： " & strTMP & "）" & vbCrLf

                    ' Both branches give the record a new clone of gintKihon.iNM instead of a
                    ' reference to the base grid. The second branch also clears each slot's day
                    ' and hour and sets intHOPT to 10, which is below the >19 test used for
                    ' accepted records.
                    If JUGYO(intCnt).numMAX = 0 Then
                        JUGYO(intCnt).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
                    Else
                        JUGYO(intCnt).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
                        Dim intD As Integer
                        For intD = 1 To JUGYO(intCnt).numMAX
                            JUGYO(intCnt).intDnum(intD) = 0
                            JUGYO(intCnt).intHnum(intD) = 0
                            JUGYO(intCnt).intHOPT(intD) = 10
                        Next intD
                    End If
                Else
                    If JUGYO(intCnt).numMAX = 0 Then
                    Else
                        Dim index As Integer = 0
                        Dim intD As Integer
                        For intD = 1 To JUGYO(intCnt).numMAX
                            ' Slots with intHOPT above 19 are replayed at their stored day and
                            ' hour. index holds the previous slot's intJnum, so a run of
                            ' consecutive slots sharing an intJnum calls sJSetKakutei only for its
                            ' first slot. Example: with intJnum 3,3,4, calls are made for slots 1
                            ' and 3. Every such slot adds 1 to gintKOMA.
                            If JUGYO(intCnt).intHOPT(intD) > 19 Then
                                If index <> JUGYO(intCnt).intJnum(intD) Then sJSetKakutei(intCnt, intD, 0, JUGYO(intCnt).intDnum(intD), JUGYO(intCnt).intHnum(intD))
                                index = JUGYO(intCnt).intJnum(intD)
                                gintKOMA = gintKOMA + 1
                            Else
                                ' Any other slot loses its day and hour. It adds to gintKOMA and
                                ' gintNOKORI only where intKnum equals intJnum, whereas the fixed
                                ' branch counts each slot.
                                JUGYO(intCnt).intDnum(intD) = 0
                                JUGYO(intCnt).intHnum(intD) = 0
                                ' index still advances here, so a later fixed slot in the same
                                ' intJnum run does not trigger a call.
                                index = JUGYO(intCnt).intJnum(intD)
                                If JUGYO(intCnt).intKnum(intD) = JUGYO(intCnt).intJnum(intD) Then
                                    gintKOMA = gintKOMA + 1
                                    gintNOKORI = gintNOKORI + 1
                                End If
                            End If
                        Next intD
                    End If
                    ' This only writes a warning and changes no data. The four names are read
                    ' directly, without the blank checks above, because this branch runs only when
                    ' all four ids are nonzero.
                    If JUGYO(intCnt).numMAX > gintDay And gintONAJI > 0 Then
                        Dim strTMP As String
                        strTMP = "クラス=" & Trim(Class_Renamed(JUGYO(intCnt).CRLT(0).intC).strName)
                        strTMP = strTMP & "：教室=" & Trim(Room(JUGYO(intCnt).CRLT(0).intR).strName)
                        strTMP = strTMP & "：科目=" & Trim(Lesson(JUGYO(intCnt).CRLT(0).intL).strName)
                        strTMP = strTMP & "：先生=" & Trim(Teach(JUGYO(intCnt).CRLT(0).intT).strName)
                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "授業時数が多いため、配置できない授業があります。配置するためにはオプションを変更してください（" & intCnt & "行目： " & strTMP & "）" & vbCrLf
                    End If
                End If
            Next
        End If

        Dim intSCnt As Integer
        Dim intFlg As Integer
        ' Grouped lessons carry several CRLT entries, 1..intCRLTMAX, and each one is checked,
        ' unlike the single CRLT(0) of an ordinary lesson.
        If gintSJyugyo > 0 Then
            For intSCnt = 1 To gintSJyugyo
                intFlg = 0
                If Sentaku(intSCnt).intCRLTMAX > 0 Then
                    For intCnt = 1 To Sentaku(intSCnt).intCRLTMAX
                        If Sentaku(intSCnt).CRLT(intCnt).intC = 0 Or Sentaku(intSCnt).CRLT(intCnt).intR = 0 Or Sentaku(intSCnt).CRLT(intCnt).intL = 0 Or Sentaku(intSCnt).CRLT(intCnt).intT = 0 Then 'エラー
                            ' Every blank entry adds to errSJUGYO, but intFlg limits the log
                            ' message to the first blank entry of each record.
                            AIgogo.errSJUGYO = AIgogo.errSJUGYO + 1
                            If intFlg = 0 Then
                                Dim strTMP As String
                                Dim strName As String
                                strTMP = ""
                                strName = ""
                                If Sentaku(intSCnt).CRLT(intCnt).intC = 0 Then
                                    fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "クラス"
                                    strName = "B"
                                Else
                                    strTMP = "クラス=" & Trim(Class_Renamed(Sentaku(intSCnt).CRLT(intCnt).intC).strName)
                                End If
                                If Sentaku(intSCnt).CRLT(intCnt).intR = 0 Then
                                    If strName = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "教室"
                                        strName = "B"
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、教室"
                                    End If

                                Else
                                    If strTMP = "" Then
                                        strTMP = strTMP & "教室=" & Trim(Room(Sentaku(intSCnt).CRLT(intCnt).intR).strName)
                                    Else
                                        strTMP = strTMP & "：教室=" & Trim(Room(Sentaku(intSCnt).CRLT(intCnt).intR).strName)
                                    End If
                                End If
                                If Sentaku(intSCnt).CRLT(intCnt).intL = 0 Then
                                    If strName = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "科目"
                                        strName = "B"
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、科目"
                                    End If
                                Else
                                    If strTMP = "" Then
                                        strTMP = strTMP & "科目=" & Trim(Lesson(Sentaku(intSCnt).CRLT(intCnt).intL).strName)
                                    Else
                                        strTMP = strTMP & "：科目=" & Trim(Lesson(Sentaku(intSCnt).CRLT(intCnt).intL).strName)
                                    End If
                                End If
                                If Sentaku(intSCnt).CRLT(intCnt).intT = 0 Then
                                    If strName = "" Then
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "先生"
                                        strName = "B"
                                    Else
                                        fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "、先生"
                                    End If
                                Else
                                    If strTMP = "" Then
                                        strTMP = strTMP & "先生=" & Trim(Teach(Sentaku(intSCnt).CRLT(intCnt).intT).strName)
                                    Else
                                        strTMP = strTMP & "：先生=" & Trim(Teach(Sentaku(intSCnt).CRLT(intCnt).intT).strName)
                                    End If
                                End If
                                ' Grouped lessons are identified in the message by their strName
                                ' rather than by a row number.
                                fmLOG.Instance.Text1.Text = fmLOG.Instance.Text1.Text & "が未設定(空白)の選択合同展開ＴＴ授業があります（" & Trim(Sentaku(intSCnt).strName) & "： " & strTMP & "）" & vbCrLf
                            End If

                            intFlg = 1
                        End If
                    Next intCnt
                    ' Only records without a blank entry are replayed. Records with a blank keep
                    ' their slot data untouched here, unlike ordinary lessons. The threshold is 39
                    ' and the replay call is sJSetKakutei2; otherwise the run and counting logic
                    ' matches the ordinary loop.
                    If intFlg = 0 Then
                        If Sentaku(intSCnt).numMAX = 0 Then
                        Else
                            Dim index As Integer = 0
                            Dim intD As Integer
                            For intD = 1 To Sentaku(intSCnt).numMAX
                                If Sentaku(intSCnt).intHOPT(intD) > 39 Then
                                    If index <> Sentaku(intSCnt).intJnum(intD) Then sJSetKakutei2(intSCnt, intD, 0, Sentaku(intSCnt).intDnum(intD), Sentaku(intSCnt).intHnum(intD))
                                    index = Sentaku(intSCnt).intJnum(intD)
                                    gintKOMA = gintKOMA + 1
                                Else
                                    Sentaku(intSCnt).intDnum(intD) = 0
                                    Sentaku(intSCnt).intHnum(intD) = 0
                                    index = Sentaku(intSCnt).intJnum(intD)
                                    If Sentaku(intSCnt).intKnum(intD) = Sentaku(intSCnt).intJnum(intD) Then
                                        gintKOMA = gintKOMA + 1
                                        gintNOKORI = gintNOKORI + 1
                                    End If
                                End If
                            Next intD
                        End If
                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Zeroes the counters and clears the day, hour and intHOPT of the slots without placing
    ''' anything.
    ''' </summary>
    Public Sub sJSoutAllZ()

        Dim intCnt As Integer

        errJUGYO = 0
        AIgogo.errSJUGYO = 0
        gintKOMA = 0
        gintNOKORI = 0

        If gintJyugyo > 0 Then
            For intCnt = 1 To gintJyugyo
                If JUGYO(intCnt).numMAX = 0 Then
                Else
                    Dim index As Integer = 0
                    Dim intD As Integer
                    For intD = 1 To JUGYO(intCnt).numMAX
                        JUGYO(intCnt).intDnum(intD) = 0
                        JUGYO(intCnt).intHnum(intD) = 0
                        JUGYO(intCnt).intHOPT(intD) = 0
                    Next intD
                    ' numMAX becomes 0, so later passes over this record see no slots.
                    JUGYO(intCnt).numMAX = 0
                End If
            Next
        End If

        Dim intSCnt As Integer
        Dim intFlg As Integer
        If gintSJyugyo > 0 Then
            For intSCnt = 1 To gintSJyugyo
                intFlg = 0
                ' Grouped slots are cleared only when intCRLTMAX is positive, yet numMAX is set to
                ' 0 for every record on the line after this block.
                If Sentaku(intSCnt).intCRLTMAX > 0 Then
                    Dim index As Integer = 0
                    Dim intD As Integer
                    For intD = 1 To Sentaku(intSCnt).numMAX
                        Sentaku(intSCnt).intDnum(intD) = 0
                        Sentaku(intSCnt).intHnum(intD) = 0
                        Sentaku(intSCnt).intHOPT(intD) = 0
                    Next intD
                End If
                Sentaku(intSCnt).numMAX = 0
            Next
        End If
    End Sub
    ''' <summary>
    ''' NOKORI(0).intNum supplies the entry count, and the array is resized to that count plus one
    ''' before sorting. Array.Resize keeps the elements that fit the new length. Each comparator
    ''' subtracts integers, giving ascending order by a first key and then a second key. index 0, or
    ''' any value outside 1..4, leaves NOKORI as it is.
    ''' </summary>
    Public Sub SsortNokori(index As Integer)

        Select Case index
            Case 0
            Case 1
                Array.Resize(NOKORI, NOKORI(0).intNum + 1)
                ' Sorted by class id, then by subject id within the same class.
                Array.Sort(NOKORI, Function(left, right)
                                       If left.intC = right.intC Then
                                           Return left.intL - right.intL
                                       Else
                                           Return left.intC - right.intC
                                       End If
                                   End Function)
            Case 2
                Array.Resize(NOKORI, NOKORI(0).intNum + 1)
                ' Sorted by room id, then by teacher id.
                Array.Sort(NOKORI, Function(left, right)
                                       If left.intR = right.intR Then
                                           Return left.intT - right.intT
                                       Else
                                           Return left.intR - right.intR
                                       End If
                                   End Function)
            Case 3
                Array.Resize(NOKORI, NOKORI(0).intNum + 1)
                ' Sorted by subject id, then by class id.
                Array.Sort(NOKORI, Function(left, right)
                                       If left.intL = right.intL Then
                                           Return left.intC - right.intC
                                       Else
                                           Return left.intL - right.intL
                                       End If
                                   End Function)
            Case 4
                Array.Resize(NOKORI, NOKORI(0).intNum + 1)
                ' Sorted by teacher id, then by class id.
                Array.Sort(NOKORI, Function(left, right)
                                       If left.intT = right.intT Then
                                           Return left.intC - right.intC
                                       Else
                                           Return left.intT - right.intT
                                       End If
                                   End Function)

        End Select
    End Sub
    ''' <summary>
    ''' Unlike sJSoutALL, this sub does not zero gintKOMA or gintNOKORI; it adds to whatever values
    ''' they already hold.
    ''' </summary>
    Public Sub SETAllJUGYOSub()
'変数定義
        Dim intCnt As Integer
        Dim intLP As Integer
        Dim i As Integer
        Dim intD As Integer
        Dim intH As Integer
        Dim intIndex As Integer
        Dim intFcnt As Integer

        If gintJyugyo > 0 Then
            For intCnt = 1 To gintJyugyo
                ' Every record gets a new iOPT grid, including records that fail the check below.
                JUGYO(intCnt).iOPT = CType(gintKihon.iNM.Clone, Integer(,))

                ' Class and subject must be set. A blank room is allowed when gSPFlg2 is 5 or
                ' more, and a blank teacher when gSPFlg is 5 or more.
                If JUGYO(intCnt).CRLT(0).intC <> 0 And (JUGYO(intCnt).CRLT(0).intR <> 0 Or gSPFlg2 >= 5) And JUGYO(intCnt).CRLT(0).intL <> 0 And (JUGYO(intCnt).CRLT(0).intT <> 0 Or gSPFlg >= 5) Then
                    If JUGYO(intCnt).numMAX > 0 Then
                        intIndex = 0
                        For intLP = 1 To JUGYO(intCnt).numMAX
'1 日 1 限が既に他のクラスＴと入っている場合の処理
                            If JUGYO(intCnt).intDnum(intLP) > 0 And JUGYO(intCnt).intHnum(intLP) > 0 Then
                                JUGYO(intCnt).iOPT(JUGYO(intCnt).intDnum(intLP), JUGYO(intCnt).intHnum(intLP)) = JUGYO(intCnt).intHOPT(intLP)
                            End If
                            ' intFcnt counts the slots in this record that share this slot's
                            ' intJnum, itself included. Example: intJnum 2,2,2,5 gives 3 for each
                            ' of the first three slots and 1 for the last.
                            intFcnt = 0
                            For i = 1 To JUGYO(intCnt).numMAX
                                If JUGYO(intCnt).intJnum(intLP) = JUGYO(intCnt).intJnum(i) Then intFcnt = intFcnt + 1
                            Next i
                            ' An unplaced slot above 19 drops by 10 until it reaches 19 or less,
                            ' for example 35, then 25, then 15, and then takes the ordinary
                            ' branch. The lowered value is written back to the record. A placed
                            ' slot exits the loop with intD and intH set, and the fixed branch
                            ' relies on those values. Slots that skip the loop keep the previous
                            ' values, but those slots cannot reach the fixed branch.
                            While JUGYO(intCnt).intHOPT(intLP) > 19
                                intD = JUGYO(intCnt).intDnum(intLP)
                                intH = JUGYO(intCnt).intHnum(intLP)
                                If intD = 0 Or intH = 0 Then
                                    JUGYO(intCnt).intHOPT(intLP) -= 10
                                Else
                                    Exit While
                                End If

                            End While
                            If JUGYO(intCnt).intHOPT(intLP) > 19 Then
                                ' The fixed routine runs once per run of equal intJnum and
                                ' receives intFcnt plus the day and hour taken in the loop.
                                If intIndex <> JUGYO(intCnt).intJnum(intLP) Then
                                    sJSetKakutei(intCnt, intLP, intFcnt, intD, intH)
                                End If
                                intIndex = JUGYO(intCnt).intJnum(intLP)
                                If JUGYO(intCnt).intKnum(intLP) = JUGYO(intCnt).intJnum(intLP) Then
                                    gintKOMA = gintKOMA + 1
                                End If
                            Else
                                ' The ordinary routine also runs once per run of equal intJnum. It
                                ' receives the slot's stored day, hour and intKnum.
                                If intIndex <> JUGYO(intCnt).intJnum(intLP) Then
                                    sJSetTujyo(intCnt, intLP, intFcnt, JUGYO(intCnt).intDnum(intLP), JUGYO(intCnt).intHnum(intLP), JUGYO(intCnt).intKnum(intLP))
                                End If
                                intIndex = JUGYO(intCnt).intJnum(intLP)
                                ' Only slots whose intKnum equals intJnum are counted. gintNOKORI
                                ' also grows when such a slot has day and hour both 0, read after
                                ' the set call above.
                                If JUGYO(intCnt).intKnum(intLP) = JUGYO(intCnt).intJnum(intLP) Then
                                    gintKOMA = gintKOMA + 1
                                    If JUGYO(intCnt).intDnum(intLP) = 0 And JUGYO(intCnt).intHnum(intLP) = 0 Then gintNOKORI = gintNOKORI + 1
                                End If
                            End If

                        Next intLP
                    End If
                End If
            Next
        End If
    End Sub

    '/*ここから選択合同授業の「すべての選択合同授業をセットさせる」処理*/
    Public Sub SETAllSJYUSub()
        ' Follows the same scheme as SETAllJUGYOSub for grouped lessons, using a threshold of 39
        ' and the routines sJSetKakutei2 and sJSetTujyo2.
        Dim intCnt As Integer
        Dim intLP As Integer
        Dim i As Integer
        Dim intD As Integer
        Dim intH As Integer
        Dim intIndex As Integer
        Dim intFcnt As Integer
        Dim intFlg As Integer

        If gintSJyugyo > 0 Then
            For intCnt = 1 To gintSJyugyo
                ' As with ordinary lessons, the grid is cloned before eligibility is known.
                Sentaku(intCnt).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
                intFlg = 0
                If Sentaku(intCnt).intCRLTMAX > 0 Then
                    For intLP = 1 To Sentaku(intCnt).intCRLTMAX
                        ' Every CRLT entry must pass. A blank room is allowed for any nonzero
                        ' gSPFlg2 and a blank teacher for any nonzero gSPFlg, which differs from
                        ' the ">= 5" test for ordinary lessons. The first failing entry stops the
                        ' scan.
                        If Sentaku(intCnt).CRLT(intLP).intC = 0 Or (Sentaku(intCnt).CRLT(intLP).intR = 0 And gSPFlg2 = 0) Or Sentaku(intCnt).CRLT(intLP).intL = 0 Or (Sentaku(intCnt).CRLT(intLP).intT = 0 And gSPFlg = 0) Then
                            intFlg = 1
                            Exit For
                        End If
                    Next
                    If intFlg = 0 Then
                        If Sentaku(intCnt).numMAX = 0 Then
                        Else
                            intIndex = 0
                            For intLP = 1 To Sentaku(intCnt).numMAX
'1 日 1 限が既に他のクラスＴと入っている場合の処理
                                If Sentaku(intCnt).intDnum(intLP) > 0 And Sentaku(intCnt).intHnum(intLP) > 0 Then
                                    Sentaku(intCnt).iOPT(Sentaku(intCnt).intDnum(intLP), Sentaku(intCnt).intHnum(intLP)) = Sentaku(intCnt).intHOPT(intLP)
                                End If
                                intFcnt = 0
                                For i = 1 To Sentaku(intCnt).numMAX
                                    If Sentaku(intCnt).intJnum(intLP) = Sentaku(intCnt).intJnum(i) Then intFcnt = intFcnt + 1
                                Next i
                                ' Same lowering loop as before, but it stops at 39 and treats
                                ' negative days or hours as unplaced. Example: an unplaced slot at
                                ' 55 becomes 45, then 35.
                                While Sentaku(intCnt).intHOPT(intLP) > 39
                                    intD = Sentaku(intCnt).intDnum(intLP)
                                    intH = Sentaku(intCnt).intHnum(intLP)
                                    If intD <= 0 Or intH <= 0 Then
                                        Sentaku(intCnt).intHOPT(intLP) -= 10
                                    Else
                                        Exit While
                                    End If

                                End While
                                If Sentaku(intCnt).intHOPT(intLP) > 39 Then
                                    If intIndex <> Sentaku(intCnt).intJnum(intLP) Then
                                        sJSetKakutei2(intCnt, intLP, intFcnt, intD, intH)
                                    End If
                                    intIndex = Sentaku(intCnt).intJnum(intLP)
                                    If Sentaku(intCnt).intKnum(intLP) = Sentaku(intCnt).intJnum(intLP) Then
                                        gintKOMA = gintKOMA + 1
                                    End If
                                Else
                                    If intIndex <> Sentaku(intCnt).intJnum(intLP) Then
                                        ' sJSetTujyo2 takes no intKnum argument, unlike
                                        ' sJSetTujyo.
                                        sJSetTujyo2(intCnt, intLP, intFcnt, Sentaku(intCnt).intDnum(intLP), Sentaku(intCnt).intHnum(intLP))
                                    End If
                                    intIndex = Sentaku(intCnt).intJnum(intLP)
                                    If Sentaku(intCnt).intKnum(intLP) = Sentaku(intCnt).intJnum(intLP) Then
                                        gintKOMA = gintKOMA + 1
                                        If Sentaku(intCnt).intDnum(intLP) = 0 And Sentaku(intCnt).intHnum(intLP) = 0 Then gintNOKORI = gintNOKORI + 1
                                    End If
                                End If
                            Next intLP
                        End If
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Passes each MDI child of mdi2020.Instance to FrmTHREAD if it is neither disposed nor hidden.
    ''' A full garbage collection is then forced once per call, whatever the number of children.
    ''' </summary>
    Public Sub sfrmPaintALL()
        Dim frmTMP As Form
        For Each frmTMP In mdi2020.Instance.MdiChildren
            If frmTMP.IsDisposed = False Then
                If frmTMP.Visible = True Then
                    FrmTHREAD(frmTMP)
                End If
            End If
        Next
        GC.Collect()
    End Sub
End Module

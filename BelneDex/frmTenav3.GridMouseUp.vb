' Handles a mouse release on the timetable grid and turns a drag into an edit of the timetable.
' The release point is mapped to a grid row and column. The row's kind picks one of four cell
' tables, and the item already in the released cell is written to TeDDD, next to the dragged
' source held in TeDDS. After the mask checks, a drop on a row showing the source's own member is
' evaluated by STeianGONext as a move. A drop on a different row, once the user confirms,
' reassigns the item's teacher, class, room or lesson through sJchange or sSchange, splitting it
' first where allowed. The code left in TenaARI at the destination then either moves the entries
' listed in TeOSI or shows a reason message.
Partial Public Class frmTenav3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Per-form re-entry flag, False while no release is being handled. It is taken only after the
    ''' cheap early exits (right click, nothing dragged, gintDAME, already busy), so those paths
    ''' never hold it.
    ''' </summary>
    Private Pic1MouseUpBusy As Boolean

    ''' <summary>
    ''' Mostly reads TeDDS as the drag source and builds TeDDD from the released cell. Both records,
    ''' TEACHTeNA, TenaARI and the JUGYO and Sentaku collections are shared state that this handler
    ''' changes in place.
    ''' </summary>
    Private Sub Pic1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseUp
        ' MouseButtons values are bit flags with Left at &H100000, so integer division maps Left
        ' to 1, Right (&H200000) to 2 and Middle (&H400000) to 4. Only the value 2 is tested
        ' below.
        Dim Button As Integer = eventArgs.Button \ &H100000
        ' CInt of True is -1 in Visual Basic, so Abs gives 1 when the Shift key is down at release
        ' time and 0 otherwise. The split decisions further down read TeDDS.Shift rather than this
        ' local.
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        ' The sender's Tag is converted late-bound to Integer, so a Tag that is not numeric throws
        ' here before anything else runs.
        Dim Index As Integer = eventSender.Tag
        Dim i As Integer
        Dim ii As Integer
        Dim k As Integer
        Dim wy As Integer
        Dim wl As Integer
        Dim wr As Integer
        Dim wc As Integer
        Dim x1 As Integer
        Dim y1 As Integer
        ' x5 and y5 receive the day and the period of the released column.
        Dim x5 As Integer
        Dim y5 As Integer
        Dim pF0 As Integer
        Dim pS0 As Integer
        '@Worked
        Dim mkS0 As Integer
        Dim mkD0 As Integer
        ' atmp is the row index into TenatblVI for the clamped release row. It selects the row
        ' kind and the member for the whole drop.
        Dim atmp As Integer
        ' add counts how much of the source item stays behind if the dragged block is detached.
        ' Only a positive count lets a split happen.
        Dim add As Integer
        ' wz is the Sentaku assignment index being worked on. It starts as TeDDS.JNO and is also
        ' reused as a loop counter.
        Dim wz As Integer
        ' z7 is a block's start period, derived from a grid period and the block and slot numbers
        ' of a TeOSI entry.
        Dim z7 As Integer
        ' gintSIKO0 holds the caller's gintSIKO across each STeianGONext call.
        Dim gintSIKO0 As Integer
        ' Runs before any test, so the default pointer comes back on every release, including
        ' right clicks and ignored drops.
        Cursor.Current = Cursors.Default
        ' Int floors the quotient, so with Xdiff = 40 a release at X = 130 gives column 3. These
        ' unclamped values can be negative when the button is let go left of or above the box.
        curOptLesx = Int(X / Xdiff)
        curOptLesy = Int(Y / Ydiff)
        x1 = curOptLesx
        y1 = curOptLesy

        ' A True comparison is -1, so for y1 > 0 this is y1 + Ystart - 1, and for y1 = 0 it is 0.
        ' With Ystart = 2, row 3 gives (1 - 3 - 2) * -1 = 4.
        k = (1 - y1 - Ystart) * (y1 <> 0)
        ' Stores the kind of the row under the pointer in the source record. The kind is 0 when
        ' the index falls outside 1..TenatblVICnt, for example on the header row.
        If k > 0 And k <= TenatblVICnt Then
            TeDDS.sCRLT = TenatblVI(k).crltV
        Else
            TeDDS.sCRLT = 0
        End If
        ' A right release opens the context menu at the pointer and drops the pending source
        ' selection without touching the timetable.
        If Button = 2 Then
            mdi2020.Instance.popITIRANK.Show(CType(eventSender, System.Windows.Forms.Control), CInt(X), CInt(Y))
            sTeTCRTClear(TeDDS)
        Else
            ' Leaves when neither record holds any key, meaning nothing is being dragged. The
            ' destination test has no sLL term, so a destination holding only a lesson still
            ' counts as empty here.
            If TeDDS.sCC = 0 And TeDDS.sTT = 0 And TeDDS.sRR = 0 And TeDDS.sLL = 0 And TeDDS.sTC = 0 Then
                If TeDDD.sCC = 0 And TeDDD.sTT = 0 And TeDDD.sRR = 0 And TeDDD.sTC = 0 Then
                    Exit Sub
                End If
            End If
            ' Any positive gintDAME ignores the drop. This happens before Pic1MouseUpBusy is taken, so no reset
            ' is needed.
            If gintDAME > 0 Then
                Exit Sub
            End If
            ' A release that arrives while another one is still being handled is ignored, and
            ' neither record is cleared.
            If Pic1MouseUpBusy Then
                Exit Sub
            End If
            ' Pic1MouseUpBusy blocks a second drop while this one is running. Every Exit Sub below this line
            ' sets it back to False first. A new exit path must do the same, or the grid ignores
            ' every later drop.
            Pic1MouseUpBusy = True
            ' Recomputes the released cell and clamps negatives to 0. A column or row of 0 then
            ' maps to index 0 through the (value <> 0) factor. The range test below rejects row
            ' index 0.
            curOptLesxM = Int(X / Xdiff)
            If curOptLesxM < 0 Then
                curOptLesxM = 0
            End If

            curOptLesyM = Int(Y / Ydiff)
            If curOptLesyM < 0 Then
                curOptLesyM = 0
            End If
            ' Uses the same -1 factor as the row: column c > 0 becomes c + Xstart - 1, which
            ' indexes the tables giving the day and the period shown in that column. Both lookups
            ' use the column, not the row.
            x5 = intNarabiD(((1 - curOptLesxM - Xstart) * (curOptLesxM <> 0)))
            y5 = intNarabiH(((1 - curOptLesxM - Xstart) * (curOptLesxM <> 0)))
            ' Same formula as k above, applied to the clamped row. The TenatblVI entry it selects
            ' decides, through crltV and crltNumV, which table and which member the drop targets.
            atmp = (1 - curOptLesyM - Ystart) * (curOptLesyM <> 0)
            ' ii is the cell slot read in the lesson and room cases. The teacher and class cases
            ' use the literal 1 instead.
            ii = 1
            TeDDD.sDD = x5
            TeDDD.sHH = y5
            ' A source with either coordinate not positive is treated as off the grid and
            ' normalized to (0, 0). The later tests for sDD = 0 And sHH = 0 rely on both being
            ' zeroed together.
            If TeDDS.sDD <= 0 Or TeDDS.sHH <= 0 Then
                TeDDS.sDD = 0
                TeDDS.sHH = 0
            End If

            ' gintMASK.iNM(0, 0) acts as the switch for the cell mask. When it is non-zero, a
            ' positive entry at the destination day and period refuses the drop with a message.
            If gintMASK.iNM(0, 0) <> 0 And (gintMASK.iNM(x5, y5) > 0) Then
                Call MsgBox("提案マスクされています", vbOKOnly, "理由表示")
                TeDDD.sTT = 0
                Call sTeTCRTClear(TeDDS)
                Pic1MouseUpBusy = False
                Exit Sub
            End If
            ' These hold the source and destination item numbers and the intHOPT values of their
            ' cells. They stay 0 when no row kind below matches, and they feed the three mask
            ' checks that follow.
            pS0 = 0 '@Worked
            pF0 = 0 '@Worked
            mkS0 = 0 '@Worked
            mkD0 = 0 '@Worked
            ' Refuses a release on the header row or past the last TenatblVI row, or when both
            ' records report themselves cleared. This form is repainted so the drag highlight goes
            ' away.
            If Not (atmp > 0 AndAlso atmp <= TenatblVICnt) OrElse (TeDDS.IsCleared() AndAlso TeDDD.IsCleared()) Then
                Pic1MouseUpBusy = False
                Call sTeTCRTClear(TeDDS)
                Call frmTenav3_Paint(Me)
                Exit Sub
            End If

            ' Each case reads the released cell from the table of the row's kind and fills the
            ' remaining TeDDD keys from the item found there. Kind 4 reads InTeach2020 bounded by
            ' gintTeach, kind 3 InLesson2020 by gintLesson, kind 2 InRoom2020 by gintRoom, and
            ' kind 1 InClass2020 by gintClass. Any other crltV matches no case, and TeDDD goes on
            ' as it stood.
            Select Case TenatblVI(atmp).crltV
                Case 4
                    ' crltNumV names the member shown on this row. The destination keeps the
                    ' source's sTC and takes this member as its fixed key.
                    k = TenatblVI(atmp).crltNumV
                    TeDDD.sTC = TeDDS.sTC
                    TeDDD.sTT = k
                    ' A member number outside 1..gintTeach cancels the drop before the table is
                    ' indexed with it.
                    If TeDDD.sTT < 1 Or TeDDD.sTT > gintTeach Then
                        TeDDD.sTT = 0
                        Call sTeTCRTClear(TeDDS)
                        Pic1MouseUpBusy = False
                        Exit Sub
                    End If
                    ' Comparing an Integer with Nothing compares it with 0, so a non-zero
                    ' intNum(0) marks an occupied cell. Slot 1 of the cell then describes the
                    ' item. An intHOPT below 29 means a JUGYO item (sSJ = 1); 29 or more means a
                    ' Sentaku item (sSJ = 2).
                    If InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(0) <> Nothing Then
                        If InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(1) < 29 Then
                            ' intNum is the item index, intJnum its block number and intKnum its
                            ' slot number. sjNUM later picks the block whose length is counted,
                            ' and sKnum the jFlg position to test.
                            TeDDD.sJJ = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(1)
                            TeDDD.sjNUM = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(1)
                            TeDDD.sKnum = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1)
                            ' A JUGYO item has one assignment, CRLT(0), which supplies the other
                            ' three keys of the destination.
                            TeDDD.sCC = JUGYO(TeDDD.sJJ).CRLT(0).intC
                            TeDDD.sRR = JUGYO(TeDDD.sJJ).CRLT(0).intR
                            TeDDD.sLL = JUGYO(TeDDD.sJJ).CRLT(0).intL
                            ' sSJ records which collection sJJ indexes: 1 for JUGYO, 2 for
                            ' Sentaku, 0 for none. The reassignment code later branches on the
                            ' source's sSJ the same way.
                            TeDDD.sSJ = 1
                        Else
                            TeDDD.sJJ = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(1)
                            TeDDD.sjNUM = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(1)
                            TeDDD.sKnum = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1)
                            ' A Sentaku item has several assignments. The first CRLT(i) whose
                            ' teacher matches this row and whose jFlg character at position sKnum
                            ' is ○ is chosen. If none matches, the loop ends with i = intCRLTMAX +
                            ' 1 and assignment 1 is used; with intCRLTMAX = 3 and no match, i = 4
                            ' is reset to 1.
                            For i = 1 To Sentaku(TeDDD.sJJ).intCRLTMAX
                                If TeDDD.sTT = Sentaku(TeDDD.sJJ).CRLT(i).intT And Mid(Sentaku(TeDDD.sJJ).CRLT(i).jFlg, TeDDD.sKnum, 1) = "○" Then
                                    Exit For
                                End If
                            Next i
                            If i > Sentaku(TeDDD.sJJ).intCRLTMAX Then
                                i = 1
                            End If
                            TeDDD.sCC = Sentaku(TeDDD.sJJ).CRLT(i).intC
                            TeDDD.sRR = Sentaku(TeDDD.sJJ).CRLT(i).intR
                            TeDDD.sLL = Sentaku(TeDDD.sJJ).CRLT(i).intL
                            TeDDD.sSJ = 2
                        End If
                    Else
                        ' An empty cell has no item, so sJJ and sSJ are 0. The class and room are
                        ' copied from the source and the lesson is set to 0.
                        TeDDD.sJJ = 0
                        TeDDD.sCC = TeDDS.sCC
                        TeDDD.sRR = TeDDS.sRR
                        TeDDD.sLL = 0
                        TeDDD.sSJ = 0
                    End If
                    ' The source's intHOPT is read from the same kind of table at the source's own
                    ' day and period. A source normalized to (0, 0) therefore reads the entry at
                    ' index 0.
                    pS0 = TeDDS.sJJ '@Worked
                    mkS0 = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) '@Worked
                    pF0 = TeDDD.sJJ '@Worked
                    mkD0 = InTeach2020(TeDDD.sTT).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(1) '@Worked
                Case 3
                    ' Lesson rows repeat the teacher case with the lesson as the fixed key. The
                    ' class, room and teacher come from the found item's assignment.
                    wl = TenatblVI(atmp).crltNumV
                    TeDDD.sTC = TeDDS.sTC
                    TeDDD.sLL = wl
                    ii = 1
                    ' A lesson number outside 1..gintLesson ends the drop after clearing the
                    ' destination record.
                    If TeDDD.sLL < 1 Or TeDDD.sLL > gintLesson Then
                        Call sTeTCRTClear(TeDDD)
                        Pic1MouseUpBusy = False
                        Exit Sub
                    End If
                    If InLesson2020(TeDDD.sLL).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(0) <> Nothing Then
                        If InLesson2020(TeDDD.sLL).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(ii) < 29 Then
                            TeDDD.sJJ = InLesson2020(TeDDD.sLL).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(ii)
                            TeDDD.sjNUM = InLesson2020(TeDDD.sLL).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(ii)
                            TeDDD.sKnum = InLesson2020(TeDDD.sLL).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(ii)
                            TeDDD.sCC = JUGYO(TeDDD.sJJ).CRLT(0).intC
                            TeDDD.sRR = JUGYO(TeDDD.sJJ).CRLT(0).intR
                            TeDDD.sTT = JUGYO(TeDDD.sJJ).CRLT(0).intT
                            TeDDD.sSJ = 1
                        Else
                            TeDDD.sJJ = InLesson2020(TeDDD.sLL).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(ii)
                            TeDDD.sjNUM = InLesson2020(TeDDD.sLL).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(ii)
                            TeDDD.sKnum = InLesson2020(TeDDD.sLL).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(ii)
                            For i = 1 To Sentaku(TeDDD.sJJ).intCRLTMAX
                                ' The ○ test reads position intKnum(ii) of the cell, the same
                                ' value just stored in sKnum.
                                If TeDDD.sLL = Sentaku(TeDDD.sJJ).CRLT(i).intL And Mid(Sentaku(TeDDD.sJJ).CRLT(i).jFlg, InLesson2020(TeDDD.sLL).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(ii), 1) = "○" Then
                                    Exit For
                                End If
                            Next i
                            If i > Sentaku(TeDDD.sJJ).intCRLTMAX Then
                                i = 1
                            End If
                            TeDDD.sCC = Sentaku(TeDDD.sJJ).CRLT(i).intC
                            TeDDD.sRR = Sentaku(TeDDD.sJJ).CRLT(i).intR
                            TeDDD.sTT = Sentaku(TeDDD.sJJ).CRLT(i).intT
                            TeDDD.sSJ = 2
                        End If
                    Else
                        ' An empty lesson cell keeps the source's class and teacher and sets the
                        ' room to 0.
                        TeDDD.sJJ = 0
                        TeDDD.sCC = TeDDS.sCC
                        TeDDD.sRR = 0
                        TeDDD.sTT = TeDDS.sTT
                        TeDDD.sSJ = 0
                    End If
                    pS0 = TeDDS.sJJ '@Worked
                    mkS0 = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(ii) '@Worked
                    pF0 = TeDDD.sJJ '@Worked
                    mkD0 = InLesson2020(TeDDD.sLL).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(ii) '@Worked
                Case 2
                    ' Room rows take the room as the fixed key. wy recomputes the row index that
                    ' atmp already holds.
                    wr = TenatblVI(atmp).crltNumV
                    TeDDD.sTC = TeDDS.sTC
                    wy = (1 - curOptLesyM - Ystart) * (curOptLesyM <> 0)
                    TeDDD.sRR = wr
                    ii = 1
                    ' A room number outside 1..gintRoom ends the drop after clearing the
                    ' destination record.
                    If TeDDD.sRR < 1 Or TeDDD.sRR > gintRoom Then
                        Call sTeTCRTClear(TeDDD)
                        Pic1MouseUpBusy = False
                        Exit Sub
                    End If
                    If InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(0) <> Nothing Then
                        If InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(ii) < 29 Then
                            TeDDD.sJJ = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(ii)
                            TeDDD.sjNUM = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(ii)
                            TeDDD.sKnum = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(ii)
                            TeDDD.sCC = JUGYO(TeDDD.sJJ).CRLT(0).intC
                            TeDDD.sLL = JUGYO(TeDDD.sJJ).CRLT(0).intL
                            TeDDD.sTT = JUGYO(TeDDD.sJJ).CRLT(0).intT
                            TeDDD.sSJ = 1
                        Else
                            TeDDD.sJJ = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(ii)
                            TeDDD.sjNUM = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(ii)
                            TeDDD.sKnum = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(ii)
                            ' Picks the first assignment whose room matches this row and whose
                            ' jFlg is ○ at the cell's slot, falling back to assignment 1.
                            For i = 1 To Sentaku(TeDDD.sJJ).intCRLTMAX
                                If TeDDD.sRR = Sentaku(TeDDD.sJJ).CRLT(i).intR And Mid(Sentaku(TeDDD.sJJ).CRLT(i).jFlg, InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(ii), 1) = "○" Then
                                    Exit For
                                End If
                            Next i
                            If i > Sentaku(TeDDD.sJJ).intCRLTMAX Then
                                i = 1
                            End If
                            TeDDD.sCC = Sentaku(TeDDD.sJJ).CRLT(i).intC
                            TeDDD.sLL = Sentaku(TeDDD.sJJ).CRLT(i).intL
                            TeDDD.sTT = Sentaku(TeDDD.sJJ).CRLT(i).intT
                            TeDDD.sSJ = 2
                        End If
                    Else
                        ' An empty room cell keeps the source's class and teacher and sets the
                        ' lesson to 0.
                        TeDDD.sJJ = 0
                        TeDDD.sCC = TeDDS.sCC
                        TeDDD.sLL = 0
                        TeDDD.sTT = TeDDS.sTT
                        TeDDD.sSJ = 0
                    End If
                    pS0 = TeDDS.sJJ '@Worked
                    mkS0 = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(ii) '@Worked
                    pF0 = TeDDD.sJJ '@Worked
                    mkD0 = InRoom2020(TeDDD.sRR).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(ii) '@Worked
                Case 1
                    ' Class rows take the class as the fixed key. The room, lesson and teacher
                    ' come from the found item.
                    wc = TenatblVI(atmp).crltNumV
                    TeDDD.sTC = TeDDS.sTC
                    TeDDD.sCC = wc
                    ' A class number outside 1..gintClass ends the drop after clearing the
                    ' destination record.
                    If TeDDD.sCC < 1 Or TeDDD.sCC > gintClass Then
                        Call sTeTCRTClear(TeDDD)
                        Pic1MouseUpBusy = False
                        Exit Sub
                    End If
                    If InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(0) <> Nothing Then
                        If InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(1) < 29 Then
                            TeDDD.sJJ = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(1)
                            TeDDD.sjNUM = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(1)
                            TeDDD.sKnum = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1)
                            TeDDD.sRR = JUGYO(TeDDD.sJJ).CRLT(0).intR
                            TeDDD.sLL = JUGYO(TeDDD.sJJ).CRLT(0).intL
                            TeDDD.sTT = JUGYO(TeDDD.sJJ).CRLT(0).intT
                            TeDDD.sSJ = 1
                        Else
                            TeDDD.sJJ = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intNum(1)
                            TeDDD.sjNUM = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intJnum(1)
                            TeDDD.sKnum = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1)
                            ' Picks the first assignment whose class matches this row and whose
                            ' jFlg is ○ at the cell's slot, falling back to assignment 1.
                            For i = 1 To Sentaku(TeDDD.sJJ).intCRLTMAX
                                If TeDDD.sCC = Sentaku(TeDDD.sJJ).CRLT(i).intC And Mid(Sentaku(TeDDD.sJJ).CRLT(i).jFlg, InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intKnum(1), 1) = "○" Then
                                    Exit For
                                End If
                            Next i
                            If i > Sentaku(TeDDD.sJJ).intCRLTMAX Then
                                i = 1
                            End If
                            TeDDD.sRR = Sentaku(TeDDD.sJJ).CRLT(i).intR
                            TeDDD.sLL = Sentaku(TeDDD.sJJ).CRLT(i).intL
                            TeDDD.sTT = Sentaku(TeDDD.sJJ).CRLT(i).intT
                            TeDDD.sSJ = 2
                        End If
                    Else
                        ' An empty class cell keeps the source's room and teacher and sets the
                        ' lesson to 0.
                        TeDDD.sJJ = 0
                        TeDDD.sRR = TeDDS.sRR
                        TeDDD.sLL = 0
                        TeDDD.sTT = TeDDS.sTT
                        TeDDD.sSJ = 0
                    End If
                    pS0 = TeDDS.sJJ '@Worked
                    mkS0 = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) '@Worked
                    pF0 = TeDDD.sJJ '@Worked
                    mkD0 = InClass2020(TeDDD.sCC).DDHH(TeDDD.sDD)(TeDDD.sHH).intHOPT(1) '@Worked
            End Select
            ' Each mask family is checked only when its global switch is 1. The check function is
            ' asked about both the source item and the destination item with their intHOPT values
            ' and sKnum. The destination teacher's own optMASK flag also refuses the drop.
            If gintTeachMASK = 1 Then
                If (fTeachMASKCheck(pS0, mkS0, TeDDS.sKnum) > 0 Or fTeachMASKCheck(pF0, mkD0, TeDDD.sKnum) > 0 Or Teach(TeDDD.sTT).optMASK = 1) Then
                    Call MsgBox("先生マスクされています", vbOKOnly, "理由表示")
                    TeDDD.sTT = 0
                    Call sTeTCRTClear(TeDDS)
                    Pic1MouseUpBusy = False
                    Exit Sub
                End If
            End If

            If gintClassMASK = 1 Then
                ' The class mask follows the same pattern, using the destination class's optMASK.
                ' A refusal zeroes TeDDD.sCC and clears the source.
                If (fClassMASKCheck(pS0, mkS0, TeDDS.sKnum) > 0 Or fClassMASKCheck(pF0, mkD0, TeDDD.sKnum) > 0 Or Class_Renamed(TeDDD.sCC).optMASK = 1) Then
                    Call MsgBox("クラスマスクされています", vbOKOnly, "理由表示")
                    TeDDD.sCC = 0
                    Call sTeTCRTClear(TeDDS)
                    Pic1MouseUpBusy = False
                    Exit Sub
                End If
            End If

            If gintLessonMASK = 1 Then
                ' The lesson mask reads the destination lesson's optMASK. Its refusal also zeroes
                ' TeDDD.sCC before clearing the source.
                If (fLessonMASKCheck(pS0, mkS0, TeDDS.sKnum) > 0 Or fLessonMASKCheck(pF0, mkD0, TeDDD.sKnum) > 0 Or Lesson(TeDDD.sLL).optMASK = 1) Then
                    Call MsgBox("科目マスクされています", vbOKOnly, "理由表示")
                    TeDDD.sCC = 0
                    Call sTeTCRTClear(TeDDS)
                    Pic1MouseUpBusy = False
                    Exit Sub
                End If
            End If

            ' sLEN becomes the number of the destination item's slots in block sjNUM. With intJnum
            ' = 1, 1, 2, 3, 3, 3 over numMAX = 6 and sjNUM = 3, it counts 3. An empty destination
            ' (sJJ = 0) keeps 0.
            TeDDD.sLEN = 0

            If TeDDD.sJJ <> Nothing Then
                If TeDDD.sSJ = 1 Then
                    For x1 = 1 To JUGYO(TeDDD.sJJ).numMAX
                        If TeDDD.sjNUM = JUGYO(TeDDD.sJJ).intJnum(x1) Then
                            TeDDD.sLEN = TeDDD.sLEN + 1
                        End If
                    Next x1
                Else
                    For x1 = 1 To Sentaku(TeDDD.sJJ).numMAX
                        If TeDDD.sjNUM = Sentaku(TeDDD.sJJ).intJnum(x1) Then
                            TeDDD.sLEN = TeDDD.sLEN + 1
                        End If
                    Next x1
                End If
            End If
            ' A release on the same day, period, item, block and slot it was dragged from changes
            ' nothing. The source is cleared, everything is repainted and the guard is released.
            If TeDDS.sDD = TeDDD.sDD And TeDDS.sHH = TeDDD.sHH And TeDDS.sJJ = TeDDD.sJJ And TeDDS.sjNUM = TeDDD.sjNUM And TeDDS.sKnum = TeDDD.sKnum Then
                Call sTeTCRTClear(TeDDS)
                Call sfrmPaintALL()
                Pic1MouseUpBusy = False
                Exit Sub
            End If
            ' Dropping onto the row of the same teacher, in the same sTC, reassigns nothing. It is
            ' a move to another cell, judged by STeianGONext with the source position and no
            ' destination yet.
            If TenatblVI(atmp).crltV = 4 And TeDDS.sTC = TeDDD.sTC And TeDDS.sTT = TeDDD.sTT Then
                ' Mode 2 with an empty destination in TEACHTeNA hands the source block to
                ' STeianGONext. No assignment changes in these four branches; any placement
                ' happens in the TenaARI switch after them.
                TeachTeNaMode = 2
                TEACHTeNA.intSJ = TeDDS.sSJ
                TEACHTeNA.intNum = TeDDS.sJJ
                TEACHTeNA.intJnum = TeDDS.sjNUM
                TEACHTeNA.intKnum = TeDDS.sKnum
                TEACHTeNA.intLEN = TeDDS.sLEN
                TEACHTeNA.intSDD = TeDDS.sDD
                TEACHTeNA.intSHH = TeDDS.sHH
                TEACHTeNA.intDDD = Nothing
                TEACHTeNA.intDHH = Nothing
                ' gintSIKO is forced to 1 only while STeianGONext runs and is then put back. The
                ' caller's setting survives the drop.
                gintSIKO0 = gintSIKO
                gintSIKO = 1
                Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                gintSIKO = gintSIKO0
            ElseIf TenatblVI(atmp).crltV = 1 And TeDDS.sTC = TeDDD.sTC And TeDDS.sCC = TeDDD.sCC Then
                TeachTeNaMode = 2
                TEACHTeNA.intSJ = TeDDS.sSJ
                TEACHTeNA.intNum = TeDDS.sJJ
                TEACHTeNA.intJnum = TeDDS.sjNUM
                TEACHTeNA.intKnum = TeDDS.sKnum
                TEACHTeNA.intLEN = TeDDS.sLEN
                TEACHTeNA.intSDD = TeDDS.sDD
                TEACHTeNA.intSHH = TeDDS.sHH
                TEACHTeNA.intDDD = Nothing
                TEACHTeNA.intDHH = Nothing
                gintSIKO0 = gintSIKO
                gintSIKO = 1
                Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                gintSIKO = gintSIKO0
            ElseIf TenatblVI(atmp).crltV = 2 And TeDDS.sTC = TeDDD.sTC And TeDDS.sRR = TeDDD.sRR Then
                TeachTeNaMode = 2
                TEACHTeNA.intSJ = TeDDS.sSJ
                TEACHTeNA.intNum = TeDDS.sJJ
                TEACHTeNA.intJnum = TeDDS.sjNUM
                TEACHTeNA.intKnum = TeDDS.sKnum
                TEACHTeNA.intLEN = TeDDS.sLEN
                TEACHTeNA.intSDD = TeDDS.sDD
                TEACHTeNA.intSHH = TeDDS.sHH
                TEACHTeNA.intDDD = Nothing
                TEACHTeNA.intDHH = Nothing
                gintSIKO0 = gintSIKO
                gintSIKO = 1
                Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                gintSIKO = gintSIKO0
            ElseIf TenatblVI(atmp).crltV = 3 And TeDDS.sTC = TeDDD.sTC And TeDDS.sLL = TeDDD.sLL Then
                TeachTeNaMode = 2
                TEACHTeNA.intSJ = TeDDS.sSJ
                TEACHTeNA.intNum = TeDDS.sJJ
                TEACHTeNA.intJnum = TeDDS.sjNUM
                TEACHTeNA.intKnum = TeDDS.sKnum
                TEACHTeNA.intLEN = TeDDS.sLEN
                TEACHTeNA.intSDD = TeDDS.sDD
                TEACHTeNA.intSHH = TeDDS.sHH
                TEACHTeNA.intDDD = Nothing
                TEACHTeNA.intDHH = Nothing
                gintSIKO0 = gintSIKO
                gintSIKO = 1
                Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                gintSIKO = gintSIKO0
            Else

                ' A source whose CRLT part is empty skips the whole reassignment and goes straight
                ' to the TenaARI switch below.
                If Not TeDDS.CRLTisEmpty() Then
                    ' Declining the question clears both records, repaints only this form and
                    ' leaves with nothing changed.
                    If MsgBox("授業の受け持ち先生や対象クラスまたは使用教室を変更しますか？", vbYesNo, "ＡＩ手直し") = vbNo Then
                        Call sTeTCRTClear(TeDDS)
                        Call sTeTCRTClear(TeDDD)
                        Pic1MouseUpBusy = False
                        Call frmTenav3_Paint(Me)
                        Exit Sub
                    End If

                    ' Teacher reassignment: the destination row shows a different teacher under
                    ' the same sTC. The first half changes the teacher of the JUGYO item or of a
                    ' Sentaku assignment. The second half decides whether anything moves.
                    If TenatblVI(atmp).crltV = 4 And TeDDS.sTC = TeDDD.sTC And TeDDS.sTT <> TeDDD.sTT Then
                        If TeDDS.sSJ = 1 Then
                            ' Both counters are raised, and sItteJ gets the item before any change
                            ' is made to it.
                            TesuCNT = TesuCNT + 1
                            ItteCount = ItteCount + 1
                            Call sItteJ(TeDDS.sJJ)
                            ' If the source block has no day yet, each slot of the block gets the
                            ' destination day and a period offset from the destination: intHnum =
                            ' sHH + intKnum - intJnum. With sHH = 3, a slot with intKnum 5 and
                            ' intJnum 4 gets period 4.
                            If JUGYO(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = Nothing Then
                                For x1 = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                    JUGYO(TeDDS.sJJ).intDnum(x1) = TeDDD.sDD
                                    JUGYO(TeDDS.sJJ).intHnum(x1) = CShort(TeDDD.sHH + JUGYO(TeDDS.sJJ).intKnum(x1) - JUGYO(TeDDS.sJJ).intJnum(x1))
                                Next x1
                            End If
                            add = 0
                            ' add counts the slots of other blocks flagged ○ in CRLT(0).jFlg. It
                            ' gains 1 more when the source slot's intHOPT is 11, 12 or 13. It
                            ' stays 0 unless the source's four keys equal CRLT(0) exactly.
                            If TeDDS.sCC = JUGYO(TeDDS.sJJ).CRLT(0).intC And TeDDS.sRR = JUGYO(TeDDS.sJJ).CRLT(0).intR And TeDDS.sLL = JUGYO(TeDDS.sJJ).CRLT(0).intL And TeDDS.sTT = JUGYO(TeDDS.sJJ).CRLT(0).intT Then
                                For x1 = 1 To JUGYO(TeDDS.sJJ).numMAX
                                    If JUGYO(TeDDS.sJJ).intJnum(x1) <> TeDDS.sjNUM Then
                                        If Mid(JUGYO(TeDDS.sJJ).CRLT(0).jFlg, x1, 1) = "○" Then
                                            add = add + 1
                                        End If
                                    End If
                                Next x1
                                If JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 11 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 12 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 13 Then
                                    add = add + 1
                                End If
                            End If
                            ' The whole item changes teacher unless gSPFlgS and TeDDS.Shift are
                            ' both non-zero and add > 0. In that case fJSplit first detaches by
                            ' block sjNUM when Shift = 1, or fJSplit2 detaches by slot sKnum for
                            ' any other Shift. sJchange is then called with kind 4 and the old and
                            ' new teacher.
                            If gSPFlgS = 0 Or (TeDDS.Shift = 0) Or (TeDDS.sTT = TeDDD.sTT) Or (add = 0) Then
                                Call sJchange(CShort(TeDDS.sJJ), 4, CShort(TeDDS.sTT), CShort(TeDDD.sTT))
                            Else
                                If TeDDS.Shift = 1 Then
                                    Call fJSplit(TeDDS.sJJ, TeDDS.sjNUM)
                                Else
                                    Call fJSplit2(TeDDS.sJJ, TeDDS.sKnum)
                                End If
                                Call sJchange(CShort(TeDDS.sJJ), 4, CShort(TeDDS.sTT), CShort(TeDDD.sTT))
                            End If
                        Else
                            ' The Sentaku half counts and logs the same way, then works on
                            ' assignment TeDDS.JNO (wz) instead of CRLT(0).
                            TesuCNT = TesuCNT + 1
                            ItteCount = ItteCount + 1
                            Call sItteS(TeDDS.sJJ)
                            If Sentaku(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = Nothing Then
                                For x1 = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                    Sentaku(TeDDS.sJJ).intDnum(x1) = TeDDD.sDD
                                    Sentaku(TeDDS.sJJ).intHnum(x1) = CShort(TeDDD.sHH + Sentaku(TeDDS.sJJ).intKnum(x1) - Sentaku(TeDDS.sJJ).intJnum(x1))
                                Next x1
                            End If
                            add = 0
                            wz = TeDDS.JNO
                            ' add counts the other-block slots flagged ○ in assignment wz. For
                            ' intHOPT 31, 32 or 33, it gains 1 more when wz flags more than one
                            ' slot in total; y1 is reused as that counter. For example, jFlg ○○
                            ' with the source block on slot 1 gives add = 1, then 2 under those
                            ' codes.
                            If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(wz).intC And TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(wz).intR And TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(wz).intL And TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(wz).intT Then
                                For x1 = 1 To Sentaku(TeDDS.sJJ).numMAX
                                    If Sentaku(TeDDS.sJJ).intJnum(x1) <> TeDDS.sjNUM Then
                                        If Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "○" Then
                                            add = add + 1
                                        End If
                                    End If
                                Next x1
                                If Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 31 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 32 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 33 Then
                                    y1 = 0
                                    For x1 = 1 To Sentaku(TeDDS.sJJ).numMAX
                                        If Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "○" Then
                                            y1 = y1 + 1
                                        End If
                                    Next x1
                                    If y1 > 1 Then
                                        add = add + 1
                                    End If
                                End If
                            End If
                            If gSPFlgS = 0 Or (TeDDS.Shift = 0) Or (TeDDS.sTT = TeDDD.sTT) Or (add = 0) Then
                                ' Without a split there are two cases. If a split was asked for
                                ' but add = 0, only assignment wz changes, and only if it names
                                ' the source teacher. Otherwise every assignment naming the source
                                ' teacher changes, with wz reused as the loop counter.
                                If add = 0 And TeDDS.Shift <> 0 And gSPFlgS <> 0 Then
                                    If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(wz).intT Then
                                        Call sSchange(TeDDS.sJJ, 4, TeDDS.sTT, TeDDD.sTT, wz)
                                    End If
                                Else
                                    For wz = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                        If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(wz).intT Then
                                            Call sSchange(TeDDS.sJJ, 4, TeDDS.sTT, TeDDD.sTT, wz)
                                        End If
                                    Next
                                End If
                            Else
                                If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(wz).intT Then
                                    ' A Sentaku item holds at most 50 assignments. At that limit
                                    ' the drop is abandoned with a message, the count stays at 50,
                                    ' and the view is rebuilt through sJSSETALL(False) and
                                    ' sfrmPaintALL.
                                    If Sentaku(TeDDS.sJJ).intCRLTMAX < 50 Then
                                        Sentaku(TeDDS.sJJ).intCRLTMAX = Sentaku(TeDDS.sJJ).intCRLTMAX + 1
                                        Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).CRLT(wz).Clones
                                        Sentaku(TeDDS.sJJ).JName(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName(wz)
                                        For x1 = 1 To Sentaku(TeDDS.sJJ).numMAX
                                            If TeDDS.Shift = 1 Then
                                                If Sentaku(TeDDS.sJJ).intJnum(x1) = TeDDS.sjNUM Then
                                                    Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "　"
                                                    Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "○"
                                                Else

                                                    Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "　"
                                                End If
                                            Else
                                                If TeDDS.Shift > 1 Then
                                                    If Sentaku(TeDDS.sJJ).intKnum(x1) = TeDDS.sKnum Then
                                                        Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "　"
                                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "○"
                                                    Else
                                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "　"
                                                    End If
                                                End If
                                            End If
                                        Next x1
                                        ' Only the new clone gets the destination teacher.
                                        ' Assignment wz keeps the source teacher for the slots
                                        ' left behind.
                                        Call sSchange(TeDDS.sJJ, 4, TeDDS.sTT, TeDDD.sTT, Sentaku(TeDDS.sJJ).intCRLTMAX)
                                    Else
                                        MsgBox("これ以上分割できません。処理を中断します", vbExclamation, "分割可能数を超過しました")
                                        Sentaku(TeDDS.sJJ).intCRLTMAX = 50
                                        Call sTeTCRTClear(TeDDS)
                                        Call sTeTCRTClear(TeDDD)
                                        Call sJSSETALL(False)
                                        Call sfrmPaintALL()
                                        Pic1MouseUpBusy = False
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                        ' A source with day and period 0 was not on the grid. It is judged through
                        ' STeianGONext like a plain move, and the result is read from TenaARI at the
                        ' destination below.
                        If TeDDS.sDD = 0 And TeDDS.sHH = 0 Then
                            TeachTeNaMode = 2
                            TEACHTeNA.intSJ = TeDDS.sSJ
                            TEACHTeNA.intNum = TeDDS.sJJ
                            TEACHTeNA.intJnum = TeDDS.sjNUM
                            TEACHTeNA.intKnum = TeDDS.sKnum
                            TEACHTeNA.intLEN = TeDDS.sLEN
                            TEACHTeNA.intSDD = TeDDS.sDD
                            TEACHTeNA.intSHH = TeDDS.sHH
                            TEACHTeNA.intDDD = Nothing
                            TEACHTeNA.intDHH = Nothing
                            gintSIKO0 = gintSIKO
                            gintSIKO = 1
                            Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                            gintSIKO = gintSIKO0
                        Else
                            ' An on-grid source has had its assignment changed in place and is not
                            ' moved. The destination code is set to 99 and the handler ends here,
                            ' so the TenaARI switch below is not reached for this drop.
                            TenaARI.iNM(TeDDD.sDD, TeDDD.sHH) = 99
                            Call sTeTCRTClear(TeDDS)
                            Call sTeTCRTClear(TeDDD)
                            Call sJSSETALL(False)
                            Call sfrmPaintALL()
                            Pic1MouseUpBusy = False
                            Exit Sub
                        End If
                    ElseIf TenatblVI(atmp).crltV = 1 And TeDDS.sTC = TeDDD.sTC And TeDDS.sCC <> TeDDD.sCC Then
                        If TeDDS.sSJ = 1 Then
                            TesuCNT = TesuCNT + 1
                            ItteCount = ItteCount + 1
                            Call sItteJ(TeDDS.sJJ)
                            If JUGYO(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = Nothing Then
                                For x1 = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                    JUGYO(TeDDS.sJJ).intDnum(x1) = TeDDD.sDD
                                    JUGYO(TeDDS.sJJ).intHnum(x1) = CShort(TeDDD.sHH + JUGYO(TeDDS.sJJ).intKnum(x1) - JUGYO(TeDDS.sJJ).intJnum(x1))
                                Next x1
                            End If
                            add = 0
                            If TeDDS.sCC = JUGYO(TeDDS.sJJ).CRLT(0).intC And TeDDS.sRR = JUGYO(TeDDS.sJJ).CRLT(0).intR And TeDDS.sLL = JUGYO(TeDDS.sJJ).CRLT(0).intL And TeDDS.sTT = JUGYO(TeDDS.sJJ).CRLT(0).intT Then
                                For x1 = 1 To JUGYO(TeDDS.sJJ).numMAX
                                    If JUGYO(TeDDS.sJJ).intJnum(x1) <> TeDDS.sjNUM Then
                                        If Mid(JUGYO(TeDDS.sJJ).CRLT(0).jFlg, x1, 1) = "○" Then
                                            add = add + 1
                                        End If
                                    End If
                                Next x1
                                If JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 11 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 12 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 13 Then
                                    add = add + 1
                                End If
                            End If
                            ' The split test compares classes here. The JUGYO split rules, fJSplit
                            ' for Shift = 1 and fJSplit2 otherwise, are unchanged.
                            If gSPFlgS = 0 Or (TeDDS.Shift = 0) Or (TeDDS.sCC = TeDDD.sCC) Or (add = 0) Then
                                Call sJchange(CShort(TeDDS.sJJ), 1, CShort(TeDDS.sCC), CShort(TeDDD.sCC))
                            Else
                                If TeDDS.Shift = 1 Then
                                    Call fJSplit(TeDDS.sJJ, TeDDS.sjNUM)
                                Else
                                    Call fJSplit2(TeDDS.sJJ, TeDDS.sKnum)
                                End If
                                Call sJchange(CShort(TeDDS.sJJ), 1, CShort(TeDDS.sCC), CShort(TeDDD.sCC))
                            End If
                        Else
                            TesuCNT = TesuCNT + 1
                            ItteCount = ItteCount + 1
                            Call sItteS(TeDDS.sJJ)
                            If Sentaku(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = Nothing Then
                                For x1 = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                    Sentaku(TeDDS.sJJ).intDnum(x1) = TeDDD.sDD
                                    Sentaku(TeDDS.sJJ).intHnum(x1) = CShort(TeDDD.sHH + Sentaku(TeDDS.sJJ).intKnum(x1) - Sentaku(TeDDS.sJJ).intJnum(x1))
                                Next x1
                            End If
                            add = 0
                            wz = TeDDS.JNO
                            If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(wz).intC And TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(wz).intR And TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(wz).intL And TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(wz).intT Then
                                For x1 = 1 To Sentaku(TeDDS.sJJ).numMAX
                                    If Sentaku(TeDDS.sJJ).intJnum(x1) <> TeDDS.sjNUM Then
                                        If Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "○" Then
                                            add = add + 1
                                        End If
                                    End If
                                Next x1
                                If Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 31 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 32 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 33 Then
                                    y1 = 0
                                    For x1 = 1 To Sentaku(TeDDS.sJJ).numMAX
                                        If Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "○" Then
                                            y1 = y1 + 1
                                        End If
                                    Next x1
                                    If y1 > 1 Then
                                        add = add + 1
                                    End If
                                End If
                            End If
                            If gSPFlgS = 0 Or (TeDDS.Shift = 0) Or (TeDDS.sCC = TeDDD.sCC) Or (add = 0) Then
                                If add = 0 And TeDDS.Shift <> 0 And gSPFlgS <> 0 Then
                                    If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(wz).intC Then
                                        Call sSchange(TeDDS.sJJ, 1, TeDDS.sCC, TeDDD.sCC, wz)
                                    End If
                                Else
                                    For wz = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                        If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(wz).intC Then
                                            Call sSchange(TeDDS.sJJ, 1, TeDDS.sCC, TeDDD.sCC, wz)
                                        End If
                                    Next
                                End If
                            Else
                                If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(wz).intC Then
                                    If Sentaku(TeDDS.sJJ).intCRLTMAX < 50 Then
                                        Sentaku(TeDDS.sJJ).intCRLTMAX = Sentaku(TeDDS.sJJ).intCRLTMAX + 1
                                        Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).CRLT(wz).Clones
                                        Sentaku(TeDDS.sJJ).JName(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName(wz)
                                        For x1 = 1 To Sentaku(TeDDS.sJJ).numMAX
                                            If TeDDS.Shift = 1 Then
                                                If Sentaku(TeDDS.sJJ).intJnum(x1) = TeDDS.sjNUM Then
                                                    Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "　"
                                                    Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "○"
                                                Else

                                                    Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "　"
                                                End If
                                            Else
                                                If TeDDS.Shift > 1 Then
                                                    If Sentaku(TeDDS.sJJ).intKnum(x1) = TeDDS.sKnum Then
                                                        Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "　"
                                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "○"
                                                    Else
                                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "　"
                                                    End If
                                                End If
                                            End If
                                        Next x1
                                        Call sSchange(TeDDS.sJJ, 1, TeDDS.sCC, TeDDD.sCC, Sentaku(TeDDS.sJJ).intCRLTMAX)
                                    Else
                                        MsgBox("これ以上分割できません。処理を中断します", vbExclamation, "分割可能数を超過しました")
                                        Sentaku(TeDDS.sJJ).intCRLTMAX = 50
                                        Call sTeTCRTClear(TeDDS)
                                        Call sTeTCRTClear(TeDDD)
                                        Call sJSSETALL(False)
                                        Call sfrmPaintALL()
                                        Pic1MouseUpBusy = False
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                        If TeDDS.sDD = 0 And TeDDS.sHH = 0 Then
                            TeachTeNaMode = 2
                            TEACHTeNA.intSJ = TeDDS.sSJ
                            TEACHTeNA.intNum = TeDDS.sJJ
                            TEACHTeNA.intJnum = TeDDS.sjNUM
                            TEACHTeNA.intKnum = TeDDS.sKnum
                            TEACHTeNA.intLEN = TeDDS.sLEN
                            TEACHTeNA.intSDD = TeDDS.sDD
                            TEACHTeNA.intSHH = TeDDS.sHH
                            TEACHTeNA.intDDD = Nothing
                            TEACHTeNA.intDHH = Nothing
                            gintSIKO0 = gintSIKO
                            gintSIKO = 1
                            Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                            gintSIKO = gintSIKO0
                        Else
                            TenaARI.iNM(TeDDD.sDD, TeDDD.sHH) = 99
                            Call sTeTCRTClear(TeDDS)
                            Call sTeTCRTClear(TeDDD)
                            Call sJSSETALL(False)
                            Call sfrmPaintALL()
                            Pic1MouseUpBusy = False
                            Exit Sub
                        End If
                    ElseIf TenatblVI(atmp).crltV = 2 And TeDDS.sTC = TeDDD.sTC And TeDDS.sRR <> TeDDD.sRR Then
                        If TeDDS.sSJ = 1 Then
                            TesuCNT = TesuCNT + 1
                            ItteCount = ItteCount + 1
                            Call sItteJ(TeDDS.sJJ)
                            If JUGYO(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = Nothing Then
                                For x1 = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                    JUGYO(TeDDS.sJJ).intDnum(x1) = TeDDD.sDD
                                    JUGYO(TeDDS.sJJ).intHnum(x1) = CShort(TeDDD.sHH + JUGYO(TeDDS.sJJ).intKnum(x1) - JUGYO(TeDDS.sJJ).intJnum(x1))
                                Next x1
                            End If
                            add = 0
                            If TeDDS.sCC = JUGYO(TeDDS.sJJ).CRLT(0).intC And TeDDS.sRR = JUGYO(TeDDS.sJJ).CRLT(0).intR And TeDDS.sLL = JUGYO(TeDDS.sJJ).CRLT(0).intL And TeDDS.sTT = JUGYO(TeDDS.sJJ).CRLT(0).intT Then
                                For x1 = 1 To JUGYO(TeDDS.sJJ).numMAX
                                    If JUGYO(TeDDS.sJJ).intJnum(x1) <> TeDDS.sjNUM Then
                                        If Mid(JUGYO(TeDDS.sJJ).CRLT(0).jFlg, x1, 1) = "○" Then
                                            add = add + 1
                                        End If
                                    End If
                                Next x1
                                If JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 11 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 12 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 13 Then
                                    add = add + 1
                                End If
                            End If
                            If gSPFlgS = 0 Or (TeDDS.Shift = 0) Or (TeDDS.sRR = TeDDD.sRR) Or (add = 0) Then
                                Call sJchange(CShort(TeDDS.sJJ), 2, CShort(TeDDS.sRR), CShort(TeDDD.sRR))
                            Else
                                If TeDDS.Shift = 1 Then
                                    Call fJSplit(TeDDS.sJJ, TeDDS.sjNUM)
                                Else
                                    Call fJSplit2(TeDDS.sJJ, TeDDS.sKnum)
                                End If
                                Call sJchange(CShort(TeDDS.sJJ), 2, CShort(TeDDS.sRR), CShort(TeDDD.sRR))
                            End If
                        Else
                            TesuCNT = TesuCNT + 1
                            ItteCount = ItteCount + 1
                            Call sItteS(TeDDS.sJJ)
                            If Sentaku(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = Nothing Then
                                For x1 = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                    Sentaku(TeDDS.sJJ).intDnum(x1) = TeDDD.sDD
                                    Sentaku(TeDDS.sJJ).intHnum(x1) = CShort(TeDDD.sHH + Sentaku(TeDDS.sJJ).intKnum(x1) - Sentaku(TeDDS.sJJ).intJnum(x1))
                                Next x1
                            End If
                            add = 0
                            wz = TeDDS.JNO
                            If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(wz).intC And TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(wz).intR And TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(wz).intL And TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(wz).intT Then
                                For x1 = 1 To Sentaku(TeDDS.sJJ).numMAX
                                    If Sentaku(TeDDS.sJJ).intJnum(x1) <> TeDDS.sjNUM Then
                                        If Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "○" Then
                                            add = add + 1
                                        End If
                                    End If
                                Next x1
                                If Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 31 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 32 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 33 Then
                                    y1 = 0
                                    For x1 = 1 To Sentaku(TeDDS.sJJ).numMAX
                                        If Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "○" Then
                                            y1 = y1 + 1
                                        End If
                                    Next x1
                                    If y1 > 1 Then
                                        add = add + 1
                                    End If
                                End If
                            End If
                            If gSPFlgS = 0 Or (TeDDS.Shift = 0) Or (TeDDS.sRR = TeDDD.sRR) Or (add = 0) Then
                                If add = 0 And TeDDS.Shift <> 0 And gSPFlgS <> 0 Then
                                    If TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(wz).intR Then
                                        Call sSchange(TeDDS.sJJ, 2, TeDDS.sRR, TeDDD.sRR, wz)
                                    End If
                                Else
                                    For wz = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                        If TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(wz).intR Then
                                            Call sSchange(TeDDS.sJJ, 2, TeDDS.sRR, TeDDD.sRR, wz)
                                        End If
                                    Next
                                End If
                            Else
                                ' The room split path also requires TeDDS.JNO to equal wz. wz was
                                ' set from JNO on this path and the no-split loop that reuses it
                                ' lies on the other path, so the extra test does not change which
                                ' drops split.
                                If TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(wz).intR And TeDDS.JNO = wz Then
                                    If Sentaku(TeDDS.sJJ).intCRLTMAX < 50 Then
                                        Sentaku(TeDDS.sJJ).intCRLTMAX = Sentaku(TeDDS.sJJ).intCRLTMAX + 1
                                        Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).CRLT(wz).Clones
                                        Sentaku(TeDDS.sJJ).JName(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName(wz)
                                        For x1 = 1 To Sentaku(TeDDS.sJJ).numMAX
                                            If TeDDS.Shift = 1 Then
                                                If Sentaku(TeDDS.sJJ).intJnum(x1) = TeDDS.sjNUM Then
                                                    Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "　"
                                                    Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "○"
                                                Else

                                                    Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "　"
                                                End If
                                            Else
                                                If TeDDS.Shift > 1 Then
                                                    If Sentaku(TeDDS.sJJ).intKnum(x1) = TeDDS.sKnum Then
                                                        Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "　"
                                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "○"
                                                    Else
                                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "　"
                                                    End If
                                                End If
                                            End If
                                        Next x1
                                        Call sSchange(TeDDS.sJJ, 2, TeDDS.sRR, TeDDD.sRR, Sentaku(TeDDS.sJJ).intCRLTMAX)
                                    Else
                                        MsgBox("これ以上分割できません。処理を中断します", vbExclamation, "分割可能数を超過しました")
                                        Sentaku(TeDDS.sJJ).intCRLTMAX = 50
                                        Call sTeTCRTClear(TeDDS)
                                        Call sTeTCRTClear(TeDDD)
                                        Call sJSSETALL(False)
                                        Call sfrmPaintALL()
                                        Pic1MouseUpBusy = False
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If

                        If TeDDS.sDD = 0 And TeDDS.sHH = 0 Then
                            TeachTeNaMode = 2
                            TEACHTeNA.intSJ = TeDDS.sSJ
                            TEACHTeNA.intNum = TeDDS.sJJ
                            TEACHTeNA.intJnum = TeDDS.sjNUM
                            TEACHTeNA.intKnum = TeDDS.sKnum
                            TEACHTeNA.intLEN = TeDDS.sLEN
                            TEACHTeNA.intSDD = TeDDS.sDD
                            TEACHTeNA.intSHH = TeDDS.sHH
                            TEACHTeNA.intDDD = Nothing
                            TEACHTeNA.intDHH = Nothing
                            gintSIKO0 = gintSIKO
                            gintSIKO = 1
                            Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                            gintSIKO = gintSIKO0
                        Else
                            TenaARI.iNM(TeDDD.sDD, TeDDD.sHH) = 99
                            Call sTeTCRTClear(TeDDS)
                            Call sTeTCRTClear(TeDDD)
                            Call sJSSETALL(False)
                            Call sfrmPaintALL()
                            Pic1MouseUpBusy = False
                            Exit Sub
                        End If
                    ElseIf TenatblVI(atmp).crltV = 3 And TeDDS.sTC = TeDDD.sTC And TeDDS.sLL <> TeDDD.sLL Then
                        If TeDDS.sSJ = 1 Then
                            TesuCNT = TesuCNT + 1
                            ItteCount = ItteCount + 1
                            Call sItteJ(TeDDS.sJJ)
                            If JUGYO(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = Nothing Then
                                For x1 = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                    JUGYO(TeDDS.sJJ).intDnum(x1) = TeDDD.sDD
                                    JUGYO(TeDDS.sJJ).intHnum(x1) = CShort(TeDDD.sHH + JUGYO(TeDDS.sJJ).intKnum(x1) - JUGYO(TeDDS.sJJ).intJnum(x1))
                                Next x1
                            End If
                            add = 0
                            If TeDDS.sCC = JUGYO(TeDDS.sJJ).CRLT(0).intC And TeDDS.sRR = JUGYO(TeDDS.sJJ).CRLT(0).intR And TeDDS.sLL = JUGYO(TeDDS.sJJ).CRLT(0).intL And TeDDS.sTT = JUGYO(TeDDS.sJJ).CRLT(0).intT Then
                                For x1 = 1 To JUGYO(TeDDS.sJJ).numMAX
                                    If JUGYO(TeDDS.sJJ).intJnum(x1) <> TeDDS.sjNUM Then
                                        If Mid(JUGYO(TeDDS.sJJ).CRLT(0).jFlg, x1, 1) = "○" Then
                                            add = add + 1
                                        End If
                                    End If
                                Next x1
                                If JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 11 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 12 Or JUGYO(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 13 Then
                                    add = add + 1
                                End If
                            End If
                            If gSPFlgS = 0 Or (TeDDS.Shift = 0) Or (TeDDS.sLL = TeDDD.sLL) Or (add = 0) Then
                                Call sJchange(CShort(TeDDS.sJJ), 3, CShort(TeDDS.sLL), CShort(TeDDD.sLL))
                            Else
                                If TeDDS.Shift = 1 Then
                                    Call fJSplit(TeDDS.sJJ, TeDDS.sjNUM)
                                Else
                                    Call fJSplit2(TeDDS.sJJ, TeDDS.sKnum)
                                End If
                                Call sJchange(CShort(TeDDS.sJJ), 3, CShort(TeDDS.sLL), CShort(TeDDD.sLL))
                            End If
                        Else
                            TesuCNT = TesuCNT + 1
                            ItteCount = ItteCount + 1
                            Call sItteS(TeDDS.sJJ)
                            If Sentaku(TeDDS.sJJ).intDnum(TeDDS.sjNUM) = Nothing Then
                                For x1 = TeDDS.sjNUM To TeDDS.sjNUM + TeDDS.sLEN - 1
                                    Sentaku(TeDDS.sJJ).intDnum(x1) = TeDDD.sDD
                                    Sentaku(TeDDS.sJJ).intHnum(x1) = CShort(TeDDD.sHH + Sentaku(TeDDS.sJJ).intKnum(x1) - Sentaku(TeDDS.sJJ).intJnum(x1))
                                Next x1
                            End If
                            add = 0
                            wz = TeDDS.JNO
                            If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(wz).intC And TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(wz).intR And TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(wz).intL And TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(wz).intT Then
                                For x1 = 1 To Sentaku(TeDDS.sJJ).numMAX
                                    If Sentaku(TeDDS.sJJ).intJnum(x1) <> TeDDS.sjNUM Then
                                        If Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "○" Then
                                            add = add + 1
                                        End If
                                    End If
                                Next x1
                                If Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 31 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 32 Or Sentaku(TeDDS.sJJ).intHOPT(TeDDS.sKnum) = 33 Then
                                    y1 = 0
                                    For x1 = 1 To Sentaku(TeDDS.sJJ).numMAX
                                        If Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "○" Then
                                            y1 = y1 + 1
                                        End If
                                    Next x1
                                    If y1 > 1 Then
                                        add = add + 1
                                    End If
                                End If
                            End If
                            If gSPFlgS = 0 Or (TeDDS.Shift = 0) Or (TeDDS.sLL = TeDDD.sLL) Or (add = 0) Then
                                If add = 0 And TeDDS.Shift <> 0 And gSPFlgS <> 0 Then
                                    If TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(wz).intL Then
                                        Call sSchange(TeDDS.sJJ, 3, TeDDS.sLL, TeDDD.sLL, wz)
                                    End If
                                Else
                                    For wz = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                        If TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(wz).intL Then
                                            Call sSchange(TeDDS.sJJ, 3, TeDDS.sLL, TeDDD.sLL, wz)
                                        End If
                                    Next
                                End If
                            Else
                                If TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(wz).intL And TeDDS.JNO = wz Then
                                    If Sentaku(TeDDS.sJJ).intCRLTMAX < 50 Then
                                        Sentaku(TeDDS.sJJ).intCRLTMAX = Sentaku(TeDDS.sJJ).intCRLTMAX + 1
                                        Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).CRLT(wz).Clones
                                        Sentaku(TeDDS.sJJ).JName(Sentaku(TeDDS.sJJ).intCRLTMAX) = Sentaku(TeDDS.sJJ).JName(wz)
                                        For x1 = 1 To Sentaku(TeDDS.sJJ).numMAX
                                            If TeDDS.Shift = 1 Then
                                                If Sentaku(TeDDS.sJJ).intJnum(x1) = TeDDS.sjNUM Then
                                                    Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "　"
                                                    Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "○"
                                                Else

                                                    Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "　"
                                                End If
                                            Else
                                                If TeDDS.Shift > 1 Then
                                                    If Sentaku(TeDDS.sJJ).intKnum(x1) = TeDDS.sKnum Then
                                                        Mid(Sentaku(TeDDS.sJJ).CRLT(wz).jFlg, x1, 1) = "　"
                                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "○"
                                                    Else
                                                        Mid(Sentaku(TeDDS.sJJ).CRLT(Sentaku(TeDDS.sJJ).intCRLTMAX).jFlg, x1, 1) = "　"
                                                    End If
                                                End If
                                            End If
                                        Next x1
                                        Call sSchange(TeDDS.sJJ, 3, TeDDS.sLL, TeDDD.sLL, Sentaku(TeDDS.sJJ).intCRLTMAX)
                                    Else
                                        MsgBox("これ以上分割できません。処理を中断します", vbExclamation, "分割可能数を超過しました")
                                        Sentaku(TeDDS.sJJ).intCRLTMAX = 50
                                        Call sTeTCRTClear(TeDDS)
                                        Call sTeTCRTClear(TeDDD)
                                        Call sJSSETALL(False)
                                        Call sfrmPaintALL()
                                        Pic1MouseUpBusy = False
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If

                        If TeDDS.sDD = 0 And TeDDS.sHH = 0 Then
                            TeachTeNaMode = 2
                            TEACHTeNA.intSJ = TeDDS.sSJ
                            TEACHTeNA.intNum = TeDDS.sJJ
                            TEACHTeNA.intJnum = TeDDS.sjNUM
                            TEACHTeNA.intKnum = TeDDS.sKnum
                            TEACHTeNA.intLEN = TeDDS.sLEN
                            TEACHTeNA.intSDD = TeDDS.sDD
                            TEACHTeNA.intSHH = TeDDS.sHH
                            TEACHTeNA.intDDD = Nothing
                            TEACHTeNA.intDHH = Nothing
                            gintSIKO0 = gintSIKO
                            gintSIKO = 1
                            Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                            gintSIKO = gintSIKO0
                        Else
                            TenaARI.iNM(TeDDD.sDD, TeDDD.sHH) = 99
                            Call sTeTCRTClear(TeDDS)
                            Call sTeTCRTClear(TeDDD)
                            Call sJSSETALL(False)
                            Call sfrmPaintALL()
                            Pic1MouseUpBusy = False
                            Exit Sub
                        End If

                    End If
                End If
            End If
            '-------------------------------フィックスコマの場合無条件で配置--------20110831
            x1 = TeDDD.sDD
            y1 = TeDDD.sHH

            ' TenaARI holds one code per day and period, read here at the destination. Codes 0,
            ' 20, 22, 24, 62 and 63 allow the move, and 25 and 27 allow it only conditionally. The
            ' other listed codes only show a reason message, and a code with no case changes
            ' nothing.
            Select Case TenaARI.iNM(TeDDD.sDD, TeDDD.sHH)
                Case 0, 20, 22, 24, 62, 63
                    ' The destination is written into TEACHTeNA, and sOsiMAKE builds the TeOSI
                    ' list read from 1 to TeOSIMAX. Each entry carries an item, its collection in
                    ' intSJ, block start intJnum, slot intKnum, length intLEN, and source and
                    ' destination day and period.
                    TEACHTeNA.intDDD = TeDDD.sDD
                    TEACHTeNA.intDHH = TeDDD.sHH
                    Call sOsiMAKE(TEACHTeNA, TeDDD.sDD, TeDDD.sHH, 0)
                    ' One edit is counted for the whole list, not one per entry.
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    ' Entries are processed last to first. For each one, sJOutTujyo runs on the
                    ' old position before the slots are rewritten, and sJSetTujyo runs on the new
                    ' position afterwards.
                    For x1 = TeOSIMAX To 1 Step -1
                        '2017/01/09 FJ022-(7)
                        If TeOSI(x1).intSDD > 0 And TeOSI(x1).intSHH > 0 Then
                            ' subRSel runs only for an entry already on the grid whose intRSel
                            ' exceeds 1, and only when gintIdoSel is 1.
                            If TeOSI(x1).intRSel > 1 And gintIdoSel = 1 Then
                                Call subRSel(x1, TeDDD.sDD, TeDDD.sHH)
                            End If
                        End If
                        If TeOSI(x1).intSJ = 1 Then
                            Call sItteJ(TeOSI(x1).intNum)
                            If TeOSI(x1).intSDD > 0 And TeOSI(x1).intSHH > 0 Then
                                ' z7 turns the grid period of slot intKnum back into the block's
                                ' start period. With intSHH = 4, intJnum = 2 and intKnum = 3, it
                                ' is 3.
                                z7 = TeOSI(x1).intSHH + TeOSI(x1).intJnum - TeOSI(x1).intKnum
                                Call sJOutTujyo(TeOSI(x1).intNum, TeOSI(x1).intJnum, TeOSI(x1).intLEN, TeOSI(x1).intSDD, z7)
                            End If
                            ' Each slot y1 of the block gets period intDHH + y1 - intKnum, so slot
                            ' intKnum lands on the destination period and its neighbors follow.
                            ' With intDHH = 5, intKnum = 3 and a block of slots 2..4, this writes
                            ' 4, 5 and 6.
                            For y1 = TeOSI(x1).intJnum To TeOSI(x1).intJnum + TeOSI(x1).intLEN - 1
                                JUGYO(TeOSI(x1).intNum).intDnum(y1) = TeOSI(x1).intDDD
                                JUGYO(TeOSI(x1).intNum).intHnum(y1) = CShort(TeOSI(x1).intDHH + y1 - TeOSI(x1).intKnum)
                            Next y1
                            ' An entry whose destination day or period is 0 still has its slots
                            ' rewritten, but sJSetTujyo is skipped for it.
                            If TeOSI(x1).intDDD > 0 And TeOSI(x1).intDHH > 0 Then
                                z7 = TeOSI(x1).intDHH + TeOSI(x1).intJnum - TeOSI(x1).intKnum
                                Call sJSetTujyo(TeOSI(x1).intNum, TeOSI(x1).intJnum, TeOSI(x1).intLEN, TeOSI(x1).intDDD, z7, TeOSI(x1).intKnum)
                            End If
                        ElseIf TeOSI(x1).intSJ = 2 Then
                            ' Sentaku entries follow the same order through sItteS, sJOutTujyo2
                            ' and sJSetTujyo2. Those two calls receive the grid periods intSHH and
                            ' intDHH directly.
                            Call sItteS(TeOSI(x1).intNum)
                            If TeOSI(x1).intSDD > 0 And TeOSI(x1).intSHH > 0 Then
                                z7 = TeOSI(x1).intSHH + TeOSI(x1).intJnum - TeOSI(x1).intKnum
                                Call sJOutTujyo2(TeOSI(x1).intNum, TeOSI(x1).intJnum, TeOSI(x1).intLEN, TeOSI(x1).intSDD, TeOSI(x1).intSHH)
                            End If
                            For y1 = TeOSI(x1).intJnum To TeOSI(x1).intJnum + TeOSI(x1).intLEN - 1
                                Sentaku(TeOSI(x1).intNum).intDnum(y1) = TeOSI(x1).intDDD
                                Sentaku(TeOSI(x1).intNum).intHnum(y1) = CShort(TeOSI(x1).intDHH + y1 - TeOSI(x1).intKnum)
                            Next y1
                            If TeOSI(x1).intDDD > 0 And TeOSI(x1).intDHH > 0 Then
                                z7 = TeOSI(x1).intDHH + TeOSI(x1).intJnum - TeOSI(x1).intKnum
                                Call sJSetTujyo2(TeOSI(x1).intNum, TeOSI(x1).intJnum, TeOSI(x1).intLEN, TeOSI(x1).intDDD, TeOSI(x1).intDHH)
                            End If
                        End If
                    Next x1
                Case 10
                    Call MsgBox("先生の禁制時間です", vbOKOnly, "理由表示")
                Case 11
                    Call MsgBox("科目の禁制時間です", vbOKOnly, "理由表示")
                Case 21
                    Call MsgBox("使用する教室に空きがありません", vbOKOnly, "理由表示")
                ' Code 25 places only after the user agrees. The TeOSI entries are then registered
                ' at their destinations through sSetKakutei or sSetKakutei2 with mode 2. Their old
                ' positions are not released and their slot days and periods are not rewritten.
                Case 25
                    '------------フィックスコマの場合無条件で配置--------20110831-------
                    If MsgBox("確定授業があります。ここに確定授業として重複配置しますか？　" _
                                    + "確定授業として重複配置すると同時展開と同様に扱われます。", vbYesNo, "理由表示") = vbYes Then
                        TEACHTeNA.intDDD = TeDDD.sDD
                        TEACHTeNA.intDHH = TeDDD.sHH
                        Call sOsiMAKE(TEACHTeNA, TeDDD.sDD, TeDDD.sHH, 0)
                        TesuCNT = TesuCNT + 1
                        ItteCount = ItteCount + 1
                        For x1 = TeOSIMAX To 1 Step -1
                            If TeOSI(x1).intSJ = 1 Then
                                Call sItteJ(TeOSI(x1).intNum)
                                If TeOSI(x1).intDDD > 0 And TeOSI(x1).intDHH > 0 Then
                                    z7 = TeOSI(x1).intDHH + TeOSI(x1).intJnum - TeOSI(x1).intKnum
                                    Call sSetKakutei(2, TeOSI(x1).intNum, TeOSI(x1).intJnum, TeOSI(x1).intLEN, TeOSI(x1).intDDD, z7)
                                End If
                            ElseIf TeOSI(x1).intSJ = 2 Then
                                Call sItteS(TeOSI(x1).intNum)
                                If TeOSI(x1).intDDD > 0 And TeOSI(x1).intDHH > 0 Then
                                    z7 = TeOSI(x1).intDHH + TeOSI(x1).intJnum - TeOSI(x1).intKnum
                                    Call sSetKakutei2(2, TeOSI(x1).intNum, TeOSI(x1).intJnum, TeOSI(x1).intLEN, TeOSI(x1).intDDD, TeOSI(x1).intDHH)
                                End If
                            End If
                        Next x1
                    End If
                ' Code 27 repeats the allowed path, including subRSel, only while gintOSIDASI is
                ' 0. Any other value just shows the message.
                Case 27
                    '------------------選択授業の場合無条件で配置--------20110302-------
                    If gintOSIDASI = 0 Then
                        TEACHTeNA.intDDD = TeDDD.sDD
                        TEACHTeNA.intDHH = TeDDD.sHH
                        Call sOsiMAKE(TEACHTeNA, TeDDD.sDD, TeDDD.sHH, 0)
                        TesuCNT = TesuCNT + 1
                        ItteCount = ItteCount + 1
                        For x1 = TeOSIMAX To 1 Step -1
                            '2017/01/09 FJ022-(7)
                            If TeOSI(x1).intSDD > 0 And TeOSI(x1).intSHH > 0 Then
                                If TeOSI(x1).intRSel > 1 And gintIdoSel = 1 Then
                                    Call subRSel(x1, TeDDD.sDD, TeDDD.sHH)
                                End If
                            End If
                            If TeOSI(x1).intSJ = 1 Then
                                Call sItteJ(TeOSI(x1).intNum)
                                If TeOSI(x1).intSDD > 0 And TeOSI(x1).intSHH > 0 Then
                                    z7 = TeOSI(x1).intSHH + TeOSI(x1).intJnum - TeOSI(x1).intKnum
                                    Call sJOutTujyo(TeOSI(x1).intNum, TeOSI(x1).intJnum, TeOSI(x1).intLEN, TeOSI(x1).intSDD, z7)
                                End If
                                For y1 = TeOSI(x1).intJnum To TeOSI(x1).intJnum + TeOSI(x1).intLEN - 1
                                    JUGYO(TeOSI(x1).intNum).intDnum(y1) = TeOSI(x1).intDDD
                                    JUGYO(TeOSI(x1).intNum).intHnum(y1) = CShort(TeOSI(x1).intDHH + y1 - TeOSI(x1).intKnum)
                                Next y1
                                If TeOSI(x1).intDDD > 0 And TeOSI(x1).intDHH > 0 Then
                                    z7 = TeOSI(x1).intDHH + TeOSI(x1).intJnum - TeOSI(x1).intKnum
                                    Call sJSetTujyo(TeOSI(x1).intNum, TeOSI(x1).intJnum, TeOSI(x1).intLEN, TeOSI(x1).intDDD, z7, TeOSI(x1).intKnum)
                                End If
                            ElseIf TeOSI(x1).intSJ = 2 Then
                                Call sItteS(TeOSI(x1).intNum)
                                If TeOSI(x1).intSDD > 0 And TeOSI(x1).intSHH > 0 Then
                                    z7 = TeOSI(x1).intSHH + TeOSI(x1).intJnum - TeOSI(x1).intKnum
                                    Call sJOutTujyo2(TeOSI(x1).intNum, TeOSI(x1).intJnum, TeOSI(x1).intLEN, TeOSI(x1).intSDD, TeOSI(x1).intSHH)
                                End If
                                For y1 = TeOSI(x1).intJnum To TeOSI(x1).intJnum + TeOSI(x1).intLEN - 1
                                    Sentaku(TeOSI(x1).intNum).intDnum(y1) = TeOSI(x1).intDDD
                                    Sentaku(TeOSI(x1).intNum).intHnum(y1) = CShort(TeOSI(x1).intDHH + y1 - TeOSI(x1).intKnum)
                                Next y1
                                If TeOSI(x1).intDDD > 0 And TeOSI(x1).intDHH > 0 Then
                                    z7 = TeOSI(x1).intDHH + TeOSI(x1).intJnum - TeOSI(x1).intKnum
                                    Call sJSetTujyo2(TeOSI(x1).intNum, TeOSI(x1).intJnum, TeOSI(x1).intLEN, TeOSI(x1).intDDD, TeOSI(x1).intDHH)
                                End If
                            End If
                        Next
                    Else
                        Call MsgBox("選択授業があります", vbOKOnly, "理由表示")
                    End If
                ' The remaining codes only report why the destination refused the block, and no
                ' data changes.
                Case 30
                    Call MsgBox("すでに同じ授業がこの日にあります", vbOKOnly, "理由表示")
                Case 31
                    Call MsgBox("同じ日に授業できない科目があるで指定された科目があります", vbOKOnly, "理由表示")
                Case 32
                    Call MsgBox("指定された授業時数の制限を越えます", vbOKOnly, "理由表示")
                Case 33
                    Call MsgBox("指定された連続する授業時数の制限を越えます", vbOKOnly, "理由表示")
                Case 34
                    Call MsgBox("帯(スライド)指定の授業間隔が確保できません", vbOKOnly, "理由表示")
                Case 35
                    Call MsgBox("指定された１日の空き時間が確保できません", vbOKOnly, "理由表示")
                Case 38
                    Call MsgBox("同じクラスの授業が連続します", vbOKOnly, "理由表示")
                Case 39
                    Call MsgBox("同じクラスの授業がこの日にあります", vbOKOnly, "理由表示")
                Case 40
                    Call MsgBox("２単位のうち一つは午前に配置しなければなりません", vbOKOnly, "理由表示")
                Case 42
                    Call MsgBox("同じ教科が連続するのでこの時間には配置できません", vbOKOnly, "理由表示")
                Case 43
                    Call MsgBox("違う学年が連続するのでこの時間には配置できません", vbOKOnly, "理由表示")
                Case 52
                    Call MsgBox("先生マスクされています", vbOKOnly, "理由表示")
                Case 99
                    Call MsgBox("ここには授業が入りません", vbOKOnly, "理由表示")
            End Select
            ' Every drop that reaches this point ends the same way. Both selections are cleared,
            ' sJSSETALL(False) runs and both views are repainted, and only then is Pic1MouseUpBusy released.
            Call sTeTCRTClear(TeDDS)
            Call sTeTCRTClear(TeDDD)
            Call sJSSETALL(False)
            Call sTeTCRTClear(TeDDS)
            Call sfrmPaintALL()
            Call frmTenav3_Paint(Me)
            Pic1MouseUpBusy = False
        End If
    End Sub
End Class

' Starts a drag from one cell of the Pic1 timetable grid. The click's pixel position becomes a
' column and a row. The column picks day and hour indexes through intNarabiD and intNarabiH, and
' the row picks a TenatblVI entry that names one of four tables (InTeach2020, InLesson2020,
' InClass2020, InRoom2020) and an item number. The entry placed in that slot is copied into the
' shared TeDDS record, and TeMigi is refreshed from TeDDS after each change. A cursor image of the
' cell is built in DispIcn and NewIcn. Masked, empty, out-of-range or unsupported slots clear
' TeDDS and leave early.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Partial Public Class frmTenav3
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The handler returns nothing; its results are what it leaves in TeDDS, TeDDD, TeMigi, Xon,
    ''' Yon, DispIcn and NewIcn, so any change to the order of the assignments below changes what
    ''' later code sees.
    ''' </summary>
    Private Sub Pic1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseDown
        Dim Button As Integer = eventArgs.Button \ &H100000
        ' The comparison gives True (-1) or False (0), so Abs yields 1 when Shift is held and 0
        ' otherwise.
        Dim Shift As Integer = System.Math.Abs(CInt((Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim x As Single = eventArgs.X
        Dim y As Single = eventArgs.Y
        Dim Index As Integer = eventSender.Tag
        Dim t As Integer
        Dim intTtA As Integer = 0
        Dim intTAO As Integer = 0
        Dim kt As Integer
        Dim dd As Integer
        Dim hh As Integer
        Dim jj As Integer
        Dim TeT As Integer
        Dim TeCRLT As Integer
        Dim NoLesson As Integer
        Dim xIndex As Integer
        Dim i1 As Integer
        Dim intJJ As Integer
        Dim vIndex As Integer
        Dim yy As Single
        Dim act As Single
        Dim add As Single
        Dim NewIcnGraph As Graphics
        ' Both records start empty, so an early exit never leaves data from the previous click
        ' behind.
        sTeTCRTClear(TeDDS)
        sTeTCRTClear(TeDDD)
        TeDDS.sSJ = 0
        TeMigi = TenaDDSClones(TeDDS)

        TeT = 1
        ' Pixel to column index: for example, x = 130 with Xdiff = 40 gives Int(3.25) = 3; a
        ' negative x from a press at the left edge is pulled up to column 0.
        curOptLesxMS = Int(x / Xdiff)
        If curOptLesxMS < 0 Then curOptLesxMS = 0
        curOptLesyMS = Int(y / Ydiff)
        ' CShort(True) is -1, so for column c <> 0 the index is (1 - c - Xstart) * -1 = c + Xstart
        ' - 1, and for column 0 it is 0; for example, c = 3 with Xstart = 2 reads intNarabiD(4).
        TeDDS.sDD = intNarabiD((1 - curOptLesxMS - Xstart) * CShort(curOptLesxMS <> 0))
        TeDDS.sHH = intNarabiH((1 - curOptLesxMS - Xstart) * CShort(curOptLesxMS <> 0))
        ' Negative day or hour values from the lookup tables are clamped to 0, so the later DDHH
        ' indexing never goes below 0.
        If TeDDS.sDD < 0 Then TeDDS.sDD = 0
        If TeDDS.sHH < 0 Then TeDDS.sHH = 0
        ' iNM(0,0) acts as the on switch for the slot mask; when it is nonzero, a slot with a
        ' positive mask value ignores the click before any state besides the two cleared records
        ' is touched.
        If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(TeDDS.sDD, TeDDS.sHH) > 0 Then
            Exit Sub
        End If

        ' The system's cursor size: a Cursor's own Size is 0 x 0 under Mono.
        DispIcn = New Drawing.Bitmap(SystemInformation.CursorSize.Width, SystemInformation.CursorSize.Height)
        ' The cell is redrawn at cursor size by reusing Disp1. Xdiff, Ydiff and P1FS are shared
        ' with the normal grid drawing, so they are saved in yy, act and add and put back right
        ' after the draw.
        NewIcnGraph = Graphics.FromImage(DispIcn)
        ' SplitFlg stays True only while the cursor image is drawn and is reset once the graphics
        ' object is disposed.
        SplitFlg = True
        NewIcnGraph.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        yy = Xdiff
        act = Ydiff
        add = P1FS
        Xdiff = CType(SystemInformation.CursorSize.Width, Single)
        Ydiff = CType(SystemInformation.CursorSize.Height, Single)
        ' The font size is scaled by the same ratio as the cell width: P1FS = 9 with Xdiff = 40
        ' and a 32-pixel cursor gives 9 * 32 / 40 = 7.2.
        P1FS = P1FS * Xdiff / yy
        ' The grid's own column and row are passed in, but Xdiff and Ydiff now hold the cursor
        ' size, so the cell is drawn at cursor scale into DispIcn.
        Disp1(curOptLesxMS, curOptLesyMS, 0, NewIcnGraph)
        ' NewIcn is built from DispIcn while that bitmap still holds the freshly drawn cell.
        Call IcnMakeT2(NewIcn, DispIcn, Me)
        ' The grid metrics are put back before anything else uses Xdiff, Ydiff or P1FS.
        Xdiff = yy
        Ydiff = act
        P1FS = add
        NewIcnGraph.Dispose()
        SplitFlg = False
        ' The press point is kept in Xon and Yon so later mouse handling can measure movement from
        ' it.
        Xon = x
        Yon = y
        TeDDS.Shift = Shift
        TeDDD.Shift = Shift
        ' The row index follows the same rule as the column: row r <> 0 maps to r + Ystart - 1,
        ' and row 0 maps to 0.
        vIndex = (1 - curOptLesyMS - Ystart) * CShort(curOptLesyMS <> 0)
        kt = TenatblVI(vIndex).crltNumV
        If kt < 1 Then kt = 1
        NoLesson = kt
        ' Rows past TenatblVICnt end the handler with TeDDS still cleared.
        If vIndex > TenatblVICnt Then Exit Sub
        ' sCRLT selects the branch below: 4 reads InTeach2020, 3 reads InLesson2020, 1 reads
        ' InClass2020 and 2 reads InRoom2020. Any other value skips straight to the mask checks
        ' with no slot data filled in.
        TeDDS.sCRLT = TenatblVI(vIndex).crltV
        If TeDDS.sCRLT = 4 Then
            TeDDS.sTC = 0
            TeDDS.sTT = TenatblVI(vIndex).crltNumV
            TeMigi = TenaDDSClones(TeDDS)
            ' An item number outside 1..gintTeach zeroes sTT and ends the handler.
            If TeDDS.sTT < 1 Or TeDDS.sTT > gintTeach Then
                TeDDS.sTT = 0
                Exit Sub
            End If
            ' intNum(0) = 0 marks an empty slot, and intHOPT(1) = 0 marks a slot with no usable
            ' first entry; either one clears TeDDS and stops.
            If InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(0) = 0 Then
                sTeTCRTClear(TeDDS)
                Exit Sub
            Else
                If InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) = 0 Then
                    sTeTCRTClear(TeDDS)
                    Exit Sub
                End If
            End If
            ' intHOPT(1) picks how the entry is loaded. Below 19 it goes through sTeJJCRSTSet.
            ' From 30 to 38 it goes through sTeSSCRSTSet. Values from 19 to 28 are loaded and then
            ' cleared. Values of 29 or 39 to 48 are looked up in Sentaku and then cleared. Values
            ' of 49 and above are cleared at once. For example, 35 starts a drag, while 25 and 45
            ' do not.
            If InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 19 Then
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
                ' The search looks for the first CRLT entry of Sentaku(sJJ) whose intT equals this
                ' item and whose jFlg character at position intKnum(1) is "○".
                For xIndex = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                    If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(xIndex).intT And Mid$(Sentaku(TeDDS.sJJ).CRLT(xIndex).jFlg, InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1), 1) = "○" Then
                        Exit For
                    End If
                Next xIndex
                ' When no entry matches, the loop ends at intCRLTMAX + 1, and index 1 is used
                ' instead so sTeSSCRSTSet always gets a valid index.
                If xIndex > Sentaku(TeDDS.sJJ).intCRLTMAX Then xIndex = 1
                Call sTeSSCRSTSet(TeDDS, xIndex)
                TeMigi = TenaDDSClones(TeDDS)
            Else
                ' Values from 19 to 28 still load TeDDS and TeMigi before both records are
                ' cleared. TeMigi keeps the loaded values because it was assigned before the
                ' clear.
                If InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 29 Then
                    TeDDS.sJJ = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    Call sTeJJCRSTSet(TeDDS)
                    TeMigi = TenaDDSClones(TeDDS)
                    sTeTCRTClear(TeDDS)
                    sTeTCRTClear(TeDDD)
                    '１画面　教師選択
                    Exit Sub
                ElseIf InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 49 Then
                    TeDDS.sJJ = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    For xIndex = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                        If TeDDS.sTT = Sentaku(TeDDS.sJJ).CRLT(xIndex).intT And Mid$(Sentaku(TeDDS.sJJ).CRLT(xIndex).jFlg, InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1), 1) = "○" Then
                            Exit For
                        End If
                    Next xIndex
                    If xIndex > Sentaku(TeDDS.sJJ).intCRLTMAX Then xIndex = 1
                    Call sTeSSCRSTSet(TeDDS, xIndex)
                    TeMigi = TenaDDSClones(TeDDS)
                    sTeTCRTClear(TeDDS)
                    sTeTCRTClear(TeDDD)
                    '１画面　重複授業
                    Exit Sub
                End If
                ' Values of 49 and above are not handled by any case, so the click is ignored.
                sTeTCRTClear(TeDDS)
                sTeTCRTClear(TeDDD)
                Exit Sub
            End If
            ' intTtA and intTAO are passed to the three MASK check functions after the branch.
            intTtA = TeDDS.sJJ
            intTAO = InTeach2020(TeDDS.sTT).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
        ElseIf TeDDS.sCRLT = 3 Then
            ' This branch applies the same rules as the sCRLT = 4 branch, but reads InLesson2020,
            ' checks against gintLesson and matches CRLT entries on intL.
            TeDDS.sTC = 3
            TeDDS.sLL = TenatblVI(vIndex).crltNumV
            TeMigi = TenaDDSClones(TeDDS)
            ' Unlike the teacher range check, this one clears the whole record with sTeTCRTClear.
            If TeDDS.sLL < 1 Or TeDDS.sLL > gintLesson Then
                sTeTCRTClear(TeDDS)
                Exit Sub
            End If
            If InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(0) = 0 Then
                sTeTCRTClear(TeDDS)
                Exit Sub
            End If

            If InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 19 Then
                TeDDS.sJJ = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                TeDDS.sjNUM = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                TeDDS.sKnum = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                TeDDS.sOPT = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                Call sTeJJCRSTSet(TeDDS)
                TeMigi = TenaDDSClones(TeDDS)
            ElseIf InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) > 29 And InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 39 Then
                TeDDS.sJJ = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                TeDDS.sjNUM = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                TeDDS.sKnum = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                TeDDS.sOPT = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                ' The first CRLT entry whose intL equals this item and whose jFlg has "○" at
                ' position intKnum(1) is chosen, or index 1 if none matches.
                For xIndex = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                    If TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(xIndex).intL And Mid$(Sentaku(TeDDS.sJJ).CRLT(xIndex).jFlg, InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1), 1) = "○" Then
                        Exit For
                    End If
                Next xIndex
                If xIndex > Sentaku(TeDDS.sJJ).intCRLTMAX Then xIndex = 1
                Call sTeSSCRSTSet(TeDDS, xIndex)
                TeMigi = TenaDDSClones(TeDDS)
            Else
                If InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 29 Then
                    TeDDS.sJJ = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    Call sTeJJCRSTSet(TeDDS)
                    TeMigi = TenaDDSClones(TeDDS)
                    sTeTCRTClear(TeDDS)
                    sTeTCRTClear(TeDDD)
                    '１画面　教師選択
                    Exit Sub
                ElseIf InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 49 Then
                    TeDDS.sJJ = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    For xIndex = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                        If TeDDS.sLL = Sentaku(TeDDS.sJJ).CRLT(xIndex).intL And Mid$(Sentaku(TeDDS.sJJ).CRLT(xIndex).jFlg, InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1), 1) = "○" Then
                            Exit For
                        End If
                    Next xIndex
                    If xIndex > Sentaku(TeDDS.sJJ).intCRLTMAX Then xIndex = 1
                    Call sTeSSCRSTSet(TeDDS, xIndex)
                    TeMigi = TenaDDSClones(TeDDS)

                    sTeTCRTClear(TeDDS)
                    sTeTCRTClear(TeDDD)
                    '１画面　重複授業
                    Exit Sub
                End If
                sTeTCRTClear(TeDDS)
                sTeTCRTClear(TeDDD)
                Exit Sub
            End If
            intTtA = TeDDS.sJJ
            intTAO = InLesson2020(TeDDS.sLL).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
        ElseIf TeDDS.sCRLT = 1 Then
            ' This branch applies the same rules again, reading InClass2020, checking against
            ' gintClass and matching CRLT entries on intC.
            TeDDS.sTC = 1
            TeDDS.sCC = TenatblVI(vIndex).crltNumV
            TeMigi = TenaDDSClones(TeDDS)
            If TeDDS.sCC < 1 Or TeDDS.sCC > gintClass Then
                sTeTCRTClear(TeDDS)
                Exit Sub
            End If
            If InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(0) = 0 Then
                sTeTCRTClear(TeDDS)
                Exit Sub
            End If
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

                ' The first CRLT entry whose intC equals this item and whose jFlg has "○" at
                ' position intKnum(1) is chosen, or index 1 if none matches.
                For xIndex = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                    If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(xIndex).intC And Mid$(Sentaku(TeDDS.sJJ).CRLT(xIndex).jFlg, InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1), 1) = "○" Then
                        Exit For
                    End If
                Next xIndex
                If xIndex > Sentaku(TeDDS.sJJ).intCRLTMAX Then xIndex = 1
                Call sTeSSCRSTSet(TeDDS, xIndex)
                TeMigi = TenaDDSClones(TeDDS)
            Else
                If InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 29 Then
                    TeDDS.sJJ = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    Call sTeJJCRSTSet(TeDDS)
                    TeMigi = TenaDDSClones(TeDDS)
                    sTeTCRTClear(TeDDS)
                    sTeTCRTClear(TeDDD)
                    '１画面　教師選択
                    Exit Sub
                ElseIf InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1) < 49 Then
                    TeDDS.sJJ = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(1)
                    TeDDS.sjNUM = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(1)
                    TeDDS.sKnum = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1)
                    TeDDS.sOPT = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
                    For xIndex = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                        If TeDDS.sCC = Sentaku(TeDDS.sJJ).CRLT(xIndex).intC And Mid$(Sentaku(TeDDS.sJJ).CRLT(xIndex).jFlg, InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(1), 1) = "○" Then
                            Exit For
                        End If
                    Next xIndex
                    If xIndex > Sentaku(TeDDS.sJJ).intCRLTMAX Then xIndex = 1
                    Call sTeSSCRSTSet(TeDDS, xIndex)
                    TeMigi = TenaDDSClones(TeDDS)
                    sTeTCRTClear(TeDDS)
                    sTeTCRTClear(TeDDD)
                    '１画面　重複授業
                    Exit Sub
                End If
                sTeTCRTClear(TeDDS)
                sTeTCRTClear(TeDDD)
                Exit Sub
            End If
            intTtA = TeDDS.sJJ
            intTAO = InClass2020(TeDDS.sCC).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(1)
        ElseIf TeDDS.sCRLT = 2 Then
            ' The room branch reads slot TeT (set to 1 above) instead of a fixed index 1, and
            ' keeps the room number in t for the search loops.
            TeDDS.sTC = 2
            TeDDS.sRR = TenatblVI(vIndex).crltNumV
            t = TeDDS.sRR
            TeDDS.sRk = 1
            TeMigi = TenaDDSClones(TeDDS)
            If TeDDS.sRR < 1 Or TeDDS.sRR > gintRoom Then
                sTeTCRTClear(TeDDS)
                Exit Sub
            End If
            If InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(0) = 0 Then
                sTeTCRTClear(TeDDS)
                Exit Sub
            End If
            If InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(TeT) < 19 Then
                TeDDS.sJJ = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(TeT)
                TeDDS.sjNUM = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(TeT)
                TeDDS.sKnum = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(TeT)
                TeDDS.sOPT = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(TeT)
                Call sTeJJCRSTSet(TeDDS)
                TeMigi = TenaDDSClones(TeDDS)
            ElseIf InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(TeT) > 29 And InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(TeT) < 39 Then
                ' intJJ, dd and hh hold copies of sJJ and the slot so the search below can index
                ' InRoom2020 without reaching through TeDDS.
                TeDDS.sJJ = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(TeT)
                intJJ = TeDDS.sJJ
                TeDDS.sjNUM = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(TeT)
                TeDDS.sKnum = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(TeT)
                TeDDS.sOPT = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(TeT)
                dd = TeDDS.sDD
                hh = TeDDS.sHH
                TeCRLT = TeT
                ' xIndex counts how many of slots 1..TeT hold a number other than intJJ. With TeT
                ' = 1, slot 1 is the one intJJ was just read from, so the count stays 0.
                xIndex = 0

                For i1 = 1 To TeT
                    If InRoom2020(t).DDHH(dd)(hh).intNum(i1) <> intJJ Then xIndex = xIndex + 1
                Next i1


                For i1 = 1 To Sentaku(intJJ).intCRLTMAX
                    ' With TeT = 1 and xIndex = 0, TeCRLT - xIndex is 1, so only the Else test
                    ' runs. It takes the first CRLT entry whose intR equals room t and whose jFlg
                    ' has "○" at position sKnum.
                    If TeCRLT - xIndex > 1 Then
                        If TeDDS.sjNUM = InRoom2020(t).DDHH(dd)(hh).intJnum(TeT - 1) And Mid$(Sentaku(intJJ).CRLT(i1).jFlg, TeDDS.sKnum, 1) = "○" Then
                            TeCRLT = TeCRLT - 1
                        Else
                            If t = Sentaku(intJJ).CRLT(i1).intR And Mid$(Sentaku(intJJ).CRLT(i1).jFlg, TeDDS.sKnum, 1) = "○" Then
                                Exit For
                            End If
                        End If
                    Else
                        If t = Sentaku(intJJ).CRLT(i1).intR And Mid$(Sentaku(intJJ).CRLT(i1).jFlg, TeDDS.sKnum, 1) = "○" Then
                            Exit For
                        End If
                    End If
                Next i1

                ' Here a failed search falls back to the last CRLT entry (intCRLTMAX), not to 1 as
                ' in the other branches.
                If i1 > Sentaku(intJJ).intCRLTMAX Then i1 = Sentaku(intJJ).intCRLTMAX
                ' The chosen entry's teacher, class and lesson numbers are copied into TeDDS so
                ' the mask checks below test the item actually placed in this room.
                TeDDS.JNO = i1
                TeDDS.sTT = Sentaku(intJJ).CRLT(i1).intT
                TeDDS.sCC = Sentaku(intJJ).CRLT(i1).intC
                TeDDS.sLL = Sentaku(intJJ).CRLT(i1).intL
                Call sTeSSCRSTSet(TeDDS, i1)
                TeMigi = TenaDDSClones(TeDDS)
            Else
                ' The rest of the room branch follows the same value ranges as the other branches,
                ' but reads slot TeT and matches CRLT entries on intR.
                If InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(TeT) < 29 Then
                    TeDDS.sJJ = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(TeT)
                    TeDDS.sjNUM = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(TeT)
                    TeDDS.sKnum = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(TeT)
                    TeDDS.sOPT = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(TeT)
                    Call sTeJJCRSTSet(TeDDS)
                    TeMigi = TenaDDSClones(TeDDS)
                    sTeTCRTClear(TeDDS)
                    sTeTCRTClear(TeDDD)
                    '１画面　教師選択
                    Exit Sub
                ElseIf InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(TeT) < 49 Then
                    TeDDS.sJJ = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intNum(TeT)
                    TeDDS.sjNUM = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intJnum(TeT)
                    TeDDS.sKnum = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(TeT)
                    TeDDS.sOPT = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(TeT)
                    For xIndex = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                        If TeDDS.sRR = Sentaku(TeDDS.sJJ).CRLT(xIndex).intR And Mid$(Sentaku(TeDDS.sJJ).CRLT(xIndex).jFlg, InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intKnum(TeT), 1) = "○" Then
                            Exit For
                        End If
                    Next xIndex
                    If xIndex > Sentaku(TeDDS.sJJ).intCRLTMAX Then xIndex = 1
                    Call sTeSSCRSTSet(TeDDS, xIndex)
                    TeMigi = TenaDDSClones(TeDDS)
                    sTeTCRTClear(TeDDS)
                    sTeTCRTClear(TeDDD)
                    '１画面　重複授業
                    Exit Sub
                End If
                sTeTCRTClear(TeDDS)
                sTeTCRTClear(TeDDD)
                Exit Sub
            End If
            ' These two values feed the mask checks exactly as in the other branches.
            intTtA = TeDDS.sJJ
            intTAO = InRoom2020(TeDDS.sRR).DDHH(TeDDS.sDD)(TeDDS.sHH).intHOPT(TeT)
        End If

        ' Each mask check runs only when its global switch is 1. A positive check result or the
        ' item's own optMASK cancels the drag, zeroing the matching TeDDD field and clearing
        ' TeDDS. VB's Or evaluates both sides, so the item's array is indexed even when the check
        ' function already returned a positive value.
        If gintTeachMASK = 1 Then
            If ((fTeachMASKCheck(intTtA, intTAO, TeDDS.sKnum) > 0) Or Teach(TeDDS.sTT).optMASK = 1) Then
                TeDDD.sTT = 0
                sTeTCRTClear(TeDDS)
                Exit Sub
            End If
        End If
        ' The class mask uses the same inputs as the teacher mask and indexes Class_Renamed by
        ' sCC.
        If gintClassMASK = 1 Then
            If ((fClassMASKCheck(intTtA, intTAO, TeDDS.sKnum) > 0 Or Class_Renamed(TeDDS.sCC).optMASK = 1)) Then
                TeDDD.sCC = 0
                sTeTCRTClear(TeDDS)
                Exit Sub
            End If
        End If
        ' The lesson mask is checked last and indexes Lesson by sLL.
        If gintLessonMASK = 1 Then
            If ((fLessonMASKCheck(intTtA, intTAO, TeDDS.sKnum) > 0 Or Lesson(TeDDS.sLL).optMASK = 1)) Then
                TeDDD.sLL = 0
                sTeTCRTClear(TeDDS)
                Exit Sub
            End If
        End If
        ' sLEN counts the entries in the selected list whose intJnum equals sjNUM. For example, a
        ' block whose number appears three times gives sLEN = 3.
        TeDDS.sLEN = 0
        ' sSJ was reset to 0 at the top, so the Sentaku list is counted unless it has been set to
        ' 1 since then.
        If TeDDS.sSJ = 1 Then
            For jj = 1 To JUGYO(TeDDS.sJJ).numMAX
                If TeDDS.sjNUM = JUGYO(TeDDS.sJJ).intJnum(jj) Then
                    TeDDS.sLEN = TeDDS.sLEN + 1
                End If
            Next jj
        Else
            For jj = 1 To Sentaku(TeDDS.sJJ).numMAX
                If TeDDS.sjNUM = Sentaku(TeDDS.sJJ).intJnum(jj) Then
                    TeDDS.sLEN = TeDDS.sLEN + 1
                End If
            Next jj
        End If
        ' TeMigi gets the new length directly, because TeDDS is not cloned again after this point.
        TeMigi.sLEN = TeDDS.sLEN
        If TeDDS.sLEN = 0 Then TeDDS.sLEN = TeDDS.sLEN
        ' For a block of several hours pressed away from the piece numbered sjNUM, the hour moves
        ' by sjNUM - sKnum. For example, sHH = 5 with sjNUM = 1 and sKnum = 3 gives 5 + 1 - 3 = 3.
        If TeDDS.sLEN > 1 And (TeDDS.sjNUM <> TeDDS.sKnum) Then
            TeDDS.sHH = TeDDS.sHH + TeDDS.sjNUM - TeDDS.sKnum
            ' The hour is clamped at 0 so the grid index cannot go negative.
            If TeDDS.sHH < 0 Then TeDDS.sHH = 0 '左上
            TeMigi.sHH = TeDDS.sHH
            ' When Shift holds the 0 or 1 stored above, sKnum is aligned to sjNUM in both records,
            ' so TeDDS and TeMigi keep the same hour and piece number.
            If TeDDS.Shift <= 1 Then
                TeDDS.sKnum = TeDDS.sjNUM
                TeMigi.sKnum = TeDDS.sjNUM
            End If
        End If
    End Sub
End Class

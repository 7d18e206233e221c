' Tracks the pointer over the grid image drawn in Pic1. Each move turns the pixel position into a
' column and row cell index and keeps the cell's column and row markers drawn under the pointer.
' When the left button is held over a drag source in TeDDS, the move starts a drag instead: it
' copies TeDDS into TEACHTeNA, calls STeianGONext, redraws the grid and may scroll Hbar. Otherwise
' it builds a tooltip for the hovered day/hour cell from the schedule tables of the row's kind.
' HeaderOfGx and HeaderOFGy are shared with LocationPointerDeltete and hold the marked column and
' row, with 0 meaning none.
Option Strict Off
Option Explicit On

Partial Public Class frmTenav3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Erases both pointer markers and refreshes Pic1. It does nothing when neither marker is set,
    ''' so repeated calls cost nothing.
    ''' </summary>
    Private Sub LocationPointerDeltete()
        Using g As Graphics = Graphics.FromImage(Pic1.Image)
            If HeaderOfGx > 0 OrElse HeaderOFGy > 0 Then
                ' The stored indices are copied and zeroed before Disp1 runs, so the marker state
                ' is already cleared while the old column (row 0) and old row (column 0) are
                ' redrawn.
                Dim myxxGx As Integer = HeaderOfGx, myxxGy As Integer = HeaderOFGy
                HeaderOfGx = 0
                HeaderOFGy = 0
                Disp1(myxxGx, 0, 0, g)
                Disp1(0, myxxGy, 0, g)
                Pic1.Refresh()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Leaving the picture removes the markers, so no column or row stays marked with the pointer
    ''' gone.
    ''' </summary>
    Private Sub Pic1_MouseLeave(eventSender As Object, eventArgs As EventArgs) Handles Pic1.MouseLeave
        Call LocationPointerDeltete()
    End Sub

    Private Sub Pic1_MouseMove(eventSender As System.Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic1.MouseMove
        ' Re-entrancy guard kept across calls. It is set before the work starts, and every path
        ' that follows clears it again. A nested MouseMove raised by Application.DoEvents inside
        ' this handler therefore exits at once.
        Static FROMSTART As Boolean

        ' MouseButtons.Left is &H100000, so left alone gives 1, right alone gives 2 and left plus
        ' right gives 3. Only the value 1 starts a drag further down.
        Dim BUTTON As Integer = MouseButtons \ &H100000
        ' CInt(True) is -1 in VB, so Abs turns the Shift test into 1 or 0.
        Dim Shift As Integer = Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim Index As Integer = eventSender.Tag
        ' A disabled form and a running handler both return before the guard is touched, so the
        ' guard stays as it was.
        If Not Me.Enabled Then Exit Sub
        If FROMSTART Then Exit Sub
        ' A pointer above the picture releases mouse capture and leaves before the guard is set.
        If Y < 0 Then
            Pic1.Capture = False 'Capture解除
            Exit Sub
        Else
            FROMSTART = True
        End If
        ' From here on, a failing statement is skipped and the next one runs. The guard resets at
        ' the ends of the branches below are therefore still reached.
        On Error Resume Next
        '
        TeDDS.Shift = Shift
        Dim sX24 As Single = curOptLesxM, sY24 As Single = curOptLesyM
        Dim JNO As Integer = 1
        ' Cell index is pixel divided by cell size, truncated. X=130 with Xdiff=40 gives column 3.
        ' Negative X is clamped to 0. Y needs no clamp because Y<0 has already returned.
        curOptLesxM = Int(X / Xdiff)
        If curOptLesxM < 0 Then curOptLesxM = 0
        curOptLesyM = Int(Y / Ydiff)
        ' VB's True is -1, so this yields curOptLesyMS+Ystart-1 when curOptLesyMS is nonzero, and
        ' 0 otherwise. curOptLesyMS=3 with Ystart=2 gives 4.
        Dim myYstart As Integer = ((1 - curOptLesyMS - Ystart) * (curOptLesyMS <> 0))
        ' With no image there is nothing to draw on, so only ClsP and DoEvents run, and the guard
        ' is cleared here.
        If (Pic1.Image Is Nothing) Then
            ClsP(Pic1)
            Application.DoEvents()
            FROMSTART = False
        Else
            ' This Graphics is not in a Using block. It is disposed by hand on both exits below
            ' (157 and 340).
            Dim g As Graphics = Graphics.FromImage(Pic1.Image)
            Dim GxChange As Boolean
            ' Markers move only inside the body of the grid. Column 0 or row 0 leaves the current
            ' markers as they are.
            If (curOptLesxM > 0) AndAlso (curOptLesyM > 0) Then
                GxChange = False
                ' A marker that no longer matches the pointer's cell is cleared and redrawn first.
                ' For a move from column 3 to column 4 in the same row, column 3 is erased here,
                ' column 4 is drawn at 71, and the row is not touched.
                If (HeaderOfGx > 0) AndAlso (HeaderOfGx <> curOptLesxM) Then
                    Dim myxxGx As Integer = HeaderOfGx
                    HeaderOfGx = 0
                    Disp1(myxxGx, 0, 0, g)
                    GxChange = True
                End If
                If (HeaderOFGy > 0) AndAlso (HeaderOFGy <> curOptLesyM) Then
                    Dim myxxGy As Integer = HeaderOFGy
                    HeaderOFGy = 0
                    Disp1(0, myxxGy, 0, g)
                    GxChange = True
                End If
                ' A zero marker, either never set or cleared just above, takes the pointer's
                ' current cell and is drawn.
                If (HeaderOfGx = 0) Then
                    HeaderOfGx = curOptLesxM
                    Disp1(HeaderOfGx, 0, 0, g)
                    GxChange = True
                End If
                If (HeaderOFGy = 0) Then
                    HeaderOFGy = curOptLesyM
                    Disp1(0, HeaderOFGy, 0, g)
                    GxChange = True
                End If
                ' Refresh only with no button held and only when something was redrawn. During a
                ' drag the drag branch refreshes instead.
                If (eventArgs.Button = 0) AndAlso (GxChange = True) Then
                    Pic1.Refresh()
                End If
            End If
            '画像のDRAG&DROP
            If (TeDDS.sCC <> 0) And (TeDDS.sLL <> 0) And (BUTTON = 1) Then
                ' The drag starts on any of these: the pointer is in a different cell than
                ' curOptLesxMS/curOptLesyMS, it is within Xdiff/1.2 or Ydiff/1.2 of the right or
                ' bottom edge, or it has moved more than 10 px (Manhattan distance) from Xon/Yon.
                ' For example, Xon=100, Yon=50 and X=106, Y=55 gives 11, which is enough.
                If (curOptLesxM <> curOptLesxMS) Or (curOptLesyM <> curOptLesyMS) Or (X > Pic1.Width - Xdiff / 1.2) Or (Y > Pic1.Height - Ydiff / 1.2) Or (Math.Abs(Xon - X) + Math.Abs(Yon - Y) > (10)) Then
                    Cursor.Current = PictIcnDrg
                    ' The source day and hour come from TeDDS. The destination day and hour are
                    ' zeroed before the hand-off to STeianGONext.
                    TeachTeNaMode = 2
                    TEACHTeNA.intSJ = TeDDS.sSJ
                    TEACHTeNA.intNum = TeDDS.sJJ
                    TEACHTeNA.intJnum = TeDDS.sjNUM
                    TEACHTeNA.intKnum = TeDDS.sKnum
                    TEACHTeNA.intLEN = TeDDS.sLEN
                    TEACHTeNA.intSDD = TeDDS.sDD
                    TEACHTeNA.intSHH = TeDDS.sHH
                    TEACHTeNA.intDDD = 0
                    TEACHTeNA.intDHH = 0
                    ' gintSIKO is forced to 1 only for STeianGONext and then put back. Under On Error
                    ' Resume Next the restore runs even if STeianGONext fails.
                    Dim DDSfg0 As Integer = gintSIKO
                    gintSIKO = 1
                    Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                    gintSIKO = DDSfg0
                    Dim myy As Integer
                    ' Every column 0..XMAX of row myYstart is redrawn for each of the four sCRLT
                    ' kinds. The extra loops for sSJ=2 run intCRLTMAX more times. Kind 2 with
                    ' gSPFlgDG=5 also redraws every row, using the fRGuide value as Disp1's third
                    ' argument.
                    For myx = 0 To XMAX
                        If TeDDS.sCRLT = 4 Then 'クラス
                            Call Disp1(myx, myYstart, 0, g)
                            If TeDDS.sSJ = 2 Then '選択授業なら
                                For ik2 = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                    Call Disp1(myx, myYstart, 0, g)
                                Next
                            End If
                        ElseIf TeDDS.sCRLT = 1 Then '先生
                            Call Disp1(myx, myYstart, 0, g)
                            If TeDDS.sSJ = 2 Then '選択授業なら
                                For ik2 = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                    Call Disp1(myx, myYstart, 0, g)
                                Next
                            End If
                        ElseIf TeDDS.sCRLT = 3 Then
                            Call Disp1(myx, myYstart, 0, g)
                            If TeDDS.sSJ = 2 Then '選択授業なら
                                For ik2 = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                    Call Disp1(myx, myYstart, 0, g)
                                Next
                            End If
                        ElseIf TeDDS.sCRLT = 2 Then
                            Call Disp1(myx, myYstart, 0, g)
                            If TeDDS.sSJ = 2 Then '選択授業なら
                                For ik2 = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                    Call Disp1(myx, myYstart, 0, g)
                                Next
                            End If
                            If gSPFlgDG = 5 Then
                                For myy = 1 To YMAX
                                    Disp1(myx, myy, fRGuide(myx, myy, TeDDS.sSJ, TeDDS.sJJ), g)
                                Next
                            End If
                        End If
                    Next
                    ' Edge scrolling only applies while gintJyugyo or gintSJyugyo is nonzero.
                    ' IntDRAGMOVE counts left-button moves at an edge, and scrolling waits until
                    ' the count exceeds 2. Starting at 0, the first three edge moves raise it to 3
                    ' through the last branch. The fourth scrolls one step and resets the count,
                    ' so one step happens every four moves.
                    If Not (gintJyugyo = 0 And gintSJyugyo = 0) Then
                        ' Pic1.Right is Left plus Width, so this means X > Width - 0.6*Xdiff. With
                        ' a width of 800 and Xdiff=40, that is X > 776. Scrolling right also needs
                        ' Value+LargeChange to stay within Maximum.
                        If (IntDRAGMOVE > 2) AndAlso (eventArgs.Button = Windows.Forms.MouseButtons.Left) AndAlso (X + Xdiff * 0.6F + Pic1.Left > Pic1.Right) AndAlso Not ((Hbar.Value + Hbar.LargeChange) > Hbar.Maximum) Then
                            Hbar.Value += 1
                            Call subXDisp()
                            Pic1.Refresh()
                            IntDRAGMOVE = 0
                        ElseIf (IntDRAGMOVE > 2) AndAlso (eventArgs.Button = Windows.Forms.MouseButtons.Left) AndAlso (X < Xdiff * 1.6F) AndAlso Not ((Hbar.Value - 1) < Hbar.Minimum) Then
                            Hbar.Value -= 1
                            Call subXDisp()
                            Pic1.Refresh()
                            IntDRAGMOVE = 0
                        ElseIf ((eventArgs.Button = Windows.Forms.MouseButtons.Left) AndAlso (X + Xdiff * 0.6F + Pic1.Left > Pic1.Right) AndAlso Not ((Hbar.Value + Hbar.LargeChange) > Hbar.Maximum)) OrElse ((eventArgs.Button = Windows.Forms.MouseButtons.Left) AndAlso (X < Xdiff * 1.6F) AndAlso Not ((Hbar.Value - 1) < Hbar.Minimum)) Then
                            IntDRAGMOVE += 1
                        End If
                    End If
                    g.Dispose()
                    FROMSTART = False
                    ' The drag path returns here, so no tooltip is built while dragging.
                    Exit Sub
                End If
            ElseIf (TeDDS.sCC = 0 And TeDDS.sTT = 0) Or (TeDDS.sTC = 2) Then
            End If
            ' The column maps to a day and hour through intNarabiD/intNarabiH at
            ' curOptLesxM+Xstart-1, or at 0 for column 0. Column 3 with Xstart=5 reads entry 7.
            Dim Day As Integer = intNarabiD((1 - curOptLesxM - Xstart) * (curOptLesxM <> 0))
            Dim Hour As Integer = intNarabiH((1 - curOptLesxM - Xstart) * (curOptLesxM <> 0))
            Dim YvalueV As Integer = ((1 - curOptLesyM - Ystart) * (curOptLesyM <> 0))
            ' Out-of-range rows fall back to entry 1, so the TenatblVI lookups below always have
            ' an index inside the array.
            If (YvalueV < 1) OrElse (YvalueV > TenatblVI.Length - 1) Then YvalueV = 1
            Dim YvalueVS As Integer = YvalueV
            Dim CLS As Integer, ROO As Integer, LES As Integer, TEC As Integer
            Dim subTT1 As Integer, subTT2 As Integer, subTT3 As Integer, subTT4 As Integer
            Dim JCount As Integer, JSkip As Integer, YL As Integer
            Dim SeList As String
            ' The row's crltV kind (4, 1, 2 or 3) picks the schedule table, the count limit and
            ' the index the names are taken from. A crltNumV above that limit gets an empty
            ' tooltip.
            If TenatblVI(YvalueV).crltV = 4 Then 'クラス
                CLS = TenatblVI(YvalueV).crltNumV
                If CLS <= gintTeach Then

                    ' When more than one entry shares the slot, a suffix with the extra count is
                    ' appended. intNum(0)=3 adds "、ほか2".
                    If (InTeach2020(CLS).DDHH(Day)(Hour).intNum(0) > 1) Then SeList = ("、ほか" & InTeach2020(CLS).DDHH(Day)(Hour).intNum(0) - 1) Else SeList = ""
                    ' An intHOPT(1) of 0 gets no lesson text. The day-0 column shows fstrTTOpt,
                    ' and other columns show a fixed label only when iNM holds 90.
                    If InTeach2020(CLS).DDHH(Day)(Hour).intHOPT(1) = 0 Then
                        ToolTip1.SetToolTip(Pic1, "")
                        If (Day = 0) Then
                            ToolTip1.SetToolTip(Pic1, fstrTTOpt(CLS))
                        Else
                            If (Teach(CLS).iOPT.iNM(Day, Hour) = 90) Then
                                ToolTip1.SetToolTip(Pic1, "先生禁制")
                            End If
                        End If
                    Else
                        ' Below 29, the check and the names go through subTT3 and Lesson. At 29 or
                        ' above, they go through subTT4, with the Sentaku name and the lesson in
                        ' parentheses. In both cases the subTT values are read after subiCTNSet
                        ' returns.
                        If (InTeach2020(CLS).DDHH(Day)(Hour).intHOPT(1) < 29) Then
                            Call subiCTNSet(InTeach2020(CLS).DDHH(Day)(Hour), InTeach2020(CLS).DDHH(Day)(Hour), 1, YvalueVS, subTT1, subTT2, CLS, subTT3, subTT4)
                            If (subTT3 > 0) Then
                                ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(CLS).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(YvalueVS).strName) & "、科目:" & Trim(Lesson(subTT2).strName) & "、教室:" & Trim(Room(subTT1).strName) & SeList)
                            Else
                                ToolTip1.SetToolTip(Pic1, "")
                            End If
                        Else
                            Call subiCTNSet(InTeach2020(CLS).DDHH(Day)(Hour), InTeach2020(CLS).DDHH(Day)(Hour), 1, YvalueVS, subTT1, subTT2, CLS, subTT3, subTT4)
                            If (subTT4 > 0) Then
                                ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(CLS).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(YvalueVS).strName) & "、科目:" & Trim(Sentaku(subTT4).strName) & "(" & Trim(Lesson(subTT2).strName) & ")、教室:" & Trim(Room(subTT1).strName) & SeList)
                            Else
                                ToolTip1.SetToolTip(Pic1, "")
                            End If
                        End If
                    End If
                Else
                    ToolTip1.SetToolTip(Pic1, "")
                End If
            ElseIf TenatblVI(YvalueV).crltV = 1 Then
                CLS = TenatblVI(YvalueV).crltNumV
                TEC = TenatblVI(YvalueV).crltNumV
                If TEC <= gintClass Then
                    ' Same layout as the branch above, but using InClass2020, gintClass and
                    ' fstrCCOpt. After subiCTNSet, YvalueV indexes Teach while TEC indexes
                    ' Class_Renamed.
                    If (InClass2020(TEC).DDHH(Day)(Hour).intNum(0) > 1) Then SeList = ("、ほか" & InClass2020(TEC).DDHH(Day)(Hour).intNum(0) - 1) Else SeList = ""
                    If InClass2020(TEC).DDHH(Day)(Hour).intHOPT(1) = 0 Then
                        ToolTip1.SetToolTip(Pic1, "")
                        If (Day = 0) Then
                            ToolTip1.SetToolTip(Pic1, fstrCCOpt(TEC))
                        Else
                            ' This branch labels a slot whose iNM is 0, where the branch above
                            ' keys on 90.
                            If (Class_Renamed(TEC).iOPT.iNM(Day, Hour) = 0) Then
                                ToolTip1.SetToolTip(Pic1, "授業なし")
                            End If
                        End If
                    Else
                        If (InClass2020(TEC).DDHH(Day)(Hour).intHOPT(1) < 29) Then
                            Call subiCTNSet(InClass2020(TEC).DDHH(Day)(Hour), InClass2020(TEC).DDHH(Day)(Hour), 3, TEC, subTT1, subTT2, YvalueV, subTT3, subTT4)
                            If (subTT3 > 0) Then
                                ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(YvalueV).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(TEC).strName) & "、科目:" & Trim(Lesson(subTT2).strName) & "、教室:" & Trim(Room(subTT1).strName) & SeList)
                            Else
                                ToolTip1.SetToolTip(Pic1, "")
                            End If
                        Else
                            Call subiCTNSet(InClass2020(TEC).DDHH(Day)(Hour), InClass2020(TEC).DDHH(Day)(Hour), 3, TEC, subTT1, subTT2, YvalueV, subTT3, subTT4)
                            If (subTT4 > 0) Then
                                ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(YvalueV).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(TEC).strName) & "、科目:" & Trim(Sentaku(subTT4).strName) & "(" & Trim(Lesson(subTT2).strName) & ")、教室:" & Trim(Room(subTT1).strName) & SeList)
                            Else
                                ToolTip1.SetToolTip(Pic1, "")
                            End If
                        End If
                    End If
                Else
                    ToolTip1.SetToolTip(Pic1, "")
                End If
            ElseIf TenatblVI(YvalueV).crltV = 2 Then
                ROO = TenatblVI(YvalueV).crltNumV
                ' Only slot entry 1 is examined. The values from subiCTNSet are then overwritten
                ' by direct lookups below.
                JNO = 1
                If ROO <= gintRoom Then
                    If (InRoom2020(ROO).DDHH(Day)(Hour).intNum(0) > 1) Then SeList = ("、ほか" & InRoom2020(ROO).DDHH(Day)(Hour).intNum(0) - 1) Else SeList = ""
                    Call subiCTNSet(InRoom2020(ROO).DDHH(Day)(Hour), InRoom2020(ROO).DDHH(Day)(Hour), 4, YvalueVS, ROO, subTT2, YvalueV, subTT3, subTT4)
                    If (InRoom2020(ROO).DDHH(Day)(Hour).intHOPT(JNO) < 29) Then
                        ' Below 29, the entry's Jugyo record supplies class, room, lesson and
                        ' teacher from its CRLT(0).
                        subTT3 = InRoom2020(ROO).DDHH(Day)(Hour).intNum(JNO)
                        YvalueVS = Jugyo(subTT3).CRLT(0).intC
                        subTT1 = Jugyo(subTT3).CRLT(0).intR
                        subTT2 = Jugyo(subTT3).CRLT(0).intL
                        YvalueV = Jugyo(subTT3).CRLT(0).intT
                        subTT4 = 0
                        If subTT3 > 0 Then
                            ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(YvalueV).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(YvalueVS).strName) & "、科目:" & Trim(Lesson(subTT2).strName) & "、教室:" & Trim(Room(ROO).strName) & SeList)
                        Else
                            ToolTip1.SetToolTip(Pic1, "")
                        End If
                    Else
                        ' JSkip counts entries 1..JNO whose number differs from the elective in
                        ' entry JNO. The difference JCount-JSkip decides whether the
                        ' duplicate-entry step in the loop below applies.
                        subTT4 = InRoom2020(ROO).DDHH(Day)(Hour).intNum(JNO)
                        JCount = JNO
                        JSkip = 0
                        For YL = 1 To JNO
                            If InRoom2020(ROO).DDHH(Day)(Hour).intNum(YL) <> subTT4 Then JSkip = JSkip + 1
                        Next
                        ' Searches the elective's CRLT list for the first entry in this room whose
                        ' jFlg holds "○" at the intKnum position.
                        For YL = 1 To Sentaku(subTT4).intCRLTMAX
                            If JCount - JSkip > 1 AndAlso InRoom2020(ROO).DDHH(Day)(Hour).intJnum(JNO) = InRoom2020(ROO).DDHH(Day)(Hour).intJnum(JNO - 1) Then
                                JCount = JCount - 1
                            ElseIf ROO = Sentaku(subTT4).CRLT(YL).intR And Mid(Sentaku(subTT4).CRLT(YL).jFlg, InRoom2020(ROO).DDHH(Day)(Hour).intKnum(JNO), 1) = "○" Then
                                Exit For
                            End If
                        Next
                        ' With no match, the For loop leaves YL at intCRLTMAX+1. It is pulled back
                        ' to the last entry: with intCRLTMAX=4, YL goes from 5 to 4.
                        If YL > Sentaku(subTT4).intCRLTMAX Then YL = Sentaku(subTT4).intCRLTMAX
                        YvalueVS = Sentaku(subTT4).CRLT(YL).intC
                        ' ROO is replaced by the room of the chosen entry, and the tooltip names
                        ' that room.
                        ROO = Sentaku(subTT4).CRLT(YL).intR
                        subTT2 = Sentaku(subTT4).CRLT(YL).intL
                        YvalueV = Sentaku(subTT4).CRLT(YL).intT
                        subTT3 = 0
                        If subTT4 > 0 Then
                            ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(YvalueV).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(YvalueVS).strName) & "、科目:" & Trim(Sentaku(subTT4).strName) & "(" & Trim(Lesson(subTT2).strName) & ")、教室:" & Trim(Room(ROO).strName) & SeList)
                        Else
                            ToolTip1.SetToolTip(Pic1, "")
                        End If
                    End If
                Else
                    ToolTip1.SetToolTip(Pic1, "")
                End If
            ElseIf TenatblVI(YvalueV).crltV = 3 Then
                LES = TenatblVI(YvalueV).crltNumV
                ' Same procedure as the room branch, except the elective search matches on lesson
                ' (intL) instead of room.
                JNO = 1
                If LES <= gintLesson Then
                    If (InLesson2020(LES).DDHH(Day)(Hour).intNum(0) > 1) Then SeList = ("、ほか" & InLesson2020(LES).DDHH(Day)(Hour).intNum(0) - 1) Else SeList = ""
                    Call subiCTNSet(InLesson2020(LES).DDHH(Day)(Hour), InLesson2020(LES).DDHH(Day)(Hour), 2, YvalueVS, subTT1, LES, YvalueV, subTT3, subTT4)
                    If (InLesson2020(LES).DDHH(Day)(Hour).intHOPT(JNO) < 29) Then
                        subTT3 = InLesson2020(LES).DDHH(Day)(Hour).intNum(JNO)
                        YvalueVS = Jugyo(subTT3).CRLT(0).intC
                        subTT1 = Jugyo(subTT3).CRLT(0).intR
                        subTT2 = Jugyo(subTT3).CRLT(0).intL
                        YvalueV = Jugyo(subTT3).CRLT(0).intT
                        subTT4 = 0
                        If subTT3 > 0 Then
                            ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(YvalueV).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(YvalueVS).strName) & "、科目:" & Trim(Lesson(subTT2).strName) & "、教室:" & Trim(Room(subTT1).strName) & SeList)
                        Else
                            ToolTip1.SetToolTip(Pic1, "")
                        End If
                    Else
                        subTT4 = InLesson2020(LES).DDHH(Day)(Hour).intNum(JNO)
                        JCount = JNO
                        JSkip = 0
                        For YL = 1 To JNO
                            If InLesson2020(LES).DDHH(Day)(Hour).intNum(YL) <> subTT4 Then JSkip = JSkip + 1
                        Next
                        For YL = 1 To Sentaku(subTT4).intCRLTMAX
                            If JCount - JSkip > 1 AndAlso InLesson2020(LES).DDHH(Day)(Hour).intJnum(JNO) = InLesson2020(LES).DDHH(Day)(Hour).intJnum(JNO - 1) Then
                                JCount = JCount - 1
                            ElseIf LES = Sentaku(subTT4).CRLT(YL).intL And Mid(Sentaku(subTT4).CRLT(YL).jFlg, InLesson2020(LES).DDHH(Day)(Hour).intKnum(JNO), 1) = "○" Then
                                Exit For
                            End If
                        Next
                        ' No match falls back to the last CRLT entry, the same as in the room
                        ' branch.
                        If YL > Sentaku(subTT4).intCRLTMAX Then YL = Sentaku(subTT4).intCRLTMAX
                        YvalueVS = Sentaku(subTT4).CRLT(YL).intC
                        subTT1 = Sentaku(subTT4).CRLT(YL).intR
                        subTT2 = Sentaku(subTT4).CRLT(YL).intL
                        YvalueV = Sentaku(subTT4).CRLT(YL).intT
                        subTT3 = 0
                        If subTT4 > 0 Then
                            ToolTip1.SetToolTip(Pic1, "先生:" & Trim(Teach(YvalueV).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(YvalueVS).strName) & "、科目:" & Trim(Sentaku(subTT4).strName) & "(" & Trim(Lesson(subTT2).strName) & ")、教室:" & Trim(Room(subTT1).strName) & SeList)
                        Else
                            ToolTip1.SetToolTip(Pic1, "")
                        End If
                    End If
                Else
                    ToolTip1.SetToolTip(Pic1, "")
                End If
            End If
            ' And binds tighter than Or, so this reads (sCC=0 And sTT=0) Or sTC=2. Because the
            ' guard is still set, DoEvents cannot re-enter this handler.
            If TeDDS.sCC = 0 And TeDDS.sTT = 0 Or (TeDDS.sTC = 2) Then
                If gintOBIFLG <= 0 Then
                    Application.DoEvents()
                End If
            End If
            g.Dispose()
            ' Clearing the guard is the last step, so the next MouseMove is processed again.
            FROMSTART = False
        End If
    End Sub

End Class

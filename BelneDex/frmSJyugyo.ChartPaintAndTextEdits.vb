' Draws the selected entry Sentaku(SNo) as a grid of day-by-hour cells and handles edits to its
' row names and its two name fields, keeping window and column sizes between runs. Picture1_Paint
' starts each cell from the entry's own slot code. It then folds in the class, room, lesson and
' teacher codes of every related row, plus the 2020 override lists, to get one OPTNO per cell,
' which is passed through ClsO to PRcaMaker. Each edit handler compares the box with the stored
' value and, only when they differ, raises TesuCNT and ItteCount, sets gintUpdateFlg and calls
' sItteS or sItteJ before writing the new value. sSaveRegS and sGetRegS use the same scaling, so a
' size written by one is read back unchanged by the other.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Partial Public Class frmSJyugyo
    Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Repaints Picture1 from shared state (SNo, JCNO, gintDay, gintHour, Sentaku and the
	''' Class_Renamed, Room, Lesson and Teach tables). It does nothing visible when no entry is
	''' selected or the grid has no days, hours or related rows. Any exception is swallowed, and the
	''' Graphics object is always disposed.
	''' </summary>
	Public Sub Picture1_Paint(ByVal eventSender As System.Object)
		''実践モードの表示
        Dim i, j, k, m As Integer
        Dim ItteCnt As Integer
        Dim OPTNO, CRLTNO As Integer

        Dim x1 As Single = 0
        Dim y1 As Single = 0
        Dim x2 As Single = 0
        Dim y2 As Single = 0
        Dim xa1 As Single = 0
        Dim ya1 As Single = 0
        Dim xa2 As Single = 0
        Dim ya2 As Single = 0
        Dim sw As Single = 2
        Dim JCNO1, JCNO2 As Integer

        Dim grPicS As System.Drawing.Graphics


        Try
            ' JCNO - 7 indexes intJnum below, so JCNO is raised to at least 8 to make that index
            ' at least 1.
            If JCNO <= 7 Then
                JCNO = 8
            End If

            Call ClsP(Picture1)
            ' Drawing goes into the backing image; the Refresh at the end makes it visible.
            grPicS = Graphics.FromImage(Picture1.Image)
            If SNo > 0 Then
                If gintDay = 0 Or gintHour = 0 Then Exit Sub
                If Sentaku(SNo).intCRLTMAX = 0 Then Exit Sub
                ' CRLTNO here is the intJnum value of the selected column. JCNO1 and JCNO2 become
                ' the first and last of positions 1 to 32 holding that value. For example, with
                ' intJnum starting 1,1,2,2,2,3 and JCNO = 10, the index is 3 and the value is 2,
                ' so JCNO1 = 3 and JCNO2 = 5. These bounds limit the teacher check further down.
                CRLTNO = Sentaku(SNo).intJnum(JCNO - 7)
                JCNO1 = 0
                JCNO2 = 0
                For k = 1 To 32
                    If JCNO1 = 0 And CRLTNO = Sentaku(SNo).intJnum(k) Then
                        JCNO1 = k
                        Exit For
                    End If
                Next k
                For k = 32 To 1 Step -1
                    If JCNO2 = 0 And CRLTNO = Sentaku(SNo).intJnum(k) Then
                        JCNO2 = k
                        Exit For
                    End If
                Next k
                If MouseFlg = 0 Or MouseFlg = 1 Then
                End If

                Picture1.Visible = True
                ' x1 and y1 are the cell size, based on count + 1, while pXX and pYY are the pitch
                ' between cells, based on count × 0.98, so adjacent cells leave a gap. With a
                ' width of 700 and 6 days, x1 = 100 and pXX ≈ 114.33. Day 2 then starts at 114.33
                ' + 11.43 ≈ 125.77.
                x1 = Picture1.ClientRectangle.Width / (gintDay + 1)
                pXX = Picture1.ClientRectangle.Width / gintDay * 0.98
                y1 = Picture1.ClientRectangle.Height / (gintHour + 1)
                pYY = Picture1.ClientRectangle.Height / gintHour * 0.98
                For i = 1 To gintDay
                    xa1 = pXX * (i - 1) + pXX * 0.1
                    For j = 1 To gintHour
                        ya1 = pYY * (j - 1) + pYY * 0.1
                        ItteCnt = 0
                        ' The entry's own code is collapsed to a display code: 10 to 13 become 1,
                        ' 20 becomes 6, 21 to 23 become 62, and so on. Values not listed pass
                        ' through unchanged.
                        OPTNO = Sentaku(SNo).iOPT(i, j)
                        Select Case Sentaku(SNo).iOPT(i, j)
                            Case Is = 10
                                OPTNO = 1
                            Case Is = 11
                                OPTNO = 1
                            Case Is = 12
                                OPTNO = 1
                            Case Is = 13
                                OPTNO = 1
                            Case Is = 20
                                OPTNO = 6
                            Case Is = 21
                                OPTNO = 62
                            Case Is = 22
                                OPTNO = 62
                            Case Is = 23
                                OPTNO = 62
                            Case Is = 30
                                OPTNO = 3
                            Case Is = 31
                                OPTNO = 59
                            Case Is = 32
                                OPTNO = 59
                            Case Is = 33
                                OPTNO = 59
                            Case Is = 40
                                OPTNO = 4
                            Case Is = 41
                                OPTNO = 60
                            Case Is = 42
                                OPTNO = 60
                            Case Is = 43
                                OPTNO = 60
                            Case Is = 90
                                OPTNO = 41
                            Case Is = 91
                                OPTNO = 41
                            Case Is = 99
                                OPTNO = 49
                        End Select
                        ' ItteCnt is the first m whose day and hour pair equals this cell. It is
                        ' looked up only for codes below 90 with a positive OPTNO, and it stays 0
                        ' when nothing matches.
                        If Sentaku(SNo).iOPT(i, j) < 90 And OPTNO > 0 And Sentaku(SNo).numMAX > 0 Then
                            For m = 1 To Sentaku(SNo).numMAX
                                If i = Sentaku(SNo).intDnum(m) And j = Sentaku(SNo).intHnum(m) Then
                                    ItteCnt = m
                                    Exit For
                                End If
                            Next m
                        End If
                        ' Any related row whose class code here is 0, 90 or 99 clears OPTNO. That
                        ' row's 2020 class entries then turn a 1 or 9 into 30, 27 or 31, depending
                        ' on the range. Rows are processed in order, so a later row's clear can
                        ' undo an earlier row's override.
                        For CRLTNO = 1 To Sentaku(SNo).intCRLTMAX
                            Select Case Class_Renamed(Sentaku(SNo).CRLT(CRLTNO).intC).iOPT.iNM(i, j)
                                Case Is = 0
                                    OPTNO = 0
                                Case Is = 90
                                    OPTNO = 0
                                Case Is = 99
                                    OPTNO = 0
                            End Select

                            ''２０２０追加 クラスＣ上書き
                            If InClass2020(Sentaku(SNo).CRLT(CRLTNO).intC).DDHH(i)(j).intNum(0) > 0 Then
                                For k = 1 To InClass2020(Sentaku(SNo).CRLT(CRLTNO).intC).DDHH(i)(j).intNum(0)
                                    Select Case InClass2020(Sentaku(SNo).CRLT(CRLTNO).intC).DDHH(i)(j).intHOPT(k)
                                        Case 20 To 23
                                            If OPTNO = 1 Or OPTNO = 9 Then
                                                OPTNO = 30
                                            End If
                                        Case 30 To 33
                                            If OPTNO = 1 Or OPTNO = 9 Then
                                                OPTNO = 27
                                            End If
                                        Case 40 To 43
                                            If OPTNO = 1 Or OPTNO = 9 Then
                                                OPTNO = 31
                                            End If
                                    End Select
                                Next k
                            End If
                            ''２０２０追加 クラスＣ上書き
                        Next CRLTNO

                        ' Room codes 0, 90 and 99 clear the cell. This runs after all class rows,
                        ' so a blocked room wins over any class override.
                        For CRLTNO = 1 To Sentaku(SNo).intCRLTMAX
                            Select Case Room(Sentaku(SNo).CRLT(CRLTNO).intR).iOPT.iNM(i, j)
                                Case Is = 0
                                    OPTNO = 0
                                Case Is = 90
                                    OPTNO = 0
                                Case Is = 99
                                    OPTNO = 0
                            End Select
                        Next CRLTNO

                        ' A lesson code of 0 clears the cell. Lesson codes 90, 91 and 99 replace
                        ' any code from 1 to 49 with 33, leaving codes of 50 and above alone.
                        For CRLTNO = 1 To Sentaku(SNo).intCRLTMAX
                            Select Case Lesson(Sentaku(SNo).CRLT(CRLTNO).intL).iOPT.iNM(i, j)
                                Case Is = 0
                                    OPTNO = 0
                                Case 90, 91
                                    If OPTNO < 50 And OPTNO > 0 Then OPTNO = 33
                                Case Is = 99
                                    If OPTNO < 50 And OPTNO > 0 Then OPTNO = 33
                            End Select
                        Next CRLTNO

                        ' Teacher rules apply only to rows whose jFlg has "○" at one of positions
                        ' JCNO1 to JCNO2. They run once for each such position. For teacher codes
                        ' 90, 91 and 99, a code of 33 becomes 49, and anything other than 4 or 60
                        ' becomes 41.
                        For CRLTNO = 1 To Sentaku(SNo).intCRLTMAX
                            For m = JCNO1 To JCNO2
                                If Mid(Sentaku(SNo).CRLT(CRLTNO).jFlg, m, 1) = "○" Then
                                    Select Case Teach(Sentaku(SNo).CRLT(CRLTNO).intT).iOPT.iNM(i, j)
                                        Case Is = 0
                                            OPTNO = 0
                                        Case 90, 91
                                            If OPTNO = 33 Then
                                                OPTNO = 49
                                            Else
                                                If OPTNO <> 4 And OPTNO <> 60 Then
                                                    OPTNO = 41
                                                End If
                                            End If
                                        Case Is = 99
                                            If OPTNO = 33 Then
                                                OPTNO = 49
                                            Else
                                                If OPTNO <> 4 And OPTNO <> 60 Then
                                                    OPTNO = 41
                                                End If
                                            End If
                                    End Select

                                    ' The teacher's 2020 entries are applied in list order, so the
                                    ' result depends on that order. For example, a 10-13 entry
                                    ' turns 1 into 2, and a later 20-23 entry then turns that 2
                                    ' into 26.
                                    If InTeach2020(Sentaku(SNo).CRLT(CRLTNO).intT).DDHH(i)(j).intNum(0) > 0 Then
                                        For k = 1 To InTeach2020(Sentaku(SNo).CRLT(CRLTNO).intT).DDHH(i)(j).intNum(0)
                                            Select Case InTeach2020(Sentaku(SNo).CRLT(CRLTNO).intT).DDHH(i)(j).intHOPT(k)
                                                Case 10 To 13
                                                    If OPTNO = 1 Or OPTNO = 9 Or OPTNO = 33 Then
                                                        OPTNO = 2
                                                    End If
                                                Case 20 To 23
                                                    If OPTNO = 1 Or OPTNO = 2 Or OPTNO = 9 Or OPTNO = 33 Then
                                                        OPTNO = 26
                                                    End If
                                                Case 30 To 33
                                                    If OPTNO = 1 Or OPTNO = 9 Or OPTNO = 33 Then
                                                        OPTNO = 27
                                                    End If
                                                Case 40 To 43
                                                    If OPTNO = 1 Or OPTNO = 9 Or OPTNO = 33 Then
                                                        OPTNO = 28
                                                    End If
                                            End Select
                                        Next k
                                    End If
                                End If
                            Next m
                        Next CRLTNO

                        ' The final OPTNO chooses the cell's look through ClsO; the cell is x1 by
                        ' y1 at offset xa1, ya1.
                        PRcaMaker(ClsO(OPTNO), grPicS, xa1, ya1, x1, y1)
                        If ItteCnt > 0 Then
                            xa2 = xa1
                            ya2 = ya1
                            ' Cells matched at step ItteCnt show that number. The step equal to
                            ' the selected column (JCNO - 7) also gets an outline of width sw.
                            PSTRMaker(xa2, ya2, Picture1.Font, Picture1.ForeColor, grPicS, ItteCnt)
                            If JCNO - 7 = ItteCnt Then
                                PRLNMaker(grPicS, xa1, ya1, xa1 + x1, ya1 + y1, RGB(0, 128, 255), sw)
                            End If
                        End If
                    Next j
                Next i
                Picture1.Visible = True
                Picture1.Refresh()
            End If
        Catch ex As Exception
        Finally
            If grPicS IsNot Nothing Then grPicS.Dispose()
        End Try
	End Sub
	
	''' <summary>
	''' Enter commits the name through the same routine that runs when the box loses focus.
	''' </summary>
	Private Sub TextName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextName.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Select Case KeyAscii
			Case 13
                Call TextName_Leave(TextName, New System.EventArgs())
		End Select
	End Sub
	
	Private Sub TextName_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TextName.KeyUp
		Dim KeyCode As Integer = eventArgs.KeyValue
		Select Case KeyCode
			Case 13 ''Enterキー
				
			' Esc puts the stored name back before committing, so the leave routine finds no
			' difference and records no change.
			Case 27 ''ESCキー
				TextName.Text = Trim(Sentaku(SNo).JName(JNO))
                Call TextName_Leave(TextName, New System.EventArgs())
			Case 34
				KeyCode = 39
			Case -32408
				KeyCode = -32410
		End Select
		If KeyCode = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Commits the in-grid name editor for row JNO. It may add rows, then update the name, then
	''' possibly open the teacher combo, and it always ends with SenPrepare. Nothing happens while
	''' sFin is False.
	''' </summary>
	Private Sub TextName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextName.Leave
        Dim i As Integer
        Dim k As Integer
		Dim FLG As Integer
        Dim SSNO As Integer

        If sFin = False Then
            Exit Sub
        End If

        Try
            FLG = 0
            ' A row past intCRLTMAX is a new relation. sItteS records one undo step for the whole
            ' group before the count grows. Rows past the old maximum up to JNO are then marked
            ' "○" at positions 1 to numMAX; the old last row keeps its marks.
            If JNO > Sentaku(SNo).intCRLTMAX Then
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                FLG = 1
                gintUpdateFlg = 1
                Call sItteS(SNo)
                If JNO > Sentaku(SNo).intCRLTMAX Then
                    SSNO = Sentaku(SNo).intCRLTMAX
                    Sentaku(SNo).intCRLTMAX = JNO ''追加
                    For i = SSNO + 1 To Sentaku(SNo).intCRLTMAX
                        For k = 1 To Sentaku(SNo).numMAX
                            Mid(Sentaku(SNo).CRLT(i).jFlg, k, 1) = "○"
                        Next k
                    Next i
                End If
            End If
		    ' Names are compared after trimming, so a change in spaces alone is not counted. FLG =
		    ' 1 means the row-adding path has already counted this edit, so it is not counted
		    ' twice.
		    If Trim(TextName.Text) <> Trim(Sentaku(SNo).JName(JNO)) Then ''内容に相違
                If FLG = 0 Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    gintUpdateFlg = 1
                    Call sItteJ(JNO)
                End If
                ' The same cleaned text from fileinout.fstrCRcut is written to all three name
                ' fields, while the grid cell shows only the trimmed text.
                Sentaku(SNo).JName(JNO) = Trim(fileinout.fstrCRcut((TextName.Text), 0))
                Sentaku(SNo).JName1(JNO) = Trim(fileinout.fstrCRcut((TextName.Text), 0))
                Sentaku(SNo).JName2(JNO) = Trim(fileinout.fstrCRcut((TextName.Text), 0))
                SSNO = JNO
                grdSJyu.Item(1, JNO).Value = Trim(TextName.Text)
            End If
		    TextName.Visible = False
		    ' SSNO equals JNO only when the name was just changed. In that case, and only if the
		    ' row has no teacher and GrdFlg is 0, the teacher combo is placed over column 2 of
		    ' that row. It is preset to the previous row's teacher when that teacher is set.
		    If Sentaku(SNo).CRLT(JNO).intT = 0 And GrdFlg = 0 And JNO = SSNO Then
			    comboT.Top = grdSJyu.Top + grdSJyu.GetCellDisplayRectangle(2, JNO, False).Top
			    comboT.Left = grdSJyu.Left + grdSJyu.GetCellDisplayRectangle(2, JNO, False).Left
                comboT.Visible = True
                If JNO > 1 Then
                    If Sentaku(SNo).CRLT(JNO - 1).intT > 0 Then
                        comboT.SelectedIndex = Sentaku(SNo).CRLT(JNO - 1).intT
                    End If
                Else
                    If Sentaku(SNo).CRLT(JNO).intT > 0 Then
                        comboT.SelectedIndex = Sentaku(SNo).CRLT(JNO).intT
                    End If
                End If

                comboT.Focus()
            Else
                If GrdFlg = 0 Then
				    grdSJyu.Focus()
			    End If
		    End If
            ' SenPrepare runs after every commit, whether or not anything changed.
            Call SenPrepare()
        Catch ex As Exception
        End Try
	End Sub
    ''' <summary>
    ''' Sizes are stored as 15 × pixels × GSngSysFntHRatio, and sGetRegS reverses this. For example,
    ''' a width of 600 at ratio 1 is stored as 9000 and read back as 9000 / 15 / 1 = 600. Column 0
    ''' is always stored as 0, and column 7 is not stored.
    ''' </summary>
    Private Sub sSaveRegS()
        SaveSetting("belneDexT", "SSIZE", "MeW", CStr(15 * (Me.Width * GSngSysFntHRatio)))
        SaveSetting("belneDexT", "SSIZE", "MeH", CStr(15 * (Me.Height * GSngSysFntHRatio)))
        SaveSetting("belneDexT", "SSIZE", "COLW00", "0")
        SaveSetting("belneDexT", "SSIZE", "COLW01", CStr(15 * (grdSJyu.Columns(1).Width * GSngSysFntHRatio)))
        SaveSetting("belneDexT", "SSIZE", "COLW02", CStr(15 * (grdSJyu.Columns(2).Width * GSngSysFntHRatio)))
        SaveSetting("belneDexT", "SSIZE", "COLW03", CStr(15 * (grdSJyu.Columns(3).Width * GSngSysFntHRatio)))
        SaveSetting("belneDexT", "SSIZE", "COLW04", CStr(15 * (grdSJyu.Columns(4).Width * GSngSysFntHRatio)))
        SaveSetting("belneDexT", "SSIZE", "COLW05", CStr(15 * (grdSJyu.Columns(5).Width * GSngSysFntHRatio)))
        SaveSetting("belneDexT", "SSIZE", "COLW06", CStr(15 * (grdSJyu.Columns(6).Width * GSngSysFntHRatio)))
        ' Columns 8 to 39 use the keys COLW08 to COLW39, which match the loop in sGetRegS.
        For i As Integer = 8 To 39
            SaveSetting("belneDexT", "SSIZE", "COLW" & String.Format("{0:00}", i), CStr(15 * (grdSJyu.Columns(i).Width * GSngSysFntHRatio)))

        Next i
    End Sub
    Private Sub sGetRegS()
        ' When nothing is stored, the width defaults to 7900 stored units. If the stored value
        ' gives less than 7900 units, the width becomes 527, and 527 × 15 = 7905 clears that
        ' threshold.
        Me.Width = 1 / 15 * CSng(GetSetting("belneDexT", "SSIZE", "MeW", 7900)) / GSngSysFntHRatio
        If (15 * Me.Width) < 7900 Then Me.Width = 527
        ' The height defaults to the current height. It is raised to 380 / ratio when 15 × Height
        ' is below 4000 / ratio.
        Me.Height = 1 / 15 * CSng(GetSetting("belneDexT", "SSIZE", "MeH", 15 * Me.Height)) / GSngSysFntHRatio
        If 15 * Me.Height < 4000 / GSngSysFntHRatio Then Me.Height = 380.0 / GSngSysFntHRatio
        ' The hidden column's stored width is 0; a width below MinimumWidth throws under Mono.
        grdSJyu.Columns(0).Width = Math.Max(grdSJyu.Columns(0).MinimumWidth, 1 / 15 * CSng(GetSetting("belneDexT", "SSIZE", "COLW00", 0)) / GSngSysFntHRatio)
        grdSJyu.Columns(0).Visible = False
        grdSJyu.Columns(1).Width = 1 / 15 * CSng(GetSetting("belneDexT", "SSIZE", "COLW01", 980)) / GSngSysFntHRatio    ''振り分け順序
        grdSJyu.Columns(2).Width = 1 / 15 * CSng(GetSetting("belneDexT", "SSIZE", "COLW02", 1080)) / GSngSysFntHRatio   ''授業名称
        grdSJyu.Columns(3).Width = 1 / 15 * CSng(GetSetting("belneDexT", "SSIZE", "COLW03", 1080)) / GSngSysFntHRatio   ''授業略称
        grdSJyu.Columns(4).Width = 1 / 15 * CSng(GetSetting("belneDexT", "SSIZE", "COLW04", 900)) / GSngSysFntHRatio    ''教師名
        grdSJyu.Columns(5).Width = 1 / 15 * CSng(GetSetting("belneDexT", "SSIZE", "COLW05", 900)) / GSngSysFntHRatio    ''授業回数
        grdSJyu.Columns(6).Width = 1 / 15 * CSng(GetSetting("belneDexT", "SSIZE", "COLW06", 460)) / GSngSysFntHRatio    ''関連授業先頭

        For i As Integer = 8 To 39
            ' The default of 250 gives about 16.7 pixels at ratio 1, below the 23 floor, so a new
            ' install gets 23. Any stored width outside 23 to 60 (each divided by the ratio) is
            ' reset to 23 / ratio.
            grdSJyu.Columns(i).Width = 1 / 15 * CSng(GetSetting("belneDexT", "SSIZE", "COLW" & String.Format("{0:00}", i), 250)) / GSngSysFntHRatio ''関連授業
            If grdSJyu.Columns(i).Width < 23 / GSngSysFntHRatio Or grdSJyu.Columns(i).Width > 60 / GSngSysFntHRatio Then grdSJyu.Columns(i).Width = 23 / GSngSysFntHRatio
        Next i
    End Sub


    ''' <summary>
    ''' Enter sets the character to 0 and marks the key handled, so no character is inserted. It
    ''' then commits. Esc restores strName1 before committing, so nothing is counted. A double quote
    ''' (34) is typed as a single quote (39), because the changed code is written back to KeyChar.
    ''' </summary>
    Private Sub TextRY1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextRY1.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case 13
                KeyAscii = 0
                Call TextRY1_Leave(TextRY1, New System.EventArgs())
            Case 27
                TextRY1.Text = Sentaku(SNo).strName1
                Call TextRY1_Leave(TextRY1, New System.EventArgs())
            Case 34
                KeyAscii = 39
            Case -32408
                KeyAscii = -32410
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' This can run twice for one edit, once from Enter and again when focus moves. The second call
    ''' finds the text equal to strName1 and records nothing. Focus then moves to TextRY2, so Enter
    ''' steps to the next field.
    ''' </summary>
    Private Sub TextRY1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextRY1.Leave
        If TextRY1.Text <> Sentaku(SNo).strName1 Then '新しい内容
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            gintUpdateFlg = 1
            Call sItteS(SNo)
            Sentaku(SNo).strName1 = TextRY1.Text
        End If
        TextRY2.Focus()
    End Sub

    ''' <summary>
    ''' Works like TextRY1_KeyPress but for strName2; Esc restores that field.
    ''' </summary>
    Private Sub TextRY2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextRY2.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case 13
                KeyAscii = 0
                Call TextRY2_Leave(TextRY2, New System.EventArgs())
            Case 27
                TextRY2.Text = Sentaku(SNo).strName2
                Call TextRY2_Leave(TextRY2, New System.EventArgs())
            Case 34
                KeyAscii = 39
            Case -32408
                KeyAscii = -32410
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same compare-then-record rule as TextRY1_Leave, applied to strName2. It does not move focus
    ''' afterwards.
    ''' </summary>
    Private Sub TextRY2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextRY2.Leave
        If TextRY2.Text <> Sentaku(SNo).strName2 Then '新しい内容
            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1
            gintUpdateFlg = 1
            Call sItteS(SNo)
            Sentaku(SNo).strName2 = TextRY2.Text
        End If
    End Sub

End Class

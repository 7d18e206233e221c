' Lets the user edit lessons in the grid grdJyu, which shows one lesson per row below a hidden row
' 0. Pop-up combo boxes change the class, subject, room, teacher or slot count of lesson JNO in
' Define.JUGYO. Each combo commits when it loses focus or on Enter, and reverts on Esc. A change
' follows one path: when sFin is set it bumps the counters and calls sItteJ, then it calls
' sJchange with a kind code, writes the stored field and the grid cell, and hides the combo. Every
' editor then calls sJSSETALL(False) and sfrmPaintALL, and subJCount shows teacher and class load
' figures in the lblT and lblC label pairs.
Option Strict Off
Option Explicit On
Partial Public Class frmJyugyo
	Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナーで必要です。"
    Public WithEvents Command11 As System.Windows.Forms.Button
    Public WithEvents _Command4_2 As System.Windows.Forms.Button
    Public WithEvents _Command4_1 As System.Windows.Forms.Button
    Public WithEvents _Command4_0 As System.Windows.Forms.Button
    ''' <summary>
    ''' The editors below write these columns: 0 is blanked on every change, 2 holds the teacher, 3
    ''' the subject, 4 the class, 5 the room, and the cell in column 6 is where the slot-count combo
    ''' is placed.
    ''' </summary>
    Public WithEvents grdJyu As DBDataGridView
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents Panel3 As System.Windows.Forms.Panel
    Public WithEvents JyuNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuID As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuTeaName As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuLesName As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuClaName As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuRomName As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuTanISu As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues１ As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues32 As System.Windows.Forms.DataGridViewTextBoxColumn
#End Region

#Region "Singleton instance"
	Private Shared _instance As frmJyugyo
	''' <summary>
	''' Returns the same form until it is disposed, then builds a new one, so closing the window and
	''' asking again gives a fresh form with none of the old state.
	''' </summary>
	Public Shared ReadOnly Property Instance() As frmJyugyo
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed() Then
				_instance = New frmJyugyo
			End If
			Return _instance
		End Get
	End Property
#End Region

	''' <summary>
	''' Fills the teacher labels lblT and the class labels lblC for lesson JJ, using only the first
	''' CRLT entry of that lesson.
	''' </summary>
	Public Sub subJCount(ByRef JJ As Integer)

		Dim I As Integer

		Dim CL, CT As Integer
		Dim intK, intC, intL As Integer
		Dim intC2, intK2 As Integer
		Dim MSG As Integer
		Dim spCL, spTE As Integer

		CL = Define.JUGYO(JJ).CRLT(0).intC
		CT = Define.JUGYO(JJ).CRLT(0).intT

		' fTJcheck gets the teacher index, and the label text below shows whatever it leaves in
		' intK and intL; a result above zero marks the teacher in red.
		MSG = AIgogo.fTJcheck(CT, intK, intC, intL, spTE)

		If MSG > 0 Then
			' OLE color 255 is pure red, since OLE colors store blue, green, red from high byte to
			' low byte.
			lblT(0).ForeColor = System.Drawing.ColorTranslator.FromOle(255)
		Else
			' Values with the high bit set are OLE system colors, so the label returns to the
			' normal system text color rather than a fixed one.
			lblT(0).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
		End If

		' The range check keeps Teach from being indexed with 0 or past gintTeach; an unset
		' teacher gives an empty label.
		If CT <= Define.gintTeach And CT > 0 Then
			lblT(0).Text = Trim(Define.Teach(CT).strName) & "先生の授業"
		Else
			lblT(0).Text = ""
		End If
		lblT(1).Text = intK & " / " & intL

		MSG = AIgogo.fCJcheck(CL, intC2, I, intK2, spCL)

		If MSG > 0 Then
			lblC(0).ForeColor = System.Drawing.ColorTranslator.FromOle(255)
		Else
			lblC(0).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
		End If

		If CL <= Define.gintClass And CL > 0 Then
			lblC(0).Text = Trim(Define.Class_Renamed(CL).strName) & " の授業"
		Else
			lblC(0).Text = ""
		End If
		lblC(1).Text = intC2 & " / " & intK2

	End Sub

	''' <summary>
	''' Adds a grid row for a new lesson and clears the marker column of every visible row.
	''' </summary>
	Public Sub grdjyu_INS()

		' The grid is disabled while rows are added and cells rewritten, then enabled again at the
		' end.
		grdJyu.Enabled = False

		grdJyu.RowCount = grdJyu.RowCount + 1
		' Row 0 has no lesson, because lessons are numbered from 1, so it is hidden again after
		' each resize.
		grdJyu.Rows(0).Visible = False

		Dim I As Integer

		For I = 1 To grdJyu.RowCount - 1
			grdJyu(0, I).Value = ""
		Next I


		' bakR is only recounted when it still names an existing lesson, so the label update never
		' reads past gintJyugyo.
		If bakR <= Define.gintJyugyo Then
			Call subJCount(bakR)
		End If

		grdJyu.Enabled = True

	End Sub

	''' <summary>
	''' Net effect is one row fewer. Shrinking by two and growing by one means the last row is
	''' created anew instead of kept.
	''' </summary>
	Public Sub grdjyu_DEL()

		grdJyu.RowCount = grdJyu.RowCount - 2
		grdJyu.RowCount = grdJyu.RowCount + 1
		grdJyu.Rows(0).Visible = False


	End Sub


	''' <summary>
	''' Blanks only the marker column of row i, for example after a paste into that row.
	''' </summary>
	Public Sub grdjyu_PASTE(ByVal i As Integer)

		grdJyu.Enabled = False
		grdJyu(0, i).Value = ""
		grdJyu.Enabled = True


	End Sub


	Public Sub grdJyu_ALL()

		' For example, gintJyugyo = 10 gives 11 rows, then 12: hidden row 0, lessons 1 to 10, and
		' one extra row at the end that is created fresh.
		grdJyu.RowCount = Define.gintJyugyo + 1
		grdJyu.RowCount = Define.gintJyugyo + 2

		Dim I As Integer

		For I = 1 To grdJyu.RowCount - 1
			grdJyu(0, I).Value = ""
		Next I

		If bakR < grdJyu.RowCount Then
		Else
		End If


	End Sub

#Region "Upgrade Support "
    ''' <summary>
    ''' The same key pattern is used by every combo: Enter commits through the Leave handler, and
    ''' Esc first restores the stored value so Leave finds nothing to change.
    ''' </summary>
    Private Sub comboC_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles comboC.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyValue ' Win32のキーコード
        If KeyCode = System.Windows.Forms.Keys.Enter Then
            ' Enterキー。
            KeyCode = 0

            Call comboC_Leave(comboC, New System.EventArgs())

        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Escキー。
            comboC.SelectedIndex = Define.JUGYO(JNO).CRLT(0).intC
            KeyCode = 0

            ' The selection now equals the stored class, so Leave skips the update and only closes
            ' the editor and refreshes.
            Call comboC_Leave(comboC, New System.EventArgs())

        End If
    End Sub

    ''' <summary>
    ''' Commits the class combo for lesson JNO and may move the room with the class and open the
    ''' slot-count editor.
    ''' </summary>
    Private Sub comboC_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboC.Leave
        ' Any runtime error skips to the next statement, so the combo is still hidden and the form
        ' repainted even if a lookup fails.
        On Error Resume Next
        Dim TgtC, TgtT, TgtL As Integer


        Dim I, J, fila As Integer

        If comboC.SelectedIndex >= 0 Then

            If comboC.SelectedIndex <> Define.JUGYO(JNO).CRLT(0).intC Then

                ' sItteJ runs before any field is changed, so it sees the lesson as it was.
                If sFin = True Then
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    Define.gintUpdateFlg = 1
                    Call sItteJ(JNO)
                End If

                ' J keeps the old class for sJchange (kind 1 means class) and for the room test
                ' below, since intC is overwritten next.
                J = Define.JUGYO(JNO).CRLT(0).intC
                sJchange(JNO, 1, J, comboC.SelectedIndex)


                If comboC.SelectedIndex >= 0 Then

                    Define.JUGYO(JNO).CRLT(0).intC = comboC.SelectedIndex

                    ' An out-of-range room is treated as no room, so Room is never indexed past
                    ' gintRoom.
                    If Define.JUGYO(JNO).CRLT(0).intR > Define.gintRoom Then
                        Define.JUGYO(JNO).CRLT(0).intR = 0
                    End If

                    ' The room is taken to follow the class when it has the old class's index, has
                    ' the old class's name, or is unset. Example: old class 3 "1-A" in room 3; new
                    ' class 5 "2-B" takes room 7 if room 7 is named "2-B", otherwise room 5 if
                    ' gintRoom is at least 5, otherwise no room.
                    If (Define.JUGYO(JNO).CRLT(0).intR = J) Or (Trim(Define.Room(Define.JUGYO(JNO).CRLT(0).intR).strName) = Trim(Define.Class_Renamed(J).strName)) Or (Define.JUGYO(JNO).CRLT(0).intR = 0) Then

                        J = 0
                        For I = 1 To Define.gintRoom
                            If Trim(Define.Class_Renamed(Define.JUGYO(JNO).CRLT(0).intC).strName) = Trim(Define.Room(I).strName) Then
                                J = I
                                Exit For
                            End If
                        Next I

                        If J = 0 And Define.JUGYO(JNO).CRLT(0).intC <= Define.gintRoom Then
                            J = Define.JUGYO(JNO).CRLT(0).intC
                        End If

                        Define.JUGYO(JNO).CRLT(0).intR = J
                        ' Only this branch changes the room column; a room chosen on its own stays
                        ' unchanged when the class changes.
                        grdJyu(5, JNO).Value = Trim(Define.Room(Define.JUGYO(JNO).CRLT(0).intR).strName)


                    End If

                End If

                ' Column 0 is cleared on every committed edit, by each of the combo handlers.
                grdJyu(0, JNO).Value = ""
                grdJyu(4, JNO).Value = Trim(Define.Class_Renamed(Define.JUGYO(JNO).CRLT(0).intC).strName)


            End If
        End If
        comboC.Visible = False


        TgtC = Define.JUGYO(JNO).CRLT(0).intC
        TgtT = Define.JUGYO(JNO).CRLT(0).intT
        TgtL = Define.JUGYO(JNO).CRLT(0).intL

        fila = JNO

        ' A lesson with no slots yet and a real class gets the slot-count combo opened over its
        ' column 6 cell, so the user sets the count straight after the class. This only happens
        ' when GrdFlg is 0.
        If Define.JUGYO(JNO).numMAX = 0 And Define.JUGYO(JNO).CRLT(0).intC > 0 And GrdFlg = 0 And JNO = fila Then
            ComboN.Top = grdJyu.Top + grdJyu.GetCellDisplayRectangle(6, JNO, False).Top
            ComboN.Left = grdJyu.Left + grdJyu.GetCellDisplayRectangle(6, JNO, False).Left
            ComboN.Visible = True
            If Define.JUGYO(JNO).numMAX > 0 Then
                ComboN.SelectedIndex = Define.JUGYO(JNO).numMAX
            Else
                ' The default is one slot, since list index 1 means one slot.
                ComboN.SelectedIndex = 1
            End If
            ComboN.Focus()
        Else
            ' With GrdFlg not 0 the grid is left disabled and unfocused.
            If GrdFlg = 0 Then
                grdJyu.Enabled = True
                grdJyu.Focus()
            End If
        End If

        ' Runs on every exit, changed or not, so the stored lesson data and the screen are redrawn
        ' after each edit.
        Call sJSSETALL(False)


        Call sfrmPaintALL()

    End Sub

    Private Sub ComboL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles comboL.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyValue ' Win32のキーコード
        If KeyCode = System.Windows.Forms.Keys.Enter Then
            ' Enterキー。
            KeyCode = 0

            Call ComboL_Leave(comboL, New System.EventArgs())

        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Escキー。
            comboL.SelectedIndex = Define.JUGYO(JNO).CRLT(0).intL
            KeyCode = 0

            Call ComboL_Leave(comboL, New System.EventArgs())

        End If
    End Sub

    ''' <summary>
    ''' Commits the subject combo; sJchange gets kind 3, and the room column is rewritten afterwards
    ''' because the room may have changed.
    ''' </summary>
    Private Sub ComboL_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboL.Leave
        ' As in the class handler, errors fall through so the closing steps still run.
        On Error Resume Next
        Dim J As Integer

        If comboL.SelectedIndex >= 0 And comboL.SelectedIndex <> Define.JUGYO(JNO).CRLT(0).intL Then
            If sFin = True Then
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                Define.gintUpdateFlg = 1
                Call sItteJ(JNO)
            End If
            ' sJchange sets the subject, and the room too when it was the old subject's own room.
            J = Define.JUGYO(JNO).CRLT(0).intL
            sJchange(JNO, 3, J, comboL.SelectedIndex)
            Define.JUGYO(JNO).CRLT(0).intL = comboL.SelectedIndex
            grdJyu(0, JNO).Value = ""
            grdJyu(3, JNO).Value = Trim(Define.Lesson(Define.JUGYO(JNO).CRLT(0).intL).strName)
            grdJyu(5, JNO).Value = Trim(Define.Room(Define.JUGYO(JNO).CRLT(0).intR).strName)
        End If
        comboL.Visible = False
        If GrdFlg = 0 Then
            grdJyu.Enabled = True
            grdJyu.Focus()
        End If

        Call sJSSETALL(False)
        Call sfrmPaintALL()
    End Sub

    Private Sub comboR_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles comboR.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyValue ' Win32のキーコード
        If KeyCode = System.Windows.Forms.Keys.Enter Then
            KeyCode = 0
            Call comboR_Leave(comboR, New System.EventArgs())
        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            comboR.SelectedIndex = Define.JUGYO(JNO).CRLT(0).intR
            KeyCode = 0
            Call comboR_Leave(comboR, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Commits the room combo, with kind 2 for sJchange; the list index is the room index, and 0
    ''' means no room.
    ''' </summary>
    Private Sub comboR_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboR.Leave
        On Error Resume Next
        Dim J As Integer

        If comboR.SelectedIndex >= 0 And comboR.SelectedIndex <> Define.JUGYO(JNO).CRLT(0).intR Then
            If sFin = True Then
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                Define.gintUpdateFlg = 1
                Call sItteJ(JNO)
            End If
            J = Define.JUGYO(JNO).CRLT(0).intR
            sJchange(JNO, 2, J, comboR.SelectedIndex)
            Define.JUGYO(JNO).CRLT(0).intR = comboR.SelectedIndex
            grdJyu(0, JNO).Value = ""
            grdJyu(5, JNO).Value = Trim(Define.Room(Define.JUGYO(JNO).CRLT(0).intR).strName)
        End If
        comboR.Visible = False
        If GrdFlg = 0 Then
            grdJyu.Enabled = True
            grdJyu.Focus()
        End If

        Call sJSSETALL(False)
        Call sfrmPaintALL()
    End Sub

    Private Sub comboT_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles comboT.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyValue ' Win32のキーコード
        If KeyCode = System.Windows.Forms.Keys.Enter Then
            KeyCode = 0
            Call comboT_Leave(comboT, New System.EventArgs())
        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            comboT.SelectedIndex = Define.JUGYO(JNO).CRLT(0).intT
            KeyCode = 0
            Call comboT_Leave(comboT, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Commits the teacher combo, with kind 4 for sJchange, and writes the teacher name to column
    ''' 2.
    ''' </summary>
    Private Sub comboT_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboT.Leave
        On Error Resume Next
        Dim J As Integer

        If comboT.SelectedIndex >= 0 And comboT.SelectedIndex <> Define.JUGYO(JNO).CRLT(0).intT Then
            If sFin = True Then
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                Define.gintUpdateFlg = 1
                Call sItteJ(JNO)
            End If
            J = Define.JUGYO(JNO).CRLT(0).intT
            sJchange(JNO, 4, J, comboT.SelectedIndex)
            Define.JUGYO(JNO).CRLT(0).intT = comboT.SelectedIndex
            grdJyu(0, JNO).Value = ""
            grdJyu(2, JNO).Value = Trim(Define.Teach(Define.JUGYO(JNO).CRLT(0).intT).strName)
        End If
        comboT.Visible = False
        If GrdFlg = 0 Then
            grdJyu.Enabled = True
            grdJyu.Focus()
        End If

        Call sJSSETALL(False)
        Call sfrmPaintALL()
    End Sub

    Private Sub ComboN_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboN.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyValue ' Win32のキーコード
        If KeyCode = System.Windows.Forms.Keys.Enter Then
            KeyCode = 0
            Call ComboN_Leave(ComboN, New System.EventArgs())
        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            ' Esc restores the stored slot count, so Leave finds no change.
            ComboN.SelectedIndex = Define.JUGYO(JNO).numMAX
            KeyCode = 0
            Call ComboN_Leave(ComboN, New System.EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Commits the slot-count combo through sJNumMAX, which updates numMAX and the per-slot arrays
    ''' itself, so only the marker column is written here.
    ''' </summary>
    Private Sub ComboN_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboN.Leave
        On Error Resume Next

        ' The list index is the slot count: item 0 is "未設定" and items 1 to 32 read "1" to "32".
        If ComboN.SelectedIndex >= 0 And ComboN.SelectedIndex <> Define.JUGYO(JNO).numMAX Then
            If sFin = True Then
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                Define.gintUpdateFlg = 1
                Call sItteJ(JNO)
            End If
            sJNumMAX(JNO, ComboN.SelectedIndex)
            grdJyu(0, JNO).Value = ""
        End If
        ComboN.Visible = False
        If GrdFlg = 0 Then
            grdJyu.Enabled = True
            grdJyu.Focus()
        End If

        Call sJSSETALL(False)
        Call sfrmPaintALL()
    End Sub

    ''' <summary>
    ''' Gives lesson JJ U slots, as the class window's slot combo does. Dropped slots hand their
    ''' period back to gintKihon. Kept slots are marked ○, each its own block, and new ones get code
    ''' 10.
    ''' </summary>
    Private Sub sJNumMAX(ByVal JJ As Integer, ByVal U As Integer)
        Dim K, S As Integer
        ' This must run before the loop below clears intDnum and intHnum.
        For S = U + 1 To Define.JUGYO(JJ).numMAX
            ' K is the day and intHnum(S) the period of a dropped slot. Example: numMAX 4 and U 2
            ' restore iOPT for slots 3 and 4 only, while U at or above numMAX restores nothing.
            K = Define.JUGYO(JJ).intDnum(S)
            Define.JUGYO(JJ).iOPT(K, Define.JUGYO(JJ).intHnum(S)) = Define.gintKihon.iNM(K, Define.JUGYO(JJ).intHnum(S))
        Next S
        ' numMAX is set before the loop, and the loop rebuilds all 32 slots whether the count grew
        ' or shrank.
        Define.JUGYO(JJ).numMAX = U
        ' True is -1, so "-x * (S <= U)" keeps x for slots 1 to U and gives 0 beyond U.
        For S = 1 To 32
            ' A kept slot with no code gets 10, an existing code is kept, and every slot beyond U
            ' is zeroed.
            If S <= U And Define.JUGYO(JJ).intHOPT(S) = 0 Then
                Define.JUGYO(JJ).intHOPT(S) = 10
            Else
                Define.JUGYO(JJ).intHOPT(S) = -Define.JUGYO(JJ).intHOPT(S) * (S <= U)
            End If
            If S <= U Then
                ' Mid replaces characters in place and never lengthens the string, so jFlg must
                ' already be at least 32 characters for every slot to get its mark.
                Mid(Define.JUGYO(JJ).CRLT(0).jFlg, S, 1) = "○"
            Else
                Mid(Define.JUGYO(JJ).CRLT(0).jFlg, S, 1) = "　"
            End If
            Define.JUGYO(JJ).intDnum(S) = -Define.JUGYO(JJ).intDnum(S) * (S <= U)
            Define.JUGYO(JJ).intHnum(S) = -Define.JUGYO(JJ).intHnum(S) * (S <= U)
            ' Kept slots are numbered by their own position. With U = 2, intJnum and intKnum
            ' become 1 and 2 for slots 1 and 2 and 0 for slots 3 to 32, so each kept slot is its
            ' own block.
            Define.JUGYO(JJ).intJnum(S) = -S * (S <= U)
            Define.JUGYO(JJ).intKnum(S) = -S * (S <= U)
        Next S
    End Sub
#End Region
End Class

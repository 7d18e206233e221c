' Lets the user set the date label printed for each configured day, either generating them from a
' start date or editing rows by hand. On load, the form fills pstrDay from the print or CSV date
' arrays (chosen by gintPCDateFlg) and shows it in GridJigen beside the weekday labels in
' GridYoubi. Edits go through the overlay box Text4 into the grid, and each grid change is
' mirrored at once into pstrDay and the selected global array. On closing, modeFLG decides whether
' pstrDay, including the day count held at index 0, is copied back to the global array.
Imports VB = Microsoft.VisualBasic
Partial Public Class frmDateSet
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Read by FormClosing: 0 or 6 copy pstrDay back to the global array, while 2 or 7 leave it
	''' untouched. Its initial value of 0 means closing from the title bar saves.
	''' </summary>
	Dim modeFLG As Integer
	''' <summary>
	''' Grid row that Text4 edits, set by a double-click or by any cell value change.
	''' </summary>
	Dim ActivRow As Integer
	''' <summary>
	''' Slot 0 holds gintDay as text; slots 1 to 12 hold one date label per day row.
	''' </summary>
	Dim pstrDay(14) As String
	
	Private Shared _instance As frmDateSet
	Public Shared ReadOnly Property Instance() As frmDateSet
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmDateSet()
			End If
			Return _instance
		End Get
	End Property

#Region "touroku"
	''' <summary>
	''' Sets gintUpdateFlg and chooses between closing with a save (0) or closing without one (2).
	''' </summary>
	Private Sub Command1_Click(ByRef Index As Integer)
		gintUpdateFlg = 1
		Select Case Index
			Case 0
				modeFLG = 0
				Me.Close()
			Case 2
				modeFLG = 2
				Me.Close()
		End Select
	End Sub
#End Region
	
#Region "touroku"
    ''' <summary>
    ''' Builds a day offset per row from the weekday labels, asks for a start date, then fills each
    ''' row with start date plus offset in the format chosen by the button's Tag.
    ''' </summary>
    Private Sub Command_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command_0.Click, _Command_1.Click, _Command_2.Click
        Dim Index As Integer = CInt(eventSender.Tag)
        Dim i, j As Integer
        Dim LOBI(14) As Integer
        Dim PDAY As String
        Dim ymd As Date
        ymd = Today
        ' Moves the default start date forward to the next Monday, or keeps today if it is one.
        ' Each pass adds the OLE serial of ymd to serial 1, which lands exactly one day after ymd.
        Do Until ymd.DayOfWeek = DayOfWeek.Monday
            ymd = DateAdd(DateInterval.Day, ymd.ToOADate, DateTime.FromOADate(1))
        Loop
        For i = 1 To gintDay
            If i = 1 Then
                LOBI(1) = 0
            Else
                For j = 1 To i
                    ' Row i takes offset j-1 from the first row j whose label contains row i's
                    ' first character. For example, a label matching row 1 gets 0.
                    If InStr(gstrDay(j), VB.Left(Trim(gstrDay(i)), 1)) > 0 Then
                        If LOBI(i) = 0 Then
                            LOBI(i) = j - 1
                        Else
                            LOBI(i) = LOBI(i) + 7
                        End If
                        Exit For
                    End If
                Next
            End If
            If i > 1 Then
                ' Keeps offsets strictly increasing by whole weeks. If row 8 matches row 1 (offset
                ' 0) and row 7 has offset 6, row 8 becomes 7.
                Do While LOBI(i) <= LOBI(i - 1)
                    LOBI(i) = LOBI(i) + 7
                Loop
            End If
        Next
        PDAY = InhInputBox("先頭の日付をYYYY/MM/ddの形式で入力してください", "日付の入力", String.Format("{0:yyyy/MM/dd}", ymd), -1, -1)

        ' An empty reply, as from cancelling the box, leaves the grid unchanged.
        If PDAY = "" Then Exit Sub
        If Not IsDate(PDAY) Then
            MsgBox(PDAY & "は正しい日付と認識できません", , "日付の入力エラー")
            Exit Sub
        End If
        Select Case Index
            Case 0
                For i = 1 To gintDay
                    ' The format " d" is a custom pattern: a space and the day of the month, such
                    ' as " 5". Cases 1 and 2 add the culture's short weekday name, and case 2 also
                    ' adds the month.
                    pstrDay(i) = String.Format("{0: d}", DateAdd(DateInterval.Day, LOBI(i), CDate(PDAY)))
                    GridJigen(0, i).Value = pstrDay(i)
                Next
            Case 1
                For i = 1 To gintDay
                    pstrDay(i) = String.Format("{0: d (ddd)}", DateAdd(DateInterval.Day, LOBI(i), CDate(PDAY)))
                    GridJigen(0, i).Value = pstrDay(i)
                Next
            Case 2
                For i = 1 To gintDay
                    pstrDay(i) = String.Format("{0: M/d (ddd)}", DateAdd(DateInterval.Day, LOBI(i), CDate(PDAY)))
                    If GridJigen.RowCount < i + 1 Then GridJigen.RowCount = i + 1
                    GridJigen(0, i).Value = pstrDay(i)
                Next
        End Select
    End Sub
#End Region
	
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_3.Click, _Command2_1.Click, _Command2_2.Click
        Dim Index As Integer = CInt(eventSender.Tag)
        Dim i As Integer
        ' Button 1 keeps the grid, button 2 discards, and button 3 clears every row and unticks
        ' the date option on PrnSetT. The close then saves or skips according to modeFLG.
        modeFLG = 0
        Select Case Index
            Case 0
            Case 1
                For i = 1 To gintDay
                    pstrDay(i) = CStr(GridJigen(0, i).Value)
                Next
            Case 2
                modeFLG = 2
            Case 3
                For i = 1 To gintDay
                    GridJigen(0, i).Value = ""
                    pstrDay(i) = ""
                Next
                PrnSetT.Instance.CheckDATE.CheckState = CheckState.Unchecked
        End Select
        Me.Close()
	End Sub
	
	Private Sub frmDateSet_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Keys.Enter and Keys.Escape equal the character codes 13 and 27, so they can be compared
        ' with KeyAscii.
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        ' While the edit box is shown, keys typed on the form go to its handler first.
        If Text4.Visible = True Then
            Text4_KeyPress(Text4, New System.Windows.Forms.KeyPressEventArgs(Chr(KeyAscii)))
        End If
        Select Case KeyAscii
            Case System.Windows.Forms.Keys.Enter, System.Windows.Forms.Keys.Escape
                If Text4.Visible = True Then KeyAscii = 0
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        ' A zeroed code marks the key as handled so it is not processed further.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
	Private Sub frmDateSet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim i As Integer
		Command_Renamed = New Button(){Me._Command_0, Me._Command_1, Me._Command_2}
		' Slot 0 is Nothing because these buttons use Tags 1 to 3.
		Command2 = New Button(){Nothing, Me._Command2_1, Me._Command2_2, Me._Command2_3}
		Me.Text = "日付の設定"

		Me.Height = CInt(409.8666666666667 / GSngSysFntHRatio)
		Me.Width = CInt(400 / GSngSysFntHRatio)
		' Multiplying by 15 converts pixels to twips. The form is moved to the left edge only when
		' Left exceeds the main window width by more than 400/15 pixels, for example width 1000
		' and Left 1030.
		If 15 * mdi2020.Instance.Width < 15 * Me.Left - 400 Then
			Me.Left = 0
		End If
		If 15 * mdi2020.Instance.Height < 15 * Me.Top - 400 Then
			Me.Top = 0
		End If
		pstrDay(0) = CStr(gintDay)
		For i = 1 To 12
			' Source priority per row is the CSV date (CSV mode only), then the print date, then
			' the weekday label itself.
			If gintPCDateFlg = 0 Then
				If Trim(gstrPrintDATE(i)) <> "" Then
					pstrDay(i) = Trim(gstrPrintDATE(i))
				Else
					pstrDay(i) = gstrDay(i)
					If pstrDay(i) = vbNullString Then
						pstrDay(i) = ""
					End If
				End If
			Else
				If Trim(gstrCSVDATE(i)) <> "" Then
					pstrDay(i) = Trim(gstrCSVDATE(i))
				Else
					If Trim(gstrPrintDATE(i)) <> "" Then
						pstrDay(i) = Trim(gstrPrintDATE(i))
					Else
						pstrDay(i) = gstrDay(i)
						If pstrDay(i) = vbNullString Then
							pstrDay(i) = ""
						End If
					End If
				End If
			End If
		Next i
		
		' Row 0 of each grid is a caption row, so day i sits at row i.
		GridYoubi.RowCount = gintDay + 1
		GridYoubi(0, 0).Value = "基本設定の曜日"
        GridYoubi(0, 0).Style.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		For i = 1 To gintDay
			GridYoubi(0, i).Value = gstrDay(i)
            GridYoubi(0, i).Style.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		Next
		GridJigen.RowCount = gintDay + 1
		GridJigen(0, 0).Value = "出力する日付と曜日"
        GridJigen(0, 0).Style.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
		For i = 1 To gintDay
			GridJigen(0, i).Value = pstrDay(i)
            GridJigen(0, i).Style.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		Next
		Call DGVHead(GridJigen)
        Call DGVHead(GridYoubi)
	End Sub
	
	Private Sub frmDateSet_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		' Reapplies the fixed size, so the form cannot be resized.
		Me.Height = CInt(409.8666666666667 / GSngSysFntHRatio)
		Me.Width = CInt(400 / GSngSysFntHRatio)
	End Sub
	
	Private Sub frmDateSet_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As FormClosingEventArgs) Handles MyBase.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason

		' An open edit blocks the close and is committed instead, so the first close only ends the
		' edit.
		If Text4.Visible = True Then
			Cancel = True
			Call Text4_Leave(Text4, New System.EventArgs())
			GoTo EventExitSub
		End If
		Select Case modeFLG
			Case 7, 2
			Case 0, 6
				If gintPCDateFlg = 0 Then
                    Dim i As Integer
                    ' Index 0 is written as well, storing the day count alongside the dates.
                    For i = 0 To 12
                        gstrPrintDATE(i) = pstrDay(i)
                    Next
				Else
                    Dim i As Integer
                    For i = 0 To 12
                        gstrCSVDATE(i) = pstrDay(i)
                    Next
				End If
		End Select
EventExitSub: 
        eventArgs.Cancel = Cancel
	End Sub
	
	Private Sub GridJigen_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GridJigen.CellMouseDoubleClick
		ActivRow = eventArgs.RowIndex
	End Sub
	
	Private Sub Text4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text4.Enter
		If Text4.Text <> "" Then
			Text4.SelectionStart = 0
			Text4.SelectionLength = Len(Text4.Text)
		End If
	End Sub
    Private Sub Text4_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Text4.KeyDown
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Holds the modifier bits of KeyData shifted down into the low word.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        Select Case KeyCode
            Case Keys.Enter
                ' Focusing the grid makes Text4 lose focus, which commits through Text4_Leave.
                GridJigen.Enabled = True
                GridJigen.Focus()
            Case 11
                ' Stores the text in the current row and, on the last row, returns to the grid. It
                ' then reloads Text4 from the cell and lays it over that cell's on-screen
                ' rectangle, offset by the grid's own position.
                GridJigen(0, ActivRow).Value = Text4.Text

                If ActivRow + 1 = GridJigen.RowCount Then
                    GridJigen.Enabled = True
                    GridJigen.Focus()
                End If
                Text4.Text = GridJigen(0, ActivRow).Value
                Text4.Top = GridJigen.GetCellDisplayRectangle(0, ActivRow, False).Top + GridJigen.Top
                Text4.Left = GridJigen.GetCellDisplayRectangle(0, ActivRow, False).Left + GridJigen.Left
                Text4.Height = GridJigen.GetCellDisplayRectangle(0, ActivRow, False).Height
                Text4.Width = GridJigen.GetCellDisplayRectangle(0, ActivRow, False).Width
            Case Keys.Escape
                Text4.Text = GridJigen(0, ActivRow).Value
                GridJigen.Enabled = True
                GridJigen.Focus()
        End Select
    End Sub
    Private Sub Text4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text4.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case System.Windows.Forms.Keys.Enter
                KeyAscii = 0
                Text4_Leave(Text4, New System.EventArgs())
            Case System.Windows.Forms.Keys.Escape
                KeyAscii = 0
                ' Escape restores the cell's current value before committing, so the row is left
                ' as it was.
                Text4.Text = GridJigen(0, ActivRow).Value
                Text4_Leave(Text4, New System.EventArgs())
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Text4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text4.Leave
        ' Writing the cell also raises CellValueChanged, which updates pstrDay for this row.
        GridJigen(0, ActivRow).Value = Text4.Text
        Text4.Visible = False
        If gintPCDateFlg = 0 Then
            gstrPrintDATE(ActivRow) = Text4.Text
        Else
            gstrCSVDATE(ActivRow) = Text4.Text
        End If
        GridJigen.Enabled = True
    End Sub

    Private Sub frmDateSet_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' When no CSV date is stored for the first day, it fills the grid automatically on first
        ' display using the third button as sender, so that button's Tag picks the format. This
        ' check does not look at gintPCDateFlg.
        If Trim(gstrCSVDATE(1)) = "" Then
            Command_Renamed_Click(Command_Renamed(2), New System.EventArgs)
        End If

    End Sub

    Private Sub GridJigen_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles GridJigen.CellValueChanged
        ' Row 0 is the caption row and is skipped. Every other change, including those made during
        ' Load, is copied straight into the global array without waiting for the close.
        If e.RowIndex > 0 Then

            ActivRow = e.RowIndex
            pstrDay(ActivRow) = GridJigen(e.ColumnIndex, e.RowIndex).Value.ToString

            If gintPCDateFlg = 0 Then
                gstrPrintDATE(ActivRow) = GridJigen(e.ColumnIndex, e.RowIndex).Value.ToString
            Else
                gstrCSVDATE(ActivRow) = GridJigen(e.ColumnIndex, e.RowIndex).Value.ToString
            End If

        End If
    End Sub
End Class

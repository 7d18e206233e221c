Option Strict Off
Option Explicit On

''' <summary>
''' The program's grid: pastes a block from the clipboard (Ctrl+V or PasteData) and clears the
''' selected cells with the Delete key, telling the form through Pasted and Deleted.
''' </summary>
Public Class DBDataGridView
    Inherits DataGridView

    ''' <summary>Raised after PasteData has written the clipboard, with the pasted block selected.</summary>
    Public Event Pasted As EventHandler
    ''' <summary>Raised after the Delete key has cleared the selected cells.</summary>
    Public Event Deleted As EventHandler

    ''' <summary>Set and cleared by the forms to tell selection changes of their own from others.</summary>
    Public Property CausedByMouse As Boolean
    ''' <summary>True while PasteData writes cells and moves the selection.</summary>
    Public Property Pasting As Boolean
    ''' <summary>When True, PasteData and the Delete key change nothing.</summary>
    Public Property IsReadOnly As Boolean
    Public Property StartingIndex As Integer

    ''' <summary>
    ''' The first and last column (C1, C2) and row (R1, R2) of the selected cells. False when no cell
    ''' is selected.
    ''' </summary>
    Public Function SColRowRange(ByRef C1 As Integer, ByRef C2 As Integer, ByRef R1 As Integer, ByRef R2 As Integer) As Boolean
        If SelectedCells Is Nothing OrElse SelectedCells.Count = 0 Then Return False
        C1 = Integer.MaxValue : R1 = Integer.MaxValue : C2 = -1 : R2 = -1
        For Each cel As DataGridViewCell In SelectedCells
            C1 = Math.Min(C1, cel.ColumnIndex) : C2 = Math.Max(C2, cel.ColumnIndex)
            R1 = Math.Min(R1, cel.RowIndex) : R2 = Math.Max(R2, cel.RowIndex)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Pastes the clipboard text from the top-left selected cell (FenteRio.DGVPasteT), leaves the
    ''' pasted block selected and raises Pasted. force = True cuts rows wider than the grid without
    ''' asking.
    ''' </summary>
    Public Sub PasteData(ByVal force As Boolean)
        Dim C1, C2, R1, R2 As Integer
        Dim ClipRows() As String = Nothing

        If IsReadOnly Then Exit Sub
        ' With nothing to paste DGVPasteT only tells the user so, and no Pasted follows.
        Dim CanPaste As Boolean = Clipboard.ContainsText() AndAlso SColRowRange(C1, C2, R1, R2)
        Pasting = True
        Try
            If CanPaste Then
                ' DGVPasteT starts at SelectedCells(0), which need not be the top-left cell.
                ClearSelection()
                Item(C1, R1).Selected = True
            End If
            DGVPasteT(Me, force)
            If CanPaste AndAlso DGVClipPrepare(Me, ClipRows) Then
                ' The block DGVPasteT wrote: below the frozen header row, one row per clipboard line,
                ' as many columns as the widest line, cut at the grid's edge.
                If R1 = 0 AndAlso Rows(0).Frozen Then R1 = 1
                Dim W As Integer = 1
                For Each strRow As String In ClipRows
                    W = Math.Max(W, Split(strRow, vbTab).Length)
                Next
                C2 = Math.Min(C1 + W - 1, ColumnCount - 1)
                R2 = Math.Min(R1 + ClipRows.Length - 1, RowCount - 1)
                ClearSelection()
                For r As Integer = R1 To R2
                    For c As Integer = C1 To C2
                        Item(c, r).Selected = True
                    Next
                Next
            End If
        Finally
            Pasting = False
        End Try
        If CanPaste Then RaiseEvent Pasted(Me, EventArgs.Empty)
    End Sub

    ''' <summary>Ctrl+V pastes; Delete clears the selected cells. Both only outside cell editing.</summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        If Not IsCurrentCellInEditMode Then
            If keyData = (Keys.Control Or Keys.V) Then
                PasteData(False)
                Return True
            End If
            ' Whole selected rows are left to the grid's own row deletion.
            If keyData = Keys.Delete AndAlso Not IsReadOnly AndAlso Not (AllowUserToDeleteRows AndAlso SelectedRows.Count > 0) Then
                DGV_DeleteAll(Me)
                RaiseEvent Deleted(Me, EventArgs.Empty)
                Return True
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
End Class

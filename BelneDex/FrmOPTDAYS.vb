' Lets the user switch three options on or off for each day in a checkbox grid, working on a
' cloned buffer of the shared settings in Define2. ShowDialog clones the shared object into
' localOPTDAYS, and Load then builds the grid from that buffer. Accept copies the grid back into
' the buffer and then clones the buffer into Define2.CLOPT_DAYS_ONOFF. Cancel just closes, so the
' shared settings stay as they were.
Imports System.ComponentModel
Public Class FrmOPTDAYS

    ''' <summary>
    ''' Edit buffer. The grid only changes this copy, so the shared settings change only when Accept
    ''' is pressed.
    ''' </summary>
    Dim localOPTDAYS As New Define2.CL_OPT_DAYS_ONOFF

    ''' <summary>
    ''' The bol argument is not used. The clone must happen before MyBase.ShowDialog, because Load
    ''' fires inside that call and reads localOPTDAYS to fill the grid.
    ''' </summary>
    Public Overloads Function ShowDialog(ByVal owner As System.Windows.Forms.IWin32Window, ByVal bol As Boolean) As System.Windows.Forms.DialogResult
        '現在の確定された設定情報を、編集バッファにコピーする
        localOPTDAYS = Define2.CLOPT_DAYS_ONOFF.Clone
        Return MyBase.ShowDialog(owner)
    End Function

    Private Sub FrmOPTDAYS_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '最初にテーブルを再設計する
        ReDesign()
        FenteRio.DGVRowH(DGV_OPTDAYS, 19)
        FenteRio.DGVColWidAdjust(DGV_OPTDAYS)

    End Sub
    Private Sub ReDesign()

        '列の調整
        DGV_OPTDAYS.Columns.Clear()

        ' Column 0 holds the option names and columns 1 to gintDay hold one checkbox per day, so a
        ' cell's column index equals the day key used in the dictionaries.
        For i = 0 To Define.gintDay
            If i > 0 Then
                DGV_OPTDAYS.Columns.Add(New DataGridViewCheckBoxColumn())
                If Not Define.gstrDay(i) Is Nothing Then
                    DGV_OPTDAYS.Columns(i).HeaderText = Define.gstrDay(i)
                End If
                DGV_OPTDAYS.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.ColumnHeader
                DGV_OPTDAYS.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            Else
                DGV_OPTDAYS.Columns.Add(New DataGridViewTextBoxColumn())
                If Not Define.gstrDay(i) Is Nothing Then
                    DGV_OPTDAYS.Columns(i).HeaderText = ""
                End If
                DGV_OPTDAYS.Columns(i).Width = 100
                DGV_OPTDAYS.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
                DGV_OPTDAYS.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            End If
        Next

        '行の追加
        DGV_OPTDAYS.RowCount = localOPTDAYS.ElementCount

        ' STR_OPT_NAMES is read from index 1, so grid row J-1 shows name J.
        For J = 1 To localOPTDAYS.ElementCount
            DGV_OPTDAYS.Rows(J - 1).Cells(0).Value = localOPTDAYS.STR_OPT_NAMES(J)
        Next
        ' Rows 0, 1 and 2 map to the REN, MAX and 1JKN dictionaries in that order, the same
        ' mapping Convert_To_Class uses. A day with no entry shows as checked, and any nonzero
        ' stored value also shows as checked.
        For i = 1 To Define.gintDay
            If localOPTDAYS.DIC_OPT_OPTREN_ONOFF.ContainsKey(i) Then
                DGV_OPTDAYS.Rows(0).Cells(i).Value = If(localOPTDAYS.DIC_OPT_OPTREN_ONOFF(i) = 0, False, True)
            Else
                DGV_OPTDAYS.Rows(0).Cells(i).Value = True
            End If
            If localOPTDAYS.DIC_OPT_OPTMAX_ONOFF.ContainsKey(i) Then
                DGV_OPTDAYS.Rows(1).Cells(i).Value = If(localOPTDAYS.DIC_OPT_OPTMAX_ONOFF(i) = 0, False, True)
            Else
                DGV_OPTDAYS.Rows(1).Cells(i).Value = True
            End If
            If localOPTDAYS.DIC_OPT_OPT1JKN_ONOFF.ContainsKey(i) Then
                DGV_OPTDAYS.Rows(2).Cells(i).Value = If(localOPTDAYS.DIC_OPT_OPT1JKN_ONOFF(i) = 0, False, True)
            Else
                DGV_OPTDAYS.Rows(2).Cells(i).Value = True
            End If
        Next

        DGV_OPTDAYS.Columns(0).DefaultCellStyle.BackColor = SystemColors.Control
        DGV_OPTDAYS.Columns(0).DefaultCellStyle.SelectionBackColor = SystemColors.Control
        DGV_OPTDAYS.Columns(0).DefaultCellStyle.SelectionForeColor = Color.Black
        DGV_OPTDAYS.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' Freezing keeps the name column visible while the day columns scroll.
        DGV_OPTDAYS.Columns(0).Frozen = True
        DGV_OPTDAYS.Columns(0).ReadOnly = True

    End Sub
    ''' <summary>
    ''' Each non-empty checkbox is written back, adding a missing key or overwriting an existing
    ''' one. CInt of a Boolean gives -1 for True and 0 for False, so a checked day is stored as -1;
    ''' ReDesign reads that back as checked because it is nonzero.
    ''' </summary>
    Private Sub Convert_To_Class()

        For i = 1 To Define.gintDay
            If Not DGV_OPTDAYS.Rows(0).Cells(i).Value Is Nothing Then
                If Not localOPTDAYS.DIC_OPT_OPTREN_ONOFF.ContainsKey(i) Then
                    localOPTDAYS.DIC_OPT_OPTREN_ONOFF.TryAdd(i, CInt(DGV_OPTDAYS.Rows(0).Cells(i).Value))
                Else
                    localOPTDAYS.DIC_OPT_OPTREN_ONOFF(i) = CInt(DGV_OPTDAYS.Rows(0).Cells(i).Value)
                End If
            End If
            If Not DGV_OPTDAYS.Rows(1).Cells(i).Value Is Nothing Then
                If Not localOPTDAYS.DIC_OPT_OPTMAX_ONOFF.ContainsKey(i) Then
                    localOPTDAYS.DIC_OPT_OPTMAX_ONOFF.TryAdd(i, CInt(DGV_OPTDAYS.Rows(1).Cells(i).Value))
                Else
                    localOPTDAYS.DIC_OPT_OPTMAX_ONOFF(i) = CInt(DGV_OPTDAYS.Rows(1).Cells(i).Value)
                End If
            End If
            If Not DGV_OPTDAYS.Rows(2).Cells(i).Value Is Nothing Then
                If Not localOPTDAYS.DIC_OPT_OPT1JKN_ONOFF.ContainsKey(i) Then
                    localOPTDAYS.DIC_OPT_OPT1JKN_ONOFF.TryAdd(i, CInt(DGV_OPTDAYS.Rows(2).Cells(i).Value))
                Else
                    localOPTDAYS.DIC_OPT_OPT1JKN_ONOFF(i) = CInt(DGV_OPTDAYS.Rows(2).Cells(i).Value)
                End If
            End If
        Next

    End Sub

    Private Sub ButtonAccept_Click(sender As Object, e As EventArgs) Handles ButtonAccept.Click
        ' The grid must go into the buffer before cloning, or the edits would not reach the shared
        ' settings.
        Convert_To_Class()
        'バッファに入った情報を確定された設定情報にコピーする
        Define2.CLOPT_DAYS_ONOFF = localOPTDAYS.Clone
        Close()
    End Sub
    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub

End Class

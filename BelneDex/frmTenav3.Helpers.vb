Option Strict Off
Option Explicit On
Partial Public Class frmTenav3
	Inherits System.Windows.Forms.Form

    Private Function NokoItte() As Integer
        ' Tại thời điểm của nước đi ý tưởng (Nokori(0).intNum)
        ' Tìm giá trị nước đi cao nhất và xác định vị trí (ViTriMax) 
        Dim ViTriMax As Integer

        ViTriMax = 0

        If NOKORI(0).intNum = 0 Then
            ' Exiting before NokoItte is assigned returns the Integer default, 0.
            Exit Function
        End If

        'Nếu là ý tưởng chính (chiều sâu = 0) thì trả về 0
        If ItteModosi.ItteCount = 0 Then
            Exit Function
        End If

        ' Slot 0's intTesu is overwritten to hold the running maximum, so its earlier value is
        ' lost. Strict < keeps the lowest index on ties; if no entry exceeds 0, the result stays
        ' 0.
        NOKORI(0).intTesu = 0 'Phục vụ cho việc tìm Số ván lớn nhất
        Dim i As Integer
        Dim stmp = NOKORI(0).intNum
        For i = 1 To stmp
            If NOKORI(0).intTesu < NOKORI(i).intTesu Then
                NOKORI(0).intTesu = NOKORI(i).intTesu
                ViTriMax = i
            End If
        Next i

        ' Trả về giá trị là vị trí có Số vòng lớn nhất -> xác định được nước đi tiếp theo
        NokoItte = ViTriMax
    End Function

    Public Sub siCRLTJSClear()
        iCC = 0
        iRR_Renamed = 0
        iLL = 0
        iTT = 0
        iJJ = 0
        iSS = 0
        iSJ = 0
    End Sub
End Class

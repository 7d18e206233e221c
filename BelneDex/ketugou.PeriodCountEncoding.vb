Option Strict Off
Option Explicit On
Partial Module ketugou
#Region "結果勤務表情報 データ生成(ミニ)"




    Public Function fstrMiNMExpand(ByVal inST As String) As Define.tbl1416
        'データその２を解凍
        Call fstrMiNMExpand.Initialize()
        ' Any parse or index error is skipped, so a short or malformed string leaves the remaining
        ' cells at zero.
        On Error Resume Next
        Dim wkintBJ As Short
        Dim wkintSPCNT As Short
        Dim wkintBK As Short
        wkintSPCNT = 1
        ' The whole 13 by 17 table is zeroed, but only MintDay+1 rows of MintHour+1 cells are then
        ' read.
        For wkintBK = 0 To 12
            For wkintBJ = 0 To 16
                fstrMiNMExpand.iNM(wkintBK, wkintBJ) = 0
            Next wkintBJ
        Next wkintBK
        Dim uwkst As String
        For wkintBK = 0 To MintDay
            For wkintBJ = 0 To MintHour
                ' Each cell is two digits, and Val of a missing or non-numeric slice gives 0.
                fstrMiNMExpand.iNM(wkintBK, wkintBJ) = CInt(Val(Mid(inST, wkintSPCNT, 2)))
                wkintSPCNT += 2
            Next wkintBJ
            ' Skips the "-" that fstrMiNMComp writes after each row; with MintHour 1, row "0312-"
            ' moves the cursor by 4 then 1.
            wkintSPCNT += 1
        Next wkintBK

        '2004/06/01 NEW↓
        '      'CJコード取得.
        uwkst = Right(inST, 36)
        ' The 36-character tail is "CJ" plus 17 two-digit values, which replace row 0.
        If Left(uwkst, 2) = "CJ" Then
            wkintSPCNT = 3
            For wkintBJ = 0 To 16
                fstrMiNMExpand.iNM(0, wkintBJ) = CInt(Val(Mid(uwkst, wkintSPCNT, 2)))
                wkintSPCNT += 2
            Next wkintBJ
        End If
        '2004/06/01 NEW↑

        Err.Clear()
        Return fstrMiNMExpand
    End Function

    '-----------------------------------------------------------------------
    '結果勤務表情報 データ生成（ミニ）
    '-----------------------------------------------------------------------
    Public Function fstrMiNMComp(ByRef InTBL As Integer(,)) As String
        Dim p As String = ""
        Dim I, J As Integer
        For I = 0 To MintDay
            For J = 0 To MintHour
                ' Fixed two-character width holds only for values 0 to 99, which fstrMiNMExpand
                ' relies on.
                p &= String.Format("{0:00}", InTBL(I, J))
            Next
            p &= "-"
        Next
        ' CJコードの仮埼め
        p &= "CJ"
        ' Row 0 is written again as the CJ trailer that fstrMiNMExpand reads back.
        For J = 0 To 16
            p &= String.Format("{0:00}", InTBL(0, J))
        Next
        Return p
    End Function

    Public Function fstrMiNMComp(ByRef InTBL As Define.tbl1416) As String
        ' tbl1416 版
        Dim p As String = ""
        Dim I, J As Integer
        For I = 0 To MintDay
            For J = 0 To MintHour
                p &= String.Format("{0:00}", InTBL.iNM(I, J))
            Next
            p &= "-"
        Next
        ' CJコードの仮埼め
        p &= "CJ"
        For J = 0 To 16
            p &= String.Format("{0:00}", InTBL.iNM(0, J))
        Next
        Return p
    End Function
#End Region
End Module

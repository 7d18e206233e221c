' Per day and hour index it keeps a count and an origin day/hour pair, with Initialize sizing both
' arrays to bounds of at least 12 by 16, or gintDay by gintHour where larger.
Partial Module ketugou
    Public Structure tbl1416C
        <VBFixedArray(12, 16)> Dim iNM(,) As Integer        '各期間の数=NM
        <VBFixedArray(12, 16)> Dim orgnDH(,) As tblOriginDH

        ''' <summary>
        ''' Call this before indexing, since the attribute alone leaves both arrays Nothing; calling
        ''' it again resets every entry to zero.
        ''' </summary>
        Public Sub Initialize()
            '初期化

            '●可変長配列として宣言する

            '初期化していない部分には、0が入る
            '"gintDay","gintHour"は共に配列の添え字の上限値（配列の範囲は、0からgintday）
            If gintDay <= 12 Then
                If gintHour <= 16 Then
                    ReDim iNM(12, 16)
                Else
                    ReDim iNM(12, gintHour)
                End If
            Else
                If gintHour <= 16 Then
                    ' For example, gintDay 20 and gintHour 10 give bounds (20, 16), so 21 by 17
                    ' elements.
                    ReDim iNM(gintDay, 16)
                Else
                    ReDim iNM(gintDay, gintHour)
                End If
            End If

            ' This uses the same bounds as iNM, so both arrays accept the same indexes.
            If gintDay <= 12 Then
                If gintHour <= 16 Then
                    ReDim orgnDH(12, 16)
                Else
                    ReDim orgnDH(12, gintHour)
                End If
            Else
                If gintHour <= 16 Then
                    ReDim orgnDH(gintDay, 16)
                Else
                    ReDim orgnDH(gintDay, gintHour)
                End If
            End If
        End Sub
    End Structure

    Structure tblOriginDH
        '窓日付　窓時刻
        Dim oDD As Short
        Dim oHH As Short
    End Structure

End Module

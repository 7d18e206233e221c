' Turns an integer paper-size code into a display label, mostly in Japanese, for printing. The
' Select Case returns a fixed label for each listed code. Any other code falls back to the
' matching PaperKind member name. If there is no matching member, or the lookup throws, it returns
' the user-defined-size label instead.
Imports System.Drawing.Printing

Module prin2

    ''' <summary>
    ''' psize is only read, so the ByRef caller's variable is left unchanged.
    ''' </summary>
    Public Function yoshiName(ByRef psize As Integer) As String
        Dim c As String = ""
        ' The cases are not in numeric order (for example 66 and 517 come before 8). Each value
        ' appears only once, so the order does not change the result.
        Select Case psize
            Case 1
                c = "レター 8 1/2 x 11 インチ"
            Case 2
                c = "レター スモール 8 1/2 x 11 インチ"
            Case 3
                c = "タブロイド 11 x 17 インチ"
            Case 4
                c = "レジャー 17 x 11 インチ"
            Case 5
                c = "リーガル 8 1/2 x 14 インチ"
            Case 6
                c = "ステートメント 5 1/2 x 8 1/2 インチ"
            Case 7
                c = "エグゼクティブ 7 1/2 x 10 1/2 インチ"
            Case 66
                c = "A2 420 x 594 mm"
            Case 517
                c = "A3ノビ 329 x 483 mm"
            Case 8
                c = "A3 297 x 420 mm"
            Case 63
                c = "A3 Extra 322 x 445 mm"
            Case 68
                c = "A3 上質横長 322 x 445 mm"
            Case 76
                c = "A3横 420 x 297 mm"
            Case 9
                c = "A4 210 x 297 mm"
            Case 10
                c = "A4 Small 210 x 297 mm"
            Case 53
                c = "A4 Extra 236 x 322 mm"
            Case 11
                c = "A5 148 x 210 mm"
            Case 12
                c = "B4 257 x 364 mm"
            ' Codes 13 and 173 both give the same B5 label.
            Case 13, 173
                c = "B5 182 x 257 mm"
            Case 14
                c = "フォリオ 8 1/2 x 13 インチ"
            Case 15
                c = "クォート 215 x 275 mm"
            Case 16
                c = "10 x 14 インチ"
            Case 17
                c = "11 x 17 インチ"
            Case 18
                c = "ノート 8 1/2 x 11 インチ"
            Case 19
                c = "封筒 #9 3 7/8 x 8 7/8 インチ"
            Case 20
                c = "封筒 #10 4 1/8 x 9 1/2 インチ"
            Case 21
                c = "封筒 #11 4 1/2 x 10 3/8 インチ"
            Case 22
                c = "封筒 #12 4 1/2 x 11 インチ"
            Case 23
                c = "封筒 #14 5 x 11 1/2 インチ"
            Case 24
                c = "C サイズ シート"
            Case 25
                c = "D サイズ シート"
            Case 26
                c = "E サイズ シート"
            Case 27
                c = "封筒 DL 110 x 220 mm"
            Case 29
                c = "封筒 C3 324 x 458 mm"
            Case 30
                c = "封筒 C4 229 x 324 mm"
            Case 28
                c = "封筒 C5 162 x 229 mm"
            Case 31
                c = "封筒 C6 114 x 162 mm"
            Case 32
                c = "封筒 C65 114 x 229 mm"
            Case 33
                c = "封筒 B4 250 x 353 mm"
            Case 34
                c = "封筒 B5 176 x 250 mm"
            Case 35
                c = "封筒 B6 176 x 125 mm"
            Case 36
                c = "封筒 110 x 230 mm"
            Case 37
                c = "封筒 Monarch 3 7/8 x 7 1/2 インチ"
            Case 38
                c = "封筒 3 5/8 x 6 1/2 インチ"
            Case 39
                c = "U.S. スタンダード ファンフォールド 14 7/8 x 11 インチ"
            Case 40
                c = "ドイツ スタンダード ファンフォールド 8 1/2 x 12 インチ"
            Case 41
                c = "ドイツ リーガル ファンフォールド 8 1/2 x 13 インチ"
            ' Code 0 gets the same label as the fallback for unknown codes.
            Case 0
                c = "ユーザー定義のサイズ"
            Case 43
                ' ChrW(&H3000) is the full-width ideographic space. It separates the name from the
                ' size, as in case 262.
                c = "はがき" & ChrW(&H3000) & "100×148mm"
            Case 263
                c = "Commercial (10 4.125×9.5ｲﾝﾁ)"
            Case 260
                c = "Government Legal 8.5×13.0ｲﾝﾁ"
            Case 261
                c = "Government Letter 8.0×10.5ｲﾝﾁ"
            Case 262
                c = "F4" & ChrW(&H3000) & "(210×330mm)"
            ' Unlisted codes get the PaperKind identifier, which is in English rather than
            ' Japanese.
            Case Else
                Try
                    ' GetName takes the boxed Integer and returns Nothing when no member has that
                    ' value. For example, 9999 gives Nothing, which becomes the user-defined
                    ' label.
                    c = System.Enum.GetName(GetType(PaperKind), psize)
                    If c Is Nothing Then c = "ユーザー定義のサイズ"

                Catch ex As Exception
                    c = "ユーザー定義のサイズ"
                End Try
        End Select
        ' Every branch sets a label, so the result is never Nothing.
        Return c
    End Function


End Module

' Reduces a slot's result codes to one priority-ordered code (ToIntegerAI) and a removal category
' of -1, 0 or 1 (RemovalType). It keeps two forms of that reduction: INMSet holds flags plus a
' Boolean array indexed by code, and NHashSet holds the codes themselves. It also builds
' OPTABCdictLL, a symmetric map linking the values grouped in each column of gintOPTKam.
' SentakuPrepareAI builds that map first and then runs per-item preparation over JUGYO and Sentaku
' in parallel.
Option Strict Off
Option Explicit On
Imports System.Collections.Concurrent
Imports System.Runtime.CompilerServices
Partial Module AI2020


    Friend Structure INMSet
        Public Goteians As TENAOSI.tblTEIAN()
        Public RType As Short
        Public Canremove As Short
        Public Bol62 As Boolean
        Public Bol63 As Boolean
        Public Bol21 As Boolean
        ''' <summary>
        ''' Indexed directly by code number up to 100, so ToIntegerAI needs it allocated through Sub
        ''' New first.
        ''' </summary>
        Public BolAR() As Boolean
        ''' <summary>
        ''' When RType is -1, Bol21 wins, then any code above 28, then 10, 11 and 25. Otherwise
        ''' Bol62, Bol63 and, when Canremove is 1, codes 24, 27, 22 and 20 are tried in turn.
        ''' </summary>
        <MethodImpl(MethodImplOptions.AggressiveInlining)> Friend Function ToIntegerAI() As Short
            Dim wkint As Short
            If RType = -1 Then
                If Bol21 Then
                    Return 21
                Else
                    ' FindLastIndex gives -1 when nothing is set. Example: if only indexes 11 and
                    ' 20 are True, it gives 20, which is not above 28, so BolAR(11) returns 11.
                    wkint = Array.FindLastIndex(BolAR, Function(wkinside) wkinside)
                    If wkint > 28 Then
                        Return wkint
                    Else
                        If BolAR(10) Then Return 10
                        If BolAR(11) Then Return 11
                        If BolAR(25) Then Return 25
                    End If
                End If
            End If
            If Bol62 Then Return 62
            If Bol63 Then Return 63
            If Canremove = 1 Then
                If BolAR(24) Then Return 24
                If BolAR(27) Then Return 27
                If BolAR(22) Then Return 22
                If BolAR(20) Then Return 20
            End If
            ' wkint can only be nonzero from the RType = -1 branch. Example: only index 20 set and
            ' Canremove 0 returns 20 here. With Canremove 1, the check above already returned 20.
            If wkint > 0 Then
                Return wkint
            ElseIf RType = 0 AndAlso Canremove = 0 Then
                Return 0
            Else
                Return 99
            End If
        End Function
        <MethodImpl(MethodImplOptions.AggressiveInlining)> Friend Function RemovalType() As Short
            ' Any of the 62, 63 or 21 flags gives -1. Otherwise the result is 0 only when both
            ' Canremove and RType are 0, and 1 in every other case.
            If Bol62 OrElse Bol63 OrElse Bol21 Then Return -1
            If Canremove = 0 AndAlso RType = 0 Then
                Return 0
            Else
                Return 1
            End If
        End Function
        Public Sub New(renew As Boolean)
            ' Gives indexes 0 to 100. The renew argument is not read.
            ReDim Preserve BolAR(100)
        End Sub
    End Structure

    ''' <summary>
    ''' A set of result codes that ToIntegerAI and RemovalType reduce the same way INMSet does.
    ''' </summary>
    Friend Class NHashSet
        Inherits HashSet(Of Short)
        Friend Goteians As TENAOSI.tblTEIAN()
        Friend RType As Short
        <MethodImpl(MethodImplOptions.AggressiveInlining)> Friend Function RemovalType() As Short
            ' Returns -1 as soon as any code is outside 0, 20, 22, 24 and 27. Example: {0, 24}
            ' gives 1 and {0, 30} gives -1. An empty set also gives 1.
            If Count = 1 AndAlso Contains(0) Then '取り除けない
                Return 0
            Else
                For Each wkint In Me
                    Select Case wkint
                        Case 0, 20, 22, 24, 27
                        Case Else
                            Return -1
                    End Select
                Next
                Return 1
            End If
        End Function
        <MethodImpl(MethodImplOptions.AggressiveInlining)> Friend Function ToIntegerAI() As Short
            Dim WKhantei As Short
            If Me Is Nothing Then
                Return 99
            End If
            ' The lambda shares WKhantei, and the guard skips every entry once a match is found.
            ' So the earliest code in this list wins: {30, 10} returns 10.
            Array.ForEach({10, 11, 21, 25, 30, 31, 32, 33, 34, 35, 36, 37, 38, 39, 40, 42, 51, 52, 53, 54, 98, 99},
                 Sub(ob)
                     If WKhantei > 0 Then Exit Sub
                     If Me.Contains(CShort(ob)) Then
                         WKhantei = CShort(ob)
                     Else
                     End If
                 End Sub)
            If WKhantei > 0 Then Return WKhantei

            ' This is reached only when no listed code matched. Here 63 is checked before 62, the
            ' reverse of INMSet's order.
            If Me.Contains(63) Then Return 63
            If Me.Contains(62) Then Return 62
            If Me.Contains(24) Then Return 24
            If Me.Contains(27) Then Return 27
            If Me.Contains(22) Then Return 22
            If Me.Contains(20) Then Return 20
            If WKhantei > 0 Then Return WKhantei
            ' Only a set holding exactly {0} gives 0. An empty set or leftover codes give 99.
            If Count = 1 AndAlso Contains(0) Then
                Return 0
            Else
                Return 99
            End If
        End Function
    End Class


    ''' <summary>
    ''' Rebuilds the map from scratch on each call, and does nothing when gintABC is 0.
    ''' </summary>
    Friend Sub JugyoPrepareAI_ABC()
        Dim i As Integer
        If gintABC = 0 Then Exit Sub
        OPTABCdictLL = New ConcurrentDictionary(Of Integer, HashSet(Of Integer))
        For i = 1 To gintOPTKamMAX
            ' Columns whose first row is 0 are skipped. Example: the column (5, 7, 9) yields
            ' 5→{7,9}, 7→{5,9} and 9→{5,7}. HashSet ignores repeats across columns.
            If gintOPTKam(1, i) > 0 Then
                If OPTABCdictLL.ContainsKey(gintOPTKam(1, i)) Then
                    If gintOPTKam(2, i) > 0 Then OPTABCdictLL(gintOPTKam(1, i)).Add(gintOPTKam(2, i))
                    If gintOPTKam(3, i) > 0 Then OPTABCdictLL(gintOPTKam(1, i)).Add(gintOPTKam(3, i))
                Else
                    OPTABCdictLL.TryAdd(gintOPTKam(1, i), New HashSet(Of Integer))
                    If gintOPTKam(2, i) > 0 Then OPTABCdictLL(gintOPTKam(1, i)).Add(gintOPTKam(2, i))
                    If gintOPTKam(3, i) > 0 Then OPTABCdictLL(gintOPTKam(1, i)).Add(gintOPTKam(3, i))
                End If
                If gintOPTKam(2, i) > 0 Then
                    If OPTABCdictLL.ContainsKey(gintOPTKam(2, i)) Then
                        If gintOPTKam(1, i) > 0 Then OPTABCdictLL(gintOPTKam(2, i)).Add(gintOPTKam(1, i))
                        If gintOPTKam(3, i) > 0 Then OPTABCdictLL(gintOPTKam(2, i)).Add(gintOPTKam(3, i))
                    Else
                        OPTABCdictLL.TryAdd(gintOPTKam(2, i), New HashSet(Of Integer))
                        If gintOPTKam(1, i) > 0 Then OPTABCdictLL(gintOPTKam(2, i)).Add(gintOPTKam(1, i))
                        If gintOPTKam(3, i) > 0 Then OPTABCdictLL(gintOPTKam(2, i)).Add(gintOPTKam(3, i))
                    End If
                End If
                If gintOPTKam(3, i) > 0 Then
                    If OPTABCdictLL.ContainsKey(gintOPTKam(3, i)) Then
                        If gintOPTKam(1, i) > 0 Then OPTABCdictLL(gintOPTKam(3, i)).Add(gintOPTKam(1, i))
                        If gintOPTKam(2, i) > 0 Then OPTABCdictLL(gintOPTKam(3, i)).Add(gintOPTKam(2, i))
                    Else
                        OPTABCdictLL.TryAdd(gintOPTKam(3, i), New HashSet(Of Integer))
                        If gintOPTKam(1, i) > 0 Then OPTABCdictLL(gintOPTKam(3, i)).Add(gintOPTKam(1, i))
                        If gintOPTKam(2, i) > 0 Then OPTABCdictLL(gintOPTKam(3, i)).Add(gintOPTKam(2, i))
                    End If
                End If
            End If
        Next
    End Sub

    Friend Sub SentakuPrepareAI()
        JugyoPrepareAI_ABC()
        ' The upper bound of Parallel.For is exclusive, hence the +1. Each loop finishes before
        ' the next statement runs.
        Parallel.For(1, gintJyugyo + 1, Sub(i As Integer)
                                            JUGYO(i).J_PrepareForAI()
                                        End Sub)
        Parallel.For(0, gintSJyugyo + 1, Sub(i As Integer)
                                             Sentaku(i).S_PrepareForAI()
                                         End Sub)
    End Sub

End Module

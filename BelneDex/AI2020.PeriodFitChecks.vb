Option Strict Off
Option Explicit On
Partial Module AI2020

    ''' <summary>
    ''' Switch of the 3-days-in-a-row exclusion in fChkJ2020Next (「3日連続は除かれる」). Nothing sets
    ''' it, so it stays False and the exclusion is off.
    ''' </summary>
    Friend NGFlg As Boolean

    ''' <summary>
    ''' Tests one day and period (t.intSDD, t.intSHH) for the lesson t: the per-period tests of the
    ''' per-day checkers FCJTHR2020Next and FCSTHR2020Next. False means the period is unsuitable:
    ''' outside the grid, closed in gintKihon (0, 17, 57), a class or room closed there (0), a
    ''' lesson or teacher forbidden there (above 89), or a class, teacher or full room already
    ''' holding another lesson. The lesson's own entries (same kind, number and Jnum) do not count
    ''' as occupation. A JUGYO (intSJ 1) is read from intCNum, intRNum, intLNum and intTNum; a
    ''' Sentaku (intSJ 2) from all classes, rooms, lessons and teachers of its block intJnum.
    ''' </summary>
    Friend Function LvlTFTCheck(ByRef t As TENAOSI.tblTEIAN) As Boolean
        Dim dd As Integer = t.intSDD
        Dim hh As Integer = t.intSHH
        Dim cls() As Integer
        Dim rms() As Integer
        Dim lss() As Integer
        Dim tcs() As Integer

        If dd < 1 OrElse dd > Define.gintDay OrElse hh < 1 OrElse hh > Define.gintHour Then Return False
        Select Case Define.gintKihon.iNM(dd, hh)
            Case 0, 17, 57 '行事　休み
                Return False
        End Select

        If t.intSJ = 2 Then
            If Define.Sentaku(t.intNum).JCCdict Is Nothing OrElse Not Define.Sentaku(t.intNum).JCCdict.ContainsKey(t.intJnum) Then Return False
            cls = Define.Sentaku(t.intNum).JCCdict(t.intJnum)
            rms = Define.Sentaku(t.intNum).JRRdict(t.intJnum)
            lss = Define.Sentaku(t.intNum).JLLdict(t.intJnum)
            tcs = Define.Sentaku(t.intNum).JTTdict(t.intJnum)
        Else
            cls = {t.intCNum}
            rms = {t.intRNum}
            lss = {t.intLNum}
            tcs = {t.intTNum}
        End If

        For Each c As Integer In cls '学級
            If c > 0 Then
                If Define.Class_Renamed(c).iOPT.iNM(dd, hh) = 0 Then Return False
                If fOtherIn2020(Define2.InClass2020(c).DDHH(dd)(hh), t) > 0 Then Return False
            End If
        Next
        For Each l As Integer In lss '関連講義
            If l > 0 AndAlso Define.Lesson(l).iOPT.iNM(dd, hh) > 89 Then Return False
        Next
        For Each tt As Integer In tcs '教師（0 は教師合同）
            If tt > 0 Then
                If Define.Teach(tt).iOPT.iNM(dd, hh) > 89 Then Return False
                If fOtherIn2020(Define2.InTeach2020(tt).DDHH(dd)(hh), t) > 0 Then Return False
            End If
        Next
        For Each r As Integer In rms '講義室
            If r > 0 Then
                If Define.Room(r).iOPT.iNM(dd, hh) = 0 Then Return False
                ' As in FCJTHR2020Next, a used room is full once it holds intLEN lessons.
                Dim others As Integer = fOtherIn2020(Define2.InRoom2020(r).DDHH(dd)(hh), t)
                If others > 0 AndAlso others >= Define.Room(r).intLEN Then Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Counts the entries of one cell that are not the lesson t itself. Codes below 29 are JUGYO
    ''' (intSJ 1), codes above 29 Sentaku (intSJ 2).
    ''' </summary>
    Private Function fOtherIn2020(ByVal cell As Define2.tblINDH2020, ByRef t As TENAOSI.tblTEIAN) As Integer
        Dim n As Integer = 0
        If cell.intNum Is Nothing Then Return 0
        For e As Integer = 1 To cell.intNum(0)
            If cell.intNum(e) = t.intNum AndAlso cell.intJnum(e) = t.intJnum AndAlso
                ((t.intSJ = 2) = (cell.intHOPT(e) > 29)) Then Continue For
            n += 1
        Next
        Return n
    End Function

    ''' <summary>
    ''' True when the block t may stay where it is now: it is placed (its intJnum slot has a day and
    ''' a period) and every period it covers there passes LvlTFTCheck.
    ''' </summary>
    Friend Function fChkS2020(ByRef t As TENAOSI.tblTEIAN) As Boolean
        Dim wk As TENAOSI.tblTEIAN = t
        Dim dd As Integer
        Dim hh As Integer
        Dim ln As Integer = t.intLEN
        Dim i As Integer
        If t.intSJ = 2 Then
            dd = Define.Sentaku(t.intNum).intDnum(t.intJnum)
            hh = Define.Sentaku(t.intNum).intHnum(t.intJnum)
            If ln = 0 Then
                For i = 1 To Define.Sentaku(t.intNum).numMAX
                    If Define.Sentaku(t.intNum).intJnum(i) = t.intJnum Then ln += 1
                Next
            End If
        Else
            dd = Define.JUGYO(t.intNum).intDnum(t.intJnum)
            hh = Define.JUGYO(t.intNum).intHnum(t.intJnum)
            If ln = 0 Then
                For i = 1 To Define.JUGYO(t.intNum).numMAX
                    If Define.JUGYO(t.intNum).intJnum(i) = t.intJnum Then ln += 1
                Next
            End If
            wk.intCNum = Define.JUGYO(t.intNum).CRLT(0).intC
            wk.intRNum = Define.JUGYO(t.intNum).CRLT(0).intR
            wk.intLNum = Define.JUGYO(t.intNum).CRLT(0).intL
            wk.intTNum = Define.JUGYO(t.intNum).CRLT(0).intT
        End If
        If dd <= 0 OrElse hh <= 0 Then Return False
        If ln = 0 Then ln = 1
        For i = 0 To ln - 1
            wk.intSDD = dd
            wk.intSHH = hh + i
            If Not LvlTFTCheck(wk) Then Return False
        Next
        Return True
    End Function
End Module

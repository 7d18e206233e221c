Option Explicit On
Option Strict On

''' <summary>
''' The proposal being checked by AIgogo.fWatchS (one span of a selection group). Its fields are
''' also the loop counters of fWatchS, and its predicates are passed by AddressOf to
''' Array.Exists/TrueForAll. Each predicate does the test fWatchJ writes as a lambda.
''' </summary>
Public Class watch_teian
    Public strZoku1 As String
    Public intSJnum, intSKnum, intLEN, intHH, intJnum, intDDD, intDHH, intTnum As Integer
    Public myCC(), myLL() As Integer

    ''' <summary>True when lesson LL is not blocked at the period intDHH + intHH - 1 of day intDDD.</summary>
    Public Function Cfunction(ByVal LL As Integer) As Boolean
        Return Lesson(LL).iOPT.iNM(intDDD, intDHH + intHH - 1) <= 89
    End Function

    ''' <summary>True when class c is one of this group's classes.</summary>
    Public Function CLSfunction(ByVal c As Integer) As Boolean
        Return Array.IndexOf(myCC, c) >= 0
    End Function

    ''' <summary>True when the neighbour's grade strZoku1 is set and differs from class c's.</summary>
    Public Function lfunction2_1(ByVal c As Integer) As Boolean
        Return strZoku1 <> "" AndAlso Class_Renamed(c).strZoku1 <> strZoku1
    End Function

    Public Function RENRENfunction(ByVal c As Integer) As Boolean
        Return lfunction2_1(c)
    End Function

    ''' <summary>True when class c is a class of the neighbouring group intTnum, index intJnum.</summary>
    Public Function lfunction1_3(ByVal c As Integer) As Boolean
        Return Array.IndexOf(Sentaku(intTnum).JCCdict(CShort(intJnum)), c) >= 0
    End Function

    Public Function LRENRENfunction(ByVal c As Integer) As Boolean
        Return lfunction1_3(c)
    End Function

    ''' <summary>True when a class of the neighbouring group has a set strZoku1 that differs from class c's.</summary>
    Public Function lfunction2_3(ByVal c As Integer) As Boolean
        Return Array.Exists(Sentaku(intTnum).JCCdict(CShort(intJnum)), Function(n) Class_Renamed(n).strZoku1 <> "" AndAlso Class_Renamed(n).strZoku1 <> Class_Renamed(c).strZoku1)
    End Function

    Public Function RENRENRENfunction(ByVal c As Integer) As Boolean
        Return lfunction2_3(c)
    End Function

    ''' <summary>True when one of this group's lessons has a non-blank strZoku2 equal to lesson l's.</summary>
    Public Function RLfunction2_1(ByVal l As Integer) As Boolean
        Return Array.Exists(myLL, Function(m) Trim(Lesson(m).strZoku2) <> "" AndAlso Lesson(m).strZoku2 = Lesson(l).strZoku2)
    End Function

    Public Function RLfunction4_3(ByVal l As Integer) As Boolean
        Return RLfunction2_1(l)
    End Function
End Class

''' <summary>The teacher intteach of the proposal pObject (the teacher's same-day checks of fWatchS).</summary>
Public Class teach_renzoku
    Public pObject As watch_teian
    Public intteach As Integer

    Public Function Function1(ByVal t As Integer) As Boolean
        Return t = intteach
    End Function

    Public Function Tfunction(ByVal t As Integer) As Boolean
        Return t = intteach
    End Function

    ''' <summary>True when the teacher's single lesson at period pObject.intHH is for class c.</summary>
    Public Function Lfunction2(ByVal c As Integer) As Boolean
        Return JUGYO(InTeach2020(intteach).DDHH(pObject.intDDD)(pObject.intHH).intNum(1)).CRLT(0).intC = c
    End Function
End Class

''' <summary>The teacher intteach of the proposal pObject4 (the periods just before and after the span).</summary>
Public Class teach_followerror
    Public pObject4 As watch_teian
    Public intteach As Integer

    ''' <summary>True when the teacher's single lesson in the period before the span is for class c.</summary>
    Public Function lfunction1_1(ByVal c As Integer) As Boolean
        With pObject4
            Return JUGYO(InTeach2020(intteach).DDHH(.intDDD)(.intDHH - 1 + .intSJnum - .intSKnum).intNum(1)).CRLT(0).intC = c
        End With
    End Function

    ''' <summary>True when the teacher's single lesson in the period after the span is for class c.</summary>
    Public Function LRENfunction(ByVal c As Integer) As Boolean
        With pObject4
            Return JUGYO(InTeach2020(intteach).DDHH(.intDDD)(.intDHH + .intLEN + .intSJnum - .intSKnum).intNum(1)).CRLT(0).intC = c
        End With
    End Function

    Public Function Tfunction1_3(ByVal t As Integer) As Boolean
        Return t = intteach
    End Function

    Public Function Tfunction2_3(ByVal t As Integer) As Boolean
        Return t = intteach
    End Function
End Class

''' <summary>The class intCls of the proposal Pobject7 (lessons sharing strZoku2 next to the span).</summary>
Public Class class_followerror
    Public Pobject7 As watch_teian
    Public intCls As Integer

    ''' <summary>True when lesson l has a non-blank strZoku2 equal to that of the class's single lesson before the span.</summary>
    Public Function RLfunction1(ByVal l As Integer) As Boolean
        With Pobject7
            Return Trim(Lesson(l).strZoku2) <> "" AndAlso Lesson(JUGYO(InClass2020(intCls).DDHH(.intDDD)(.intDHH - 1 + .intSJnum - .intSKnum).intNum(1)).CRLT(0).intL).strZoku2 = Lesson(l).strZoku2
        End With
    End Function

    ''' <summary>The same for the class's single lesson after the span.</summary>
    Public Function RLfunction3(ByVal l As Integer) As Boolean
        With Pobject7
            Return Trim(Lesson(l).strZoku2) <> "" AndAlso Lesson(JUGYO(InClass2020(intCls).DDHH(.intDDD)(.intDHH + .intLEN + .intSJnum - .intSKnum).intNum(1)).CRLT(0).intL).strZoku2 = Lesson(l).strZoku2
        End With
    End Function

    Public Function RLfunction2(ByVal c As Integer) As Boolean
        Return c = intCls
    End Function

    Public Function RLfunction4(ByVal c As Integer) As Boolean
        Return c = intCls
    End Function
End Class

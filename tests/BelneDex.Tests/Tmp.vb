Public Class TmpTests
    <Fact>
    Public Sub TwiceA()
        UI.Run(Sub() Timetable.NewSmall())
    End Sub
    <Fact>
    Public Sub TwiceB()
        UI.Run(Sub() Timetable.NewSmall())
    End Sub
End Class

Option Strict Off
Option Explicit On

Public Class Scratch
    Shared Sub Log(s As String)
        IO.File.AppendAllText("/tmp/j11c/log.txt", s & vbLf)
    End Sub
    <Fact>
    Public Sub ExploreJflg()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   For m = 1 To Sentaku(1).intCRLTMAX
                       Log("row " & m & " jflg '" & New String(Sentaku(1).CRLT(m).jFlg) & "' numMAX " & Sentaku(1).numMAX & " crlt0 '" & New String(Sentaku(1).CRLT(0).jFlg) & "'")
                   Next
                   mdi2020.Instance.menuSjyugyo_Click(Nothing, EventArgs.Empty)
                   Dim g = frmSJyugyo.Instance.grdSJyu
                   For r = 0 To g.RowCount - 1
                       Dim line = ""
                       For c = 0 To 12
                           line &= CStr(g(c, r).Value) & "|"
                       Next
                       Log(line)
                   Next
               End Sub)
    End Sub
End Class

Option Strict Off
Option Explicit On

''' <summary>
''' 作成と手直し: making the timetable (作成 and its stages, 続き, 学習駒入れ, 授業設定のチェック),
''' unplacing, the specified-lesson items, fixing, and the windows that show and change the result.
''' Every test builds Timetable.NewSmall (7 lessons, 24 periods, and 選択A, 2 periods for 1-2 and
''' 1-3) and runs the menu item's own handler; the run (BGWork, on the UI thread with DoEvents)
''' has ended when the handler returns.
''' </summary>
Public Class MakeTests

    ''' <summary>The time limit typed into frmCName, in seconds.</summary>
    Private Const Limit As String = "20"

    ''' <summary>
    ''' 作成（最初から）: every piece is placed, no class, teacher or room is used twice in one period
    ''' (read from JUGYO and Sentaku), the fixed piece stays where it was; the run ends with its
    ''' question and the AI overview opens. キャンセル in frmCName stops a later run before it starts
    ''' (it once went on with the limit left from the run before).
    ''' </summary>
    <Fact>
    Public Sub MakeFromTheStartPlacesEveryPieceOnce()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(7, 3, 2)
                   Assert.Equal(20, CInt(JUGYO(7).intHOPT(1)))
                   Dim m = mdi2020.Instance
                   Dim seen = Run(Sub() m.menuSMake.PerformClick())
                   Assert.Contains(seen, Function(s) s.Contains("時間割作成を完了しました。一覧表示をおこないますか？"))
                   AssertWhole(26, 0)
                   Assert.Equal({3S, 2S}, {JUGYO(7).intDnum(1), JUGYO(7).intHnum(1)})
                   Assert.Equal(20, CInt(JUGYO(7).intHOPT(1)))
                   Assert.True(frmTenall2.Instance.Visible)

                   Dim before = Where()
                   seen = Run(Sub() m.menuSMake.PerformClick(), cancel:=True)
                   Assert.Contains(seen, Function(s) s.Contains("時間割作成を中断しました"))
                   Assert.Equal(before, Where())
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ' ---------------------------------------------------------------- helpers

    ''' <summary>
    ''' Runs a menu item's handler and answers the dialogs it opens as a user does: frmCName gets the
    ''' time limit and 開始 (or キャンセル), the choice dialogs get choose, a message box its accept
    ''' button (OK / はい). Returns the dialogs' captions and texts.
    ''' </summary>
    Private Function Run(ByVal body As Action, Optional ByVal cancel As Boolean = False, Optional ByVal choose As Action(Of Form) = Nothing) As List(Of String)
        Return UI.Answering(Sub()
                                body()
                                Timetable.Settle()
                            End Sub,
                            Function(f)
                                f.BeginInvoke(Sub()
                                                  If TypeOf f Is frmCName Then
                                                      Dim d = CType(f, frmCName)
                                                      d.Text1.Text = Limit
                                                      If cancel Then d._Command1_0.PerformClick() Else d._Command1_1.PerformClick()
                                                  ElseIf f.GetType().Name = "MessageBoxForm" Then
                                                      f.AcceptButton.PerformClick()
                                                  ElseIf choose IsNot Nothing Then
                                                      choose(f)
                                                  ElseIf f.AcceptButton IsNot Nothing Then
                                                      f.AcceptButton.PerformClick()
                                                  Else
                                                      f.Close()
                                                  End If
                                              End Sub)
                                Return DialogResult.None
                            End Function)
    End Function

    ''' <summary>Where every piece is: lesson kind (J/S), number, slot, day.period and HOPT.</summary>
    Private Function Where() As String
        Dim s As New List(Of String)
        For j = 1 To gintJyugyo
            For i = 1 To JUGYO(j).numMAX
                s.Add("J" & j & "." & i & "@" & JUGYO(j).intDnum(i) & "." & JUGYO(j).intHnum(i) & ":" & JUGYO(j).intHOPT(i))
            Next
        Next
        For j = 1 To gintSJyugyo
            For i = 1 To Sentaku(j).numMAX
                s.Add("S" & j & "." & i & "@" & Sentaku(j).intDnum(i) & "." & Sentaku(j).intHnum(i) & ":" & Sentaku(j).intHOPT(i))
            Next
        Next
        Return String.Join(" ", s)
    End Function

    ''' <summary>
    ''' The program's rules on the result, read from JUGYO and Sentaku: placed pieces counted, no
    ''' class, teacher or room twice in one period (an elective's rows each take part in the periods
    ''' their jFlg marks), a block's periods in a row on one day; every unplaced piece is a remaining
    ''' piece (gintNOKORI, and one NOKORI entry per unplaced block after sJSSETNOKORI).
    ''' </summary>
    Private Sub AssertWhole(ByVal placed As Integer, ByVal unplaced As Integer)
        Dim used As New Dictionary(Of String, String)
        Dim nPlaced = 0, nUnplaced = 0, blocks = 0
        Dim take = Sub(what As String, who As Integer, d As Integer, h As Integer, piece As String)
                       Dim key = what & who & "@" & d & "." & h
                       Assert.False(used.ContainsKey(key), key & " holds " & If(used.ContainsKey(key), used(key), "") & " and " & piece)
                       used(key) = piece
                   End Sub
        For j = 1 To gintJyugyo
            For i = 1 To JUGYO(j).numMAX
                Dim d = JUGYO(j).intDnum(i), h = JUGYO(j).intHnum(i)
                If d > 0 AndAlso h > 0 Then
                    nPlaced += 1
                    take("C", JUGYO(j).CRLT(0).intC, d, h, "J" & j)
                    take("T", JUGYO(j).CRLT(0).intT, d, h, "J" & j)
                    take("R", JUGYO(j).CRLT(0).intR, d, h, "J" & j)
                    Dim first = Array.IndexOf(JUGYO(j).intJnum, JUGYO(j).intJnum(i), 1)
                    Assert.Equal(JUGYO(j).intDnum(first), d)
                    Assert.Equal(JUGYO(j).intHnum(first) + i - first, CInt(h))
                Else
                    nUnplaced += 1
                    If Array.IndexOf(JUGYO(j).intJnum, JUGYO(j).intJnum(i), 1) = i Then blocks += 1
                End If
            Next
        Next
        For j = 1 To gintSJyugyo
            For i = 1 To Sentaku(j).numMAX
                Dim d = Sentaku(j).intDnum(i), h = Sentaku(j).intHnum(i)
                If d > 0 AndAlso h > 0 Then
                    nPlaced += 1
                    For n = 1 To Sentaku(j).intCRLTMAX
                        If Sentaku(j).CRLT(n).jFlg(i - 1) = "○"c Then
                            take("C", Sentaku(j).CRLT(n).intC, d, h, "S" & j)
                            take("T", Sentaku(j).CRLT(n).intT, d, h, "S" & j)
                            take("R", Sentaku(j).CRLT(n).intR, d, h, "S" & j)
                        End If
                    Next
                Else
                    nUnplaced += 1
                    If Array.IndexOf(Sentaku(j).intJnum, Sentaku(j).intJnum(i), 1) = i Then blocks += 1
                End If
            Next
        Next
        Assert.Equal(placed, nPlaced)
        Assert.Equal(unplaced, nUnplaced)
        sJSSETALL(False)
        Assert.Equal(unplaced, gintNOKORI)
        sJSSETNOKORI()
        Assert.Equal(blocks, NOKORI(0).intNum)
    End Sub
End Class

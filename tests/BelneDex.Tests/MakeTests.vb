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
    ''' message (a question too where the list while making, SINTYOK, is off) and the AI overview
    ''' opens. frmCName refuses an empty limit and stays open; its キャンセル then stops the run
    ''' before it starts (it once went on with the limit left from the run before).
    ''' </summary>
    <Fact>
    Public Sub MakeFromTheStartPlacesEveryPieceOnce()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(7, 3, 2)
                   Assert.Equal(20, CInt(JUGYO(7).intHOPT(1)))
                   Dim m = mdi2020.Instance
                   Dim seen = Run(Sub() m.menuSMake.PerformClick())
                   Assert.Contains(seen, Function(s) s.Contains("時間割作成を完了しました。"))
                   AssertWhole(26, 0)
                   Assert.Equal({3S, 2S}, {JUGYO(7).intDnum(1), JUGYO(7).intHnum(1)})
                   Assert.Equal(20, CInt(JUGYO(7).intHOPT(1)))
                   Assert.True(frmTenall2.Instance.Visible)

                   Dim before = Where()
                   seen = Run(Sub() m.menuSMake.PerformClick(), seconds:="")
                   Assert.Contains(seen, Function(s) s.Contains("入力エラー: 作成にかける時間は１秒以上で、数字で指定してください"))
                   Assert.Contains(seen, Function(s) s.Contains("時間割作成を中断しました"))
                   Assert.Equal(before, Where())
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' The stages of 作成 from the same placed timetable: （続き＋選択+連続授業のみ） keeps every
    ''' placed piece; （確定＋選択+連続授業のみ） keeps the fixed piece and places only the elective
    ''' and the 2-period 理科 block (the single periods stay remaining pieces); （確定＋選択授業のみ）
    ''' only the elective; （確定のみ） only the fixed piece. Each stage ends with its question and
    ''' opens the remaining-pieces window when pieces are left.
    ''' </summary>
    <Fact>
    Public Sub MakeStagesStopWhereTheMenuSays()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(7, 3, 2)
                   Dim m = mdi2020.Instance
                   Run(Sub() m.menuSMake.PerformClick())
                   AssertWhole(26, 0)

                   Dim seen = Run(Sub() m.menuSMake3.PerformClick())
                   Assert.Contains(seen, Function(s) s.Contains("時間割作成を完了しました"))
                   AssertWhole(26, 0)

                   Run(Sub() m._menuSMake2_3.PerformClick())
                   AssertWhole(5, 21)
                   Assert.True(JUGYO(6).intDnum(1) > 0 AndAlso Sentaku(1).intDnum(1) > 0 AndAlso Sentaku(1).intDnum(2) > 0)
                   Assert.Equal({3S, 2S}, {JUGYO(7).intDnum(1), JUGYO(7).intHnum(1)})
                   Assert.True(frmNOKORI.Instance.Visible)

                   Run(Sub() m._menuSMake2_2.PerformClick())
                   AssertWhole(3, 23)
                   Assert.True(Sentaku(1).intDnum(1) > 0 AndAlso Sentaku(1).intDnum(2) > 0)

                   Run(Sub() m._menuSMake2_1.PerformClick())
                   AssertWhole(1, 25)
                   Assert.Equal({3S, 2S}, {JUGYO(7).intDnum(1), JUGYO(7).intHnum(1)})
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 作成（指定科目のみ） places only the chosen subject's pieces (国語, 8); キャンセル in its subject
    ''' dialog stops the run with its message. 作成（続き） then places the rest, and 作成（続き
    ''' 赤駒の自動振替） places the pieces taken off again (its log names the run).
    ''' </summary>
    <Fact>
    Public Sub ContinueRunsPlaceWhatIsLeft()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim m = mdi2020.Instance
                   Dim kokugo = Timetable.Index(Lesson, gintLesson, "国語")
                   Dim seen = Run(Sub() m.menuDMake2.PerformClick(), choose:=Sub(f) CType(f, frmMLessonSEL)._comSenPrn1_1.PerformClick())
                   Assert.Contains(seen, Function(s) s.Contains("時間割作成を中断しました"))
                   AssertWhole(0, 26)

                   Run(Sub() m.menuDMake2.PerformClick(), choose:=Sub(f)
                                                                     Dim d = CType(f, frmMLessonSEL)
                                                                     d.OptionLL(kokugo).Checked = True
                                                                     d._comSenPrn1_0.PerformClick()
                                                                 End Sub)
                   AssertWhole(8, 18)
                   For j = 1 To gintJyugyo
                       For i = 1 To JUGYO(j).numMAX
                           Assert.Equal(JUGYO(j).CRLT(0).intL = kokugo, JUGYO(j).intDnum(i) > 0)
                       Next
                   Next

                   seen = Run(Sub() m.menuDMake.PerformClick())
                   Assert.Contains(seen, Function(s) s.Contains("時間割作成を完了しました"))
                   AssertWhole(26, 0)

                   UI.AnsweringOK(Sub() m.menuHAZUSHIT.PerformClick())
                   AssertWhole(4, 22)
                   Run(Sub() m.menuSMake4.PerformClick())
                   AssertWhole(26, 0)
                   Assert.Contains("赤駒の自動振替", fmLOG.Instance.Text1.Text)
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' (issue 6) A piece that can't be placed is left as a remaining piece: 江藤 (体育 2 and 選択A 2)
    ''' is forbidden in all but two periods through the AI overview's 先生禁制 (which refuses a
    ''' period that holds a lesson). 作成 warns of the overloaded teacher, places every other piece
    ''' without clashes and leaves two 江藤 pieces unplaced, listed in NOKORI and in the
    ''' remaining-pieces window, which 残り駒表示 closes and opens again.
    ''' </summary>
    <Fact>
    Public Sub APieceThatCannotBePlacedIsLeftRemaining()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(1, 1, 3)
                   Dim m = mdi2020.Instance
                   Dim etou = Timetable.Index(Teach, gintTeach, "江藤")
                   Dim aoki = Timetable.Index(Teach, gintTeach, "青木")
                   Dim ai = Overview(teachers:=True)
                   Dim refused = UI.AnsweringOK(Sub()
                                                    RightClick(ai, aoki, 1, 3)
                                                    Choose(m.pop1Kinsei)
                                                End Sub)
                   Assert.Contains(refused, Function(s) s.Contains("この時限には授業があります"))
                   Assert.True(Teach(aoki).iOPT.iNM(1, 3) < 90)
                   For d = 1 To gintDay
                       For h = 1 To gintHour
                           If d = 1 AndAlso h <= 2 Then Continue For
                           RightClick(ai, etou, d, h)
                           Choose(m.pop1Kinsei)
                           Assert.Equal(90, Teach(etou).iOPT.iNM(d, h))
                       Next
                   Next

                   Dim seen = Run(Sub() m.menuSMake.PerformClick(), seconds:="4")
                   Assert.Contains(seen, Function(s) s.Contains("授業の多すぎる先生がいます") AndAlso s.Contains("江藤"))
                   AssertWhole(24, 2)
                   For j = 1 To gintJyugyo
                       For i = 1 To JUGYO(j).numMAX
                           If JUGYO(j).intDnum(i) = 0 Then Assert.Equal(etou, JUGYO(j).CRLT(0).intT)
                       Next
                   Next
                   Assert.Equal(2, NOKORI(0).intNum)
                   Assert.True(frmNOKORI.Instance.Visible)
                   Assert.True(m.menuNOKORIKOMA.Checked)
                   m.menuNOKORIKOMA.PerformClick()
                   Assert.False(Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Name = "frmNOKORI" AndAlso f.Visible))
                   m.menuNOKORIKOMA.PerformClick()
                   Assert.True(frmNOKORI.Instance.Visible)
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' The spacing band (予備時間, gintOBIFLG) round the 2-period 理科 block, placed on day 2 from
    ''' period 2, marks its start point (Bol62) where it does with 二時間帯 (gintNIDOBI) on: its
    ''' other period's block ends on period 4, so period 4 and not period 3.
    ''' </summary>
    <Fact>
    Public Sub TheSpacingBandStartIsTheSameWithOrWithoutNIDOBI()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim rika = Timetable.Index(Lesson, gintLesson, "理科")
                   Dim j = Enumerable.Range(1, gintJyugyo).First(Function(n) JUGYO(n).CRLT(0).intL = rika)
                   Timetable.Place(j, 2, 2)
                   Dim t As TENAOSI.tblTEIAN
                   t.intSJ = 1 : t.intNum = j : t.intJnum = JUGYO(j).intJnum(1) : t.intKnum = t.intJnum
                   t.intLEN = 2 : t.intSDD = 2 : t.intSHH = 2
                   ' The options stay settings of this test only (the options a later test saves).
                   Dim was = {gintOBIFLG, gintNIDOBI}
                   gintOBIFLG = 1
                   Dim starts = Function(nidobi As Integer)
                                    gintNIDOBI = nidobi
                                    Dim grid = Enumerable.Range(0, gintDay + 1).Select(Function(d) Enumerable.Range(0, gintHour + 1).Select(Function(h) New AI2020.INMSet(True)).ToArray()).ToArray()
                                    AI2020.fChkObi2020(t, grid)
                                    Return (From d In Enumerable.Range(1, gintDay) From h In Enumerable.Range(1, gintHour) Where grid(d)(h).Bol62 Select d & "." & h).ToArray()
                                End Function
                   Try
                       Assert.Equal({"2.4"}, starts(1))
                       Assert.Equal({"2.4"}, starts(0))
                   Finally
                       gintOBIFLG = was(0) : gintNIDOBI = was(1)
                   End Try
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 学習駒入れ places every piece through its own dialog (frmLearnGo) and says so; 授業設定の
    ''' チェック writes its findings to the log: none on the small timetable, then the teacher with
    ''' more lessons than periods once 井上 gets 19 more 数学 periods.
    ''' </summary>
    <Fact>
    Public Sub LearningPlacementAndTheLessonCheck()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim m = mdi2020.Instance
                   Dim seen = Run(Sub() m.MenuLearn.PerformClick(), choose:=Sub(f)
                                                                               Dim d = CType(f, frmLearnGo)
                                                                               d.Text1.Text = Limit
                                                                               d._Command1_1.PerformClick()
                                                                           End Sub)
                   Assert.Contains(seen, Function(s) s.Contains("駒入れを終了しました"))
                   AssertWhole(26, 0)

                   Run(Sub() m.menuchekSJ.PerformClick())
                   Dim log = fmLOG.Instance.Text1.Text
                   Assert.Contains("登録済み授業が多すぎるクラスや先生は見つかりませんでした", log)
                   Assert.Contains("授業のチェックを終了しました", log)

                   m.menuJyugyo_Click(m.menuJyugyo, EventArgs.Empty)
                   Timetable.AddLessons("井上", "数学", 19, {"1-1"})
                   frmJyugyo.Instance.Close()
                   Run(Sub() m.menuchekSJ.PerformClick())
                   Assert.Contains("授業の多すぎる先生がいます。（井上）", fmLOG.Instance.Text1.Text)
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 駒はずし: 指定時限・曜日 takes off what stands in the clicked periods (a 2-period block
    ''' whole), keeps the fixed piece there with its message, and キャンセル changes nothing; 単駒
    ''' すべて takes off the single ordinary pieces only; 全駒はずし takes off all but the fixed one.
    ''' Every piece taken off is a remaining piece.
    ''' </summary>
    <Fact>
    Public Sub UnplacingTakesOffWhatIsAsked()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(7, 3, 2)
                   Dim m = mdi2020.Instance
                   Run(Sub() m.menuSMake.PerformClick())
                   AssertWhole(26, 0)
                   Dim before = Where()
                   UI.Answering(Sub() m.menuHAZUSHIDH.PerformClick(), Function(f)
                                                                          f.BeginInvoke(Sub() CType(f, frmJDHHaz).Command1.PerformClick())
                                                                          Return DialogResult.None
                                                                      End Function)
                   Assert.Equal(before, Where())

                   Dim rika = {JUGYO(6).intDnum(2), JUGYO(6).intHnum(2)}
                   Dim seen = Run(Sub() m.menuHAZUSHIDH.PerformClick(), choose:=Sub(f)
                                                                                   Dim d = CType(f, frmJDHHaz)
                                                                                   ClickCell(d, rika(0), rika(1))
                                                                                   ClickCell(d, 3, 2)
                                                                                   d.Command4.PerformClick()
                                                                               End Sub)
                   Assert.Contains(seen, Function(s) s.Contains("確定授業は駒はずしできませんでした"))
                   Assert.Equal(0, CInt(JUGYO(6).intDnum(1)))
                   Assert.Equal({3S, 2S}, {JUGYO(7).intDnum(1), JUGYO(7).intHnum(1)})
                   Dim others = Enumerable.Range(1, gintJyugyo).Where(Function(j) j <> 6).Sum(Function(j) Enumerable.Range(1, JUGYO(j).numMAX).Count(Function(i) JUGYO(j).intDnum(i) = rika(0) AndAlso JUGYO(j).intHnum(i) = rika(1)))
                   Assert.Equal(0, others)
                   Dim left = 26 - Where().Split(" "c).Count(Function(w) w.Contains("@0.0"))
                   AssertWhole(left, 26 - left)

                   Run(Sub() m.menuSMake3.PerformClick())
                   seen = Run(Sub() m.menuHAZUSHIT.PerformClick())
                   Assert.Contains(seen, Function(s) s.Contains("連続授業や確定授業は駒はずしできませんでした"))
                   AssertWhole(5, 21)

                   seen = Run(Sub() m.menuHAZUSHIZ.PerformClick())
                   Assert.Contains(seen, Function(s) s.Contains("確定授業は駒はずしできませんでした"))
                   AssertWhole(1, 25)
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' The specified-lesson items: 指定授業を確定授業に / 確定解除 / 駒はずし act on the lessons ticked in
    ''' frmJyuSen only (キャンセル: nothing); the same for the elective ticked in frmSChoicee; 指定選択
    ''' 授業を駒入れ places only that elective; 指定授業を駒入れ places only the lessons whose
    ''' teacher, subject, class and room are chosen in turn (青木, 国語, 1-1: 国語 in 1-1, not in 1-2).
    ''' </summary>
    <Fact>
    Public Sub SpecifiedLessonsAndElectives()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim m = mdi2020.Instance
                   Run(Sub() m.menuSMake.PerformClick())
                   Dim before = Where()
                   Run(Sub() m.menuSHITEI3.PerformClick(), choose:=Sub(f) CType(f, frmJyuSen)._comSenPrn3_1.PerformClick())
                   Assert.Equal(before, Where())

                   Run(Sub() m.menuSHITEI3.PerformClick(), choose:=Tick(1, 6))
                   Assert.All(Enumerable.Range(1, 4), Sub(i) Assert.Equal(20, CInt(JUGYO(1).intHOPT(i))))
                   Assert.Equal({21, 23}, {CInt(JUGYO(6).intHOPT(1)), CInt(JUGYO(6).intHOPT(2))})
                   Assert.All(Enumerable.Range(1, 4), Sub(i) Assert.Equal(10, CInt(JUGYO(2).intHOPT(i))))
                   Run(Sub() m.menuSHITEI4.PerformClick(), choose:=Tick(6))
                   Assert.Equal({11, 13}, {CInt(JUGYO(6).intHOPT(1)), CInt(JUGYO(6).intHOPT(2))})
                   Assert.Equal(20, CInt(JUGYO(1).intHOPT(1)))
                   Run(Sub() m.menuSHITEI5.PerformClick(), choose:=Tick(1, 2))
                   AssertWhole(18, 8)
                   Assert.True(JUGYO(3).intDnum(1) > 0 AndAlso JUGYO(1).intDnum(1) = 0 AndAlso JUGYO(2).intDnum(1) = 0)

                   Run(Sub() m.menuSHITEIs3.PerformClick(), choose:=TickElective)
                   Assert.Equal({40, 40}, {CInt(Sentaku(1).intHOPT(1)), CInt(Sentaku(1).intHOPT(2))})
                   Run(Sub() m.menuSHITEIs4.PerformClick(), choose:=TickElective)
                   Assert.Equal({30, 30}, {CInt(Sentaku(1).intHOPT(1)), CInt(Sentaku(1).intHOPT(2))})
                   Run(Sub() m.menuSHITEIs5.PerformClick(), choose:=TickElective)
                   AssertWhole(16, 10)
                   Run(Sub() m.menuSHITEIs6.PerformClick(), choose:=TickElective)
                   AssertWhole(18, 8)
                   Assert.True(Sentaku(1).intDnum(1) > 0 AndAlso Sentaku(1).intDnum(2) > 0 AndAlso JUGYO(1).intDnum(1) = 0)

                   Dim names As New Dictionary(Of Type, String) From {{GetType(frmAIT), "青木"}, {GetType(frmAIL), "国語"}, {GetType(frmAIC), "1-1"}}
                   Run(Sub() m.menuSHITEI6.PerformClick(), choose:=Sub(f)
                                                                      Dim boxes As CheckBox() = If(TypeOf f Is frmAIT, CObj(f).chkSenPrn1, CObj(f).chkSenPrn2)
                                                                      For i = 1 To boxes.Length - 1
                                                                          If boxes(i) IsNot Nothing AndAlso (If(names.ContainsKey(f.GetType()), boxes(i).Text = names(f.GetType()), boxes(i).Enabled)) Then boxes(i).CheckState = CheckState.Checked Else If boxes(i) IsNot Nothing Then boxes(i).CheckState = CheckState.Unchecked
                                                                      Next
                                                                      If TypeOf f Is frmAIT Then CObj(f)._comSenPrn1_0.PerformClick() Else CObj(f)._comSenPrn2_0.PerformClick()
                                                                  End Sub)
                   AssertWhole(22, 4)
                   Assert.True(Enumerable.Range(1, 4).All(Function(i) JUGYO(1).intDnum(i) > 0 AndAlso JUGYO(2).intDnum(i) = 0))
                   Assert.Equal(0, gintShiteFLG)
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' 全授業を確定授業に fixes every placed piece (ordinary 10–13 → 20–23, elective 30 → 40);
    ''' 単駒すべて確定解除 unfixes only the fixed single ordinary pieces; 全授業を確定解除 unfixes the
    ''' rest. Nothing moves.
    ''' </summary>
    <Fact>
    Public Sub FixAllUnfixSinglesAndUnfixAll()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim m = mdi2020.Instance
                   Run(Sub() m.menuSMake.PerformClick())
                   Dim places = Where().Split(" "c).Select(Function(w) w.Split(":"c)(0)).ToList()
                   m.menuSHITEIA.PerformClick()
                   Assert.All(Where().Split(" "c), Sub(w) Assert.True(CInt(w.Split(":"c)(1)) >= 20 AndAlso CInt(w.Split(":"c)(1)) Mod 20 <= 3 OrElse CInt(w.Split(":"c)(1)) >= 40, w))
                   Assert.Equal({21, 23}, {CInt(JUGYO(6).intHOPT(1)), CInt(JUGYO(6).intHOPT(2))})
                   Assert.Equal(40, CInt(Sentaku(1).intHOPT(1)))
                   m.menuSHITEIC.PerformClick()
                   Assert.Equal(10, CInt(JUGYO(1).intHOPT(1)))
                   Assert.Equal({21, 23}, {CInt(JUGYO(6).intHOPT(1)), CInt(JUGYO(6).intHOPT(2))})
                   Assert.Equal(40, CInt(Sentaku(1).intHOPT(1)))
                   m.menuSHITEIB.PerformClick()
                   Assert.Equal({11, 13}, {CInt(JUGYO(6).intHOPT(1)), CInt(JUGYO(6).intHOPT(2))})
                   Assert.Equal(30, CInt(Sentaku(1).intHOPT(1)))
                   Assert.Equal(places, Where().Split(" "c).Select(Function(w) w.Split(":"c)(0)).ToList())
                   AssertWhole(26, 0)
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' The AI overview's popup on a placed piece (数学 in 1-1): 確定-通常 fixes and frees it;
    ''' 振替提案 / 移動提案 open the proposals (frmTEIAN) in their mode, a fixed piece gets the
    ''' message instead; 駒はずし takes it off (a fixed one is refused); この駒を削除 / この駒を追加
    ''' take a period from the lesson and give one back (unplaced); 授業設定を開く opens the lesson
    ''' (or elective) settings; 関連情報表示 lists the piece's teacher, subject, class and room;
    ''' 自習監督を設定 gives the period to a free teacher as a 補 lesson; 駒書き換え moves the
    ''' period to another room as its own lesson.
    ''' </summary>
    <Fact>
    Public Sub OverviewPopupActsOnThePiece()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Timetable.Place(7, 3, 2)
                   Dim m = mdi2020.Instance
                   Run(Sub() m.menuSMake.PerformClick())
                   Dim ai = Overview(teachers:=False)
                   Dim c11 = JUGYO(3).CRLT(0).intC
                   Dim at = Function(j As Integer, i As Integer) New Integer() {JUGYO(j).intDnum(i), JUGYO(j).intHnum(i)}
                   Dim p = at(3, 1)

                   RightClick(ai, c11, p(0), p(1))
                   Assert.Equal({1, 3, p(0), p(1)}, {TeMigi.sSJ, TeMigi.sJJ, TeMigi.sDD, TeMigi.sHH})
                   Choose(m.pop1TuKaku)
                   Assert.Equal(20, CInt(JUGYO(3).intHOPT(1)))
                   RightClick(ai, c11, p(0), p(1))
                   Dim seen = UI.AnsweringOK(Sub() Choose(m.pop1Huri))
                   Assert.Contains(seen, Function(s) s.Contains("確定授業は振替提案できません"))
                   seen = UI.AnsweringOK(Sub() Choose(m.pop1Hazusi))
                   Assert.Contains(seen, Function(s) s.Contains("確定授業は駒はずしできません"))
                   Assert.Equal(p, at(3, 1))
                   RightClick(ai, c11, p(0), p(1))
                   Choose(m.pop1TuKaku)
                   Assert.Equal(10, CInt(JUGYO(3).intHOPT(1)))

                   RightClick(ai, c11, p(0), p(1))
                   Choose(m.pop1Huri)
                   Assert.True(frmTEIAN.Instance.Visible)
                   Assert.Equal({1, 3, 1}, {TeachTeNaMode, tenaNUM, TenaSJ})
                   Choose(m.pop1ido)
                   Assert.Equal(2, TeachTeNaMode)
                   frmTEIAN.Instance.Close()

                   RightClick(ai, c11, p(0), p(1))
                   Choose(m.pop1Hazusi)
                   AssertWhole(25, 1)
                   Assert.Equal({0, 0}, at(3, 1))

                   p = at(3, 2)
                   RightClick(ai, c11, p(0), p(1))
                   Choose(m.Pop1komaDel)
                   Assert.Equal(3, JUGYO(3).numMAX)
                   AssertWhole(24, 1)
                   p = at(3, 2)
                   RightClick(ai, c11, p(0), p(1))
                   Choose(m.Pop1komaAdd)
                   Assert.Equal(4, JUGYO(3).numMAX)
                   AssertWhole(24, 2)

                   p = at(3, 2)
                   RightClick(ai, c11, p(0), p(1))
                   Choose(m.pop1Jyugyou)
                   Assert.True(frmJyugyo.Instance.Visible)
                   frmJyugyo.Instance.Close()
                   Dim s1 = {Sentaku(1).intDnum(1), Sentaku(1).intHnum(1)}
                   RightClick(ai, Sentaku(1).CRLT(1).intC, s1(0), s1(1))
                   Choose(m.pop1Jyugyou)
                   Assert.True(frmSJyugyo.Instance.Visible)
                   Assert.Equal(1, frmSJyugyo.Instance.ComboS.SelectedIndex)
                   frmSJyugyo.Instance.Close()

                   ' The kinds listed are options that a passed start-up check reads (LicRegCheck;
                   ' ProgramSetup starts behind it): by default classes and teachers.
                   TenaVFLGC = 1 : TenaVFLGR = 0 : TenaVFLGL = 0 : TenaVFLGT = 1
                   RightClick(ai, c11, p(0), p(1))
                   Choose(m.pop1Kanren)
                   Assert.True(frmJohoV.Instance.Visible)
                   Dim shown = Enumerable.Range(1, TenatblVICnt).Select(Function(i) TenatblVI(i).crltV & ":" & TenatblVI(i).crltNumV).ToList()
                   Assert.Equal({"1:" & c11, "4:" & JUGYO(3).CRLT(0).intT}, shown)
                   frmJohoV.Instance.Close()

                   Dim free = Enumerable.Range(1, gintTeach).First(Function(t) InTeach2020(t).DDHH(p(0))(p(1)).intNum(0) = 0 AndAlso Teach(t).iOPT.iNM(p(0), p(1)) < 90)
                   Dim lessons = gintJyugyo
                   RightClick(ai, c11, p(0), p(1))
                   Run(Sub() Choose(m.pop1Jisyu), choose:=Sub(f)
                                                                    Dim radios = CType(f, frmJiTeachSEL).chkSenPrn1
                                                                    For t = 1 To gintTeach
                                                                        radios(t).Checked = (t = free)
                                                                    Next
                                                                    CType(f, frmJiTeachSEL)._comSenPrn1_0.PerformClick()
                                                                End Sub)
                   Assert.Equal(lessons + 1, gintJyugyo)
                   Assert.Equal(free, JUGYO(gintJyugyo).CRLT(0).intT)
                   Assert.StartsWith("補:", JUGYO(gintJyugyo).strName)
                   Assert.Equal(3, JUGYO(3).numMAX)
                   ' The period stays where it was when the program's re-check (sJchange) lets it,
                   ' and is otherwise left a remaining piece.
                   Dim kept = If(p.SequenceEqual(at(gintJyugyo, 1)), 1, 0)
                   Assert.True(kept = 1 OrElse at(gintJyugyo, 1).Sum() = 0)
                   AssertWhole(23 + kept, 3 - kept)

                   p = at(4, 1)
                   free = Enumerable.Range(1, gintTeach).First(Function(t) InTeach2020(t).DDHH(p(0))(p(1)).intNum(0) = 0 AndAlso Teach(t).iOPT.iNM(p(0), p(1)) < 90)
                   RightClick(ai, JUGYO(4).CRLT(0).intC, p(0), p(1))
                   Run(Sub() Choose(m.pop1Kakikae), choose:=Sub(f)
                                                                Dim d = CType(f, frmKMKakikae)
                                                                d.comboT.SelectedIndex = free
                                                                d._Command1_1.PerformClick()
                                                            End Sub)
                   Assert.Equal(lessons + 2, gintJyugyo)
                   Assert.StartsWith("変更:", JUGYO(gintJyugyo).strName)
                   Assert.Equal(free, JUGYO(gintJyugyo).CRLT(0).intT)
                   Dim kept2 = If(p.SequenceEqual(at(gintJyugyo, 1)), 1, 0)
                   Assert.True(kept2 = 1 OrElse at(gintJyugyo, 1).Sum() = 0)
                   AssertWhole(22 + kept + kept2, 4 - kept - kept2)
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' The self-study teacher check (fChkTeacher, behind 自習's teacher list) with 午前中に空き時間
    ''' (OPTGOZEN) on top of 空き時間 (OPT1JKN): a teacher whose morning periods are all blocked
    ''' (and so not free, with OPT1JKI off) is refused with 35; one free morning period lets him
    ''' pass, and OPTGOZEN alone, without OPT1JKN, refuses nobody.
    ''' </summary>
    <Fact>
    Public Sub TheSelfStudyCheckKeepsAFreeMorningPeriod()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim etou = Timetable.Index(Teach, gintTeach, "江藤")
                   Dim d = 1, h = gintHour
                   gintOPT1JKI = 0
                   gintOPT1JKN = 1
                   gintOPTGOZEN = 1
                   ' The morning: up to gintHiruyasumi, or periods 1 to 4 without it.
                   For p = 1 To If(gintHiruyasumi > 0, gintHiruyasumi, 4)
                       Teach(etou).iOPT.iNM(d, p) = 90
                   Next
                   Assert.Equal(STATE_NTEACH_JIKATSUKIN, AIgogo.fChkTeacher(etou, d, h))
                   Teach(etou).iOPT.iNM(d, 1) = gintKihon.iNM(d, 1)
                   Assert.Equal(0, AIgogo.fChkTeacher(etou, d, h))
                   gintOPT1JKN = 0
                   Assert.Equal(0, AIgogo.fChkTeacher(etou, d, h))
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' The windows that show the made timetable: the tile views (先生/クラス/教室/科目) open in the
    ''' fixing mode with one tile per entry side by side; dragging a piece in the AI overview to a
    ''' period free for its class, teacher and room moves it there; the related-info list in its
    ''' tile form (frmTenav3) and the 補助一覧表示 (frmTenav2, whose button only the school editions
    ''' show) pick a piece with a right click and fix it through their popups.
    ''' </summary>
    <Fact>
    Public Sub TimetableWindowsShowAndMovePieces()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim m = mdi2020.Instance
                   Run(Sub() m.menuSMake.PerformClick())
                   Dim views = {Tuple.Create(CType(m.menuTAIRUT, ToolStripItem), "frmTeachA", gintTeach),
                                Tuple.Create(CType(m.menuTAIRUC, ToolStripItem), "frmClassA", gintClass),
                                Tuple.Create(CType(m.menuTAIRUR, ToolStripItem), "frmRoomA", gintRoom),
                                Tuple.Create(CType(m.menuTAIRUL, ToolStripItem), "frmLessonA", gintLesson)}
                   For Each v In views
                       v.Item1.PerformClick()
                       Timetable.Settle()
                       Dim f = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.Name = v.Item2)
                       Assert.True(f.Visible)
                       Dim tiles As PictureBox() = CObj(f).Picture1
                       Assert.Equal(v.Item3, tiles.Skip(1).Count(Function(t) t.Visible))
                       Assert.Equal(v.Item3, tiles.Skip(1).Select(Function(t) t.Left).Distinct().Count())
                   Next
                   Assert.All(Enumerable.Range(1, gintTeach), Sub(t) Assert.Equal(1, Teach(t).iLock Mod 10))
                   Timetable.CloseAll()

                   ' Dragging in the overview: the real pointer (xdotool), as the drag reads the
                   ' mouse buttons held.
                   Dim ai = Overview(teachers:=False)
                   Dim c = JUGYO(3).CRLT(0).intC, t3 = JUGYO(3).CRLT(0).intT, r = JUGYO(3).CRLT(0).intR
                   Dim target = (From d In Enumerable.Range(1, gintDay) From h In Enumerable.Range(1, gintHour)
                                 Where InClass2020(c).DDHH(d)(h).intNum(0) = 0 AndAlso InTeach2020(t3).DDHH(d)(h).intNum(0) = 0 AndAlso
                                       InRoom2020(r).DDHH(d)(h).intNum(0) = 0 AndAlso Cell(ai, c, d, h).X < ai.Pic1.Width
                                 Select New Integer() {d, h}).First()
                   Drag(ai.Pic1, Cell(ai, c, JUGYO(3).intDnum(1), JUGYO(3).intHnum(1)), Cell(ai, c, target(0), target(1)))
                   Assert.Equal(target, {CInt(JUGYO(3).intDnum(1)), CInt(JUGYO(3).intHnum(1))})
                   AssertWhole(26, 0)

                   ' 関連情報表示 in its list form (the option gintSPv3), then its popup's 確定-通常.
                   gintSPv3 = 1
                   TenaVFLGC = 1 : TenaVFLGR = 0 : TenaVFLGL = 0 : TenaVFLGT = 1
                   Dim p = {CInt(JUGYO(4).intDnum(1)), CInt(JUGYO(4).intHnum(1))}
                   RightClick(ai, JUGYO(4).CRLT(0).intC, p(0), p(1))
                   Choose(m.pop1Kanren)
                   Dim v3 = frmTenav3.Instance
                   Assert.True(v3.Visible)
                   Timetable.Settle()
                   Dim row = Enumerable.Range(1, TenatblVICnt).First(Function(i) TenatblVI(i).crltV = 1 AndAlso TenatblVI(i).crltNumV = JUGYO(4).CRLT(0).intC)
                   Dim col = Enumerable.Range(1, 200).First(Function(x) intNarabiD(x + v3.Xstart - 1) = p(0) AndAlso intNarabiH(x + v3.Xstart - 1) = p(1))
                   Dim e As New MouseEventArgs(MouseButtons.Right, 1, CInt((col + 0.5) * v3.Xdiff), CInt((row - v3.Ystart + 1.5) * v3.Ydiff), 0)
                   CallPrivate(v3.Pic1, "OnMouseDown", e)
                   CallPrivate(v3.Pic1, "OnMouseUp", e)
                   Assert.True(m.popITIRANK.Visible)
                   Choose(m.pop1TuKakuK)
                   Assert.Equal(20, CInt(JUGYO(4).intHOPT(1)))

                   ' 補助一覧表示 (Command11 of the overview).
                   CallPrivate(ai, "Command11_Click", ai.Command11, EventArgs.Empty)
                   Dim v2 = frmTenav2.Instance
                   Timetable.Settle()
                   Assert.True(v2.Visible)
                   v2._Option1_1.Checked = True
                   Timetable.Settle()
                   col = Enumerable.Range(1, 200).First(Function(x) intNarabiD(x + v2.Xstart - 1) = p(0) AndAlso intNarabiH(x + v2.Xstart - 1) = p(1))
                   e = New MouseEventArgs(MouseButtons.Right, 1, CInt((col + 0.5) * v2.Xdiff), CInt((JUGYO(4).CRLT(0).intC - v2.Ystart + 1.5) * v2.Ydiff), 0)
                   CallPrivate(v2.Pic1, "OnMouseDown", e)
                   CallPrivate(v2.Pic1, "OnMouseUp", e)
                   Assert.True(m.popITIRAN.Visible)
                   Assert.Equal(4, TeMigi.sJJ)
                   Choose(m.pop1TuKaku)
                   Assert.Equal(10, CInt(JUGYO(4).intHOPT(1)))
                   AssertWhole(26, 0)
                   gintSPv3 = 0
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ''' <summary>
    ''' In the related-info tile form (frmTenav3), dropping an elective's member onto another
    ''' subject's row and answering はい changes that member's subject; its room stays.
    ''' </summary>
    <Fact>
    Public Sub DroppingOnASubjectRowChangesTheSubject()
        UI.Run(Sub()
                   Timetable.NewSmall()
                   Dim m = mdi2020.Instance
                   Run(Sub() m.menuSMake.PerformClick())
                   Dim ai = Overview(teachers:=False)
                   Dim s = Sentaku(1)
                   Dim rika = Enumerable.Range(1, s.intCRLTMAX).First(Function(j) Trim(Lesson(s.CRLT(j).intL).strName) = "理科")
                   Dim taiiku = Enumerable.Range(1, s.intCRLTMAX).First(Function(j) Trim(Lesson(s.CRLT(j).intL).strName) = "体育")
                   Dim lRika = s.CRLT(rika).intL, lTaiiku = s.CRLT(taiiku).intL, room = s.CRLT(rika).intR
                   gintSPv3 = 1
                   TenaVFLGC = 0 : TenaVFLGR = 0 : TenaVFLGL = 1 : TenaVFLGT = 0
                   RightClick(ai, s.CRLT(rika).intC, s.intDnum(1), s.intHnum(1))
                   Choose(m.pop1Kanren)
                   Dim v3 = frmTenav3.Instance
                   Timetable.Settle()
                   Dim at = Function(l As Integer, d As Integer, h As Integer)
                                Dim row = Enumerable.Range(1, TenatblVICnt).First(Function(i) TenatblVI(i).crltV = 3 AndAlso TenatblVI(i).crltNumV = l)
                                Dim col = Enumerable.Range(1, 200).First(Function(x) intNarabiD(x + v3.Xstart - 1) = d AndAlso intNarabiH(x + v3.Xstart - 1) = h)
                                Return New MouseEventArgs(MouseButtons.Left, 1, CInt((col + 0.5) * v3.Xdiff), CInt((row - v3.Ystart + 1.5) * v3.Ydiff), 0)
                            End Function
                   CallPrivate(v3.Pic1, "OnMouseDown", at(lRika, s.intDnum(1), s.intHnum(1)))
                   Assert.Equal(lRika, TeDDS.sLL)
                   UI.AnsweringOK(Sub() CallPrivate(v3.Pic1, "OnMouseUp", at(lTaiiku, s.intDnum(2), s.intHnum(2))))
                   Assert.Equal(lTaiiku, CInt(Sentaku(1).CRLT(rika).intL))
                   Assert.Equal(room, CInt(Sentaku(1).CRLT(rika).intR))
                   gintSPv3 = 0
                   Timetable.CloseAll()
               End Sub)
    End Sub

    ' ---------------------------------------------------------------- helpers

    ''' <summary>
    ''' Runs a menu item's handler and answers the dialogs it opens as a user does: frmCName gets the
    ''' time limit and 開始 (then キャンセル where the limit is no number, which it refuses), the
    ''' choice dialogs get choose, a message box its accept button (OK / はい). Returns the dialogs'
    ''' captions and texts.
    ''' </summary>
    Private Function Run(ByVal body As Action, Optional ByVal choose As Action(Of Form) = Nothing, Optional ByVal seconds As String = Limit) As List(Of String)
        Return UI.Answering(Sub()
                                body()
                                Timetable.Settle()
                            End Sub,
                            Function(f)
                                f.BeginInvoke(Sub()
                                                  If TypeOf f Is frmCName AndAlso Not TypeOf f Is frmLearnGo Then
                                                      Dim d = CType(f, frmCName)
                                                      d.Text1.Text = seconds
                                                      d._Command1_1.PerformClick()
                                                      If Not IsNumeric(seconds) Then d._Command1_0.PerformClick()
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

    ''' <summary>The AI overview (ＡＩ一覧表示), its rows teachers or classes.</summary>
    Private Function Overview(ByVal teachers As Boolean) As frmTenall2
        UI.AnsweringOK(Sub() mdi2020.Instance.menuITIRAN.PerformClick())
        Dim f = frmTenall2.Instance
        If teachers Then f._Option1_0.Checked = True Else f._Option1_1.Checked = True
        Timetable.Settle()
        Return f
    End Function

    ''' <summary>The centre of day d, period h in the overview's row for entry row (teacher or class).</summary>
    Private Function Cell(ByVal f As frmTenall2, ByVal row As Integer, ByVal d As Integer, ByVal h As Integer) As Drawing.Point
        For c = 1 To intNarabiD.GetUpperBound(0) - f.Xstart + 1
            If intNarabiD(c + f.Xstart - 1) = d AndAlso intNarabiH(c + f.Xstart - 1) = h Then
                Return New Drawing.Point(CInt((c + 0.5) * f.Xdiff), CInt((row - f.Ystart + 1.5) * f.Ydiff))
            End If
        Next
        Throw New ArgumentException("day " & d & " period " & h & " is not shown")
    End Function

    ''' <summary>A right click on a cell of the overview: it picks the piece (TeMigi) and shows popITIRAN.</summary>
    Private Sub RightClick(ByVal f As frmTenall2, ByVal row As Integer, ByVal d As Integer, ByVal h As Integer)
        Dim p = Cell(f, row, d, h)
        Dim e As New MouseEventArgs(MouseButtons.Right, 1, p.X, p.Y, 0)
        CallPrivate(f.Pic1, "OnMouseDown", e)
        CallPrivate(f.Pic1, "OnMouseUp", e)
        Assert.True(mdi2020.Instance.popITIRAN.Visible)
    End Sub

    ''' <summary>Clicks an item of the open popup, as a user does (it closes as ItemClicked).</summary>
    Private Sub Choose(ByVal item As ToolStripMenuItem)
        item.PerformClick()
        If item.Owner IsNot Nothing AndAlso item.Owner.Visible Then CType(item.Owner, ToolStripDropDown).Close(ToolStripDropDownCloseReason.ItemClicked)
    End Sub

    ''' <summary>frmJyuSen: only the lessons given ticked, then 実行.</summary>
    Private Function Tick(ParamArray lessons() As Integer) As Action(Of Form)
        Return Sub(f)
                   Dim d = CType(f, frmJyuSen)
                   For j = 1 To gintJyugyo
                       d.chkSenPrn3(j).CheckState = If(lessons.Contains(j), CheckState.Checked, CheckState.Unchecked)
                   Next
                   d._comSenPrn3_0.PerformClick()
               End Sub
    End Function

    ''' <summary>frmSChoicee: 選択A ticked, then 決定 (its confirmation is answered OK).</summary>
    Private ReadOnly TickElective As Action(Of Form) = Sub(f)
                                                          Dim d = CType(f, frmSChoicee)
                                                          d.chkSenPrn3(1).CheckState = CheckState.Checked
                                                          d._comSenPrn3_0.PerformClick()
                                                      End Sub

    ''' <summary>A click on day d, period h of frmJDHHaz's grid.</summary>
    Private Sub ClickCell(ByVal d As frmJDHHaz, ByVal day As Integer, ByVal period As Integer)
        Dim w = d.Picture1.ClientRectangle.Width / gintDay, h = d.Picture1.ClientRectangle.Height / gintHour
        CallPrivate(d.Picture1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, CInt((day - 0.5) * w), CInt((period - 0.5) * h), 0))
    End Sub

    ''' <summary>
    ''' Drags with the real pointer (xdotool on the test's display) from p to q in ctl, letting
    ''' the program handle each step.
    ''' </summary>
    Private Sub Drag(ByVal ctl As Control, ByVal p As Drawing.Point, ByVal q As Drawing.Point)
        ctl.FindForm().Activate()
        Dim sp = ctl.PointToScreen(p), sq = ctl.PointToScreen(q)
        Dim x = Sub(args As String)
                    Process.Start("xdotool", args).WaitForExit()
                    Timetable.Settle()
                End Sub
        x("mousemove " & sp.X & " " & sp.Y)
        x("mousedown 1")
        For i = 1 To 5
            x("mousemove " & (sp.X + (sq.X - sp.X) * i \ 5) & " " & (sp.Y + (sq.Y - sp.Y) * i \ 5))
        Next
        x("mouseup 1")
    End Sub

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
                    Assert.True(JUGYO(j).intDnum(first) = d AndAlso JUGYO(j).intHnum(first) + i - first = h, "block J" & j & "." & i & " at " & d & "." & h)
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
        Assert.True(placed = nPlaced AndAlso unplaced = nUnplaced, "placed " & nPlaced & ", unplaced " & nUnplaced & " (expected " & placed & ", " & unplaced & ")")
        ' The program's own tables of who is where (In*2020, which the windows draw and the runs
        ' search) hold exactly these pieces, with their kind (HOPT).
        Dim tables = {Tuple.Create("C", InClass2020, gintClass), Tuple.Create("T", InTeach2020, gintTeach), Tuple.Create("R", InRoom2020, gintRoom)}
        Dim held As New Dictionary(Of String, String)
        For Each tb In tables
            For id = 1 To tb.Item3
                For d = 1 To gintDay
                    For h = 1 To gintHour
                        Dim cell = tb.Item2(id).DDHH(d)(h)
                        For e = 1 To cell.intNum(0)
                            Dim kind = If(cell.intHOPT(e) > 29, "S", "J")
                            Dim hopt = If(kind = "J", JUGYO(cell.intNum(e)).intHOPT(cell.intKnum(e)), Sentaku(cell.intNum(e)).intHOPT(cell.intKnum(e)))
                            Assert.True(hopt = cell.intHOPT(e), tb.Item1 & id & "@" & d & "." & h & " holds " & kind & cell.intNum(e) & "." & cell.intKnum(e) & " as " & cell.intHOPT(e) & ", the lesson says " & hopt)
                            held(tb.Item1 & id & "@" & d & "." & h) = If(held.ContainsKey(tb.Item1 & id & "@" & d & "." & h), "twice", kind & cell.intNum(e))
                        Next
                    Next
                Next
            Next
        Next
        Assert.Equal(used.OrderBy(Function(kv) kv.Key).Select(Function(kv) kv.Key & "=" & kv.Value), held.OrderBy(Function(kv) kv.Key).Select(Function(kv) kv.Key & "=" & kv.Value))
        sJSSETALL(False)
        Assert.Equal(unplaced, gintNOKORI)
        sJSSETNOKORI()
        Assert.Equal(blocks, NOKORI(0).intNum)
    End Sub
End Class

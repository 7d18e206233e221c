Option Strict Off
Option Explicit On

Partial Module AI2020
    ''' <summary>
    ''' Ranks the normal lessons and electives and warns about overloads. fChkSRT resets the AIgogo
    ''' work arrays and fills the teacher rows from AIgogo.fTJcheck. It asks about overloaded
    ''' teachers, classes and rooms, then gives each elective and each normal lesson a base score
    ''' and orders them with a bubble sort. Every comparison in those sorts calls SentakuHyouka or
    ''' JyugyoHyouka, which score two neighbouring entries against each other from the module's
    ''' DicTop*, Top* and CountOf* tables. This file reads those tables and never changes them, so
    ''' their contents when fChkSRT runs decide the order.
    ''' </summary>
    Friend AnIntOptLearns As Integer

    Private LearnedNKRate As Short '学習のN数の確率（N数+1000で表現）ダブルだと重いので

    Friend GintLearnedSave As Short
    Friend LearnedSavePath As String
    Friend LearnedSaveDirectory As String


    Friend OPTABCdictLL As System.Collections.Concurrent.ConcurrentDictionary(Of Integer, HashSet(Of Integer))  'リージョン

    Friend JyuDoSTK As New Dictionary(Of TENAOSI.tblTEIAN, Define2.TblAllJYUGYO)
    Friend SenDoSTK As New Dictionary(Of TENAOSI.tblTEIAN, Define2.TblAllJYUGYO)

    ''' <summary>
    ''' Of these counts, only CountOfTeach and CountOfClass are read in this file, by JyugyoHyouka,
    ''' keyed by the teacher and class of a lesson's CRLT(0).
    ''' </summary>
    Private CountOfJUGYO As New Dictionary(Of Integer, Integer)
    Private CountOfSentaku As New Dictionary(Of Integer, Integer)
    Private CountOfClass As New Dictionary(Of Integer, Integer)
    Private CountOfTeach As New Dictionary(Of Integer, Integer)
    Private CountOfGakunen As New Dictionary(Of String, Integer)
    Private CountOfYohbi As New Dictionary(Of Short, Integer)
    Private CountOfCRLT As New Dictionary(Of Define2.tblCRLT, Integer)

    Friend AnCountOfJUGYO As New Dictionary(Of Integer, Integer)
    Friend AnCountOfSentaku As New Dictionary(Of Integer, Integer)
    Friend AnCountOfClass As New Dictionary(Of Integer, Integer)
    Friend AnCountOfRoom As New Dictionary(Of Integer, Integer)
    Friend AnCountOfLesson As New Dictionary(Of Integer, Integer)
    Friend AnCountOfTeach As New Dictionary(Of Integer, Integer)
    Friend AnCountOfGakunen As New Dictionary(Of String, Integer)
    Friend AnCountOfYohbi As New Dictionary(Of Short, Integer)
    Friend AnCountOfCRLT As New Dictionary(Of Define2.tblCRLT, Integer)
    ''' <summary>
    ''' Each Top* list pairs with a DicTop* dictionary: the dictionary gives membership and a value,
    ''' and the list's order gives a rank through FindLastIndex. In SentakuHyouka the elective found
    ''' later in TopofSentaku wins the index comparison, and an absent one gets -1, which loses to
    ''' any listed entry.
    ''' </summary>
    Private TopofJUGYO As New List(Of KeyValuePair(Of Integer, Integer))
    Private DicTopofJUGYO As New Dictionary(Of Integer, Integer)
    Private TopofSentaku As New List(Of KeyValuePair(Of Integer, Integer))
    Private DicTopofSentaku As New Dictionary(Of Integer, Integer)
    Private TopofCRLT As New List(Of KeyValuePair(Of Define2.tblCRLT, Integer))
    Private DicTopofCRLT As New Dictionary(Of Define2.tblCRLT, Integer)
    Private AlwaysJUGYO As New HashSet(Of Integer)
    Private AlwaysSentaku As New HashSet(Of Integer)
    Private AlwaysCRLT As New HashSet(Of Define2.tblCRLT)


    Private TopOfClass As New List(Of KeyValuePair(Of Integer, Integer))
    Private DicTopofClass As New Dictionary(Of Integer, Integer)
    Private TopOfTeach As New List(Of KeyValuePair(Of Integer, Integer))
    Private DicTopofTeach As New Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' Only index 0 of TopOfGakunen matters in JyugyoHyouka, where that year earns a lesson an
    ''' extra 4 points.
    ''' </summary>
    Private TopOfGakunen As New List(Of KeyValuePair(Of String, Integer))
    Private DicTopofGakunen As New Dictionary(Of String, Integer)
    Private TopOfYohbi As New List(Of KeyValuePair(Of Short, Integer))
    Friend DicTopOfYohbi As New Dictionary(Of Short, Integer)
    Friend BolLearnSaved As Boolean = False
    Friend AlwaysNokori As New Dictionary(Of AIgogo.tblNOKORI, Integer)

    '授業の選択肢評価値なら負の値
    Friend Function CTisinTop(ByVal tbCRLT() As Define2.tblCRLT) As Short
        ' Returns the sum of the DicTopofCRLT values for the entries found, as a positive number.
        ' Entries not found add nothing here, unlike the -20 per entry in the scoring functions.
        ' rrz is Long so the sum cannot overflow, but CShort throws OverflowException if the total
        ' passes 32767.
        Dim rrz As Long
        ' With an empty array the result is 0. Example: two of three entries found with table
        ' values 4 and 6 give rrz = -10 and a result of 10.
        Array.ForEach(Of Define2.tblCRLT)(tbCRLT, Sub(crlt) If DicTopofCRLT.ContainsKey(crlt) Then rrz -= DicTopofCRLT(crlt))
        Return CShort(-rrz)
    End Function


    '選択授業の評価：ソートで評価関数と使うIF
    Friend Function SentakuHyouka(ByVal j As Short) As Boolean
        ' Compares the electives at positions j and j+1 of AIgogo.setSentaku, where row 0 holds
        ' the index into Define.Sentaku and row 1 the base score from fChkSRT. A lower score sorts
        ' first. True is -1 in VB arithmetic, so each met condition lowers the score: (intPRjnum >
        ' 0) * 5 gives -5, and a key in DicTopofSentaku gives -3.
        Dim P As Short
        Dim Q As Short
        Dim intP As Short
        Dim intQ As Short

        intP = 0
        intQ = 0

        '選択授業番号でなく、今は選択番号
        Array.ForEach(Of Define2.tblCRLT)(Define.Sentaku(AIgogo.setSentaku(0, j)).CRLT, Sub(crlt) If DicTopofCRLT.ContainsKey(crlt) Then intP -= DicTopofCRLT(crlt) Else intP -= 20)
        ' intP and intQ drop by each known CRLT entry's DicTopofCRLT value and by 20 for each
        ' unknown entry. After negation, an unknown entry adds 20 to the score, and a known one
        ' adds its value, which CTisinTop adds a second time.
        Array.ForEach(Of Define2.tblCRLT)(Define.Sentaku(AIgogo.setSentaku(0, j + 1)).CRLT, Sub(crlt) If DicTopofCRLT.ContainsKey(crlt) Then intQ -= DicTopofCRLT(crlt) Else intQ -= 20)

        ' The pairwise terms give -1 only to the side that wins a comparison, and a tie gives it
        ' to neither. So P and Q depend on the neighbour and must be recomputed for every compared
        ' pair.
        P = -intP +
            (Define.Sentaku(AIgogo.setSentaku(0, j)).intPRjnum > 0) *
            5 + CTisinTop(Define.Sentaku(AIgogo.setSentaku(0, j)).CRLT) +
            -CType(Define.Sentaku(AIgogo.setSentaku(0, j)).intDifficulty2, Short) +
            DicTopofSentaku.ContainsKey(AIgogo.setSentaku(0, j)) * 3 +
            (Define.Sentaku(AIgogo.setSentaku(0, j)).intDifficulty <> 0) * 10 +
            ((DicTopofSentaku.ContainsKey(AIgogo.setSentaku(0, j))) AndAlso
             (DicTopofSentaku.ContainsKey(AIgogo.setSentaku(0, j + 1))) AndAlso (DicTopofSentaku(AIgogo.setSentaku(0, j)) > DicTopofSentaku(AIgogo.setSentaku(0, j + 1)))) +
            (TopofSentaku.FindLastIndex(Function(kv) kv.Key = AIgogo.setSentaku(0, j)) > TopofSentaku.FindLastIndex(Function(kv) kv.Key = AIgogo.setSentaku(0, j + 1))) +
            ((Define.Sentaku(AIgogo.setSentaku(0, j)).intCRLTMAX * Define.Sentaku(AIgogo.setSentaku(0, j)).numMAX) > (Define.Sentaku(AIgogo.setSentaku(0, j + 1)).intCRLTMAX * Define.Sentaku(AIgogo.setSentaku(0, j + 1)).numMAX)) +
            ((Define.Sentaku(AIgogo.setSentaku(0, j)).intDifficulty + Define.Sentaku(AIgogo.setSentaku(0, j)).intDifficulty2) > (Define.Sentaku(AIgogo.setSentaku(0, j + 1)).intDifficulty + Define.Sentaku(AIgogo.setSentaku(0, j + 1)).intDifficulty2)) +
            (AIgogo.setSentaku(1, j) > AIgogo.setSentaku(1, j + 1))


        ' Q mirrors P with every pairwise comparison reversed. Example with other terms equal: A
        ' has two unlisted CRLT entries (+40), intDifficulty2 of 3 (-3) and the larger difficulty
        ' sum (-1), so P = 36. B has one entry valued 5 (+5, and +5 from CTisinTop), so Q = 10. Q
        ' - P = -26 returns True, and fChkSRT swaps them so B moves ahead.
        Q = -intQ +
            (Define.Sentaku(AIgogo.setSentaku(0, j + 1)).intPRjnum > 0) *
            5 + CTisinTop(Define.Sentaku(AIgogo.setSentaku(0, j + 1)).CRLT) +
            -CType(Define.Sentaku(AIgogo.setSentaku(0, j + 1)).intDifficulty2, Short) +
            DicTopofSentaku.ContainsKey(AIgogo.setSentaku(0, j + 1)) * 3 +
            (Define.Sentaku(AIgogo.setSentaku(0, j + 1)).intDifficulty <> 0) * 10 +
            ((DicTopofSentaku.ContainsKey(AIgogo.setSentaku(0, j))) AndAlso
             (DicTopofSentaku.ContainsKey(AIgogo.setSentaku(0, j + 1))) AndAlso (DicTopofSentaku(AIgogo.setSentaku(0, j)) < DicTopofSentaku(AIgogo.setSentaku(0, j + 1)))) +
            (TopofSentaku.FindLastIndex(Function(kv) kv.Key = AIgogo.setSentaku(0, j)) < TopofSentaku.FindLastIndex(Function(kv) kv.Key = AIgogo.setSentaku(0, j + 1))) +
            ((Define.Sentaku(AIgogo.setSentaku(0, j)).intCRLTMAX * Define.Sentaku(AIgogo.setSentaku(0, j)).numMAX) < (Define.Sentaku(AIgogo.setSentaku(0, j + 1)).intCRLTMAX * Define.Sentaku(AIgogo.setSentaku(0, j + 1)).numMAX)) +
            ((Define.Sentaku(AIgogo.setSentaku(0, j)).intDifficulty + Define.Sentaku(AIgogo.setSentaku(0, j)).intDifficulty2) < (Define.Sentaku(AIgogo.setSentaku(0, j + 1)).intDifficulty + Define.Sentaku(AIgogo.setSentaku(0, j + 1)).intDifficulty2)) +
            (AIgogo.setSentaku(1, j) < AIgogo.setSentaku(1, j + 1))

        'ソート
        Return (Q - P) < 0

    End Function

    '通常授業の評価：ソートで評価関数と使うIF
    Friend Function JyugyoHyouka(ByVal j As Short) As Boolean
        ' Compares the normal lessons at positions j and j+1 of AIgogo.setJugyo, where a lower
        ' score sorts first. Kyouin and KyouinQ start at 0 and collect the CRLT cost, then the
        ' bonuses below; they are negated in P and Q, so each bonus point moves the lesson
        ' forward. Every teacher, class and year lookup reads CRLT(0) of both lessons.
        Dim Kyouin As Short
        Dim KyouinQ As Short
        Dim P As Short
        Dim Q As Short

        Array.ForEach(Of Define2.tblCRLT)(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT, Sub(crlt) If DicTopofCRLT.ContainsKey(crlt) Then Kyouin -= DicTopofCRLT(crlt) Else Kyouin -= 20)
        Array.ForEach(Of Define2.tblCRLT)(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT, Sub(crlt) If DicTopofCRLT.ContainsKey(crlt) Then KyouinQ -= DicTopofCRLT(crlt) Else KyouinQ -= 20)

        ' Adds 1 when the CRLT(0) teacher is in DicTopofTeach and its class is in DicTopofClass.
        If DicTopofTeach.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intT) AndAlso DicTopofClass.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intC) Then Kyouin += 1
        If DicTopofTeach.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intT) AndAlso DicTopofClass.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intC) Then KyouinQ += 1

        '先生からの暫定対応
        '本来は数時間の場合、なるべく時数が同数に近い時間数のものを選択すべき
        If CountOfTeach.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intT) Then
            ' A counted teacher adds 1, plus 2 more only when the neighbour's teacher is also
            ' counted with a smaller count. For example, counts 5 and 3 give this side 3 and the
            ' other side 1, and equal counts give both sides 1.
            Kyouin += 1
            If CountOfTeach.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intT) Then
                If CountOfTeach(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intT) > CountOfTeach(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intT) Then Kyouin += 2
            End If
        End If
        If CountOfTeach.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intT) Then
            KyouinQ += 1
            If CountOfTeach.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intT) Then
                If CountOfTeach(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intT) > CountOfTeach(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intT) Then KyouinQ += 2
            End If
        End If
        '選択科目への対応としてクラスでの整合性チェックを追加
        If CountOfClass.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intC) Then
            ' Uses the same rule as the teacher counts, applied to the CRLT(0) class in
            ' CountOfClass.
            Kyouin += 1
            If CountOfClass.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intC) Then
                If CountOfClass(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intC) > CountOfClass(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intC) Then Kyouin += 2
            End If
        End If
        If CountOfClass.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intC) Then
            KyouinQ += 1
            If CountOfClass.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intC) Then
                If CountOfClass(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intC) > CountOfClass(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intC) Then KyouinQ += 2
            End If
        End If

        ' tmpP and tmpQ hold the year bonus. It is +2 when the class's strZoku1 is in
        ' DicTopofGakunen and +4 more when that year heads TopOfGakunen. A further +5 applies
        ' below when the teacher and class are both listed, so the most a lesson can earn here is
        ' 11.
        Dim tmpP As Short
        If (Define.Class_Renamed(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intC).strZoku1 IsNot Nothing) AndAlso DicTopofGakunen.ContainsKey(Define.Class_Renamed(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intC).strZoku1) Then
            tmpP += 2
            ' FindLastIndex = 0 means the class's year is the first entry of TopOfGakunen, which
            ' earns the extra +4.
            If TopOfGakunen.FindLastIndex(Function(kv) kv.Key = Define.Class_Renamed(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intC).strZoku1) = 0 Then tmpP += 4
        End If
        Dim tmpQ As Short
        ' A Nothing year is skipped here because Dictionary.ContainsKey throws on a null key.
        If (Define.Class_Renamed(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intC).strZoku1 IsNot Nothing) AndAlso DicTopofGakunen.ContainsKey(Define.Class_Renamed(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intC).strZoku1) Then
            tmpQ += 2
            If TopOfGakunen.FindLastIndex(Function(kv) kv.Key = Define.Class_Renamed(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intC).strZoku1) = 0 Then tmpQ += 4
        End If
        '同じ組は2時間まで
        If tmpP > 0 AndAlso DicTopofTeach.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intT) AndAlso DicTopofClass.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT(0).intC) Then tmpP += 5
        ' The +5 needs tmpQ > 0, so a lesson whose class year is not listed gets no extra here,
        ' even with both teacher and class listed. That lesson still keeps Kyouin's +1.
        If tmpQ > 0 AndAlso DicTopofTeach.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intT) AndAlso DicTopofClass.ContainsKey(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT(0).intC) Then tmpQ += 5
        '学年のクラスの優先順位は条件付きの優先にする


        P = -Kyouin + -tmpP +
            (Define.JUGYO(AIgogo.setJugyo(0, j)).intPRjnum > 0) *
            5 + CTisinTop(Define.JUGYO(AIgogo.setJugyo(0, j)).CRLT) +
            (Define.JUGYO(AIgogo.setJugyo(0, j)).intDifficulty2 > Define.JUGYO(AIgogo.setJugyo(0, j + 1)).intDifficulty2) +
            DicTopofJUGYO.ContainsKey(AIgogo.setJugyo(0, j)) * 3 +
            (Define.JUGYO(AIgogo.setJugyo(0, j)).intDifficulty <> 0) * 10 +
            (AIgogo.setJugyo(1, j) > AIgogo.setJugyo(1, j + 1))


        ' Unlike SentakuHyouka, intDifficulty2 enters only as a -1 for the larger value, and no
        ' Top-list position or CRLTMAX * numMAX term is used. Example with other terms equal:
        ' Kyouin 3 and tmpP 6 give P = -9, against KyouinQ 1 and tmpQ 0 giving Q = -1. Q - P = 8
        ' returns False, so j stays ahead.
        Q = -KyouinQ + -tmpQ +
            (Define.JUGYO(AIgogo.setJugyo(0, j + 1)).intPRjnum > 0) *
            5 + CTisinTop(Define.JUGYO(AIgogo.setJugyo(0, j + 1)).CRLT) +
            (Define.JUGYO(AIgogo.setJugyo(0, j)).intDifficulty2 < Define.JUGYO(AIgogo.setJugyo(0, j + 1)).intDifficulty2) +
            DicTopofJUGYO.ContainsKey(AIgogo.setJugyo(0, j + 1)) * 3 +
            (Define.JUGYO(AIgogo.setJugyo(0, j + 1)).intDifficulty <> 0) * 10 +
            (AIgogo.setJugyo(1, j) < AIgogo.setJugyo(1, j + 1))

        'ソート
        Return (Q - P) < 0
    End Function

    ''' <summary>
    ''' Returns 0 for no problem, 1 when the user chose to continue past a warning, and 2 when the
    ''' user stopped. When msgCount is False, no dialog is shown and the result stays 0 even if
    ''' overloads exist, but the ranking still runs. Once a 1 is set, it stays 1 even if later
    ''' checks pass.
    ''' </summary>
    Friend Function fChkSRT(Optional ByRef msgCount As Boolean = True) As Integer
        ' The passes run in a fixed order, because the elective and lesson scores read setTeach
        ' rows 2 to 4 filled by the teacher pass. k, TmpJT, P, sra and Tmp3 are scratch values
        ' passed to the AIgogo checks, and the sorts reuse sra and Tmp3 as swap holders.
        Dim response As Integer ' ユーザーからの応答。

        Dim k As Integer
        Dim t As Integer
        Dim c As Integer
        Dim sra As Integer
        Dim d As Integer
        Dim P As Integer
        Dim TmpJT As Integer
        Dim Tmp3 As Integer
        Dim i As Integer
        Dim j As Integer
        Dim AIStr As String
        Dim AIbrv As Integer
        Dim AIClass As String
        Dim AIbcv As Integer
        Dim AIRoo As String
        Dim AIbrm As Integer


        '1 問題ありだが処理を継続
        '2 処理を中止
        '0 問題なし
        Dim CheckMissParam As Integer = 0
        ' AIbrv, AIbcv and AIbrm flag an overload found by the teacher, class and room passes.
        ' AIStr, AIClass and AIRoo collect the comma-separated names for the dialog and the log.
        AIbrv = 0
        AIStr = ""
        AIClass = ""

        ' The early return happens only when msgCount is True. With msgCount False and no lessons,
        ' the code continues and sizes the arrays to index 1.
        If Define.gintJyugyo = 0 And Define.gintSJyugyo = 0 AndAlso msgCount Then
            MsgBox("授業が登録されていません", MsgBoxStyle.OkOnly, "作成チェック")
            Return CheckMissParam
        End If

        '初期化
        ReDim AIgogo.setTeach(4, Define.gintTeach + 1)
        ' ReDim without Preserve gives zeroed arrays. The score loops rely on this because they
        ' add to setSentaku(1, j) and setJugyo(1, j) rather than assign. Column 0 is not filled
        ' here, since numbering starts at 1.
        ReDim AIgogo.setJugyo(1, Define.gintJyugyo + 1)
        ReDim AIgogo.setSentaku(1, Define.gintSJyugyo + 1)

        '先生単位処理
        For t = 1 To Define.gintTeach
            '上位先生のみを選ぶ
            AIgogo.setTeach(1, t) = AIgogo.fTJcheck(t, k, TmpJT, P, d)
            ' Row 1 holds fTJcheck's result, and rows 2 to 4 keep the values k, TmpJT and P hold
            ' after the call. Row 2 feeds the normal-lesson base score, and rows 3 and 4 feed the
            ' elective score.
            AIgogo.setTeach(2, t) = k
            AIgogo.setTeach(3, t) = TmpJT
            AIgogo.setTeach(4, t) = P
            '先生の時間不足判定
            If AIgogo.setTeach(1, t) > 0 Then
                AIbrv = 1
                If AIStr <> "" Then AIStr += ","
                AIStr += Trim(Define.Teach(t).strName)
            End If
            ' Row 1 is reduced by TmpJT only after the overload test, so the test sees fTJcheck's
            ' raw result. Row 0 records the teacher number that the elective loop indexes by.
            AIgogo.setTeach(1, t) -= TmpJT
            AIgogo.setTeach(0, t) = t
        Next

        ' With msgCount False, the dialog is skipped and CheckMissParam stays unchanged. OK sets 1
        ' and goes on to the class pass. Cancel returns 2 at once, which leaves setJugyo and
        ' setSentaku zeroed and unsorted.
        If AIbrv > 0 AndAlso msgCount Then
            response = MsgBox("授業の多すぎる先生がいます、処理を継続しますか？　（" & AIStr & "）" & vbCrLf & "先生別授業確認で授業時数をチェックしてください", MsgBoxStyle.OkCancel, "授業チェック") ' 文字列を表示。
            Select Case response
                Case MsgBoxResult.Ok
                    CheckMissParam = 1
                    fmLOG.Instance.Text1.Text += "授業の多すぎる先生がいますが、処理を継続します。（" & AIStr & "）" & vbCrLf & "先生別授業確認で授業時数をチェックしてください" & vbCrLf
                Case MsgBoxResult.Cancel
                    CheckMissParam = 2
                    fmLOG.Instance.Text1.Text += "授業の多すぎる先生がいたので、処理を中断しました。（" & AIStr & "）" & vbCrLf & "先生別授業確認で授業時数をチェックしてください" & vbCrLf
                    Return CheckMissParam
                Case Else
            End Select
        End If
        'クラス単位処理

        For c = 1 To Define.gintClass
            ' Only fCJcheck's return value is used. The values left in k, TmpJT, P and sra are not
            ' stored, and the later passes overwrite them.
            If (AIgogo.fCJcheck(c, k, TmpJT, P, sra)) > 0 Then
                AIbcv = 1
                If AIClass <> "" Then AIClass += ","
                AIClass += Trim(Define.Class_Renamed(c).strName)
            End If
        Next
        If AIbcv > 0 AndAlso msgCount Then
            response = MsgBox("授業の多すぎるクラスがあります、処理を継続しますか？　（" & AIClass & "）" & vbCrLf & "クラス別授業確認で授業時数をチェックしてください", MsgBoxStyle.OkCancel, "授業チェック") ' 文字列を表示。
            Select Case response
                Case MsgBoxResult.Ok
                    CheckMissParam = 1
                    fmLOG.Instance.Text1.Text += "授業の多すぎるクラスがありますが、処理を継続します。（" & AIClass & "）" & vbCrLf & "クラス別授業確認で授業時数をチェックしてください" & vbCrLf
                Case MsgBoxResult.Cancel
                    CheckMissParam = 2
                    fmLOG.Instance.Text1.Text += "授業の多すぎるクラスがあったので、処理を中断しました。（" & AIClass & "）" & vbCrLf & "クラス別授業確認で授業時数をチェックしてください" & vbCrLf
                    Return CheckMissParam
                Case Else
            End Select
        End If
        '教室単位処理
        For i = 1 To Define.gintRoom
            ' The room pass follows the class pass, with Tmp3 as the fifth argument, and again
            ' keeps only the return value.
            If (AIgogo.fRJcheck(i, k, TmpJT, P, Tmp3)) > 0 Then
                AIbrm = 1
                ' AIRoo starts as Nothing, which VB compares equal to "", so the first name gets
                ' no leading comma.
                If AIRoo <> "" Then AIRoo += ","
                AIRoo += Trim(Define.Room(i).strName)
            End If
        Next
        If AIbrm > 0 AndAlso msgCount Then
            response = MsgBox("授業の多すぎる教室があります、処理を継続しますか？　（" & AIRoo & "）", MsgBoxStyle.OkCancel, "授業チェック") ' 文字列を表示。
            Select Case response
                Case MsgBoxResult.Ok
                    CheckMissParam = 1
                    fmLOG.Instance.Text1.Text += "授業の多すぎる教室がありますが、処理を継続します。（" & AIRoo & "）" & vbCrLf
                Case MsgBoxResult.Cancel
                    CheckMissParam = 2
                    fmLOG.Instance.Text1.Text += "授業の多すぎる教室があったので、処理を中断しました。（" & AIRoo & "）" & vbCrLf
                    Return CheckMissParam
                Case Else
            End Select
        End If
        '選択科目チェック
        If Define.gintSJyugyo > 0 Then
            ' For each CRLT(1..intCRLTMAX), the elective score adds that teacher's setTeach rows 3
            ' and 4, then adds intCRLTMAX * 2 + numMAX. Example: two entries whose teachers give 5
            ' and 4 make 9, and adding 2 * 2 + 3 for a numMAX of 3 gives 16.
            For j = 1 To Define.gintSJyugyo

                If Define.Sentaku(j).intCRLTMAX > 0 Then
                    ' Only CRLT(1) to CRLT(intCRLTMAX) are summed here, and CRLT(0) is not used
                    ' for electives.
                    For i = 1 To Define.Sentaku(j).intCRLTMAX '単位数だけやる
                        AIgogo.setSentaku(1, j) = AIgogo.setSentaku(1, j) +
                        AIgogo.setTeach(3, Define.Sentaku(j).CRLT(i).intT) +
                                AIgogo.setTeach(4, Define.Sentaku(j).CRLT(i).intT)
                    Next
                    'クラス数(単位数： i)+　先生数　+１　を加算
                    AIgogo.setSentaku(1, j) = AIgogo.setSentaku(1, j) +
                                               Define.Sentaku(j).intCRLTMAX * 2 + Define.Sentaku(j).numMAX
                    ' The first i where intJnum differs from intKnum doubles the score once (19
                    ' becomes 38). Exit For stops any further doubling.
                    For i = 1 To Define.Sentaku(j).numMAX '人数分だけやる、先生のダブりは不定なのでクラス数まで加算
                        If Define.Sentaku(j).intJnum(i) <> Define.Sentaku(j).intKnum(i) Then
                            AIgogo.setSentaku(1, j) = AIgogo.setSentaku(1, j) +
                                               AIgogo.setSentaku(1, j)
                            Exit For
                        End If
                    Next
                End If
                ' Row 0 gets the elective number even when intCRLTMAX is 0, so such an elective
                ' keeps a score of 0 and still takes part in the sort.
                AIgogo.setSentaku(0, j) = j
            Next

            'ソート
            If Define.gintSJyugyo > 1 Then
                ' This is a bubble sort on adjacent pairs using SentakuHyouka. After pass j,
                ' positions above gintSJyugyo - j are not compared again.
                For j = 1 To Define.gintSJyugyo - 1
                    For i = 1 To Define.gintSJyugyo - j
                        ' SentakuHyouka reads the current setSentaku contents, so each comparison
                        ' sees the swaps already made in this pass. Swapping rows 0 and 1 together
                        ' keeps each score with its elective.
                        If SentakuHyouka(i) Then
                            'swap
                            sra = AIgogo.setSentaku(0, i)
                            Tmp3 = AIgogo.setSentaku(1, i)
                            AIgogo.setSentaku(0, i) = AIgogo.setSentaku(0, i + 1)
                            AIgogo.setSentaku(1, i) = AIgogo.setSentaku(1, i + 1)
                            AIgogo.setSentaku(0, i + 1) = sra
                            AIgogo.setSentaku(1, i + 1) = Tmp3
                        End If
                    Next i
                Next j
            End If

        End If

        '通常授業の対象者選択肢評価
        If Define.gintJyugyo > 0 Then
            For j = 1 To Define.gintJyugyo
                ' Lessons without a teacher in CRLT(0) keep a score of 0 but are still numbered
                ' and sorted.
                If Define.JUGYO(j).CRLT(0).intT > 0 Then '先生やりたい
                    ' Base score = setTeach(2) for the teacher + numMAX.
                    AIgogo.setJugyo(1, j) = AIgogo.setJugyo(1, j) + AIgogo.setTeach(2, Define.JUGYO(j).CRLT(0).intT) +
                                   Define.JUGYO(j).numMAX
                    For i = 1 To Define.JUGYO(j).numMAX   '人数分だけやる、先生のダブりは不定なのでクラス数まで加算
                        ' Unlike electives, every mismatching i adds the base again, with no Exit
                        ' For. For example, a base of 7 (4 + 3) with two mismatches gives 7 + 14 =
                        ' 21.
                        If Define.JUGYO(j).intJnum(i) <> Define.JUGYO(j).intKnum(i) Then
                            AIgogo.setJugyo(1, j) = AIgogo.setJugyo(1, j) + AIgogo.setTeach(2, Define.JUGYO(j).CRLT(0).intT) +
                                   Define.JUGYO(j).numMAX
                        End If
                    Next
                End If
                AIgogo.setJugyo(0, j) = j
            Next j
            'ソート
            If Define.gintJyugyo > 1 Then
                ' The same adjacent-pair bubble sort as for electives, using JyugyoHyouka. Rows 0
                ' and 1 are swapped together.
                For j = 1 To Define.gintJyugyo - 1
                    For i = 1 To Define.gintJyugyo - j
                        ' JyugyoHyouka returns True when the lesson at i+1 scores lower than the
                        ' one at i, so the swap moves lower-scoring lessons toward index 1.
                        If JyugyoHyouka(i) Then
                            sra = AIgogo.setJugyo(0, i)
                            Tmp3 = AIgogo.setJugyo(1, i)
                            AIgogo.setJugyo(0, i) = AIgogo.setJugyo(0, i + 1)
                            AIgogo.setJugyo(1, i) = AIgogo.setJugyo(1, i + 1)
                            AIgogo.setJugyo(0, i + 1) = sra
                            AIgogo.setJugyo(1, i + 1) = Tmp3
                        End If
                    Next i
                Next j
            End If
        End If

        ' Reaching here means no Cancel was chosen. Rows 0 of setSentaku and setJugyo now hold the
        ' ranked indices, and rows 1 hold their base scores.
        Return CheckMissParam

    End Function
End Module

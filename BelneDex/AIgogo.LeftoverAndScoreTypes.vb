' Holds the AI scheduler's two record types and the checks that rate a placement against the day
' and afternoon rules. tblNOKORI describes a lesson piece that was left unplaced. Its text methods
' read the shared Define tables, the An* counters and the fCJcheck, fRJcheck and fTJcheck results
' to explain why the piece was left over and what to change. tblHYOUKA carries the per-run score
' flags. fLLDaysRun scans the neighbouring days in InClass2020 for the same lesson and returns 0
' or 37, while the two fLL2NoAfterNoon wrappers apply shared gates before handing the decision to
' the target JUGYO or Sentaku entry.
Partial Module AIgogo

#Region "TYPE定数"
    ''' <summary>
    ''' Identifies one leftover piece: Ktype picks the source table (0 reads Define.JUGYO, any other
    ''' value reads Define.Sentaku), intNum indexes that table, intJnum picks the day slot in
    ''' AvailableDays, and intC, intR, intL and intT index the class, room, lesson and teacher
    ''' tables used below.
    ''' </summary>
    Structure tblNOKORI
        Dim Ktype As Integer
        Dim intNum As Integer
        Dim intKnum As Integer
        Dim intJnum As Integer
        Dim intLEN As Integer
        Dim intJ As Integer
        Dim intC As Integer
        Dim intR As Integer
        Dim intL As Integer
        Dim intT As Integer
        Dim intTesu As Integer
        Dim Jikanwari As Boolean
        Dim KobuZan As Integer
        ''' <summary>
        ''' Every field is a value type, so the MemberwiseClone copy is complete; the Nothing branch
        ''' only falls back to a default-valued record.
        ''' </summary>
        Function Clones() As tblNOKORI
            Dim wvalue As Object = Me.MemberwiseClone
            Dim ret As tblNOKORI
            If wvalue Is Nothing Then
                ret = New tblNOKORI
            Else
                ret = CType(wvalue, tblNOKORI)
            End If
            Clones = ret
        End Function
        ''' <summary>
        ''' TPKind:1=単位設定,2=日の連続,3=一日の連続,4=クラス,5=教室,6=科目,7=先生
        ''' </summary>
        Function GetContradictionString(ByRef tiptext As String, ByVal TPKind As Integer) As String
            Dim intDmin, intDmax, intRmin, intRmax As Integer
            Dim wtxt As String = ""
            Dim wPrevAdded As Boolean = False
            ' Cleared here, so the caller's earlier text never survives into the tooltip.
            tiptext = ""

            '■その授業の科目設定

            Select Case Ktype
                ' Flags the unit count only when fewer days are available for this slot than
                ' numMAX pieces, the gintONAJI setting is on and the lesson of the first CRLT
                ' entry has int2PerDay at 0.
                Case 0
                    If Define.JUGYO(intNum).AvailableDays(intJnum) IsNot Nothing AndAlso Define.JUGYO(intNum).AvailableDays(intJnum).Count < Define.JUGYO(intNum).numMAX Then
                        If Define.gintONAJI > 0 AndAlso Define.Lesson(Define.JUGYO(intNum).CRLT(0).intL).int2PerDay = 0 Then
                            wtxt = "この授業の単位数が多すぎる可能性があります。"
                            tiptext = wtxt + vbCrLf
                        End If
                    End If
                ' Selective lessons skip the int2PerDay test; only the day shortage and gintONAJI
                ' decide.
                Case 1
                    If Define.Sentaku(intNum).AvailableDays(intJnum) IsNot Nothing AndAlso Define.Sentaku(intNum).AvailableDays(intJnum).Count < Define.Sentaku(intNum).numMAX Then
                        If Define.gintONAJI > 0 Then
                            wtxt = "この授業の単位数が多すぎる可能性があります。"
                            tiptext = wtxt + vbCrLf
                        End If
                    End If
            End Select

            ' A run longer than the hours in one day can never be placed.
            If intLEN > Define.gintHour Then
                If wtxt = "" OrElse TPKind >= 3 Then
                    If wtxt <> "" Then
                        wPrevAdded = True
                    End If
                    wtxt = "この授業の連続数が、基本設定の一日の時間数を超えています。"
                End If
                tiptext &= "この授業の連続数が、基本設定の一日の時間数を超えています。" & vbCrLf
            End If
            ' A positive result from fCJcheck means the class already holds more than it can take.
            If fCJcheck(intC, intDmin, intDmax, intRmin, intRmax) > 0 Then
                '既に許容数を超えている場合
                If wtxt = "" OrElse TPKind >= 4 Then
                    If wtxt <> "" Then
                        wPrevAdded = True
                    End If
                    wtxt = "このクラスに設定されている授業数が多すぎます。"
                End If
                tiptext &= "このクラスに設定されている授業数が多すぎます。" & vbCrLf
            End If
            ' Zeroed again so the room and teacher checks receive the same starting values as the
            ' class check did.
            intDmin = 0 : intDmax = 0 : intRmin = 0 : intRmax = 0
            If fRJcheck(intR, intDmin, intDmax, intRmin, intRmax) > 0 Then
                '既に許容数を超えている場合
                If wtxt = "" OrElse TPKind >= 5 Then
                    If wtxt <> "" Then
                        wPrevAdded = True
                    End If
                    wtxt = "この教室に設定されている授業数が多すぎます。"
                End If
                tiptext &= "この教室に設定されている授業数が多すぎます。" & vbCrLf
            End If
            intDmin = 0 : intDmax = 0 : intRmin = 0 : intRmax = 0
            If fTJcheck(intT, intDmin, intDmax, intRmin, intRmax) > 0 Then
                '既に許容数を超えている場合
                If wtxt = "" OrElse TPKind >= 7 Then
                    If wtxt <> "" Then
                        wPrevAdded = True
                    End If
                    wtxt = "この先生に設定されている授業数が多すぎます。"
                End If
                tiptext &= "この先生に設定されている授業数が多すぎます。" & vbCrLf
            End If

            If wtxt <> "" AndAlso wPrevAdded Then
                wtxt &= "　..."
            End If
            ' An empty headline is replaced by the fixed no-contradiction text, so the caller
            ' always gets something to show.
            If wtxt = "" Then
                GetContradictionString = "論理矛盾を検出できませんでした。"
            Else
                GetContradictionString = wtxt
            End If
        End Function
        ''' <summary>
        ''' Lists each object (lesson piece, class, room, lesson, teacher) that stayed unplaced in
        ''' more than half of the AnIntOptLearns runs, formatted as name(count回/runs周回中).
        ''' </summary>
        Function GetDifficultString() As String
            Dim wtxt As String = ""
            Dim wobjname As String
            Dim wCount As Integer

            If Ktype = 0 Then
                If AnCountOfJUGYO.ContainsKey(intNum) Then
                    wCount = AnCountOfJUGYO(intNum)
                End If
                wobjname = Define.JUGYO(intNum).strName
            Else
                If AnCountOfSentaku.ContainsKey(intNum) Then
                    wCount = AnCountOfSentaku(intNum)
                End If
                wobjname = Define.Sentaku(intNum).strName
            End If

            ' The division is floating-point. With 7 runs the bar is 3.5, so a count of 4 is
            ' listed and a count of 3 is not.
            If wCount > AnIntOptLearns / 2 Then
                wtxt &= wobjname + "(" & CStr(wCount) & "回/" & CStr(AnIntOptLearns) & "周回中)　　"
            End If
            ' Reset so a missing key for the next object reads as zero rather than inheriting this
            ' count.
            wCount = 0
            ' wobjname is replaced only when a count exists; otherwise the zero count keeps the
            ' stale name from being printed.
            If AnCountOfClass.ContainsKey(intC) Then
                wCount = AnCountOfClass(intC)
                wobjname = Define.Class_Renamed(intC).strName
            End If
            If wCount > AnIntOptLearns / 2 Then
                wtxt &= wobjname + "(" & CStr(wCount) & "回/" & CStr(AnIntOptLearns) & "周回中)　　"
            End If

            wCount = 0

            If AnCountOfRoom.ContainsKey(intR) Then
                wCount = AnCountOfRoom(intR)
                wobjname = Define.Room(intR).strName
            End If
            If wCount > AnIntOptLearns / 2 Then
                wtxt &= wobjname + "(" & CStr(wCount) & "回/" & CStr(AnIntOptLearns) & "周回中)　　"
            End If

            wCount = 0

            If AnCountOfLesson.ContainsKey(intL) Then
                wCount = AnCountOfLesson(intL)
                wobjname = Define.Lesson(intL).strName
            End If
            If wCount > AnIntOptLearns / 2 Then
                wtxt &= wobjname + "(" & CStr(wCount) & "回/" & CStr(AnIntOptLearns) & "周回中)　　"
            End If

            wCount = 0

            If AnCountOfTeach.ContainsKey(intT) Then
                wCount = AnCountOfTeach(intT)
                wobjname = Define.Teach(intT).strName
            End If
            If wCount > AnIntOptLearns / 2 Then
                wtxt &= wobjname + "(" & CStr(wCount) & "回/" & CStr(AnIntOptLearns) & "周回中)　　"
            End If

            wCount = 0

            GetDifficultString = wtxt
        End Function
        ''' <summary>
        ''' Advice counterpart of GetContradictionString: it walks the same checks and returns a
        ''' suggested remedy as the headline, with tiptext collecting the detail lines. Unlike that
        ''' method, tiptext is not cleared first.
        ''' </summary>
        Function GetOthersString(ByRef tiptext As String, ByVal TPKind As Integer) As String
            Dim intDmin, intDmax, intRmin, intRmax As Integer
            Dim wtxt As String = ""
            Dim wPrevAdded As Boolean = False
            Dim wobjname As String
            Dim wCount As Integer


            If Ktype = 0 Then
                If AnCountOfJUGYO.ContainsKey(intNum) Then
                    wCount = AnCountOfJUGYO(intNum)
                End If
                wobjname = Define.JUGYO(intNum).strName
            Else
                If AnCountOfSentaku.ContainsKey(intNum) Then
                    wCount = AnCountOfSentaku(intNum)
                End If
                wobjname = Define.Sentaku(intNum).strName
            End If

            ' A count above the number of runs means the piece was left over more than once per
            ' run on average.
            If wCount > AnIntOptLearns Then
                If wtxt = "" Then
                    wtxt = "駒入れオプションや禁制設定を見直してみてください。"
                    tiptext &= "この授業は、１回の周回につき二駒以上残り駒になった形跡があります。" & vbCrLf
                End If
            End If

            '■その授業の科目設定

            Select Case Ktype
                ' Same test as the contradiction version. When it holds, the headline becomes the
                ' suggestion to enable the lesson option named by OPTstringsLesson(5), and tiptext
                ' is reassigned rather than appended.
                Case 0
                    If Define.JUGYO(intNum).AvailableDays(intJnum) IsNot Nothing AndAlso Define.JUGYO(intNum).AvailableDays(intJnum).Count < Define.JUGYO(intNum).numMAX Then
                        If Define.gintONAJI > 0 AndAlso Define.Lesson(Define.JUGYO(intNum).CRLT(0).intL).int2PerDay = 0 Then
                            wtxt = "この授業に使用されている科目のオプション「" & OPTstringsLesson(5) & "」を有効にすると改善される場合があります。"
                            tiptext = wtxt + vbCrLf
                        End If
                    End If
                Case 1
                    If Define.Sentaku(intNum).AvailableDays(intJnum) IsNot Nothing AndAlso Define.Sentaku(intNum).AvailableDays(intJnum).Count < Define.Sentaku(intNum).numMAX Then
                        If Define.gintONAJI > 0 Then
                            wtxt = "この授業に使用されている科目のオプション「" & OPTstringsLesson(5) & "」を有効にすると改善される場合があります。"
                            tiptext = wtxt + vbCrLf
                        End If
                    End If
            End Select

            wCount = 0

            ' Keeps the TPKind 3 threshold used by GetContradictionString.
            If intLEN > Define.gintHour Then
                If wtxt = "" OrElse TPKind >= 3 Then
                    If wtxt <> "" Then
                        wPrevAdded = True
                    End If
                    wtxt = "この授業の設定を操作して、連続数を一日の時間数以内にしてください。"
                End If
                tiptext &= "この授業の設定を操作して、連続数を一日の時間数以内にしてください。" & vbCrLf
            End If
            ' The class and room steps take the headline whenever they fire, whatever TPKind is;
            ' only the length and teacher steps apply the priority test.
            If fCJcheck(intC, intDmin, intDmax, intRmin, intRmax) > 0 Then
                '既に許容数を超えている場合
                If wtxt <> "" Then
                    wPrevAdded = True
                End If
                wtxt = "このクラスに設定されている余分な授業は削除してください。"
                tiptext &= "このクラスに設定されている余分な授業は削除してください。" & vbCrLf
            End If
            intDmin = 0 : intDmax = 0 : intRmin = 0 : intRmax = 0
            If fRJcheck(intR, intDmin, intDmax, intRmin, intRmax) > 0 Then
                '既に許容数を超えている場合
                If wtxt <> "" Then
                    wPrevAdded = True
                End If
                wtxt = "この教室に設定されている余分な授業は削除してください。"
                tiptext &= "この教室に設定されている余分な授業は削除してください。" & vbCrLf
            End If
            intDmin = 0 : intDmax = 0 : intRmin = 0 : intRmax = 0
            ' The teacher advice replaces the headline only when nothing is set or TPKind is 7.
            If fTJcheck(intT, intDmin, intDmax, intRmin, intRmax) > 0 Then
                '既に許容数を超えている場合
                If wtxt = "" OrElse TPKind >= 7 Then
                    If wtxt <> "" Then
                        wPrevAdded = True
                    End If
                    wtxt = "この先生に設定されている余分な授業は削除してください。"
                End If
                tiptext &= "この先生に設定されている余分な授業は削除してください。" & vbCrLf
            End If

            If wtxt <> "" AndAlso wPrevAdded Then
                wtxt &= "　..."
            End If
            ' Here an empty result stays empty, so callers can test for "no advice".
            If wtxt = "" Then
                GetOthersString = ""
            Else
                GetOthersString = wtxt
            End If
        End Function
    End Structure
    ''' <summary>
    ''' Score record for a run; the byte flags are the criteria the optimiser compares, as described
    ''' in their field comments.
    ''' </summary>
    Structure tblHYOUKA
        Dim StatFLG As Integer              '既に過去に記録がある場合は、更新しないための記録用
        Dim iABCFLG As Byte                 'AIで科目設定12時間以上ある場合は1。縦2時間配置された場合は2
        Dim iOnajiFLG As Byte               '単位設定がオンの場合、現在の周回の最大値を記録(この値を順序の一番下として最小化する)
        Dim iDMAXFLG As Byte                '日の連続化回数最大の場合0。１回の場合は1。２回の場合は2
        Dim i1JIKANFLG As Byte              '１時間化
        Dim iRMAXFLG As Byte                '教室が重なっている場合
        Dim iOBIFLG As Byte                 '５限など
        Dim iYOKOFLG As Byte                '横1
        Dim iAKIFLG As Byte                 '空き
        ''' <summary>
        ''' Same shallow copy as tblNOKORI.Clones; all fields are value types.
        ''' </summary>
        Function Clones() As tblHYOUKA
            Dim wvalue As Object = Me.MemberwiseClone
            Dim ret As tblHYOUKA
            If wvalue Is Nothing Then
                ret = New tblHYOUKA
            Else
                ret = CType(wvalue, tblHYOUKA)
            End If
            Clones = ret
        End Function
    End Structure

#End Region '#Region "TYPE定数"

#Region "日数カウント"
    ''' <summary>
    ''' 2020.08.31 日カウント確認。id=0で初期化
    ''' </summary>
    ''' <param name="LL">対象科目</param>
    ''' <param name="CC">入れようとしている場所のクラス</param>
    ''' <param name="iD">選択している設定を外した日数を求めたい場合に指定する</param>
    Public Function fLLDaysRun(LL As Integer, CC As Integer, iD As Integer, jnum As Integer, intN As Integer, intSJ As Integer) As Integer
        Dim ii As Integer
        Dim dd As Integer
        Dim hh As Integer
        Dim yy As Integer
        ' Index 0 accumulates a total, and indexes 1 to gintDay hold the matching-hour count for
        ' each day.
        Dim intDEF(Define.gintDay) As Integer

        fLLDaysRun = 0
        ' Day 0 is the reset call and always yields 0.
        If iD = 0 Then
            fLLDaysRun = 0
            Exit Function
        End If
        ' Only lessons with int2DayRun=1 are checked; every other lesson, and any timetable with
        ' gintOBIFLG set, returns 0.
        If Define.Lesson(LL).int2DayRun = 1 Then
            If gintOBIFLG > 0 Then        '五限目がある場合、１日１度設定は許容する
            Else
                ' wDDAR lists the days next to iD that must be scanned; a ReDim Preserve to one
                ' element drops the wrap-around neighbour.
                Dim wDDAR(1) As Short
                ' With gintDay=5 and iD=1 the scan covers days 2 and 5. When int2DayWKEND is set,
                ' only day 2 is scanned, so the week does not wrap.
                If iD = 1 Then
                    wDDAR(0) = iD + 1       '日数を越えないように調整
                    '2日間を記録するが、そもそも4日以下の場合は2日目は日数外になるので削らせる 2018.08.10
                    If Define.Lesson.Length > LL AndAlso Define.Lesson(LL).int2DayWKEND > 0 Then
                        ReDim Preserve wDDAR(0)
                    Else
                        wDDAR(1) = Define.gintDay
                    End If
                ElseIf iD > 1 AndAlso iD < Define.gintDay Then
                    '2020.01.16 週末運行チェック
                    If Define.Lesson.Length > LL AndAlso Define.Lesson(LL).int2DayWKEND > 0 Then
                        ' The day names are compared, not the indexes, so any day named like the
                        ' first or last day loses its wrap-side neighbour.
                        If Define.gstrDay(iD) = Define.gstrDay(1) Then      '月曜日の場合
                            wDDAR(0) = iD + 1
                            ReDim Preserve wDDAR(0)
                        ElseIf Define.gstrDay(iD) = Define.gstrDay(Define.gintDay) Then     '土曜日の場合
                            wDDAR(0) = iD - 1
                            ReDim Preserve wDDAR(0)
                        Else
                            wDDAR(0) = iD + 1
                            wDDAR(1) = iD - 1
                        End If
                    Else
                        wDDAR(0) = iD + 1
                        wDDAR(1) = iD - 1
                    End If
                ElseIf iD = Define.gintDay Then
                    ' For the last day the neighbours are the day before and, unless int2DayWKEND
                    ' is set, day 1.
                    wDDAR(0) = iD - 1
                    '2018.08.10
                    If Define.Lesson.Length > LL AndAlso Define.Lesson(LL).int2DayWKEND > 0 Then
                        ReDim Preserve wDDAR(0)
                    Else
                        wDDAR(1) = 1
                    End If
                End If

                '対象の日を確認
                For Each dd In wDDAR
                    ' Each hour of a neighbour day adds at most 1, so intDEF(dd) counts hours, not
                    ' pieces.
                    For hh = 1 To Define.gintHour
                        '配置済の駒があれば以下
                        If InClass2020(CC).DDHH(dd)(hh).intNum(0) > 0 Then  '0:２日目配置駒数 1:最初の配置駒の科目 JUGYO　定数
                            'クラス内の各駒を確認
                            For ii = 1 To InClass2020(CC).DDHH(dd)(hh).intNum(0)
                                ' Slot entries are indexed from 1 to the count held in intNum(0).
                                ' Ordinary pieces match on piece number and the lesson of the
                                ' first CRLT entry, but only when intSJ is 1.
                                If InClass2020(CC).DDHH(dd)(hh).intHOPT(ii) < 29 Then
                                    '固定時間以外の場合 
                                    '対象の科目IDである場合
                                    If InClass2020(CC).DDHH(dd)(hh).intNum(ii) = intN AndAlso intSJ = 1 AndAlso Define.JUGYO(InClass2020(CC).DDHH(dd)(hh).intNum(ii)).CRLT(0).intL = LL Then

                                        ' Given the outer test, this reduces to intJnum=jnum: the
                                        ' piece being placed is not counted against itself.
                                        If InClass2020(CC).DDHH(dd)(hh).intJnum(ii) = jnum AndAlso InClass2020(CC).DDHH(dd)(hh).intNum(ii) = intN OrElse intSJ <> 1 Then     '情報が該当コマのものであれば計算に加えない 2018.09.24
                                        Else
                                            'CC内コマの場合は、見ない。
                                            intDEF(dd) += 1
                                            ' One matching piece is enough for this hour; the hour
                                            ' loop continues.
                                            Exit For
                                        End If
                                    End If
                                Else
                                    '固定コマ
                                    yy = InClass2020(CC).DDHH(dd)(hh).intNum(ii)
                                    '対象の科目IDである場合
                                    If yy = intN AndAlso intSJ = 2 AndAlso Array.Exists(Of Integer)(Define.Sentaku(yy).KLLdict(InClass2020(CC).DDHH(dd)(hh).intKnum(ii)), Function(wkLL) wkLL = LL) Then
                                        '該当
                                        intDEF(dd) += 1
                                        ' Fixed pieces (intHOPT of 29 or more) count only for
                                        ' intSJ=2, when the Sentaku KLLdict entry for that piece's
                                        ' intKnum contains LL.
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' The running total in index 0 does not feed the result below.
                    intDEF(0) += intDEF(dd)   '0を記録用に加算
                Next

                '0:なし　37:指定日と同じく許容 2020.04.09
                If intDEF(iD) = 0 Then
                    ' Day iD is not in the scan list, so the result rests on the neighbour counts.
                    ' For example, with gintDay=5 and iD=1, a match on day 2 or day 5 gives 37,
                    ' and none gives 0.
                    Select Case iD
                        Case 1
                            If intDEF(Define.gintDay) = 0 AndAlso intDEF(2) = 0 Then
                                fLLDaysRun = 0      '指定なし、金曜日、火曜日ともになし
                            Else
                                fLLDaysRun = 37     '指定なし、金曜日、火曜日のどちらかに存在
                            End If
                        Case Define.gintDay
                            If intDEF(Define.gintDay - 1) = 0 AndAlso intDEF(1) = 0 Then
                                fLLDaysRun = 0        '指定なし、水曜日なら月曜日、金曜日にもなし
                            Else
                                fLLDaysRun = 37     '指定なし、水曜日なら月曜日または、金曜日に存在
                            End If
                        Case Else
                            If intDEF(iD - 1) = 0 AndAlso intDEF(iD + 1) = 0 Then        '指定なし、水曜日なら月曜日、金曜日にもなし
                                fLLDaysRun = 0
                            Else
                                fLLDaysRun = 37       '指定なし、他の曜日なら前日また後日に存在
                            End If
                    End Select
                Else
                    ' 37 is the same code the neighbour cases return when a match exists.
                    fLLDaysRun = 37 '37=現在指定している日以外が存在している場合の近似値
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' 2020.09.29 ファンクション化
    ''' </summary>
    ''' <param name="JJtarget">JUGYO(添え字)</param>
    ''' <param name="LL">科目</param>
    ''' <param name="jnum">足りない駒番号</param>
    <Runtime.CompilerServices.MethodImplAttribute(Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    Public Function fLL2NoAfterNoonJ(JJtarget As Integer, LL As Integer, jnum As Integer) As Integer
        ' Returns 0 unless the shared gates pass, then defers to the JUGYO entry's own
        ' fLL2NoAfterNoon for the 34/36/37 code.
        fLL2NoAfterNoonJ = 0
        ' Passes when the lesson lacks int2NoAFTN=1 or the piece count is at most 2, and the
        ' lunch-break hour lies within 1 to gintHour. For example, int2NoAFTN=1 with numMAX=3
        ' exits with 0.
        If (Define.Lesson(LL).int2NoAFTN <> 1 OrElse Define.JUGYO(JJtarget).numMAX <= 2) AndAlso Define.gintHiruyasumi > 0 AndAlso Define.gintHiruyasumi <= Define.gintHour Then
        Else
            Exit Function
        End If

        ' A set gintOBIFLG disables the afternoon rule entirely.
        If gintOBIFLG > 0 Then        '五限目がある場合は午後削除を行わない
            Exit Function
        End If
        '34=ok,36=no,37=条件付き30
        fLL2NoAfterNoonJ = Define.JUGYO(JJtarget).fLL2NoAfterNoon(jnum)

    End Function
    ''' <summary>
    ''' 2020.09.29 ファンクション化
    ''' </summary>
    ''' <param name="SStarget">センタク(添え字)</param>
    ''' <param name="LLAr">科目配列</param>
    ''' <param name="jnum">足りない駒番号</param>
    <Runtime.CompilerServices.MethodImplAttribute(Runtime.CompilerServices.MethodImplOptions.AggressiveInlining)>
    Public Function fLL2NoAfterNoonS(SStarget As Integer, LLAr() As Integer, jnum As Integer) As Integer
        'もし、LLが両方(全て）の場合
        If Not Array.TrueForAll(Of Integer)(LLAr, Function(wkLL) Define.Lesson(wkLL).int2NoAFTN = 1 AndAlso Define.Sentaku(SStarget).numMAX > 2) AndAlso Define.gintHiruyasumi > 0 AndAlso Define.gintHiruyasumi <= Define.gintHour Then
        Else
            ' The check fails when every lesson has int2NoAFTN=1 and numMAX exceeds 2. An empty
            ' LLAr makes TrueForAll true, so it also exits here with the default 0.
            Exit Function
        End If
        ' As in the JUGYO variant, the Sentaku entry decides only when gintOBIFLG is not set.
        If gintOBIFLG > 0 Then        '五限目がある場合は午後削除を行わない
            Exit Function
        End If
        '34=ok,36=no,37=条件付き30
        fLL2NoAfterNoonS = Define.Sentaku(SStarget).fLL2NoAfterNoon(jnum)

    End Function
#End Region '#Region "日数カウント"

End Module

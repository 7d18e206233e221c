' Merges a second set of class, room, subject, teacher and lesson data, held in the M-prefixed
' arrays, into the loaded arrays, and writes a running log to the fmLOG text box. Classes, rooms,
' subjects and teachers are merged first. Each incoming entry is matched by its three name fields
' or appended, and any entry that ends up at a different index is recorded in the DicMer
' dictionaries. Selection lessons (Sentaku) and ordinary lessons (JUGYO) are merged next, and
' their class, room, subject and teacher references are translated through those dictionaries
' before comparison, so the four simple lists must be merged before them. Appended lessons that
' have a day and hour are checked against the InClass2020 and InTeach2020 grids, where the
' gintOPTMdbl and gintOPTDbl options decide whether a clash is shown, logged or cleared, and the
' dictionaries are replaced with empty ones at the end.
Option Explicit On
Partial Module ketugou
    ''' <summary>
    ''' Returns 1 on every path, since that is the only value ever assigned to FunMergeFile, and
    ''' FileName is used only in the first log line. The merge grows the shared arrays in place and
    ''' raises their counters gintClass, gintRoom, gintLesson, gintTeach, gintSJyugyo and
    ''' gintJyugyo.
    ''' </summary>
    Public Function FunMergeFile(ByVal FileName As String)
        Dim s, y, x As Short, i, o As Integer
        Dim j, k As Integer
        Dim wkString3 As String
        Dim bk, oc As Short
        Dim d As Integer
        Dim w As Short





        Dim Day, Hou, nc, jr, nj, jt As Short

        ' Cleared here and set to 1 only where both gintOPTMdbl and gintOPTDbl are 1 and a clash
        ' causes a placement to be cleared, so its value after the call shows whether any such
        ' clearing happened.
        NOKORIMsgFlg = 0

        FunMergeFile = 1

        ' The log form is shown and seeded first; every later message is appended to a local copy
        ' of this text and written back in batches.
        fmLOG.Instance.Show()
        fmLOG.Instance.Text1.Text = "結合処理：" & vbCrLf & FileName & "を結合処理します" & vbCrLf
        ' Paired with ResumeLayout(True) at the end of the function.
        fmLOG.Instance.SuspendLayout()

        ' Lets the window paint its first message before the long merge begins.
        System.Windows.Forms.Application.DoEvents()

        ' The day and hour counts can only grow: when the incoming data has more days or hours,
        ' its count and name array replace the current ones, otherwise the current ones stay.
        ' Example: gintDay 5 and MintDay 6 give gintDay 6 with the incoming names, while MintDay 4
        ' leaves 5.
        If MintDay > Define.gintDay Then
            Define.gintDay = MintDay
            Define.gstrDay = MstrDay.Clone
        End If
        If MintHour > Define.gintHour Then
            Define.gintHour = MintHour
            Define.gstrHour = MstrHour.Clone
        End If

        ' Runs after the day and hour sizes are settled and before any class, room, subject or
        ' teacher is matched.
        KihonMerge()

        ' str accumulates the whole log, starting from what is already shown, and is copied back
        ' to Text1 after each stage, so text written to Text1 directly in between would be
        ' overwritten.
        Dim str As String    'すでに書かれたデータフォーマット
        str = fmLOG.Instance.Text1.Text

        ' Each dictionary maps an incoming index to that entry's index in the merged array, but
        ' only when the two differ. An entry found at its own index gets no key, and MapMerIdx
        ' then returns the index unchanged. Each loop iteration adds at most one key for its own
        ' i, so Add meets no duplicate within a merge.
        DicMerClass = New Dictionary(Of Integer, Integer)  '重複しているクラスキーのコレクション'
        DicMerLesson = New Dictionary(Of Integer, Integer)  '重複している科目キーのコレクション'
        DicMerRoom = New Dictionary(Of Integer, Integer)  '重複している教室キーのコレクション'
        DicMerTeach = New Dictionary(Of Integer, Integer)  '重複している先生キーのコレクション'

        ' For each incoming class, y becomes the matching loaded index, or a position past the end
        ' so that the class is appended. gintClass grows as classes are appended, so the bound i
        ' <= gintClass grows too, and a later incoming class can be compared with one appended
        ' earlier in this loop.
        For i = 1 To MintClass
            InClass2020(i).Initialize()
            y = 0
            ' Matching is tried only when gintOPTMC is 1 and a loaded class exists at the same
            ' index. A match needs all three name fields equal, and the same index is tried before
            ' the full scan.
            If i <= gintClass AndAlso gintOPTMC = 1 Then
                'クラス名が一致する２００２
                If Class_Renamed(i).strName = MClass(i).strName And Class_Renamed(i).strName1 = MClass(i).strName1 And Class_Renamed(i).strName2 = MClass(i).strName2 Then
                    '自分と同じクラス名を発見したので、自分のキーを設定し、
                    '追加してあったら、追加したキーを設定する（自分のキーでない）ようにする
                    y = CShort(i)
                Else
                    ' Scans loaded classes from 1 and takes the first whose three names match;
                    ' Exit For leaves j equal to the found index.
                    For j = 1 To gintClass
                        If Class_Renamed(j).strName = MClass(i).strName And Class_Renamed(j).strName1 = MClass(i).strName1 And Class_Renamed(j).strName2 = MClass(i).strName2 Then
                            y = CShort(j)
                            Exit For
                        End If
                    Next

                    ' With no match, the incoming index is mapped to gintClass + 1, which becomes
                    ' the new class's index once gintClass is incremented below. Example: with
                    ' gintClass 5, an unmatched incoming class 3 gives DicMerClass(3) = 6, and its
                    ' copy lands in Class_Renamed(6).
                    If y = 0 Then
                        DicMerClass.Add(i, gintClass + 1)
                        y = gintClass + 1
                    Else
                        ' Found at a different index, so references to incoming class i are
                        ' redirected to j in the lesson merges below.
                        If y = j Then
                            DicMerClass.Add(i, y)

                        End If
                    End If
                End If
            Else
                ' With matching off, or no loaded class at this index, the class is appended and
                ' mapped to its new index.
                DicMerClass.Add(i, gintClass + 1)
                y = gintClass + 1
            End If

            ' A y past gintClass means append. ReDim Preserve sizes both arrays to gintClass + 1,
            ' which keeps one spare slot beyond the last used index, and the new slot and the
            ' spare are both reset before the copy.
            If y > gintClass Then
                gintClass = gintClass + 1   '最大クラス数を加算'
                ReDim Preserve InClass2020(gintClass + 1)
                ReDim Preserve Class_Renamed(gintClass + 1)
                For o = gintClass To gintClass + 1
                    InClass2020(o).Initialize()
                    Class_Renamed(o).Initialize()
                Next
                y = gintClass
                ' The stored copy gets an intNum equal to its new merged position, not its
                ' incoming position.
                Class_Renamed(y) = MClass(i).Clones()
                Class_Renamed(y).intNum = gintClass
                str = str & "クラス "
                str = str & Trim(Class_Renamed(y).strName)
                str = str & "を追加しました" & vbCrLf
            Else
                str = str & "クラス "
                str = str & Trim(Class_Renamed(y).strName)
                str = str & "を見つけました" & vbCrLf
            End If
        Next
        str = str & vbCrLf

        ' Shows the class messages; room messages stay in str and appear together with the subject
        ' messages.
        fmLOG.Instance.Text1.Text = str

        ' Rooms follow the same match-or-append rule as classes, controlled by gintOPTMR, with
        ' results in DicMerRoom and x.
        For i = 1 To MintRoom

            InRoom2020(i).Initialize()
            x = 0
            If i <= gintRoom AndAlso gintOPTMR = 1 Then
                If Room(i).strName = MRoom(i).strName And Room(i).strName1 = MRoom(i).strName1 And Room(i).strName2 = MRoom(i).strName2 Then
                    x = CShort(i)
                Else
                    For j = 1 To gintRoom
                        If Room(j).strName = MRoom(i).strName And Room(j).strName1 = MRoom(i).strName1 And Room(j).strName2 = MRoom(i).strName2 Then
                            x = CShort(j)
                            Exit For
                        End If
                    Next
                    If x = 0 Then
                        DicMerRoom.Add(i, gintRoom + 1)
                        x = gintRoom + 1
                    Else
                        If x = j Then
                            DicMerRoom.Add(i, x)
                        End If
                    End If
                End If
            Else
                DicMerRoom.Add(i, gintRoom + 1)
                x = gintRoom + 1
            End If

            If x > gintRoom Then

                gintRoom = gintRoom + 1
                ReDim Preserve Room(gintRoom + 1)
                ReDim Preserve InRoom2020(gintRoom + 1)

                For o = gintRoom To gintRoom + 1
                    Room(o).Initialize()
                    InRoom2020(o).Initialize()
                Next
                x = gintRoom
                Room(x) = MRoom(i).Clones()
                Room(x).intNum = gintRoom
                str = str & "教室 "
                str = str & Trim(Room(x).strName)
                str = str & "を追加しました" & vbCrLf
            Else
                str = str & "教室 "
                str = str & Trim(Room(x).strName)
                str = str & "を見つけました" & vbCrLf
            End If
            ' The incoming room records its merged index, whether it was found or appended.
            MRoom(i).intNum = x

        Next
        str = str & vbCrLf

        ' Subjects use the same rule with gintOPTML and DicMerLesson; s holds the merged index,
        ' which the incoming subject also records below.
        For i = 1 To MintLesson
            InLesson2020(i).Initialize()
            s = 0
            If i <= gintLesson AndAlso gintOPTML = 1 Then
                If Lesson(i).strName = MLesson(i).strName And Lesson(i).strName1 = MLesson(i).strName1 And Lesson(i).strName2 = MLesson(i).strName2 Then
                    s = CShort(i)
                Else
                    For j = 1 To gintLesson
                        If Lesson(j).strName = MLesson(i).strName And Lesson(j).strName1 = MLesson(i).strName1 And Lesson(j).strName2 = MLesson(i).strName2 Then
                            s = CShort(j)
                            Exit For
                        End If
                    Next
                    If s = 0 Then
                        DicMerLesson.Add(i, gintLesson + 1)
                        s = gintLesson + 1
                    Else
                        If s = j Then
                            DicMerLesson.Add(i, s)
                        End If
                    End If
                End If
            Else
                DicMerLesson.Add(i, gintLesson + 1)
                s = gintLesson + 1
            End If
            If s > gintLesson Then

                gintLesson = gintLesson + 1
                ReDim Preserve Lesson(gintLesson + 1)
                ReDim Preserve InLesson2020(gintLesson + 1)
                For o = gintLesson To gintLesson + 1
                    Lesson(o).Initialize()
                    InLesson2020(o).Initialize()

                Next
                s = gintLesson
                Lesson(s) = MLesson(i).Clones()
                Lesson(s).intNum = gintLesson
                str = str & "科目 "
                str = str & Trim(Lesson(s).strName)
                str = str & "を追加しました" & vbCrLf
            Else
                str = str & "科目 "
                str = str & Trim(Lesson(s).strName)
                str = str & "を見つけました" & vbCrLf
            End If
            MLesson(i).intNum = s
        Next
        str = str & vbCrLf


        fmLOG.Instance.Text1.Text = str

        ' Teachers use the same rule with gintOPTMT and DicMerTeach and reuse s. This is the last
        ' of the four dictionaries to be filled, and all four must be complete before the lesson
        ' loops below translate references.
        For i = 1 To MintTeach
            InTeach2020(i).Initialize()
            s = 0
            If i <= gintTeach AndAlso gintOPTMT = 1 Then
                If Teach(i).strName = MTeach(i).strName And Teach(i).strName1 = MTeach(i).strName1 And Teach(i).strName2 = MTeach(i).strName2 Then
                    s = CShort(i)
                Else
                    For j = 1 To gintTeach
                        If Teach(j).strName = MTeach(i).strName And Teach(j).strName1 = MTeach(i).strName1 And Teach(j).strName2 = MTeach(i).strName2 Then
                            s = CShort(j)
                            Exit For
                        End If
                    Next
                    If s = 0 Then

                        DicMerTeach.Add(i, gintTeach + 1)
                        s = gintTeach + 1
                    Else
                        If s = j Then
                            DicMerTeach.Add(i, s)

                        End If
                    End If
                End If
            Else
                DicMerTeach.Add(i, gintTeach + 1)
                s = gintTeach + 1
            End If
            If s > gintTeach Then
                gintTeach = gintTeach + 1
                ReDim Preserve Teach(gintTeach + 1)
                ReDim Preserve InTeach2020(gintTeach + 1)
                For o = gintTeach To gintTeach + 1
                    Teach(o).Initialize()
                    InTeach2020(o).Initialize()

                Next
                s = gintTeach
                Teach(s) = MTeach(i).Clones
                Teach(s).intNum = gintTeach
                str = str & "先生 "
                str = str & Trim(Teach(s).strName)
                str = str & "を追加しました" & vbCrLf
            Else
                str = str & "先生 "
                str = str & Trim(Teach(s).strName)
                str = str & "を見つけました" & vbCrLf
            End If
            MTeach(i).intNum = s
        Next

        '　主題開始
        For i = 0 To MintSJyugyo
            ' Selection lessons start at index 0, unlike the other loops, and oc holds the merged
            ' index. With matching on, a failed same-index comparison for i = 0 leaves oc at 0 and
            ' skips the search, so nothing is appended or logged and MSentaku(0).intNum becomes 0.
            oc = 0
            ' Matching needs gintOPTMSAdd = 1 and an existing entry at this index. The three
            ' names, intCRLTMAX and numMAX must all be equal before the per-entry references are
            ' compared.
            If i <= gintSJyugyo AndAlso gintOPTMSAdd = 1 Then
                'TTは最初、最後に授業を追加するので、一つ目を比較するときにもやるのです'

                If Sentaku(i).strName = MSentaku(i).strName AndAlso
                            Sentaku(i).strName1 = MSentaku(i).strName1 AndAlso
                            Sentaku(i).strName2 = MSentaku(i).strName2 AndAlso
                            Sentaku(i).intCRLTMAX = MSentaku(i).intCRLTMAX AndAlso
                            Sentaku(i).numMAX = MSentaku(i).numMAX Then

                    ' Each CRLT entry from 1 to intCRLTMAX must refer to the same class, room,
                    ' subject and teacher once the incoming indices are passed through MapMerIdx.
                    ' Entry 0 is not compared here.
                    For j = 1 To Sentaku(i).intCRLTMAX
                        If Not (Sentaku(i).CRLT(j).intC = MapMerIdx(DicMerClass, MSentaku(i).CRLT(j).intC) AndAlso
                                Sentaku(i).CRLT(j).intR = MapMerIdx(DicMerRoom, MSentaku(i).CRLT(j).intR) AndAlso
                                Sentaku(i).CRLT(j).intL = MapMerIdx(DicMerLesson, MSentaku(i).CRLT(j).intL)) OrElse Not (Sentaku(i).CRLT(j).intT = MapMerIdx(DicMerTeach, MSentaku(i).CRLT(j).intT)) Then
                            ' Setting the loop variable to -1 before Exit For marks a mismatch,
                            ' while a loop that runs to the end leaves j at intCRLTMAX + 1, which
                            ' is positive. With intCRLTMAX 0 the loop body never runs, j stays 1,
                            ' and the header fields alone decide the match.
                            j = -1
                            Exit For
                        End If
                    Next
                    If j > 0 Then
                        oc = CShort(i)
                    End If
                End If

                ' The full search runs only for i above 0. The first loaded selection lesson with
                ' equal header fields and matching entries wins, using k as the same -1 sentinel,
                ' and when none matches, oc is set past the end so the lesson is appended.
                If oc = 0 AndAlso i <> 0 Then
                    For j = 1 To gintSJyugyo

                        If Sentaku(j).strName = MSentaku(i).strName AndAlso
                            Sentaku(j).strName1 = MSentaku(i).strName1 AndAlso
                            Sentaku(j).strName2 = MSentaku(i).strName2 AndAlso
                            Sentaku(j).intCRLTMAX = MSentaku(i).intCRLTMAX AndAlso
                            Sentaku(j).numMAX = MSentaku(i).numMAX Then

                            For k = 1 To Sentaku(j).intCRLTMAX
                                If Not (Sentaku(j).CRLT(k).intC = MapMerIdx(DicMerClass, MSentaku(i).CRLT(k).intC) AndAlso
                                        Sentaku(j).CRLT(k).intR = MapMerIdx(DicMerRoom, MSentaku(i).CRLT(k).intR) AndAlso
                                        Sentaku(j).CRLT(k).intL = MapMerIdx(DicMerLesson, MSentaku(i).CRLT(k).intL)) OrElse Not (Sentaku(j).CRLT(k).intT = MapMerIdx(DicMerTeach, MSentaku(i).CRLT(k).intT)) Then
                                    k = -1
                                    Exit For
                                End If
                            Next
                            If k > 0 Then
                                oc = CShort(j)
                                Exit For
                            End If
                        End If
                    Next
                    If oc = 0 Then
                        oc = CShort(gintSJyugyo + 1)
                    End If
                End If
            Else
                ' With matching off, or the index beyond the loaded count, the lesson is appended.
                oc = CShort(gintSJyugyo + 1)
            End If

            ' Append path. Unlike the four simple lists, selection lessons get no dictionary
            ' entry; the incoming lesson only records its new index in intNum at the end of the
            ' iteration.
            If oc > gintSJyugyo Then
                gintSJyugyo = gintSJyugyo + 1
                ReDim Preserve Sentaku(gintSJyugyo + 1)
                ' This starts at the new slot, which was the old spare, so it and the new spare
                ' are cleared.
                For o = gintSJyugyo To gintSJyugyo + 1
                    Sentaku(o).Initialize()
                Next
                oc = CShort(gintSJyugyo)
                ' Before copying, every CRLT entry of the incoming lesson, entry 0 included, has
                ' its class, room, subject and teacher index replaced through the dictionaries, so
                ' the stored copy points at merged indices. The result is assigned back to
                ' MSentaku(i).CRLT, so the incoming data changes too, and the clash checks below
                ' read these translated indices.
                MSentaku(i).CRLT = Array.ConvertAll(MSentaku(i).CRLT,
       Function(wkinside)
           If Not DicMerClass Is Nothing AndAlso DicMerClass.ContainsKey(wkinside.intC) Then
               wkinside.intC = DicMerClass(wkinside.intC)
           End If
           If Not DicMerRoom Is Nothing AndAlso DicMerRoom.ContainsKey(wkinside.intR) Then
               wkinside.intR = DicMerRoom(wkinside.intR)
           End If
           If Not DicMerLesson Is Nothing AndAlso DicMerLesson.ContainsKey(wkinside.intL) Then
               wkinside.intL = DicMerLesson(wkinside.intL)
           End If
           If Not DicMerTeach Is Nothing AndAlso DicMerTeach.ContainsKey(wkinside.intT) Then
               wkinside.intT = DicMerTeach(wkinside.intT)
           End If
           Return wkinside
       End Function)
                ' Clones the translated incoming lesson, then overwrites intNum with the merged
                ' position.
                Sentaku(oc) = MSentaku(i).Clones()
                Sentaku(oc).intNum = gintSJyugyo
                str = str & "選択合同展開TT授業 "
                str = str & Trim(Sentaku(oc).strName)
                str = str & "を追加しました" & vbCrLf

                ' Clash checks run only when at least one of the two options is 1, and only for
                ' appended lessons; found lessons are never checked.
                If gintOPTMdbl = 1 OrElse gintOPTDbl = 1 Then
                    ' For each period j from 1 to numMAX, a period with 0 as its day or hour is
                    ' skipped. For the others, every CRLT entry whose flag holds ○ at the checked
                    ' position is tested against the grids.
                    For j = 1 To MSentaku(i).numMAX
                        '２次変数Ｄになる種が尽きるまで進める（ORI)２７７
                        If MSentaku(i).intDnum(j) > 0 AndAlso MSentaku(i).intHnum(j) > 0 Then
                            For w = 1 To MSentaku(i).intCRLTMAX
                                ' The flag string of entry w is read at character position w, so
                                ' entry 1 looks at the first character, entry 2 at the second, and
                                ' so on.
                                If Mid(MSentaku(i).CRLT(w).jFlg, w, 1) = "○" Then
                                    Day = MSentaku(i).intDnum(j)
                                    Hou = MSentaku(i).intHnum(j)
                                    nc = MSentaku(i).CRLT(w).intC
                                    jr = MSentaku(i).CRLT(w).intR
                                    nj = MSentaku(i).CRLT(w).intL
                                    jt = MSentaku(i).CRLT(w).intT

                                    ' The class grid cell for that day and hour counts as taken
                                    ' when its intNum(0) is positive. With both options 1, the
                                    ' placement is cleared and NOKORIMsgFlg is set; with only
                                    ' gintOPTMdbl, a message box is shown and the placement kept;
                                    ' with only gintOPTDbl, the next block handles it.
                                    If InClass2020(nc).DDHH(Day)(Hou).intNum(0) > 0 Then

                                        If gintOPTMdbl = 1 Then
                                            If gintOPTDbl = 1 Then
                                                NOKORIMsgFlg = 1
                                                str = str & Trim(Class_Renamed(nc).strName) & "クラスの"
                                                str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                                str = str & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                                MSentaku(i).intDnum(j) = 0
                                                MSentaku(i).intHnum(j) = 0
                                                ' Clearing a placement also lowers intHOPT by 10
                                                ' when it is above 39, in the incoming copy and the
                                                ' stored copy alike. Example: 45 becomes 35, and 39
                                                ' or less is left as it is; ordinary lessons below
                                                ' use 19 as the limit instead.
                                                If MSentaku(i).intHOPT(j) > 39 Then
                                                    MSentaku(i).intHOPT(j) -= 10
                                                End If
                                                ' The stored copy is cleared for the same period j,
                                                ' so both copies agree.
                                                Sentaku(oc).intDnum(j) = 0
                                                Sentaku(oc).intHnum(j) = 0
                                                If Sentaku(oc).intHOPT(j) > 39 Then
                                                    Sentaku(oc).intHOPT(j) -= 10
                                                End If


                                                'メッセージ追加せず追加制限オプション使用
                                            Else
                                                ' MsgBox is modal and waits for OK, and one box
                                                ' appears per clash, so data with many clashes shows
                                                ' many boxes. The placement is kept, and the clash
                                                ' is also logged.
                                                MsgBox(Trim(Class_Renamed(nc).strName) & "クラスの" & Trim(gstrDay(Day)) & Trim(gstrHour(Hou)) & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複して配置されます", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "授業の重複配置")
                                                str = str & Trim(Class_Renamed(nc).strName) & "クラスの"
                                                str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                                str = str & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複しています" & vbCrLf
                                            End If
                                        End If

                                        ' This block acts only when gintOPTMdbl is off. With
                                        ' gintOPTDbl set, the placement is cleared here; otherwise
                                        ' the overlap is logged here.
                                        If gintOPTDbl = 1 AndAlso gintOPTMdbl <> 1 Then
                                            str = str & Trim(Class_Renamed(nc).strName) & "クラスの"
                                            str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                            str = str & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                            MSentaku(i).intDnum(j) = 0
                                            MSentaku(i).intHnum(j) = 0
                                            If MSentaku(i).intHOPT(j) > 39 Then
                                                MSentaku(i).intHOPT(j) -= 10
                                            End If
                                            Sentaku(oc).intDnum(j) = 0
                                            Sentaku(oc).intHnum(j) = 0
                                            If Sentaku(oc).intHOPT(j) > 39 Then
                                                Sentaku(oc).intHOPT(j) -= 10
                                            End If

                                            'メッセージ追加せず追加制限オプション使用
                                        ElseIf gintOPTMdbl <> 1 Then
                                            str = str & Trim(Class_Renamed(nc).strName) & "クラスの"
                                            str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                            str = str & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複しています" & vbCrLf

                                        End If
                                    End If

                                    ' The same three-way handling is repeated for the teacher
                                    ' grid. If the class check has already cleared period j, Day
                                    ' and Hou still hold the earlier values, so the teacher clash
                                    ' is still tested and logged for that period.
                                    If InTeach2020(jt).DDHH(Day)(Hou).intNum(0) > 0 Then

                                        If gintOPTMdbl = 1 Then
                                            If gintOPTDbl = 1 Then
                                                NOKORIMsgFlg = 1
                                                str = str & Trim(Teach(jt).strName) & "先生の"
                                                str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                                str = str & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                                MSentaku(i).intDnum(j) = 0
                                                MSentaku(i).intHnum(j) = 0
                                                If MSentaku(i).intHOPT(j) > 39 Then
                                                    MSentaku(i).intHOPT(j) -= 10
                                                End If
                                                Sentaku(oc).intDnum(j) = 0
                                                Sentaku(oc).intHnum(j) = 0
                                                If Sentaku(oc).intHOPT(j) > 39 Then
                                                    Sentaku(oc).intHOPT(j) -= 10
                                                End If
                                            Else
                                                MsgBox(Trim(Teach(jt).strName) & "先生の" & Trim(gstrDay(Day)) & Trim(gstrHour(Hou)) & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複して配置されます", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "授業の重複配置")
                                                str = str & Trim(Teach(jt).strName) & "先生の"
                                                str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                                str = str & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複しています" & vbCrLf
                                            End If
                                        End If

                                        If gintOPTDbl = 1 AndAlso gintOPTMdbl <> 1 Then
                                            str = str & Trim(Teach(jt).strName) & "先生の"
                                            str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                            str = str & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                            MSentaku(i).intDnum(j) = 0
                                            MSentaku(i).intHnum(j) = 0
                                            If MSentaku(i).intHOPT(j) > 39 Then
                                                MSentaku(i).intHOPT(j) -= 10
                                            End If
                                            Sentaku(oc).intDnum(j) = 0
                                            Sentaku(oc).intHnum(j) = 0
                                            If Sentaku(oc).intHOPT(j) > 39 Then
                                                Sentaku(oc).intHOPT(j) -= 10
                                            End If

                                            'メッセージ追加せず追加制限オプション使用
                                        ElseIf gintOPTMdbl <> 1 Then
                                            str = str & Trim(Teach(jt).strName) & "先生の"
                                            str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                            str = str & "に" & Trim(MSentaku(i).strName) & "がほかの授業と重複しています" & vbCrLf

                                        End If
                                    End If

                                    '　自動処理は、駒を減らすだけ

                                    '　手動処理は、先生がoffの時　＝UNMATCHにすると２つ以上選択されるので
                                    '名前をつけて保存で先生をＯＦＦにしないでほしい'
                                    '２つ以上とは、駒数ならともかく、クラスの関係があるので無理。

                                End If
                            Next
                        End If
                    Next
                End If
            ElseIf i > 0 Then
                str = str & "選択合同展開TT授業 "
                str = str & Trim(Sentaku(oc).strName)
                str = str & "を見つけました" & vbCrLf
            End If

            ' Every incoming selection lesson records its merged index, whether found or appended;
            ' for index 0 that can be 0.
            MSentaku(i).intNum = oc
        Next

        str = str & vbCrLf
        ' Teacher and selection-lesson messages are shown together.
        fmLOG.Instance.Text1.Text = str

        ' Ordinary lessons start at 1. A match needs the same name and numMAX, and the same class,
        ' room, subject and teacher in CRLT(0) after translation; only entry 0 is compared.
        For i = 1 To MintJyugyo
            bk = 0
            ' gintOPTMAdd must be 1 for any matching; otherwise, or beyond the loaded count, the
            ' lesson is appended.
            If i <= gintJyugyo AndAlso gintOPTMAdd = 1 Then '0325 DべつＯＮでなければＭＡＴＣＨ処理しない'
                If JUGYO(i).strName = MJUGYO(i).strName AndAlso
                            JUGYO(i).CRLT(0).intC = MapMerIdx(DicMerClass, MJUGYO(i).CRLT(0).intC) AndAlso
                            JUGYO(i).CRLT(0).intR = MapMerIdx(DicMerRoom, MJUGYO(i).CRLT(0).intR) AndAlso
                            JUGYO(i).CRLT(0).intL = MapMerIdx(DicMerLesson, MJUGYO(i).CRLT(0).intL) AndAlso
                            JUGYO(i).CRLT(0).intT = MapMerIdx(DicMerTeach, MJUGYO(i).CRLT(0).intT) AndAlso
                            JUGYO(i).numMAX = MJUGYO(i).numMAX Then
                    bk = CShort(i)
                Else
                    ' The full search runs when the same index does not match, and the first equal
                    ' loaded lesson wins.
                    For j = 1 To gintJyugyo
                        If JUGYO(j).strName = MJUGYO(i).strName AndAlso
                            JUGYO(j).CRLT(0).intC = MapMerIdx(DicMerClass, MJUGYO(i).CRLT(0).intC) AndAlso
                            JUGYO(j).CRLT(0).intR = MapMerIdx(DicMerRoom, MJUGYO(i).CRLT(0).intR) AndAlso
                            JUGYO(j).CRLT(0).intL = MapMerIdx(DicMerLesson, MJUGYO(i).CRLT(0).intL) AndAlso
                            JUGYO(j).CRLT(0).intT = MapMerIdx(DicMerTeach, MJUGYO(i).CRLT(0).intT) AndAlso
                            JUGYO(j).numMAX = MJUGYO(i).numMAX Then
                            bk = CShort(j)
                            Exit For
                        End If
                    Next
                    If bk = 0 Then
                        bk = gintJyugyo + 1
                    End If
                End If
            Else
                bk = gintJyugyo + 1
            End If
            ' Append path. CRLT(0) of the incoming lesson is translated in place through the
            ' dictionaries, as MapMerIdx does but written back, so the clone and the log lines
            ' below use merged indices. Only entry 0 is translated here.
            If bk > gintJyugyo Then
                If Not DicMerClass Is Nothing AndAlso DicMerClass.ContainsKey(MJUGYO(i).CRLT(0).intC) Then
                    MJUGYO(i).CRLT(0).intC = DicMerClass(MJUGYO(i).CRLT(0).intC)
                End If
                If Not DicMerRoom Is Nothing AndAlso DicMerRoom.ContainsKey(MJUGYO(i).CRLT(0).intR) Then
                    MJUGYO(i).CRLT(0).intR = DicMerRoom(MJUGYO(i).CRLT(0).intR)
                End If
                If Not DicMerLesson Is Nothing AndAlso DicMerLesson.ContainsKey(MJUGYO(i).CRLT(0).intL) Then
                    MJUGYO(i).CRLT(0).intL = DicMerLesson(MJUGYO(i).CRLT(0).intL)
                End If
                If Not DicMerTeach Is Nothing AndAlso DicMerTeach.ContainsKey(MJUGYO(i).CRLT(0).intT) Then
                    MJUGYO(i).CRLT(0).intT = DicMerTeach(MJUGYO(i).CRLT(0).intT)
                End If

                ' Grows the array with the same one-spare-slot rule as the other arrays.
                gintJyugyo = gintJyugyo + 1
                ReDim Preserve JUGYO(gintJyugyo + 1)
                For o = gintJyugyo To gintJyugyo + 1

                    JUGYO(o).Initialize()
                Next
                bk = CShort(gintJyugyo)
                JUGYO(bk) = MJUGYO(i).Clones()
                JUGYO(bk).intNum = gintJyugyo
                'すべての関連を調べる
                nc = MJUGYO(i).CRLT(0).intC
                ' nc, nj and jt are the translated class, subject and teacher indices, used to
                ' name things in the log and to select the clash grids.
                jr = MJUGYO(i).CRLT(0).intR
                nj = MJUGYO(i).CRLT(0).intL
                jt = MJUGYO(i).CRLT(0).intT

                str = str & "授業 "
                str = str & Trim(Teach(jt).strName) & "先生の"
                str = str & Trim(Class_Renamed(nc).strName) & "クラスの"
                str = str & Trim(JUGYO(bk).strName)
                str = str & "を追加しました" & vbCrLf

                ' Uses the same option rule as for selection lessons, but here each period d from
                ' 1 to numMAX is checked once against the class grid and once against the teacher
                ' grid.
                If gintOPTMdbl = 1 OrElse gintOPTDbl = 1 Then
                    '２次変数Ｄになる種が尽きるまで進める
                    For d = 1 To MJUGYO(i).numMAX

                        Day = MJUGYO(i).intDnum(d)
                        Hou = MJUGYO(i).intHnum(d)

                        ' A period is checked only when both its day and its hour are above 0.
                        If MJUGYO(i).intDnum(d) > 0 AndAlso MJUGYO(i).intHnum(d) > 0 Then

                            ' Builds the name used in clash messages: the subject name when the
                            ' lesson name is blank or the same, otherwise both names. Example:
                            ' lesson name "Algebra" with subject "Math" gives "Algebra(Math)", and
                            ' a blank lesson name gives "Math".
                            If Trim(MJUGYO(i).strName) <> "" Then '追加の変更'
                                If Trim(MJUGYO(i).strName) = Trim(Lesson(nj).strName) Then
                                    wkString3 = Trim(Lesson(nj).strName)
                                Else
                                    wkString3 = Trim(MJUGYO(i).strName) & "(" & Trim(Lesson(nj).strName) & ")"
                                End If
                            Else
                                wkString3 = Trim(Lesson(nj).strName)
                            End If

                            ' The class grid check follows the same three-way option handling as
                            ' for selection lessons.
                            If InClass2020(nc).DDHH(Day)(Hou).intNum(0) > 0 Then
                                If gintOPTMdbl = 1 Then
                                    If gintOPTDbl = 1 Then

                                        NOKORIMsgFlg = 1
                                        str = str & Trim(Class_Renamed(nc).strName) & "クラスの"
                                        str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                        str = str & "に" & wkString3 & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                        MJUGYO(i).intDnum(d) = 0
                                        MJUGYO(i).intHnum(d) = 0
                                        ' Ordinary lessons lower intHOPT by 10 only above 19, not
                                        ' 39. Example: 25 becomes 15, and 19 stays.
                                        If MJUGYO(i).intHOPT(d) > 19 Then
                                            MJUGYO(i).intHOPT(d) -= 10
                                        End If
                                        JUGYO(bk).intDnum(d) = 0
                                        JUGYO(bk).intHnum(d) = 0
                                        If JUGYO(bk).intHOPT(d) > 19 Then
                                            JUGYO(bk).intHOPT(d) -= 10
                                        End If

                                    Else
                                        MsgBox(Trim(Class_Renamed(nc).strName) & "クラスの" & Trim(gstrDay(Day)) & Trim(gstrHour(Hou)) & "に" & wkString3 & "がほかの授業と重複して配置されます", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "授業の重複配置")
                                        str = str & Trim(Class_Renamed(nc).strName) & "クラスの"
                                        str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                        str = str & "に" & wkString3 & "がほかの授業と重複しています" & vbCrLf
                                    End If
                                End If
                                ' With only gintOPTDbl set, the placement is cleared and logged
                                ' without setting NOKORIMsgFlg or showing a box.
                                If gintOPTDbl = 1 AndAlso gintOPTMdbl <> 1 Then
                                    str = str & Trim(Class_Renamed(nc).strName) & "クラスの"
                                    str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                    str = str & "に" & wkString3 & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                    MJUGYO(i).intDnum(d) = 0
                                    MJUGYO(i).intHnum(d) = 0
                                    If MJUGYO(i).intHOPT(d) > 19 Then
                                        MJUGYO(i).intHOPT(d) -= 10
                                    End If
                                    JUGYO(bk).intDnum(d) = 0
                                    JUGYO(bk).intHnum(d) = 0
                                    If JUGYO(bk).intHOPT(d) > 19 Then
                                        JUGYO(bk).intHOPT(d) -= 10
                                    End If

                                    'メッセージ追加せず追加制限オプション使用
                                ElseIf gintOPTMdbl <> 1 Then
                                    str = str & Trim(Class_Renamed(nc).strName) & "クラスの"
                                    str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                    str = str & "に" & wkString3 & "がほかの授業と重複しています" & vbCrLf
                                End If
                            End If

                            ' In the teacher grid check, as in the class check, NOKORIMsgFlg is
                            ' set only when both options are 1.
                            If InTeach2020(jt).DDHH(Day)(Hou).intNum(0) > 0 Then

                                If gintOPTMdbl = 1 Then
                                    If gintOPTDbl = 1 Then
                                        str = str & Trim(Teach(jt).strName) & "先生の"
                                        str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                        str = str & "に" & wkString3 & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                        NOKORIMsgFlg = 1

                                        MJUGYO(i).intDnum(d) = 0
                                        MJUGYO(i).intHnum(d) = 0
                                        If MJUGYO(i).intHOPT(d) > 19 Then
                                            MJUGYO(i).intHOPT(d) -= 10
                                        End If
                                        JUGYO(bk).intDnum(d) = 0
                                        JUGYO(bk).intHnum(d) = 0
                                        If JUGYO(bk).intHOPT(d) > 19 Then
                                            JUGYO(bk).intHOPT(d) -= 10
                                        End If
                                    Else
                                        MsgBox(Trim(Teach(jt).strName) & "先生の" & Trim(gstrDay(Day)) & Trim(gstrHour(Hou)) & "に" & wkString3 & "がほかの授業と重複して配置されます", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "授業の重複配置")
                                        str = str & Trim(Teach(jt).strName) & "先生の"
                                        str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                        str = str & "に" & wkString3 & "がほかの授業と重複しています" & vbCrLf
                                    End If
                                End If
                                If gintOPTDbl = 1 AndAlso gintOPTMdbl <> 1 Then
                                    str = str & Trim(Teach(jt).strName) & "先生の"
                                    str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                    str = str & "に" & wkString3 & "がほかの授業と重複するので残り駒としました" & vbCrLf
                                    MJUGYO(i).intDnum(d) = 0
                                    MJUGYO(i).intHnum(d) = 0
                                    If MJUGYO(i).intHOPT(d) > 19 Then
                                        MJUGYO(i).intHOPT(d) -= 10
                                    End If
                                    JUGYO(bk).intDnum(d) = 0
                                    JUGYO(bk).intHnum(d) = 0
                                    If JUGYO(bk).intHOPT(d) > 19 Then
                                        JUGYO(bk).intHOPT(d) -= 10
                                    End If

                                    'メッセージ追加せず追加制限オプション使用
                                ElseIf gintOPTMdbl <> 1 Then
                                    str = str & Trim(Teach(jt).strName) & "先生の"
                                    str = str & Trim(gstrDay(Day)) & Trim(gstrHour(Hou))
                                    str = str & "に" & wkString3 & "がほかの授業と重複しています" & vbCrLf
                                End If
                            End If
                        End If
                    Next
                End If
            ElseIf i > 0 Then
                ' For a found lesson the indices and the name logged are those of the matched
                ' loaded lesson.
                nc = JUGYO(bk).CRLT(0).intC
                jr = JUGYO(bk).CRLT(0).intR
                nj = JUGYO(bk).CRLT(0).intL
                jt = JUGYO(bk).CRLT(0).intT

                str = str & "授業 "
                str = str & Trim(Teach(jt).strName) & "先生の"
                str = str & Trim(Class_Renamed(nc).strName) & "クラスの"
                str = str & Trim(JUGYO(bk).strName)
                str = str & "を見つけました" & vbCrLf

            End If

            ' Every incoming lesson records its merged index in intNum, whether found or appended.
            MJUGYO(i).intNum = bk
        Next

        str = str & vbCrLf
        fmLOG.Instance.Text1.Text = str

        ' New empty dictionaries are left in place after the merge, so MapMerIdx calls made
        ' afterwards return indices unchanged.
        DicMerClass = New Dictionary(Of Integer, Integer)  '重複しているクラスキーのコレクション'
        DicMerLesson = New Dictionary(Of Integer, Integer)  '重複している科目キーのコレクション'
        DicMerRoom = New Dictionary(Of Integer, Integer)  '重複している教室キーのコレクション'
        DicMerTeach = New Dictionary(Of Integer, Integer)  '重複している先生キーのコレクション'

        '　ファイル一つ読み込み後処理'
        str = str & vbCrLf & "結合の処理を終わりました。名前をつけて保存してください" & vbCrLf
        fmLOG.Instance.Text1.Text = str

        ' Moves the caret to the end of the text and scrolls so the final message is visible, then
        ' resumes the layout suspended at the start.
        fmLOG.Instance.Text1.SelectionStart = fmLOG.Instance.Text1.Text.Length
        fmLOG.Instance.Text1.ScrollToCaret()
        fmLOG.Instance.ResumeLayout(True)

        Exit Function

    End Function

    ' Returns the loaded index for an incoming index, or the index itself when it has no entry.
    Private Function MapMerIdx(ByVal dic As Dictionary(Of Integer, Integer), ByVal idx As Integer) As Integer
        ' A Nothing dictionary is treated as empty. Example: with the entry 3 to 6, index 3 gives
        ' 6 and index 2 gives 2.
        If Not dic Is Nothing AndAlso dic.ContainsKey(idx) Then
            Return dic(idx)
        End If
        Return idx
    End Function
End Module

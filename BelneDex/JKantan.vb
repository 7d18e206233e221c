''' <summary>
''' Keeps a table of quick-entry lesson records and the routines that move timetable data between
''' the shared Define tables and text files. subJyugyoGet parses a colon-separated file into tKantan
''' and creates any lesson or teacher it cannot match by name. subJyugyoPut writes tKantan back in
''' the same field order, while subJyugyoPut2 and subJyugyoPutG export the current JUGYO and Sentaku
''' entries. subCreateJ and subCreateJ2 append one 試験監督 entry per open class period, choosing
''' teachers in rotation through fTChave, fTChave2 and fTChaveCNT, which look for links in the
''' HnJUGYO and HnSENTAKU copies filled by sJSswapp and sJSswappFileOnly. Grades are gstrNEN indexes
''' throughout: subClassNenSet guesses them from class names, Set_tNen groups classes by them, and
''' NendoHenko moves everything up one index.
''' </summary>
Module JKantan
    ''' <summary>
    ''' Filled by NendoHenko with each class's name before the grade move, indexed like
    ''' Class_Renamed; paired with strNenD so that a teacher's strZoku3 naming an old class can be
    ''' switched to the new name.
    ''' </summary>
    Public strNenS() As String
    ''' <summary>
    ''' Class name per index after NendoHenko's rename; a class removed for being in the highest
    ''' grade gets an empty entry here.
    ''' </summary>
    Public strNenD() As String

    ''' <summary>
    ''' One parsed record of the quick-entry file: subJyugyoGet fills it from one line, and
    ''' subJyugyoPut writes the same fields back in the same order.
    ''' </summary>
    Structure tblKantan    '簡単入力用一時記録
        ''' <summary>
        ''' Index into gstrNEN, or 0 when the grade text matched no entry, or 16 when the grade
        ''' field was blank.
        ''' </summary>
        Dim iGakunen As Integer
        ''' <summary>
        ''' Index into Define.Lesson; 0 means no lesson was given for this record.
        ''' </summary>
        Dim iKamoku As Integer
        ''' <summary>
        ''' Index into Define.Teach; 0 means no teacher was given for this record.
        ''' </summary>
        Dim iSensei As Integer
        ''' <summary>
        ''' Numeric hours taken from the hours field through Val, with the circled forms ② and ③
        ''' mapped to 2 and 3.
        ''' </summary>
        Dim iTanni As Integer
        ''' <summary>
        ''' The hours field text as read, written back unchanged by subJyugyoPut; it starts as a
        ''' full-width zero when the field is absent.
        ''' </summary>
        Dim sTanni As String
        Dim iREN As Integer
        ''' <summary>
        ''' Index into strKSEN for the selection group of this record; 0 when the group field was
        ''' blank.
        ''' </summary>
        Dim iSen As Integer
        ''' <summary>
        ''' Class split text, rewritten in place by fKantanClass right after the record is read.
        ''' </summary>
        Dim sWake As String
        ''' <summary>
        ''' Copy of sWake taken just before fKantanClass rewrites it.
        ''' </summary>
        Dim sWakeback As String
        ''' <summary>
        ''' Entry name: the seventh field of the line, or the trimmed lesson name when that field is
        ''' blank or missing.
        ''' </summary>
        Dim JyugyoID As String
        ''' <summary>
        ''' Set to 1 by subJyugyoGet when grade, lesson, teacher, hours or class split is missing.
        ''' </summary>
        Dim Iflg As Integer
        ''' <summary>
        ''' All fields are Integer or String, so the shallow copy made by MemberwiseClone shares
        ''' nothing that can be changed in place with the source.
        ''' </summary>
        Public Function Clones() As tblKantan
            Return DirectCast(Me.MemberwiseClone, tblKantan)
        End Function
    End Structure
    ''' <summary>
    ''' Quick-entry records, used from index 1 to intKantanMAX; subJyugyoGet always keeps one spare
    ''' element past the last.
    ''' </summary>
    Public tKantan() As tblKantan        '簡単一時記憶
    Public wKantan() As tblKantan
    ''' <summary>
    ''' Number of records in tKantan; reset to 0 at the start of every subJyugyoGet call.
    ''' </summary>
    Public intKantanMAX As Integer          '簡単入力項目数
    Public wkKantanMAX As Integer          '簡単入力項目数
    ''' <summary>
    ''' Count of distinct selection group names held in strKSEN from index 1 upward.
    ''' </summary>
    Public intKsenMAX As Integer         '簡単入力選択時間
    ''' <summary>
    ''' Selection group names in order of first appearance in the file; a record's iSen points here,
    ''' and index 0 is never assigned in this module.
    ''' </summary>
    Public strKSEN() As String
    ''' <summary>
    ''' Counts of teacher cells reading 担任 and ダミー during the last subJyugyoGet call.
    ''' </summary>
    Public TaninFLG, DummyFLG As Integer
    Public strKNEN As String
    ''' <summary>
    ''' Number of comma-separated groups in the last split processed by fKantanClass.
    ''' </summary>
    Public iWkNum As Integer
    ''' <summary>
    ''' One class group built by fKantanClass: element 0 holds the number of entries and elements 1
    ''' onward hold class ordinals within the grade.
    ''' </summary>
    Structure tblWake
        <VBFixedArray(32)> Dim iWakeCLS() As Integer
        ''' <summary>
        ''' A structure cannot declare a constructor without parameters, so the Boolean only selects
        ''' this constructor to allocate the 33 elements; its value is ignored.
        ''' </summary>
        Public Sub New(ByVal renew As Boolean)                          '初期値設定
            ReDim iWakeCLS(32)
        End Sub
        ''' <summary>
        ''' Reallocating the array discards any ordinals it held.
        ''' </summary>
        Public Sub Initialize()
            ReDim iWakeCLS(32)
        End Sub
    End Structure
    ''' <summary>
    ''' TWake(0).iWakeCLS(0) holds the group count and TWake(k) holds group k, as built by
    ''' fKantanClass for the most recent split.
    ''' </summary>
    Public TWake() As tblWake
    Public KYomuFlg As Integer
    ''' <summary>
    ''' Maps an ordinal within a grade to the class index in Class_Renamed, filled by fKantanClass
    ''' from 1 up to the grade's class count.
    ''' </summary>
    Private wkClsTbl() As Integer
    ''' <summary>
    ''' Lowest and highest nonnegative fTChaveCNT load among teachers for the class subCreateJ2 is
    ''' filling; fTChave2 reads both to hold back the busiest teachers.
    ''' </summary>
    Public iCNTMIN As Integer
    Public iCNTMAX As Integer

    ''' <summary>
    ''' Gives a grade to each class that has a name but a blank strZoku1, chosen from the first
    ''' character of its trimmed name and, for prefixed names, the second one.
    ''' </summary>
    Public Sub subClassNenSet()

        Dim C As Integer
        Dim strL, strR As String

        For C = 1 To Define.gintClass
            ' A class whose grade is already set, or whose name is blank, is skipped, so running
            ' this again only touches classes still without a grade.
            If Trim(Define.Class_Renamed(C).strZoku1) = "" And Trim(Define.Class_Renamed(C).strName) <> "" Then
                strL = Left(Trim(Define.Class_Renamed(C).strName), 1)
                strR = Right(Trim(Define.Class_Renamed(C).strName), 1)
                ' Half-width, full-width and Roman numerals select the same index; digits 7 to 9
                ' map to indexes 17 to 19, while indexes 7 to 9 are reached through the M prefix.
                Select Case strL
                    Case "1", "１", "Ⅰ"
                        Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(1)
                    Case "2", "２", "Ⅱ"
                        Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(2)
                    Case "3", "３", "Ⅲ"
                        Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(3)
                    Case "4", "４", "Ⅳ"
                        Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(4)
                    Case "5", "５", "Ⅴ"
                        Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(5)
                    Case "6", "６", "Ⅵ"
                        Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(6)
                    Case "7", "７", "Ⅶ"
                        Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(17)
                    Case "8", "８", "Ⅷ"
                        Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(18)
                    Case "9", "９", "Ⅸ"
                        Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(19)
                    Case "M", "Ｍ", "m", "ｍ", "中", "Ｊ", "ｊ", "J", "j"
                        ' The name needs at least three characters, so "M1A" takes the second
                        ' character 1 and gets gstrNEN(7), while a two-character name such as "M1"
                        ' or any other second character leaves the grade blank.
                        If Len(Trim(Define.Class_Renamed(C).strName)) > 2 Then
                            Select Case Mid(Trim(Define.Class_Renamed(C).strName), 2, 1)
                                Case "1", "１", "Ⅰ"
                                    Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(7)
                                Case "2", "２", "Ⅱ"
                                    Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(8)
                                Case "3", "３", "Ⅲ"
                                    Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(9)
                            End Select
                        End If
                    ' Same rule as the M prefix, with second characters 1 to 4 mapped to indexes
                    ' 10 to 13.
                    Case "H", "Ｈ", "h", "ｈ", "高", "普", "農", "工", "電", "情", "機", "土", "建", "化", "商", "水", "家", "看", "福", "理", "体", "音", "美", "英", "環", "食", "衛", "高専"
                        If Len(Trim(Define.Class_Renamed(C).strName)) > 2 Then
                            Select Case Mid(Trim(Define.Class_Renamed(C).strName), 2, 1)
                                Case "1", "１", "Ⅰ"
                                    Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(10)
                                Case "2", "２", "Ⅱ"
                                    Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(11)
                                Case "3", "３", "Ⅲ"
                                    Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(12)
                                Case "4", "４", "Ⅳ"
                                    Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(13)
                            End Select
                        End If
                    ' Only 1 and 2 are recognized after these prefixes, giving indexes 14 and 15.
                    Case "T", "Ｔ", "t", "ｔ", "短", "S", "Ｓ", "s", "ｓ"
                        If Len(Trim(Define.Class_Renamed(C).strName)) > 2 Then
                            Select Case Mid(Trim(Define.Class_Renamed(C).strName), 2, 1)
                                Case "1", "１", "Ⅰ"
                                    Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(14)
                                Case "2", "２", "Ⅱ"
                                    Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(15)
                            End Select
                        End If
                    ' Any other first character, for example a letter not listed above, falls back
                    ' to gstrNEN(16).
                    Case Else
                        Define.Class_Renamed(C).strZoku1 = Define.gstrNEN(16)
                End Select
            End If
        Next C

    End Sub

    ''' <summary>
    ''' Appends one 試験監督 entry to JUGYO for every open period of every flagged print class, handing
    ''' periods to the print teachers in rotation. The class and teacher lists are
    ''' prin.WKintPrnOptClass and prin.WKintPrnOptTeach, whose element 0 carries the count in iNum,
    ''' and a period is open when the base grid gintKihon.iNM holds 1 or 9 and the class grid holds
    ''' 1.
    ''' </summary>
    Public Sub subCreateJ()
        Dim C, C2, C3, C4, intLessonNo, PT1Flg, i As Integer
        Dim wkDATE, wkHour As Integer

        ' An existing lesson named 試験監督 is reused, so repeated runs share a single lesson.
        intLessonNo = 0
        For C = 1 To Define.gintLesson
            If Trim(Define.Lesson(C).strName) = "試験監督" Then
                intLessonNo = C
                Exit For
            End If
        Next

        If intLessonNo = 0 Then
            ' The count is raised before the arrays grow, so intLessonNo already points at the new
            ' slot; an exception inside the Try is swallowed and leaves the raised count in place.
            Define.gintLesson = Define.gintLesson + 1
            intLessonNo = Define.gintLesson
            Try
                ' Both arrays keep one spare element past the last lesson, and InLesson2020 grows
                ' with Lesson so the two stay index-aligned.
                ReDim Preserve Define.Lesson(Define.gintLesson + 1)
                ReDim Preserve InLesson2020(Define.gintLesson + 1)

                Define.Lesson(Define.gintLesson) = New Define.tblLesson(True)
                Define.Lesson(Define.gintLesson).intNum = Define.gintLesson
                Define.Lesson(Define.gintLesson).strName = "試験監督"
                Define.Lesson(Define.gintLesson).strName1 = "試験監督"
                Define.Lesson(Define.gintLesson).strName2 = "試験監督"
                Define.Lesson(Define.gintLesson).strsCHOOL = Define.gstrGakkoFLG
                Define.Lesson(Define.gintLesson).intLEN = 1
                Define.Lesson(Define.gintLesson).iOPT.iNM = Define.gintKihon.iNM.Clone

                InLesson2020(Define.gintLesson) = New TblIN2020(True)
                LCHGFlg3 += 1

            Catch ex As Exception

            End Try
        End If

        ' Resets the teacher each class last received; every assignment below sets it again.
        For C = 1 To prin.WKintPrnOptClass(0).iNum
            prin.WKintPrnOptClass(C).iJUN = 0
        Next
        'クラス順

        For C = 0 To prin.WKintPrnOptTeach(0).iNum
            ' Gives every teacher, element 0 included, an even share of all open periods: with 6
            ' classes, 5 days, 6 hours and 12 teachers each gets 6*5*6/12 = 15. Element 0 is never
            ' picked below, so it keeps this start value and serves as the denominator of the pace
            ' test.
            prin.WKintPrnOptTeach(C).iCNT = (prin.WKintPrnOptClass(0).iNum * Define.gintDay * Define.gintHour / prin.WKintPrnOptTeach(0).iNum) + 0.0
        Next
        '試験監督担当数の計算✕

        PT1Flg = 0
        ' wkDATE is the teacher cursor; starting at 1 means the first assignment goes to teacher 2
        ' when there are two or more teachers.
        wkDATE = 1
        wkHour = 0
        C2 = 0

        ' Walks the week day by day and hour by hour, so the pace test can compare a teacher's
        ' remaining quota with the share of days still ahead.
        For C3 = 1 To Define.gintDay
            For C4 = 1 To Define.gintHour
                ' Only base-grid values 1 and 9 open a period; any other value skips the period
                ' for every class.
                If Define.gintKihon.iNM(C3, C4) = 1 Or Define.gintKihon.iNM(C3, C4) = 9 Then
                    ' PT1Flg advances once per class and wraps, so within one period it visits
                    ' every class once and ends where it started.
                    For C = 1 To prin.WKintPrnOptClass(0).iNum
                        PT1Flg = PT1Flg + 1
                        If PT1Flg > prin.WKintPrnOptClass(0).iNum Then
                            PT1Flg = 1
                        End If
                        ' A class takes part only when its FLG is positive and its own grid holds
                        ' 1 at this period.
                        If prin.WKintPrnOptClass(PT1Flg).FLG > 0 And Define.Class_Renamed(prin.WKintPrnOptClass(PT1Flg).iNum).iOPT.iNM(C3, C4) = 1 Then
                            ' The cursor moves on for every assignment, so consecutive assignments
                            ' go to different teachers unless the skip loop comes back round.
                            wkDATE = wkDATE + 1
                            If wkDATE > prin.WKintPrnOptTeach(0).iNum Then
                                wkDATE = 1
                            End If
                            ' wkHour counts arrivals at the start teacher in the skip loop and has
                            ' to start from 0 for each search.
                            wkHour = 0
                            C2 = wkDATE
                            ' Skips a teacher who has no link to the class, whose last class is
                            ' this one, or who is ahead of the pace left in the week. wkHour
                            ' reaches 2 on the second arrival at the starting teacher C2, which
                            ' lifts all three conditions.
                            Do While (fTChave(prin.WKintPrnOptTeach(wkDATE).iNum, prin.WKintPrnOptClass(PT1Flg).iNum) = 0 And wkHour < 2) _
                                    Or (prin.WKintPrnOptTeach(wkDATE).iJUN = prin.WKintPrnOptClass(PT1Flg).iNum And wkHour < 2) _
                                    Or ((prin.WKintPrnOptTeach(wkDATE).iCNT / prin.WKintPrnOptTeach(0).iCNT <= (Define.gintDay - C3) / Define.gintDay) And wkHour < 2)
                                ' The count rises while the cursor sits on the start teacher and
                                ' the cursor still moves after it, so a search that finds nobody
                                ' ends one past the start teacher. Pace example: with a start
                                ' quota of 15 on day 2 of 5 the bound is (5-2)/5 = 0.6, so a
                                ' teacher with 9 left (0.6) is skipped and one with 10 left (about
                                ' 0.67) is taken.
                                If C2 = wkDATE Then wkHour = wkHour + 1
                                wkDATE = wkDATE + 1
                                If wkDATE > prin.WKintPrnOptTeach(0).iNum Then wkDATE = 1
                            Loop
                            ' Records the pair on both sides; the teacher side is what the skip
                            ' loop checks so a teacher is not sent straight back to the class it
                            ' last had.
                            prin.WKintPrnOptClass(PT1Flg).iJUN = prin.WKintPrnOptTeach(wkDATE).iNum
                            prin.WKintPrnOptTeach(wkDATE).iJUN = prin.WKintPrnOptClass(PT1Flg).iNum
                            ' Uses up one period of the quota, which lowers the teacher's ratio in
                            ' later pace tests.
                            prin.WKintPrnOptTeach(wkDATE).iCNT = prin.WKintPrnOptTeach(wkDATE).iCNT - 1

                            ' Each assignment appends an entry; the array keeps one spare element,
                            ' which is initialized before the new entry is built.
                            Define.gintJyugyo = Define.gintJyugyo + 1
                            ReDim Preserve Define.JUGYO(Define.gintJyugyo + 1)
                            JUGYO(Define.gintJyugyo + 1).Initialize()
                            JUGYO(Define.gintJyugyo) = New TblAllJYUGYO(True)
                            JUGYO(Define.gintJyugyo).iOPT = Define.gintKihon.iNM.Clone
                            JUGYO(Define.gintJyugyo).strName = "試験監督"
                            JUGYO(Define.gintJyugyo).strName1 = "試験監督"
                            JUGYO(Define.gintJyugyo).strName2 = "試験監督"
                            ' The entry covers one period: numMAX is 1 and only element 1 of
                            ' intJnum, intKnum and intHOPT is set.
                            JUGYO(Define.gintJyugyo).numMAX = 1
                            ' The first character of jFlg is set to ○ for period 1, the
                            ' per-position form subJyugyoPutG tests on selection rows.
                            Mid(JUGYO(Define.gintJyugyo).CRLT(0).jFlg, 1, 1) = "○"
                            JUGYO(Define.gintJyugyo).CRLT(0).intC = prin.WKintPrnOptClass(PT1Flg).iNum        'クラス
                            ' The room starts as the class number and is replaced by the first
                            ' room whose trimmed name equals the class's trimmed name, when such a
                            ' room exists.
                            JUGYO(Define.gintJyugyo).CRLT(0).intR = prin.WKintPrnOptClass(PT1Flg).iNum        '教室番号
                            For i = 1 To Define.gintRoom
                                If Trim(Define.Room(i).strName) = Trim(Define.Class_Renamed(JUGYO(Define.gintJyugyo).CRLT(0).intC).strName) Then
                                    JUGYO(Define.gintJyugyo).CRLT(0).intR = i
                                    Exit For
                                End If
                            Next
                            ' Links the entry to the 試験監督 lesson found or created at the start.
                            JUGYO(Define.gintJyugyo).CRLT(0).intL = intLessonNo              '科目番号
                            JUGYO(Define.gintJyugyo).CRLT(0).intT = prin.WKintPrnOptTeach(wkDATE).iNum         '先生
                            JUGYO(Define.gintJyugyo).intJnum(1) = 1
                            JUGYO(Define.gintJyugyo).intKnum(1) = 1
                            JUGYO(Define.gintJyugyo).intHOPT(1) = 10

                        End If
                    Next
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Appends 試験監督 entries like subCreateJ, but fills one class at a time through the whole week
    ''' and keeps the same teacher across periods until that teacher has less than 60 percent of the
    ''' start quota left. Teacher choice goes through fTChave2, whose rules loosen with each full
    ''' pass over the teacher list, and through the load bounds iCNTMAX and iCNTMIN taken from
    ''' fTChaveCNT.
    ''' </summary>
    Public Sub subCreateJ2()
        Dim C, C2, C3, C4, intLessonNo, PT1Flg, i As Integer
        Dim wkC, wkT, wkDATE, wkHour As Integer

        ' Same find-or-create step for the 試験監督 lesson as in subCreateJ.
        intLessonNo = 0
        For C = 1 To Define.gintLesson
            If Trim(Define.Lesson(C).strName) = "試験監督" Then
                intLessonNo = C
                Exit For
            End If
        Next

        If intLessonNo = 0 Then
            Define.gintLesson = Define.gintLesson + 1
            intLessonNo = Define.gintLesson
            Try
                ReDim Preserve Define.Lesson(Define.gintLesson + 1)
                ReDim Preserve InLesson2020(Define.gintLesson + 1)

                Define.Lesson(Define.gintLesson) = New Define.tblLesson(True)
                Define.Lesson(Define.gintLesson).intNum = Define.gintLesson
                Define.Lesson(Define.gintLesson).strName = "試験監督"
                Define.Lesson(Define.gintLesson).strName1 = "試験監督"
                Define.Lesson(Define.gintLesson).strName2 = "試験監督"
                Define.Lesson(Define.gintLesson).strsCHOOL = Define.gstrGakkoFLG
                Define.Lesson(Define.gintLesson).intLEN = 1
                Define.Lesson(Define.gintLesson).iOPT.iNM = Define.gintKihon.iNM.Clone

                InLesson2020(Define.gintLesson) = New TblIN2020(True)
                LCHGFlg3 += 1

            Catch ex As Exception

            End Try
        End If

        For C = 1 To prin.WKintPrnOptClass(0).iNum
            prin.WKintPrnOptClass(C).iJUN = 0
        Next
        'クラス順

        For C = 0 To prin.WKintPrnOptTeach(0).iNum
            ' Same even quota as in subCreateJ; element 0 again keeps the start value and is the
            ' denominator of the 0.6 test.
            prin.WKintPrnOptTeach(C).iCNT = (prin.WKintPrnOptClass(0).iNum * Define.gintDay * Define.gintHour / prin.WKintPrnOptTeach(0).iNum) + 0.0
        Next
        '試験監督担当数の計算✕

        PT1Flg = 0
        wkDATE = 1
        wkHour = 0
        wkC = 0

        ' One pass per print class; PT1Flg steps from 1 to the class count in step with C.
        For C = 1 To prin.WKintPrnOptClass(0).iNum
            PT1Flg = PT1Flg + 1
            If PT1Flg > prin.WKintPrnOptClass(0).iNum Then
                PT1Flg = 1
            End If
            ' Load bounds for this class, taken only over teachers whose fTChaveCNT is not
            ' negative; 99 and 0 are start values that any real load replaces.
            iCNTMAX = 0
            iCNTMIN = 99
            For C2 = 1 To prin.WKintPrnOptTeach(0).iNum
                wkT = fTChaveCNT(prin.WKintPrnOptTeach(C2).iNum, prin.WKintPrnOptClass(PT1Flg).iNum)
                If wkT >= 0 Then
                    If iCNTMAX < wkT Then iCNTMAX = wkT
                    If iCNTMIN > wkT Then iCNTMIN = wkT
                End If
            Next
            ' All open periods of the week are filled for this class before the next class begins.
            For C3 = 1 To Define.gintDay

                For C4 = 1 To Define.gintHour
                    If Define.gintKihon.iNM(C3, C4) = 1 Or Define.gintKihon.iNM(C3, C4) = 9 Then
                        If prin.WKintPrnOptClass(PT1Flg).FLG > 0 And Define.Class_Renamed(prin.WKintPrnOptClass(PT1Flg).iNum).iOPT.iNM(C3, C4) = 1 Then
                            ' The cursor moves only when the current teacher has less than 60
                            ' percent of the start quota left: from 15, 9 left gives 0.6 and keeps
                            ' the teacher, 8 left gives about 0.53 and moves on.
                            If prin.WKintPrnOptTeach(wkDATE).iCNT / prin.WKintPrnOptTeach(0).iCNT < 0.6 Then
                                wkDATE = wkDATE + 1
                                If wkDATE > prin.WKintPrnOptTeach(0).iNum Then wkDATE = 1
                            End If
                            ' wkHour is passed to fTChave2 as the round number: round 0 accepts
                            ' only teachers linked to the class and not at the top load, round 1
                            ' also accepts teachers of the same grade, and round 2 lifts the load
                            ' limit.
                            wkHour = 0
                            Do While fTChave2(prin.WKintPrnOptTeach(wkDATE).iNum, prin.WKintPrnOptClass(PT1Flg).iNum, wkHour) = 0 And wkHour <= 2
                                wkDATE = wkDATE + 1
                                ' Each wrap to teacher 1 starts a new round and refreshes the load
                                ' bounds. After the third wrap wkHour is 3, the loop condition
                                ' fails, and teacher 1 is taken without another fTChave2 check.
                                If wkDATE > prin.WKintPrnOptTeach(0).iNum Then
                                    wkDATE = 1
                                    wkHour = wkHour + 1
                                    iCNTMAX = 0
                                    iCNTMIN = 99
                                    For C2 = 1 To prin.WKintPrnOptTeach(0).iNum
                                        wkT = fTChaveCNT(prin.WKintPrnOptTeach(C2).iNum, prin.WKintPrnOptClass(PT1Flg).iNum)
                                        If wkT >= 0 Then
                                            If iCNTMAX < wkT Then iCNTMAX = wkT
                                            If iCNTMIN > wkT Then iCNTMIN = wkT
                                        End If
                                    Next
                                End If
                            Loop
                            ' Here each side's iJUN is set to its own iNum rather than to its
                            ' partner as in subCreateJ.
                            prin.WKintPrnOptClass(PT1Flg).iJUN = prin.WKintPrnOptClass(PT1Flg).iNum
                            prin.WKintPrnOptTeach(wkDATE).iJUN = prin.WKintPrnOptTeach(wkDATE).iNum
                            ' Uses up one period of the chosen teacher's quota, which feeds the
                            ' 0.6 test on the next period.
                            prin.WKintPrnOptTeach(wkDATE).iCNT = prin.WKintPrnOptTeach(wkDATE).iCNT - 1

                            ' The new JUGYO entry gets the same fields as in subCreateJ.
                            Define.gintJyugyo = Define.gintJyugyo + 1
                            ReDim Preserve Define.JUGYO(Define.gintJyugyo + 1)
                            JUGYO(Define.gintJyugyo + 1).Initialize()
                            JUGYO(Define.gintJyugyo) = New TblAllJYUGYO(True)
                            JUGYO(Define.gintJyugyo).iOPT = Define.gintKihon.iNM.Clone
                            JUGYO(Define.gintJyugyo).strName = "試験監督"
                            JUGYO(Define.gintJyugyo).strName1 = "試験監督"
                            JUGYO(Define.gintJyugyo).strName2 = "試験監督"
                            JUGYO(Define.gintJyugyo).numMAX = 1
                            Mid(JUGYO(Define.gintJyugyo).CRLT(0).jFlg, 1, 1) = "○"
                            JUGYO(Define.gintJyugyo).CRLT(0).intC = prin.WKintPrnOptClass(PT1Flg).iNum        'クラス
                            JUGYO(Define.gintJyugyo).CRLT(0).intR = prin.WKintPrnOptClass(PT1Flg).iNum        '教室番号
                            For i = 1 To Define.gintRoom
                                If Trim(Define.Room(i).strName) = Trim(Define.Class_Renamed(JUGYO(Define.gintJyugyo).CRLT(0).intC).strName) Then
                                    JUGYO(Define.gintJyugyo).CRLT(0).intR = i
                                    Exit For
                                End If
                            Next
                            JUGYO(Define.gintJyugyo).CRLT(0).intL = intLessonNo              '科目番号
                            JUGYO(Define.gintJyugyo).CRLT(0).intT = prin.WKintPrnOptTeach(wkDATE).iNum         '先生
                            JUGYO(Define.gintJyugyo).intJnum(1) = 1
                            JUGYO(Define.gintJyugyo).intKnum(1) = 1
                            JUGYO(Define.gintJyugyo).intHOPT(1) = 10
                        End If
                    End If
                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns teacher TT's load: JUGYO entries taught by TT plus Sentaku groups with TT in any
    ''' row. The value stays positive when TT and class CC are linked through HnJUGYO or HnSENTAKU
    ''' or their trimmed strZoku1 grades match, and is negated otherwise, so subCreateJ2 reads a
    ''' negative result as no link.
    ''' </summary>
    Public Function fTChaveCNT(ByVal TT As Integer, ByVal CC As Integer) As Integer
        Dim i, c2, c3, cnt1, cnt2 As Integer
        fTChaveCNT = 0
        cnt1 = 0
        cnt2 = 0
        If Define.gintJyugyo > 0 Then
            For i = 1 To Define.gintJyugyo
                If Define.JUGYO(i).CRLT(0).intT = TT Then
                    cnt1 = cnt1 + 1
                    If Define.JUGYO(i).CRLT(0).intC = CC Then
                        cnt2 = cnt2 + 1
                    End If
                End If
            Next
        End If
        If Define.gintSJyugyo > 0 Then
            ' A Sentaku group counts once for TT however many of its rows TT teaches, because of
            ' the Exit For.
            For c3 = 1 To Define.gintSJyugyo
                For c2 = 1 To Define.Sentaku(c3).intCRLTMAX
                    If Define.Sentaku(c3).CRLT(c2).intT = TT Then
                        cnt1 = cnt1 + 1
                        Exit For
                    End If
                Next
            Next
        End If
        fTChaveCNT = cnt1

        ' A direct HnJUGYO entry for this class and teacher keeps the load positive and skips the
        ' grade test.
        For c2 = 1 To Define.HnJUGYO(0).intNum
            If Define.HnJUGYO(c2).CRLT(0).intC = CC And Define.HnJUGYO(c2).CRLT(0).intT = TT Then
                GoTo skipCNTExit
            End If
        Next
        ' In an HnSENTAKU group TT and CC need only appear in some row each, not the same row. The
        ' inner loop sets C2 to 99 on a hit so the test after it can tell a hit from a finished
        ' loop, which relies on intCRLTMAX staying below 98.
        For c3 = 1 To Define.HnSENTAKU(0).intNum
            For c2 = 1 To Define.HnSENTAKU(c3).intCRLTMAX
                If Define.HnSENTAKU(c3).CRLT(c2).intT = TT Then
                    c2 = 99
                    Exit For
                End If
            Next
            If c2 >= 99 Then
                For c2 = 1 To Define.HnSENTAKU(c3).intCRLTMAX
                    If Define.HnSENTAKU(c3).CRLT(c2).intC = CC Then
                        GoTo skipCNTExit
                    End If
                Next
            End If
        Next
        ' Example: a load of 4 with no link and a different grade returns -4; a teacher with no
        ' load returns 0 in every case, since 0 - 0 is 0.
        If Trim(Define.Teach(TT).strZoku1) = Trim(Define.Class_Renamed(CC).strZoku1) Then
        Else
            fTChaveCNT = 0 - fTChaveCNT
        End If
skipCNTExit:

    End Function
    ''' <summary>
    '''指定された教員・クラスが現在登録済みの授業及び選択授業のどちらかに含まれるか調べる
    ''' </summary>
    ''' <param name="TT">指定教員ID</param>
    ''' <param name="CC">指定クラスID</param>
    ''' <returns>教員の所属クラスと科目IDのマッチで一致=0，既存授業に一致=1，選択授業に一致=1，不一致=0を返す</returns>
    ''' <remarks></remarks>

    Public Function fTChave(ByVal TT As Integer, ByVal CC As Integer) As Integer
        ' With either Hn list empty the result depends only on grades: 2 when teacher and class
        ' have the same trimmed strZoku1, 9 when either is blank, otherwise 0. With both lists
        ' filled the result is 1 only for a link through HnJUGYO or HnSENTAKU, and 0 otherwise.
        Dim C2, c3 As Integer
        fTChave = 0
        ' Or sends the call to the grade-only branch as soon as one of the two lists is empty,
        ' even if the other one holds links.
        If Define.HnJUGYO(0).intNum = 0 Or Define.HnSENTAKU(0).intNum = 0 Then
            If Trim(Define.Teach(TT).strZoku1) = Trim(Define.Class_Renamed(CC).strZoku1) Then
                fTChave = 2
            ElseIf Trim(Define.Teach(TT).strZoku1) = "" Or Trim(Define.Class_Renamed(CC).strZoku1) = "" Then
                fTChave = 9
            End If
        Else
            Dim cnt1 As Integer
            cnt1 = 0
            Dim c4 As Integer
            c4 = 0

            If Define.gintJyugyo > 0 Then
                For C2 = 1 To Define.gintJyugyo
                    If Define.JUGYO(C2).CRLT(0).intT = TT Then
                        c4 = c4 + 1
                        If Define.JUGYO(C2).CRLT(0).intC = CC Then
                            cnt1 = cnt1 + 1
                        End If
                    End If
                Next
            End If
            ' Caps entries per pair: with 5 days, a teacher who already has 4 JUGYO entries for
            ' this class gets 0, so subCreateJ's skip loop passes over them.
            If Define.gintDay - 1 <= cnt1 Then
                fTChave = 0
                Exit Function
            End If

            If Define.gintSJyugyo > 0 Then
                For c3 = 1 To Define.HnSENTAKU(0).intNum
                    For C2 = 1 To Define.HnSENTAKU(c3).intCRLTMAX
                        If Define.HnSENTAKU(c3).CRLT(C2).intT = TT Then
                            c4 = c4 + 1
                            Exit For
                        End If
                    Next
                Next
            End If
            ' HnJUGYO link: an entry whose row 0 holds both this class and this teacher.
            For C2 = 1 To Define.HnJUGYO(0).intNum
                If Define.HnJUGYO(C2).CRLT(0).intC = CC And Define.HnJUGYO(C2).CRLT(0).intT = TT Then
                    fTChave = 1
                    GoTo skipChaveExit
                End If
            Next
            ' HnSENTAKU link: TT in some row and CC in some row of the same group, found with the
            ' same C2 = 99 marker as in fTChaveCNT.
            For c3 = 1 To Define.HnSENTAKU(0).intNum
                For C2 = 1 To Define.HnSENTAKU(c3).intCRLTMAX
                    If Define.HnSENTAKU(c3).CRLT(C2).intT = TT Then
                        C2 = 99
                        Exit For
                    End If
                Next
                If C2 >= 99 Then
                    For C2 = 1 To Define.HnSENTAKU(c3).intCRLTMAX
                        If Define.HnSENTAKU(c3).CRLT(C2).intC = CC Then
                            fTChave = 1
                            GoTo skipChaveExit
                        End If
                    Next
                End If
            Next
            If Trim(Define.Teach(TT).strZoku1) = Trim(Define.Class_Renamed(CC).strZoku1) Then
            End If
        End If
skipChaveExit:
    End Function

    ''' <summary>
    ''' Decides whether teacher TT may take class CC in round rCount of subCreateJ2's search: 0
    ''' refuses, 1 means a link through HnJUGYO or HnSENTAKU, and 2 means matching grades from round
    ''' 1 on. It reads iCNTMAX and iCNTMIN, so subCreateJ2 sets them for the current class before
    ''' calling.
    ''' </summary>
    Public Function fTChave2(ByVal TT As Integer, ByVal CC As Integer, ByVal rCount As Integer) As Integer
        Dim C2, c3 As Integer
        fTChave2 = 0
        Dim cnt1 As Integer
        cnt1 = 0
        Dim c4 As Integer
        c4 = 0

        If Define.gintJyugyo > 0 Then
            For C2 = 1 To Define.gintJyugyo
                If Define.JUGYO(C2).CRLT(0).intT = TT Then
                    c4 = c4 + 1
                    If Define.JUGYO(C2).CRLT(0).intC = CC Then
                        cnt1 = cnt1 + 1
                    End If
                End If
            Next
        End If
        ' Same per-pair cap as fTChave: gintDay - 1 JUGYO entries for this class and teacher are
        ' enough to refuse.
        If Define.gintDay - 1 <= cnt1 Then
            fTChave2 = 0
            Exit Function
        End If

        ' c4 ends as the teacher's load, counted from the live JUGYO and Sentaku arrays, each
        ' Sentaku group once.
        If Define.gintSJyugyo > 0 Then
            For c3 = 1 To Define.gintSJyugyo
                For C2 = 1 To Define.Sentaku(c3).intCRLTMAX
                    If Define.Sentaku(c3).CRLT(C2).intT = TT Then
                        c4 = c4 + 1
                        Exit For
                    End If
                Next
            Next
        End If

        ' In rounds 0 and 1 a teacher at or above the top load is refused while loads differ: with
        ' iCNTMAX 6 and iCNTMIN 3 a teacher with 6 is refused, but if every teacher has 4, iCNTMIN
        ' is not below 4 and nobody is refused.
        If c4 >= iCNTMAX Then
            If iCNTMIN < c4 And rCount <= 1 Then
                fTChave2 = 0
                Exit Function
            End If
            c4 = c4
        End If

        ' A link through HnJUGYO or HnSENTAKU returns 1 in every round.
        For C2 = 1 To Define.HnJUGYO(0).intNum
            If Define.HnJUGYO(C2).CRLT(0).intC = CC And Define.HnJUGYO(C2).CRLT(0).intT = TT Then
                fTChave2 = 1
                GoTo skipChaveExit2
            End If
        Next
        For c3 = 1 To Define.HnSENTAKU(0).intNum
            For C2 = 1 To Define.HnSENTAKU(c3).intCRLTMAX
                If Define.HnSENTAKU(c3).CRLT(C2).intT = TT Then
                    C2 = 99
                    Exit For
                End If
            Next
            If C2 >= 99 Then
                For C2 = 1 To Define.HnSENTAKU(c3).intCRLTMAX
                    If Define.HnSENTAKU(c3).CRLT(C2).intC = CC Then
                        fTChave2 = 1
                        GoTo skipChaveExit2
                    End If
                Next
            End If
        Next
        ' The grade match counts only from round 1, so round 0 accepts linked teachers alone.
        If Trim(Define.Teach(TT).strZoku1) = Trim(Define.Class_Renamed(CC).strZoku1) And rCount > 0 Then
            fTChave2 = 2
        End If
skipChaveExit2:
    End Function

    ''' <summary>
    ''' 指定された学級・ラインが現在登録済みの授業及び選択授業内に含まれていれば，それらの先生IDをtNen構造体に保持させる
    ''' </summary>
    ''' <param name="NN">指定する学年変数:構造体tNenの参照ID</param>
    ''' <param name="LL">指定するラインID 1(午前中)～4(放課後)</param>
    ''' <remarks>sNLThave(NN,LL) LLは1～4</remarks>
    Public Sub sNLThave(ByVal NN As Integer, ByRef LL As Integer)
        Dim C2, Z2, c3 As Integer
        ' Rebuilds tNen(NN).iTT from scratch: element 0 is the count and elements 1 onward are
        ' teacher indexes in ascending order, each listed once because the class loop exits on the
        ' first hit. The class list comes from tNen(NN).iCC, which Set_tNen fills.
        tNen(NN).iTT(0) = 0
        For c3 = 1 To Define.gintTeach
            For Z2 = 1 To tNen(NN).iCC(0)
                C2 = tNen(NN).iCC(Z2)
                ' fTCLhave compares LL with each row's intL, the field the other routines in this
                ' module fill with the lesson index.
                If fTCLhave(c3, C2, LL) <> 0 Then
                    tNen(NN).iTT(0) = tNen(NN).iTT(0) + 1                        '入力クラス中に存在
                    tNen(NN).iTT(tNen(NN).iTT(0)) = c3
                    Exit For
                End If
            Next Z2
        Next c3

    End Sub

    ''' <summary>
    '''指定された教員・クラス・ラインの組が現在登録済みの授業及び選択授業に含まれるかを調べる
    ''' </summary>
    ''' <param name="TT">指定教員ID</param>
    ''' <param name="CC">指定クラスID</param>
    ''' <param name="LL">指定ラインID 1(午前中)～4(放課後)</param>
    ''' <returns>一致なら1を返し，不一致だと0を返す</returns>
    ''' <remarks></remarks>
    Public Function fTCLhave(ByVal TT As Integer, ByVal CC As Integer, ByVal LL As Integer) As Integer
        Dim C2, c3 As Integer
        fTCLhave = 0
        ' With either Hn list empty the result is 0, even when the other list holds a match.
        If Define.HnJUGYO(0).intNum = 0 Or Define.HnSENTAKU(0).intNum = 0 Then
        Else
            ' Direct match: one HnJUGYO row 0 holding the class, the teacher and intL equal to LL.
            For c3 = 1 To Define.HnJUGYO(0).intNum
                If Define.HnJUGYO(c3).CRLT(0).intC = CC And Define.HnJUGYO(c3).CRLT(0).intT = TT And Define.HnJUGYO(c3).CRLT(0).intL = LL Then
                    fTCLhave = 1
                    GoTo SKIPfTCLhave
                End If
            Next c3
            ' Group match: TT, CC and LL may each sit in a different row of the same HnSENTAKU
            ' group; each step uses the C2 = 99 marker, so intCRLTMAX must stay below 98.
            For c3 = 1 To Define.HnSENTAKU(0).intNum
                For C2 = 1 To Define.HnSENTAKU(c3).intCRLTMAX
                    If Define.HnSENTAKU(c3).CRLT(C2).intT = TT Then
                        C2 = 99
                        Exit For
                    End If
                Next C2
                If C2 >= 99 Then
                    For C2 = 1 To Define.HnSENTAKU(c3).intCRLTMAX
                        If Define.HnSENTAKU(c3).CRLT(C2).intC = CC Then
                            C2 = 99
                            Exit For
                        End If
                    Next C2
                    If C2 >= 99 Then
                        For C2 = 1 To Define.HnSENTAKU(c3).intCRLTMAX
                            If Define.HnSENTAKU(c3).CRLT(C2).intL = LL Then
                                fTCLhave = 1
                                GoTo SKIPfTCLhave
                            End If
                        Next C2
                    End If
                End If
            Next c3
        End If
SKIPfTCLhave:
    End Function

    ''' <summary>
    ''' 指定されたクラス・ラインの組が現在登録済みの授業及び選択授業に含まれるかを調べる
    ''' </summary>
    ''' <param name="CC">指定クラスID</param>
    ''' <param name="LL">指定ラインID 1(午前中)～4(放課後)</param>
    ''' <returns>一致なら1を返し，不一致だと0を返す</returns>
    ''' <remarks></remarks>
    Public Function fCLhave(ByVal CC As Integer, ByVal LL As Integer) As Integer
        Dim C2, c3 As Integer
        fCLhave = 0
        ' Same structure as fTCLhave without the teacher: 0 when either Hn list is empty, 1 for an
        ' HnJUGYO row 0 with class CC and intL LL, or for an HnSENTAKU group with CC in one row
        ' and LL in any row.
        If Define.HnJUGYO(0).intNum = 0 Or Define.HnSENTAKU(0).intNum = 0 Then
        Else
            For c3 = 1 To Define.HnJUGYO(0).intNum
                If Define.HnJUGYO(c3).CRLT(0).intC = CC And Define.HnJUGYO(c3).CRLT(0).intL = LL Then
                    fCLhave = 1
                    GoTo SKIPfTCLhave
                End If
            Next c3
            For c3 = 1 To Define.HnSENTAKU(0).intNum
                For C2 = 1 To Define.HnSENTAKU(c3).intCRLTMAX
                    If Define.HnSENTAKU(c3).CRLT(C2).intC = CC Then
                        C2 = 99
                        Exit For
                    End If
                Next C2
                If C2 >= 99 Then
                    For C2 = 1 To Define.HnSENTAKU(c3).intCRLTMAX
                        If Define.HnSENTAKU(c3).CRLT(C2).intL = LL Then
                            fCLhave = 1
                            GoTo SKIPfTCLhave
                        End If
                    Next C2
                End If
            Next c3
        End If
SKIPfTCLhave:
    End Function

    ''' <summary>
    ''' 指定されたクラスが現在登録済みの年次中にクラスとして含まれるかを調べる
    ''' </summary>
    ''' <param name="CC">指定クラスID</param>
    ''' <returns>指定クラスIDが含まれていれば1を返し，含まれていない時は0を返す</returns>
    ''' <remarks></remarks>
    Public Function fChave(ByVal CC As Integer) As Integer
        Dim Nnn, Z As Integer
        fChave = 0
        ' Scans tNen(1) to tNen(16) only, so a class that Set_tNen placed under indexes 17 to 19
        ' is not found.
        Z = 1
        Do
            For Nnn = 1 To tNen(Z).iCC(0)
                If CC = tNen(Z).iCC(Nnn) Then
                    fChave = 1
                    GoTo SKIPfChave
                End If
            Next Nnn
            Z = Z + 1
        Loop Until Z > 16
SKIPfChave:
    End Function
    ''' <summary>
    ''' 学事データの授業情報から，学年設定がされていれば該当学年とその件数をDictionaryオブジェクトにして返す
    ''' </summary>
    ''' <param name="wkDictionary">戻り値
    ''' 外で宣言済みのオブジェクト</param>
    Private Sub SetDictionaryofGakunen(ByRef wkDictionary As Dictionary(Of Integer, Integer))
        ' The ByRef parameter is replaced by a new Dictionary. Each key is a gstrNEN index and
        ' each value the number of classes whose trimmed, full-width strZoku1 equals that entry:
        ' two classes at index 1 and one at index 3 give {1: 2, 3: 1}, and no classes give an
        ' empty Dictionary.
        Try
            wkDictionary = New Dictionary(Of Integer, Integer)
            If Define.gintClass > 0 Then
                For C2 = 1 To Define.gintClass
                    If Define.Class_Renamed(C2).strZoku1 IsNot Nothing Then
                        ' The inner loop does not stop at a match, so a class is counted under
                        ' every index whose gstrNEN text equals its grade.
                        For N2 = 1 To GintNEN_MAX
                            If Define.gstrNEN(N2) = StrConv(Trim(Define.Class_Renamed(C2).strZoku1), vbWide) Then
                                If wkDictionary.ContainsKey(N2) = False Then
                                    wkDictionary.Add(N2, 1)
                                Else
                                    wkDictionary(N2) += 1
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            '戻り値は設定しない
        Catch ex As Exception
            ' An exception ends the method quietly, leaving whatever entries were added so far in
            ' the caller's Dictionary.
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Reads the quick-entry file into tKantan, one or more records per line, resolving names to
    ''' indexes and adding any lesson or teacher not found by strName or strName1. Fields are
    ''' separated by colons in the order grade, lessons, teachers, hours, selection group, class
    ''' split and entry name, and the lesson and teacher fields may list several names separated by
    ''' commas. Grades in the file that no class uses are handed to frmSetteiWZKantanFix at the end.
    ''' </summary>
    Public Sub subJyugyoGet(ByVal sFilename As String)
        Dim strLine As String
        Dim C2, C3, C4, C5, Z2, Z4 As Integer
        Dim intFNo As Integer
        Dim LCHGFlg As Integer
        Dim intRet As Integer
        Dim strFILENAME As String
        Dim wkpath As String
        Dim wkWake As String
        Dim wkWORKS1 As String
        Dim strWKs(3) As String

        Dim MyData
        Dim wkWORKS

        ' Grades used by at least one class, keyed by gstrNEN index, filled by
        ' SetDictionaryofGakunen before reading.
        Dim wkallGakunen As New Dictionary(Of Integer, Integer)
        ' Grade indexes named in the file that no class uses, each listed once.
        Dim GaysetGakunen As New List(Of Integer)
        Dim wkReplaceGakunen As New Dictionary(Of Integer, Integer)


        'subClassGenGetの書き換え
        '学事データの授業登録から，学年設定している学年とその学年を設定している授業をDictionaryに登録
        SetDictionaryofGakunen(wkallGakunen)

        ' The working directory is saved so every exit path can restore it with ChDir.
        wkpath = CurDir()

        LCHGFlg = 0
        TaninFLG = 0
        DummyFLG = 0

        ' Reading always starts from an empty table and an empty list of selection group names;
        ' nothing from an earlier call survives.
        intKantanMAX = 0            '簡単入力項目数
        ReDim tKantan(intKantanMAX + 1)
        intKsenMAX = 0          '簡単入力項目数
        ReDim strKSEN(intKsenMAX + 1)

        ' Only the open is trapped by errorSUB. Errors while reading go to errorREAD, which closes
        ' the file and restores the working directory before passing the error to the caller.
        On Error GoTo errorSUB
        strFILENAME = sFilename                        ' ﾌｧｲﾙ名を設定します。
        intFNo = FreeFile()                            ' ファイル番号を取得します
        FileOpen(intFNo, strFILENAME, OpenMode.Input)     ' ファイルをオープンします
        On Error GoTo errorREAD
        Do Until EOF(intFNo)                           ' ファイルの終わりに達した場合に Exitします
            strLine = LineInput(intFNo)                ' データを 1 行単位で変数に読み込みます
            ' Tabs become spaces, because Join without a delimiter joins with a single space;
            ' double quotes and two further characters given by code are turned into spaces the
            ' same way, and each step trims the ends.
            MyData = Split(strLine, Chr(Asc("	")))
            strLine = Join(MyData)
            strLine = Trim(strLine)
            MyData = Split(strLine, Chr(Asc("""")))
            strLine = Join(MyData)
            strLine = Trim(strLine)
            MyData = Split(strLine, Chr(-32408))
            strLine = Join(MyData)
            strLine = Trim(strLine)
            MyData = Split(strLine, Chr(-32409))
            strLine = Join(MyData)
            strLine = Trim(strLine)
            ' The ideographic comma is replaced by an ASCII comma, so either one separates names
            ' in the lesson and teacher fields.
            MyData = Split(strLine, "、")
            strLine = Join(MyData, ",")
            strLine = Trim(strLine)
            'main_start
            MyData = Nothing
            ' At most seven fields are split off, so any further colons stay inside the seventh
            ' field, the entry name.
            MyData = Split(strLine, ":", 7, CompareMethod.Text)
            ' C4 becomes the number of records this line produces: the longer of the lesson and
            ' teacher lists, at least 1. For example "G:A,B,C:X,Y:3" gives three records with
            ' lessons A, B, C and teachers X, Y, Y.
            Z4 = UBound(MyData)
            C4 = 1
            If Z4 > 0 AndAlso MyData(1) <> "" Then
                wkWORKS = Split(MyData(1), Chr(44), -1, CompareMethod.Text)
                C2 = UBound(wkWORKS)
                If (C2 + 1) > C4 Then C4 = (C2 + 1)
            End If
            If Z4 > 1 AndAlso MyData(2) <> "" Then
                wkWORKS = Split(MyData(2), Chr(44), -1, CompareMethod.Text)
                C2 = UBound(wkWORKS)
                If (C2 + 1) > C4 Then C4 = (C2 + 1)
            End If
            ' Split always returns at least one element, so even a blank line yields a record,
            ' which gets iGakunen 16 and is flagged through Iflg for its missing lesson.
            If Z4 >= 0 Then
                intKantanMAX = intKantanMAX + C4
                ' The new records occupy indexes intKantanMAX - C4 + 1 to intKantanMAX, with one
                ' spare element kept past the last.
                ReDim Preserve tKantan(intKantanMAX + 1)

                For C3 = intKantanMAX - C4 + 1 To intKantanMAX
                    ' Only these fields are reset; Iflg and iREN of a new element are already 0
                    ' from ReDim Preserve.
                    tKantan(C3).iGakunen = 0 : tKantan(C3).iKamoku = 0 : tKantan(C3).iSen = 0 : tKantan(C3).iSensei = 0 : tKantan(C3).iTanni = 0
                    tKantan(C3).sTanni = "０"
                    tKantan(C3).sWake = "" : tKantan(C3).JyugyoID = ""
                    ' The grade text is widened with StrConv before it is compared with gstrNEN; a
                    ' grade matching no entry leaves iGakunen at 0.
                    If Trim(MyData(0)) <> "" Then
                        For C5 = 1 To GintNEN_MAX
                            If gstrNEN(C5) = StrConv(Trim(MyData(0)), vbWide) Then
                                tKantan(C3).iGakunen = C5
                                ' A recognized grade that no class carries is noted once in
                                ' GaysetGakunen for the dialog at the end.
                                If wkallGakunen.ContainsKey(C5) = False Then
                                    If GaysetGakunen.Contains(C5) = False Then
                                        GaysetGakunen.Add(C5)
                                    End If
                                End If
                                Exit For
                            End If
                        Next
                    Else : tKantan(C3).iGakunen = 16
                    End If


                Next
                ' Z2 counts classes whose strZoku1 equals this line's grade; it sets the default
                ' class split below, for example "1,2,3" when three classes share the grade.
                Z2 = 0
                For C5 = 1 To Define.gintClass
                    If Define.Class_Renamed(C5).strZoku1 = Define.gstrNEN(tKantan(intKantanMAX).iGakunen) Then
                        Z2 = Z2 + 1
                    End If
                Next
                If Z4 > 0 Then
                    If Trim(MyData(1)) <> "" Then
                        wkWORKS = Split(MyData(1), Chr(44), -1, CompareMethod.Text)
                        C2 = UBound(wkWORKS)
                        For C3 = intKantanMAX - C4 + 1 To intKantanMAX
                            ' A record's position k in the line is C3 - intKantanMAX + C4, so it
                            ' takes the k-th name; past the end of the list it copies the previous
                            ' record's lesson.
                            If C3 - intKantanMAX + C4 <= (C2 + 1) Then
                                For C5 = 1 To Define.gintLesson
                                    If Trim(Define.Lesson(C5).strName) = Trim(wkWORKS(C3 - intKantanMAX + C4 - 1)) Then
                                        tKantan(C3).iKamoku = C5
                                        Exit For
                                    End If
                                Next
                                ' Second try by strName1; if that also fails, a new lesson is
                                ' created with the name in all three name fields.
                                If tKantan(C3).iKamoku = 0 And Trim(wkWORKS(C3 - intKantanMAX + C4 - 1)) <> "" Then

                                    For C5 = 1 To Define.gintLesson
                                        If Trim(Define.Lesson(C5).strName1) = Trim(wkWORKS(C3 - intKantanMAX + C4 - 1)) Then
                                            tKantan(C3).iKamoku = C5
                                            Exit For
                                        End If
                                    Next
                                    If tKantan(C3).iKamoku = 0 And Trim(wkWORKS(C3 - intKantanMAX + C4 - 1)) <> "" Then
                                        Define.gintLesson = Define.gintLesson + 1
                                        tKantan(C3).iKamoku = Define.gintLesson
                                        LCHGFlg = LCHGFlg + 1
                                        strWKs(1) = "科目を追加"
                                        ' Lesson and InLesson2020 grow together so they stay
                                        ' index-aligned, each with one spare element.
                                        ReDim Preserve Define.Lesson(Define.gintLesson + 1)
                                        ReDim Preserve InLesson2020(Define.gintLesson + 1)

                                        Define.Lesson(Define.gintLesson) = New Define.tblLesson(True)
                                        Define.Lesson(Define.gintLesson).intNum = Define.gintLesson
                                        Define.Lesson(Define.gintLesson).strName = Trim(wkWORKS(C3 - intKantanMAX + C4 - 1))
                                        Define.Lesson(Define.gintLesson).strName1 = Trim(wkWORKS(C3 - intKantanMAX + C4 - 1))
                                        Define.Lesson(Define.gintLesson).strName2 = Trim(wkWORKS(C3 - intKantanMAX + C4 - 1))
                                        Define.Lesson(Define.gintLesson).strsCHOOL = Define.gstrGakkoFLG
                                        Define.Lesson(Define.gintLesson).intLEN = 1
                                        Define.Lesson(Define.gintLesson).iOPT.iNM = Define.gintKihon.iNM.Clone

                                        InLesson2020(Define.gintLesson) = New TblIN2020(True)

                                    End If
                                End If
                            Else : tKantan(C3).iKamoku = tKantan(C3 - 1).iKamoku
                            End If
                        Next
                    End If
                End If

                If Z4 > 1 Then
                    If Trim(MyData(2)) <> "" Then
                        wkWORKS = Split(MyData(2), Chr(44), -1, CompareMethod.Text)
                        C2 = UBound(wkWORKS)
                        For C3 = intKantanMAX - C4 + 1 To intKantanMAX
                            If C3 - intKantanMAX + C4 <= (C2 + 1) Then
                                ' 担任 and ダミー are only counted here; they are still matched or
                                ' added as teacher names like any other.
                                If Trim(wkWORKS(C3 - intKantanMAX + C4 - 1)) = "担任" Then
                                    TaninFLG = TaninFLG + 1
                                ElseIf Trim(wkWORKS(C3 - intKantanMAX + C4 - 1)) = "ダミー" Then
                                    DummyFLG = DummyFLG + 1
                                End If
                                For C5 = 1 To Define.gintTeach
                                    If Trim(Define.Teach(C5).strName) = Trim(wkWORKS(C3 - intKantanMAX + C4 - 1)) Then
                                        tKantan(C3).iSensei = C5
                                        Exit For
                                    End If
                                Next
                                If tKantan(C3).iSensei = 0 And Trim(wkWORKS(C3 - intKantanMAX + C4 - 1)) <> "" Then
                                    For C5 = 1 To Define.gintTeach
                                        If Trim(Define.Teach(C5).strName1) = Trim(wkWORKS(C3 - intKantanMAX + C4 - 1)) Then
                                            tKantan(C3).iSensei = C5
                                            Exit For
                                        End If
                                    Next
                                    If tKantan(C3).iSensei = 0 And Trim(wkWORKS(C3 - intKantanMAX + C4 - 1)) <> "" Then

                                        ' A new teacher is built from gintKihon with the name in
                                        ' all three name fields; Teach and InTeach2020 grow
                                        ' together.
                                        Define.gintTeach = Define.gintTeach + 1
                                        tKantan(C3).iSensei = Define.gintTeach
                                        LCHGFlg = LCHGFlg + 1
                                        strWKs(2) = "先生を追加"
                                        ReDim Preserve Define.Teach(Define.gintTeach + 1)
                                        ReDim Preserve InTeach2020(Define.gintTeach + 1)

                                        Define.Teach(Define.gintTeach) = New Define.tblTeach(Define.gintKihon)
                                        Define.Teach(Define.gintTeach).intNum = Define.gintTeach
                                        Define.Teach(Define.gintTeach).strName = Trim(wkWORKS(C3 - intKantanMAX + C4 - 1))
                                        Define.Teach(Define.gintTeach).strName1 = Trim(wkWORKS(C3 - intKantanMAX + C4 - 1))
                                        Define.Teach(Define.gintTeach).strName2 = Trim(wkWORKS(C3 - intKantanMAX + C4 - 1))
                                        Define.Teach(Define.gintTeach).strsCHOOL = Define.gstrGakkoFLG
                                        Define.Teach(Define.gintTeach).intLEN = 1
                                        InTeach2020(Define.gintTeach) = New TblIN2020(True)
                                    End If
                                End If
                            Else : tKantan(C3).iSensei = tKantan(C3 - 1).iSensei
                            End If
                        Next
                    End If
                End If

                ' The hours field applies to every record of the line: "4" gives 4, the circled ②
                ' and ③ give 2 and 3, and sTanni keeps the text as written, so a value such as
                ' "4③" from subJyugyoPut2 gives 4 through Val.
                If Z4 > 2 Then
                    If Trim(MyData(3)) <> "" Then
                        For C3 = intKantanMAX - C4 + 1 To intKantanMAX
                            tKantan(C3).iTanni = Val(Trim(MyData(3)))
                            If Trim(MyData(3)) = "②" Then
                                tKantan(C3).iTanni = 2
                            ElseIf Trim(MyData(3)) = "③" Then
                                tKantan(C3).iTanni = 3
                            End If
                            tKantan(C3).sTanni = Trim(MyData(3))
                        Next
                    End If
                End If

                wkWake = ""
                ' wkWake collects the class split of an earlier record in the same grade and
                ' selection group, so later lines of a group take split, hours and hours text from
                ' the first earlier record found.
                If Z4 > 3 Then
                    If Trim(MyData(4)) <> "" Then
                        For C3 = intKantanMAX - C4 + 1 To intKantanMAX
                            For C5 = 1 To intKsenMAX
                                If Trim(strKSEN(C5)) = Trim(MyData(4)) Then
                                    tKantan(C3).iSen = C5
                                    Exit For
                                End If
                            Next
                            ' A group name seen for the first time is added to strKSEN; for a
                            ' known name the earlier record supplies the values instead.
                            If tKantan(C3).iSen = 0 And Trim(MyData(4)) <> "" Then
                                intKsenMAX = intKsenMAX + 1
                                ReDim Preserve strKSEN(intKsenMAX + 1)
                                strKSEN(intKsenMAX) = Trim(MyData(4))
                                tKantan(C3).iSen = intKsenMAX
                            Else
                                If C3 > 1 Then
                                    For C5 = 1 To C3 - 1
                                        If tKantan(C5).iGakunen = tKantan(C3).iGakunen And tKantan(C5).iSen = tKantan(C3).iSen Then
                                            wkWake = tKantan(C5).sWake
                                            tKantan(C3).iTanni = tKantan(C5).iTanni
                                            tKantan(C3).sTanni = tKantan(C5).sTanni
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                End If

                ' Class split priority: the group's earlier split, then the sixth field, then
                ' every class of the grade in order.
                For C3 = intKantanMAX - C4 + 1 To intKantanMAX
                    If tKantan(C3).iSen <> 0 And wkWake <> "" Then
                        tKantan(C3).sWake = wkWake
                    Else
                        If Z4 > 4 Then
                            If Trim(MyData(5)) <> "" Then
                                tKantan(C3).sWake = Trim(MyData(5))
                            End If
                        ElseIf tKantan(C3).iSen <> 0 And wkWake <> "" Then
                            tKantan(C3).sWake = wkWake
                        End If
                        If tKantan(C3).sWake = "" Then
                            wkWORKS1 = ""

                            ' Builds the default split "1,2,…,Z2"; when no class has this grade Z2
                            ' is 0, sWake stays empty and the record is flagged.
                            For C5 = 1 To Z2
                                If wkWORKS1 = "" Then
                                    wkWORKS1 = C5
                                Else
                                    wkWORKS1 = wkWORKS1 & "," & C5
                                End If
                            Next
                            tKantan(C3).sWake = wkWORKS1
                        End If
                    End If
                    ' The entry name falls back to the trimmed lesson name when the seventh field
                    ' is missing or blank.
                    If Z4 > 5 Then
                        If Trim(MyData(6)) <> "" Then
                            tKantan(C3).JyugyoID = Trim(MyData(6))
                        Else
                            tKantan(C3).JyugyoID = Trim(Define.Lesson(tKantan(C3).iKamoku).strName)
                        End If
                    Else
                        tKantan(C3).JyugyoID = Trim(Define.Lesson(tKantan(C3).iKamoku).strName)
                    End If
                    If tKantan(C3).iGakunen = 0 Or tKantan(C3).iKamoku = 0 Or tKantan(C3).iSensei = 0 Or tKantan(C3).iTanni = 0 Or tKantan(C3).sWake = "" Then
                        tKantan(C3).Iflg = 1
                    End If
                    tKantan(C3).sWakeback = tKantan(C3).sWake
                    ' fKantanClass rewrites sWake in place and rebuilds TWake and wkClsTbl, so
                    ' once reading ends those hold only the last record's split.
                    intRet = fKantanClass(tKantan(C3).sWake, tKantan(C3).iGakunen, tKantan(C3).iSen)
                Next
            End If
            'main_end
        Loop
        ' Reached only after the whole file has been read; the read error path closes and restores
        ' on its own.
        FileClose(intFNo)
        Call ChDir(wkpath)

        'Grepの更新
        If GaysetGakunen.Count > 0 AndAlso wkallGakunen.Count > 0 Then
            ' The dialog is shown only when the file names grades no class uses and at least one
            ' grade is in use; it receives both collections and an empty replacement Dictionary.
            frmSetteiWZKantanFix.Instance.listNotUsedGakunens = GaysetGakunen
            frmSetteiWZKantanFix.Instance.dicUsedGakunens = wkallGakunen
            frmSetteiWZKantanFix.Instance.dicReplaceGakunens = wkReplaceGakunen
            frmSetteiWZKantanFix.Instance.ShowDialog(mdi2020)

        End If

        On Error GoTo 0
        Exit Sub
errorREAD:
        ' Err.GetException captures the error before FileClose and ChDir run, so the caller
        ' receives the original read error.
        Dim readErr As Exception = Err.GetException()
        FileClose(intFNo)
        Call ChDir(wkpath)
        On Error GoTo 0
        Throw readErr
errorSUB:
        MsgBox(strFILENAME & "ファイルが開けません。", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "ファイルオープンエラー")
        ' Resume clears the open error and continues at errorEND, which closes the file number and
        ' restores the directory.
        Resume errorEND
errorEND:
        FileClose(intFNo)
        Call ChDir(wkpath)
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Writes tKantan records 1 to intKantanMAX, one line each, as grade, lesson, teacher, hours
    ''' text, selection group, class split and entry name joined by colons, the field order
    ''' subJyugyoGet reads. It returns 0 in every path, and file errors are reported in message
    ''' boxes rather than thrown.
    ''' </summary>
    Public Function subJyugyoPut(ByVal sFilename As String) As Integer
        Dim C2 As Integer
        ' Static, so it survives between calls; while it is True, a call made before the previous
        ' one finished returns at once without writing.
        Static boolFLG As Boolean
        Dim strWORKss(3) As String
        Dim strFILENAMEG As String

        If boolFLG = True Then
            '二重反響防止用として追加
            Exit Function
        End If

        boolFLG = True

        subJyugyoPut = 0
        Dim errnumber As Integer
        Dim pathW As String

        pathW = CurDir()

        On Error GoTo SubErr
        strFILENAMEG = sFilename                        ' ﾌｧｲﾙ名を設定します。
        errnumber = FreeFile()                            ' ファイル番号を取得します
        FileOpen(errnumber, strFILENAMEG, OpenMode.Output)     ' ファイルをオープンします


        Dim wkFile1 As String
        For C2 = 1 To intKantanMAX
            wkFile1 = ""
            ' Names are written rather than indexes. A record with iSen 0 writes strKSEN(0), which
            ' is never assigned in this module, so its group field comes out empty.
            wkFile1 = wkFile1 & gstrNEN(tKantan(C2).iGakunen)
            wkFile1 = wkFile1 & ":" & Trim(Define.Lesson(tKantan(C2).iKamoku).strName)
            wkFile1 = wkFile1 & ":" & Trim(Define.Teach(tKantan(C2).iSensei).strName)
            wkFile1 = wkFile1 & ":" & Trim(tKantan(C2).sTanni)
            wkFile1 = wkFile1 & ":" & strKSEN(tKantan(C2).iSen)
            ' The class split written is the one normalized by fKantanClass, not the copy in
            ' sWakeback.
            wkFile1 = wkFile1 & ":" & tKantan(C2).sWake
            wkFile1 = wkFile1 & ":" & tKantan(C2).JyugyoID
            PrintLine(errnumber, wkFile1)
        Next
        FileClose(errnumber)
        Call ChDir(pathW)
        On Error GoTo 0
        ' Cleared on success and again at the end of the handler, so a failed save does not block
        ' the next call.
        boolFLG = False
        Exit Function

SubErr:
        ' For codes 70, 68 and 71 the file stays open so Resume can retry the failing statement;
        ' every other code closes it first.
        If Err.Number <> 70 And Err.Number <> 68 And Err.Number <> 71 Then FileClose(errnumber)
        Select Case Err.Number
            ' Every branch also resets gstrDESTPATH to gstrDataFileName.
            Case 53
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが見つかりません。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
                FileClose(errnumber)
            Case 55
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
                FileClose(errnumber)
            Case 57
                gstrDESTPATH = gstrDataFileName
                MsgBox("デバイス I/O エラーが起きました。他のディスクを指定して、保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
                FileClose(errnumber)
            Case 61
                gstrDESTPATH = gstrDataFileName
                MsgBox("ディスクの空き容量が不足しています。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
                FileClose(errnumber)
            Case 70
                gstrDESTPATH = gstrDataFileName

                If MsgBoxResult.Retry = MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") Then
                    subJyugyoPut = 0
                    ' Resume runs the failing statement again; on Cancel the file is closed and
                    ' the method ends.
                    Resume
                End If
                FileClose(errnumber)
            Case 68, 71 'ディスクの準備ができていません。
                gstrDESTPATH = gstrDataFileName

                If MsgBoxResult.Retry = MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") Then
                    subJyugyoPut = 0
                    Resume
                End If
                FileClose(errnumber)
            Case 75, 76
                gstrDESTPATH = gstrDataFileName
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
                gstrDESTPATH = gstrDataFileName : FileClose(errnumber)
        End Select
        boolFLG = False
    End Function
    ''' <summary>
    ''' Exports the lessons of the selected print classes in the quick-entry line format: per class,
    ''' one line for each JUGYO entry of that class, then one line for each Sentaku row naming it.
    ''' Hours carry a ② or ③ marker from the longest run found in intJnum and intKnum, and class
    ''' splits are written as ordinals within the grade, so subJyugyoGet can read the file back.
    ''' </summary>
    Public Function subJyugyoPut2(ByVal sFilename As String) As Integer
        Dim C2 As Integer
        subJyugyoPut2 = 0
        Dim wkPoint, pathW As String

        pathW = CurDir()

        ' fstrGetPathName supplies the output path; an empty result ends the method with 0 and
        ' writes nothing.
        wkPoint = fstrGetPathName(-4, sFilename)
        If wkPoint = "" Then
            Exit Function
        End If

        On Error GoTo SubErr

        Dim errnumber, ipCLS, ipCLS2, Myp, C3, C4, ipTCH, C0, Z2, Z4, K1 As Integer
        Dim wkFLG, chkFLG, Max2 As Integer
        Dim wkJugyoCount As String
        Dim wFile1 As String
        Dim wkNEN As String

        On Error GoTo SubErr
        errnumber = FreeFile()                            ' ファイル番号を取得します
        FileOpen(errnumber, wkPoint, OpenMode.Output)     ' ファイルをオープンします

        '出力処理本体

        If prin.WKintPrnOptClass(0).iNum > 0 Then
            For C2 = 1 To prin.WKintPrnOptClass(0).iNum
                ipCLS = prin.WKintPrnOptClass(C2).iNum
                wkNEN = Define.Class_Renamed(ipCLS).strZoku1
                ' K1 becomes the class's position among classes of its grade, counting up to and
                ' including it: if classes 3, 5 and 8 share a grade, class 5 gets 2. It fills the
                ' class split field of each JUGYO line.
                K1 = 0
                For C0 = 1 To Define.gintClass
                    If Define.Class_Renamed(C0).strZoku1 = Define.Class_Renamed(ipCLS).strZoku1 Then
                        K1 = K1 + 1
                        If C0 = ipCLS Then
                            Exit For
                        End If
                    End If
                Next
                ' Every JUGYO entry whose row 0 names this class gives one line.
                For Myp = 1 To Define.gintJyugyo
                    If Define.JUGYO(Myp).CRLT(0).intC = ipCLS Then
                        Max2 = Define.JUGYO(Myp).numMAX
                        wkFLG = 0
                        chkFLG = 0
                        '順番チェック
                        For C3 = 1 To Max2
                            ' The run resets to 1 at each period where intJnum equals intKnum and
                            ' otherwise grows by 1, and chkFLG keeps the longest: for equal,
                            ' different, different, equal the run goes 1, 2, 3, 1 and chkFLG is 3.
                            If Define.JUGYO(Myp).intJnum(C3) = Define.JUGYO(Myp).intKnum(C3) Then
                                wkFLG = 1
                            Else
                                wkFLG = wkFLG + 1
                            End If
                            If wkFLG > chkFLG Then
                                chkFLG = wkFLG
                            End If
                        Next

                        ' The hours text is numMAX followed by ② for a longest run of 2 or ③ for 3
                        ' or more, so 4 periods with a run of 3 give "4③".
                        wkJugyoCount = Trim(Max2)
                        If chkFLG = 2 Then
                            wkJugyoCount = wkJugyoCount & "②"
                        ElseIf chkFLG > 2 Then
                            wkJugyoCount = wkJugyoCount & "③"
                        End If

                        wFile1 = ""
                        wFile1 = wFile1 & Trim(Define.Class_Renamed(ipCLS).strZoku1)
                        wFile1 = wFile1 & ":" & Trim(Define.Lesson(Define.JUGYO(Myp).CRLT(0).intL).strName)
                        wFile1 = wFile1 & ":" & Trim(Define.Teach(Define.JUGYO(Myp).CRLT(0).intT).strName)
                        wFile1 = wFile1 & ":" & Trim(wkJugyoCount)
                        ' The selection group field stays empty for plain entries, which
                        ' subJyugyoGet reads as no group.
                        wFile1 = wFile1 & ":"
                        wFile1 = wFile1 & ":" & Trim(K1)
                        wFile1 = wFile1 & ":" & Trim(Define.JUGYO(Myp).strName)
                        PrintLine(errnumber, wFile1)
                    End If
                Next

                K1 = 0
                chkFLG = 0
                ' Rebuilt for each print class, holding each Sentaku name with a suffix so groups
                ' with the same name stay distinct in the file.
                Dim nenjiLESSON(Define.gintSJyugyo + 2) As String
                For Z2 = 1 To Define.gintSJyugyo
                    nenjiLESSON(Z2) = Define.Sentaku(Z2).strName
                Next

                ' An entry whose name equals an earlier one gets the count of earlier matches
                ' appended. For example, A, A, A becomes A, A1, A2. The comparison is against the
                ' original names.
                For Z2 = 1 To Define.gintSJyugyo
                    If Z2 > 1 Then
                        K1 = 0

                        For C4 = 1 To Z2 - 1
                            If nenjiLESSON(Z2) = Define.Sentaku(C4).strName Then
                                K1 = K1 + 1
                            End If
                        Next
                        If K1 > 0 Then
                            nenjiLESSON(Z2) = Trim(nenjiLESSON(Z2)) & Trim(K1)
                        End If
                    End If

                    ' Every row of the group that names this class gives its own line, with that
                    ' row's lesson and teacher.
                    For C3 = 1 To Define.Sentaku(Z2).intCRLTMAX
                        If Define.Sentaku(Z2).CRLT(C3).intC = ipCLS Then
                            Max2 = Define.Sentaku(Z2).numMAX
                            wkFLG = 0
                            chkFLG = 0
                            '順番チェック
                            For C4 = 1 To Max2
                                If Define.Sentaku(Z2).intJnum(C4) = Define.Sentaku(Z2).intKnum(C4) Then
                                    wkFLG = 1
                                Else
                                    wkFLG = wkFLG + 1
                                End If
                                If wkFLG > chkFLG Then
                                    chkFLG = wkFLG
                                End If
                            Next
                            wkJugyoCount = Trim(Max2)
                            Select Case chkFLG
                                Case 2
                                    wkJugyoCount = wkJugyoCount & "②"
                                Case Is > 2
                                    wkJugyoCount = wkJugyoCount & "③"
                            End Select
                            ' wkGUMI lists, for each row whose class shares the printed class's
                            ' grade, that class's ordinal within the grade joined by hyphens:
                            ' ordinals 1, 2 and 4 give "1-2-4". Rows of other grades add nothing.
                            Dim wkGUMI As String = ""
                            For C0 = 1 To Define.Sentaku(Z2).intCRLTMAX
                                ipTCH = 0
                                ipCLS2 = Define.Sentaku(Z2).CRLT(C0).intC
                                If wkNEN = Define.Class_Renamed(ipCLS2).strZoku1 Then
                                    For Z4 = 1 To Define.gintClass
                                        If Define.Class_Renamed(Z4).strZoku1 = Define.Class_Renamed(ipCLS2).strZoku1 Then
                                            ipTCH = ipTCH + 1
                                            If Z4 = ipCLS2 Then
                                                Exit For
                                            End If
                                        End If
                                    Next Z4
                                    If C0 = Define.Sentaku(Z2).intCRLTMAX Then
                                        wkGUMI = wkGUMI & Trim(ipTCH)
                                    Else
                                        wkGUMI = wkGUMI & Trim(ipTCH) & "-"
                                    End If
                                End If
                                ipCLS2 = 0
                            Next
                            ' A trailing hyphen remains when the last row belongs to another
                            ' grade, and is cut here.
                            If Right(wkGUMI, 1) = "-" Then
                                wkGUMI = Left(wkGUMI, Len(wkGUMI) - 1)
                            End If
                            wFile1 = ""
                            wFile1 = wFile1 & Trim(Define.Class_Renamed(ipCLS).strZoku1)
                            wFile1 = wFile1 & ":" & Trim(Define.Lesson(Define.Sentaku(Z2).CRLT(C3).intL).strName)
                            wFile1 = wFile1 & ":" & Trim(Define.Teach(Define.Sentaku(Z2).CRLT(C3).intT).strName)
                            wFile1 = wFile1 & ":" & Trim(wkJugyoCount)
                            ' The suffixed group name goes into the selection field, so
                            ' subJyugyoGet gathers all rows of the group under one strKSEN entry.
                            wFile1 = wFile1 & ":" & Trim(nenjiLESSON(Z2))
                            wFile1 = wFile1 & ":" & wkGUMI
                            wFile1 = wFile1 & ":" & Trim(Define.Sentaku(Z2).JName(C3))
                            PrintLine(errnumber, wFile1)
                        End If
                    Next
                Next
            Next
        End If
        FileClose(errnumber)
        Call ChDir(pathW)

        ' The confirmation appears only when GBolTextFile is True.
        If GBolTextFile = True Then MsgBox("授業設定のデータを書き出しました", MsgBoxStyle.OkOnly, "授業設定出力")

        On Error GoTo 0

        Exit Function

SubErr:
        ' Same error handling as subJyugyoPut without a re-entry flag; the method returns 0 in
        ' every path.
        If Err.Number <> 70 And Err.Number <> 68 And Err.Number <> 71 Then FileClose(errnumber)
        Select Case Err.Number
            Case 53
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが見つかりません。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case 55
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case 57
                gstrDESTPATH = gstrDataFileName
                MsgBox("デバイス I/O エラーが起きました。他のディスクを指定して、保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case 61
                gstrDESTPATH = gstrDataFileName
                MsgBox("ディスクの空き容量が不足しています。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case 70
                gstrDESTPATH = gstrDataFileName
                If MsgBoxResult.Retry = MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") Then
                    subJyugyoPut2 = 0
                    Resume
                End If
                FileClose(errnumber)
            Case 68, 71 'ディスクの準備ができていません。
                gstrDESTPATH = gstrDataFileName
                If MsgBoxResult.Retry = MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") Then
                    subJyugyoPut2 = 0
                    Resume
                End If
                FileClose(errnumber)
            Case 75, 76
                gstrDESTPATH = gstrDataFileName
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
                gstrDESTPATH = gstrDataFileName

        End Select
    End Function
    ''' <summary>
    ''' Writes one comma-separated line per placed period, ordered by day, hour and print class, for
    ''' JUGYO entries and for the Sentaku rows of each class. Each line is built from 21 candidate
    ''' fields whose output columns come from prin.gintGakujiOpt. Returns 0 on success and the error
    ''' number when a file error is not retried.
    ''' </summary>
    Public Function subJyugyoPutG(ByVal sFilename As String) As Integer
        Dim C0, C1, C2, C3, C4, C5, C6, C7 As Integer
        Dim errnumber As Integer
        Dim pathW, wkPoint As String
        Dim wkFLG As Integer
        Dim yourArray(23), wkCSV As String
        Dim wkRoom, wkLesson, wkTeach, wkJUN, wkX As Integer

        subJyugyoPutG = 0
        pathW = CurDir()
        ' gintGakujiOpt(0).iNum is the number of chosen output fields; with none chosen nothing is
        ' written and 0 is returned.
        If prin.gintGakujiOpt(0).iNum <= 0 Then
            MsgBox("出力項目がひとつも指定されていません", MsgBoxStyle.Information, "出力設定エラー")
            Exit Function
        End If
        ' An empty path from fstrGetPathName ends the method without writing.
        wkPoint = fstrGetPathName(-8, sFilename)
        If wkPoint = "" Then
            Exit Function
        End If
        On Error GoTo SubErr

        Dim WK1() As String
        Dim wKFile As String

        errnumber = FreeFile()                            ' ファイル番号を取得します
        FileOpen(errnumber, wkPoint, OpenMode.Output)     ' ファイルをオープンします

        For C3 = 1 To Define.gintDay
            For C4 = 1 To Define.gintHour
                If prin.WKintPrnOptClass(0).iNum > 0 Then
                    For C2 = 1 To prin.WKintPrnOptClass(0).iNum
                        C5 = prin.WKintPrnOptClass(C2).iNum
                        For C6 = 1 To Define.gintJyugyo
                            If Define.JUGYO(C6).CRLT(0).intC = C5 Then
                                For C0 = 1 To Define.JUGYO(C6).numMAX
                                    ' Period C0 of the entry is written when its intDnum and
                                    ' intHnum equal the current day and hour.
                                    If Define.JUGYO(C6).intDnum(C0) = C3 And Define.JUGYO(C6).intHnum(C0) = C4 Then
                                        ' Both buffers are cleared for every line so no value from
                                        ' the previous line reaches an unused column.
                                        Array.Clear(yourArray, 0, yourArray.Length)
                                        WK1 = Nothing
                                        ReDim WK1(23)


                                        wkRoom = Define.JUGYO(C6).CRLT(0).intR
                                        wkLesson = Define.JUGYO(C6).CRLT(0).intL
                                        wkTeach = Define.JUGYO(C6).CRLT(0).intT
                                        ' The last two digits of intSQ, zero-padded: 7 gives "07"
                                        ' and 123 gives "23"; the result is appended to the
                                        ' lesson's strName1 in field 21.
                                        wKFile = Right("00" & Trim(Define.JUGYO(C6).CRLT(0).intSQ), 2)
                                        wkJUN = Define.JUGYO(C6).intJnum(C0)

                                        ' A space is appended before Left so an empty weekday name
                                        ' still yields a one-character string, which Trim then
                                        ' empties.
                                        yourArray(1) = Trim(Left(gstrYOUBI(C3) & " ", 1))
                                        yourArray(2) = Trim(gstrYOUBI(C3))
                                        yourArray(3) = Trim(gstrHour(C4))
                                        yourArray(4) = Trim(Define.JUGYO(C6).strName)
                                        yourArray(5) = Trim(Define.Class_Renamed(C5).strName)
                                        yourArray(6) = Trim(Define.Room(wkRoom).strName)
                                        yourArray(7) = Trim(Define.Lesson(wkLesson).strName)
                                        yourArray(8) = Trim(Define.Teach(wkTeach).strName)
                                        yourArray(9) = Trim(Define.Class_Renamed(C5).strName1)
                                        yourArray(10) = Trim(Define.Room(wkRoom).strName1)
                                        yourArray(11) = Trim(Define.Lesson(wkLesson).strName1)
                                        yourArray(12) = Trim(Define.Teach(wkTeach).strName1)
                                        yourArray(13) = Trim(Define.Class_Renamed(C5).strName2)
                                        yourArray(14) = Trim(Define.Room(wkRoom).strName2)
                                        yourArray(15) = Trim(Define.Lesson(wkLesson).strName2)
                                        yourArray(16) = Trim(Define.Teach(wkTeach).strName2)
                                        ' Fields 17 to 19 carry the selection group names and stay
                                        ' empty for plain entries.
                                        yourArray(17) = "" '選択授業名
                                        yourArray(18) = ""
                                        yourArray(19) = ""
                                        '授業時数
                                        wkX = 0
                                        ' Field 20 counts the periods sharing this period's
                                        ' intJnum: with intJnum 1, 1, 2 and the current period in
                                        ' block 1 it is 2.
                                        For C7 = 1 To Define.JUGYO(C6).numMAX
                                            If wkJUN = Define.JUGYO(C6).intJnum(C7) Then
                                                wkX = wkX + 1
                                            End If
                                        Next
                                        yourArray(20) = Trim(wkX) '総授業時数
                                        yourArray(21) = Trim(Define.Lesson(wkLesson).strName1) & wKFile
                                        ' gintGakujiOpt(C7).iJUN is the 1-based column for field
                                        ' C7; only values 1 to 20 are placed, in slot iJUN - 1, so
                                        ' other values leave the field out, and two fields with
                                        ' the same iJUN keep the later one.
                                        For C7 = 1 To 21
                                            If prin.gintGakujiOpt(C7).iJUN > 0 And prin.gintGakujiOpt(C7).iJUN < 21 Then
                                                WK1(prin.gintGakujiOpt(C7).iJUN - 1) = yourArray(C7)
                                            End If
                                        Next

                                        ' WK1 has 24 slots, so every line has 24 values and 23
                                        ' commas whatever the number of chosen fields.
                                        wkCSV = Join(WK1, ",")
                                        PrintLine(errnumber, wkCSV)
                                    End If
                                Next
                            End If
                        Next

                        wkFLG = 0
                        For C1 = 1 To Define.gintSJyugyo
                            For C6 = 1 To Define.Sentaku(C1).intCRLTMAX
                                If Define.Sentaku(C1).CRLT(C6).intC = C5 Then
                                    For C0 = 1 To Define.Sentaku(C1).numMAX
                                        ' A selection row is written for period C0 only when
                                        ' character C0 of its jFlg is ○.
                                        If Mid(Define.Sentaku(C1).CRLT(C6).jFlg, C0, 1) = "○" Then
                                            If Define.Sentaku(C1).intDnum(C0) = C3 And Define.Sentaku(C1).intHnum(C0) = C4 Then
                                                Array.Clear(yourArray, 0, yourArray.Length)
                                                WK1 = Nothing
                                                ReDim WK1(23)


                                                wkRoom = Define.Sentaku(C1).CRLT(C6).intR
                                                wkLesson = Define.Sentaku(C1).CRLT(C6).intL
                                                wkTeach = Define.Sentaku(C1).CRLT(C6).intT
                                                wKFile = Right("00" & Trim(Define.Sentaku(C1).CRLT(C6).intSQ), 2)
                                                wkJUN = Define.Sentaku(C1).intJnum(C0)

                                                yourArray(1) = Trim(Left(gstrYOUBI(C3) & " ", 1))
                                                yourArray(2) = Trim(gstrYOUBI(C3))
                                                yourArray(3) = Trim(gstrHour(C4))
                                                ' Field 4 takes the row's own JName; the group names
                                                ' go to fields 17 to 19.
                                                yourArray(4) = Trim(Define.Sentaku(C1).JName(C6))
                                                yourArray(5) = Trim(Define.Class_Renamed(C5).strName)
                                                yourArray(6) = Trim(Define.Room(wkRoom).strName)
                                                yourArray(7) = Trim(Define.Lesson(wkLesson).strName)
                                                yourArray(8) = Trim(Define.Teach(wkTeach).strName)
                                                yourArray(9) = Trim(Define.Class_Renamed(C5).strName1)
                                                yourArray(10) = Trim(Define.Room(wkRoom).strName1)
                                                yourArray(11) = Trim(Define.Lesson(wkLesson).strName1)
                                                yourArray(12) = Trim(Define.Teach(wkTeach).strName1)
                                                yourArray(13) = Trim(Define.Class_Renamed(C5).strName2)
                                                yourArray(14) = Trim(Define.Room(wkRoom).strName2)
                                                yourArray(15) = Trim(Define.Lesson(wkLesson).strName2)
                                                yourArray(16) = Trim(Define.Teach(wkTeach).strName2)
                                                yourArray(17) = Trim(Define.Sentaku(C1).strName) '選択授業名
                                                yourArray(18) = Trim(Define.Sentaku(C1).strName1)
                                                yourArray(19) = Trim(Define.Sentaku(C1).strName2)
                                                '授業時数
                                                wkX = 0
                                                For C7 = 1 To Define.Sentaku(C1).numMAX
                                                    If wkJUN = Define.Sentaku(C1).intJnum(C7) Then
                                                        wkX = wkX + 1
                                                    End If
                                                Next
                                                yourArray(20) = Trim(wkX) '総授業時数
                                                yourArray(21) = Trim(Define.Lesson(wkLesson).strName1) & wKFile
                                                For C7 = 1 To 21
                                                    If prin.gintGakujiOpt(C7).iJUN > 0 And prin.gintGakujiOpt(C7).iJUN < 21 Then
                                                        WK1(prin.gintGakujiOpt(C7).iJUN - 1) = yourArray(C7)
                                                    End If
                                                Next

                                                wkCSV = Join(WK1, ",")
                                                PrintLine(errnumber, wkCSV)
                                            End If
                                        End If
                                    Next
                                End If
                            Next

                        Next
                    Next
                End If
            Next
        Next
        FileClose(errnumber)
        Call ChDir(pathW)
        If GBolTextFile = True Then MsgBox("学事システム用データを書き出しました", MsgBoxStyle.OkOnly, "学事システム用出力")

        On Error GoTo 0
        Exit Function
SubErr:
        If Err.Number <> 70 And Err.Number <> 68 And Err.Number <> 71 Then FileClose(errnumber)
        ' The error number becomes the return value and is set back to 0 only when the user
        ' chooses Retry.
        subJyugyoPutG = Err.Number
        Select Case Err.Number
            Case 53
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが見つかりません。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case 55
                gstrDESTPATH = gstrDataFileName
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case 57
                gstrDESTPATH = gstrDataFileName
                MsgBox("デバイス I/O エラーが起きました。他のディスクを指定して、保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case 61
                gstrDESTPATH = gstrDataFileName
                MsgBox("ディスクの空き容量が不足しています。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case 70
                gstrDESTPATH = gstrDataFileName
                If MsgBoxResult.Retry = MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") Then
                    subJyugyoPutG = 0
                    Resume
                End If
                FileClose(errnumber)
            Case 68, 71 'ディスクの準備ができていません。
                gstrDESTPATH = gstrDataFileName
                If MsgBoxResult.Retry = MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel + MsgBoxStyle.Exclamation, "エラー") Then
                    subJyugyoPutG = 0
                    Resume
                End If
                FileClose(errnumber)
            Case 75, 76
                gstrDESTPATH = gstrDataFileName
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
                gstrDESTPATH = gstrDataFileName

        End Select
    End Function
    '学年構造体のセット
    Friend Sub Set_tNen()
        ' Groups classes by grade into tNen, then makes sure each grade with classes owns a class
        ' and a room named after the grade followed by 試験時間割, creating both when missing.
        Dim Nnn As Integer
        Dim C2, C3 As Integer
        ' Clears the counts of entries 0 to 19 and copies the trimmed gstrNEN text into sNEN,
        ' which the grouping below compares against.
        For Nnn = 0 To 19
            Define.tNen(Nnn).CC = 0
            Define.tNen(Nnn).iNen = 0
            Define.tNen(Nnn).sNEN = Trim(Define.gstrNEN(Nnn))
            Define.tNen(Nnn).iCC(0) = 0
            Define.tNen(Nnn).iLL(0) = 0
            Define.tNen(Nnn).iTT(0) = 0
        Next
        For C2 = 1 To Define.gintClass
            For Nnn = 1 To 19
                ' A class joins every grade entry from 1 to 19 whose sNEN equals its trimmed
                ' strZoku1, and iNen becomes 1 for a grade with at least one class.
                If Trim(Define.Class_Renamed(C2).strZoku1) = Define.tNen(Nnn).sNEN Then
                    Define.tNen(Nnn).iCC(0) = Define.tNen(Nnn).iCC(0) + 1
                    ' At most 120 classes are stored per grade; beyond that a message is shown and
                    ' the class is not stored.
                    If Define.tNen(Nnn).iCC(0) > 120 Then
                        MsgBox("登録されているクラス数が多すぎて対応できません", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "処理能力を超えています")
                        Exit For
                    Else
                        Define.tNen(Nnn).iCC(Define.tNen(Nnn).iCC(0)) = C2
                        Define.tNen(Nnn).iNen = 1
                    End If
                End If
            Next Nnn
        Next C2
        For Nnn = 1 To 19
            For C2 = 1 To Define.gintClass
                ' A grade that already has its 試験時間割 class gets iNen 0 and nothing is created; CC
                ' points at that class and RR at the room of the same name, and RR keeps its
                ' earlier value when no such room exists.
                If Trim(Define.Class_Renamed(C2).strName) = Trim(Define.tNen(Nnn).sNEN & "試験時間割") Then
                    Define.tNen(Nnn).iNen = 0 'あたらしい学年ごとの試験時間割の建て替え
                    Define.tNen(Nnn).CC = C2
                    For C3 = 1 To Define.gintRoom
                        If Trim(Define.Room(C3).strName) = Trim(Define.tNen(Nnn).sNEN & "試験時間割") Then
                            Define.tNen(Nnn).RR = C3
                            Exit For
                        End If
                    Next
                    Exit For
                End If
            Next C2
            ' A grade with classes but no 試験時間割 class gets a new class and a new room appended,
            ' with the grade text as short names; CC and RR record their indexes.
            If Define.tNen(Nnn).iNen = 1 Then
                Define.gintClass = Define.gintClass + 1
                ' InClass2020 grows with Class_Renamed so the two stay index-aligned.
                ReDim Preserve InClass2020(Define.gintClass + 1)
                ReDim Preserve Define.Class_Renamed(Define.gintClass + 1)
                InitTbINand2(InClass2020)
                Define.tNen(Nnn).CC = Define.gintClass
                Define.Class_Renamed(Define.gintClass) = New Define.tblClass(True)
                Define.Class_Renamed(Define.gintClass).intNum = Define.gintClass
                Define.Class_Renamed(Define.gintClass).strName = Define.tNen(Nnn).sNEN & "試験時間割"
                Define.Class_Renamed(Define.gintClass).strName1 = Define.tNen(Nnn).sNEN
                Define.Class_Renamed(Define.gintClass).strName2 = Define.tNen(Nnn).sNEN
                Define.Class_Renamed(Define.gintClass).strsCHOOL = Define.gstrGakkoFLG
                Define.Class_Renamed(Define.gintClass).intLEN = 1
                Define.Class_Renamed(Define.gintClass).iOPT.iNM = Define.gintKihon.iNM.Clone
                InClass2020(Define.gintClass) = New TblIN2020(True)

                Define.gintRoom = Define.gintRoom + 1
                ReDim Preserve Define.Room(Define.gintRoom + 1)
                ReDim Preserve InRoom2020(Define.gintRoom + 1)
                ReDim Preserve InRoom2020(Define.gintRoom + 1)
                InitTbClass(Define.Room)
                InitTbINand2(InRoom2020)

                Define.tNen(Nnn).RR = Define.gintRoom
                Define.Room(Define.gintRoom) = New Define.tblClass(True)
                Define.Room(Define.gintRoom).intNum = Define.gintRoom
                Define.Room(Define.gintRoom).strName = Define.tNen(Nnn).sNEN & "試験時間割"
                Define.Room(Define.gintRoom).strName1 = Define.tNen(Nnn).sNEN
                Define.Room(Define.gintRoom).strName2 = Define.tNen(Nnn).sNEN
                Define.Room(Define.gintRoom).strsCHOOL = Define.gstrGakkoFLG
                Define.Room(Define.gintRoom).intLEN = 1
                Define.Room(Define.gintRoom).iOPT.iNM = Define.gintKihon.iNM.Clone
                InRoom2020(Define.gintRoom) = New TblIN2020(True)
            End If
        Next Nnn
    End Sub
    ''' <summary>
    ''' Copies the current JUGYO and Sentaku entries into new HnJUGYO and HnSENTAKU arrays, which
    ''' fTChave, fTChave2, fTChaveCNT, fTCLhave and fCLhave read as the existing lessons. Element 0
    ''' of each copy holds its count in intNum. With resetInt True the live counts drop to 0, so
    ''' later entries start again at index 1, while the arrays themselves keep their size.
    ''' </summary>
    Friend Sub sJSswapp(Optional ByVal resetInt As Boolean = True)
        Define.HnJUGYO = New TblAllJYUGYO(Define.gintJyugyo + 1) {}
        Define.InitTbJYUGYO(Define.HnJUGYO)
        For i As Integer = 1 To Define.gintJyugyo
            ' The copy starts at 1, so element 0 of the new array is the one InitTbJYUGYO prepared
            ' rather than JUGYO(0).
            Define.HnJUGYO(i) = Define.tJYUGYOClones(Define.JUGYO(i))
        Next
        Define.HnJUGYO(0).intNum = Define.gintJyugyo
        If resetInt Then
            Define.gintJyugyo = 0
        End If
        Define.HnSENTAKU = New TblAllJYUGYO(Define.gintSJyugyo + 1) {}
        Define2.InitTbGOUDO(Define.HnSENTAKU)
        For i As Integer = 1 To Define.gintSJyugyo
            Define.HnSENTAKU(i) = Define2.tblGoudoClones(Define.Sentaku(i))
        Next
        Define.HnSENTAKU(0).intNum = Define.gintSJyugyo
        If resetInt Then
            Define.gintSJyugyo = 0
        End If
    End Sub

    ''' <summary>
    ''' 逆転した状態でHnJUGYO，HnSENTAKUへデータを移す
    ''' </summary>
    Friend Sub sJSswappFileOnly(Optional ByVal resetInt As Boolean = True)
        ' Splits the combined lists built by sJSreverse: entries with FileState 1 go to HnJUGYO or
        ' HnSENTAKU, entries with FileState 2 stay in JUGYO or Sentaku, and entries with any other
        ' FileState are dropped from both.
        Dim C2, C3 As Integer
        Dim tmpJug As New List(Of TblAllJYUGYO)
        Dim tmpSen As New List(Of TblAllJYUGYO)

        Define.HnJUGYO = New TblAllJYUGYO(Define.gintJyugyo + 1) {}

        Define.InitTbJYUGYO(Define.HnJUGYO)
        ' Element 0 is cloned into both lists first, so real entries still start at index 1 and
        ' each count is the list size minus 1.
        tmpJug.Add(Define.JUGYO(0).Clones)
        tmpSen.Add(Define.JUGYO(0).Clones)

        For C2 = 1 To Define.gintJyugyo
            If Define.JUGYO(C2).FileState = 1 Then
                tmpJug.Add(Define.JUGYO(C2).Clones)
            End If
            If Define.JUGYO(C2).FileState = 2 Then
                tmpSen.Add(Define.JUGYO(C2).Clones)
            End If
        Next

        Define.HnJUGYO = tmpJug.ToArray
        Define.HnJUGYO(0).intNum = tmpJug.Count - 1

        ' JUGYO becomes a new array of exactly count + 1 elements, without a spare slot past the
        ' last.
        Define.gintJyugyo = tmpSen.Count - 1
        Define.JUGYO = tmpSen.ToArray

        tmpJug.Clear()
        tmpSen.Clear()

        Define.HnSENTAKU = New TblAllJYUGYO(Define.gintSJyugyo + 1) {}

        Define2.InitTbGOUDO(Define.HnSENTAKU)
        tmpJug.Add(Define.Sentaku(0).Clones)
        tmpSen.Add(Define.Sentaku(0).Clones)

        For C3 = 1 To Define.gintSJyugyo
            If Define.Sentaku(C3).FileState = 1 Then
                tmpJug.Add(Define.Sentaku(C3).Clones)
            End If
            If Define.Sentaku(C3).FileState = 2 Then
                tmpSen.Add(Define.Sentaku(C3).Clones)
            End If
        Next

        Define.HnSENTAKU = tmpJug.ToArray
        Define.HnSENTAKU(0).intNum = tmpJug.Count - 1

        Define.gintSJyugyo = tmpSen.Count - 1
        Define.Sentaku = tmpSen.ToArray

    End Sub

    ''' <summary>
    ''' Appends the HnJUGYO and HnSENTAKU entries after the current JUGYO and Sentaku entries and
    ''' tags them by FileState: 2 for entries already present, 1 for the copies. With 5 entries in
    ''' JUGYO and 3 in HnJUGYO the result has 8, entries 6 to 8 being clones of HnJUGYO 1 to 3;
    ''' sJSswappFileOnly separates them again by these tags.
    ''' </summary>
    Friend Sub sJSreverse()
        Dim C2, C3 As Integer
        Dim J As Integer


        J = Define.gintJyugyo
        Define.gintJyugyo = Define.gintJyugyo + Define.HnJUGYO(0).intNum
        ' Resized to exactly the new count, without the spare element other routines keep.
        ReDim Preserve Define.JUGYO(Define.gintJyugyo)

        Define.InitTbJYUGYO(Define.JUGYO)

        For C2 = 1 To J
            Define.JUGYO(C2).FileState = 2
        Next

        For C2 = J + 1 To Define.gintJyugyo
            ' Offset by J so HnJUGYO(1) lands at J + 1.
            Define.JUGYO(C2) = Define.HnJUGYO(C2 - J).Clones
            Define.JUGYO(C2).FileState = 1
        Next

        J = Define.gintSJyugyo
        Define.gintSJyugyo = Define.gintSJyugyo + Define.HnSENTAKU(0).intNum
        ReDim Preserve Define.Sentaku(Define.gintSJyugyo)

        Define2.InitTbGOUDO(Define.Sentaku)
        For C3 = 1 To J
            Define.Sentaku(C3).FileState = 2
        Next

        For C3 = J + 1 To Define.gintSJyugyo
            Define.Sentaku(C3) = Define.HnSENTAKU(C3 - J).Clones
            Define.Sentaku(C3).FileState = 1
        Next

    End Sub

    ''' <summary>
    ''' Clears references that point past the current class, room, lesson or teacher counts and
    ''' removes fixed placements from entries left without a valid reference. A room of 0 counts as
    ''' missing only when gSPFlg2 is 0, and a teacher of 0 only when gSPFlg is 0.
    ''' </summary>
    Public Sub sJSCheck()
        Dim c2, c3, c4, c6 As Integer

        For c2 = 1 To Define.gintJyugyo
            ' Indexes above the current counts are set to 0; an existing 0 is left as it is and
            ' handled by the period checks below.
            If Define.JUGYO(c2).CRLT(0).intC > Define.gintClass Then
                Define.JUGYO(c2).CRLT(0).intC = 0
            End If
            If Define.JUGYO(c2).CRLT(0).intR > Define.gintRoom Then
                Define.JUGYO(c2).CRLT(0).intR = 0
            End If
            If Define.JUGYO(c2).CRLT(0).intL > Define.gintLesson Then
                Define.JUGYO(c2).CRLT(0).intL = 0
            End If
            If Define.JUGYO(c2).CRLT(0).intT > Define.gintTeach Then
                Define.JUGYO(c2).CRLT(0).intT = 0
            End If
            'hoptのチェック　19から10：強制固定情報は維持される
            If Define.JUGYO(c2).numMAX > 0 Then
                ' For JUGYO, intHOPT above 19 loses 10 when the entry is incomplete, so 20 becomes
                ' 10, and the day and hour are cleared; at 19 or below only the day and hour are
                ' cleared.
                For c4 = 1 To Define.JUGYO(c2).numMAX
                    If Define.JUGYO(c2).intHOPT(c4) > 19 Then
                        If Define.JUGYO(c2).CRLT(0).intC = 0 Or (Define.JUGYO(c2).CRLT(0).intR = 0 And Define.gSPFlg2 = 0) Or Define.JUGYO(c2).CRLT(0).intL = 0 Or (Define.JUGYO(c2).CRLT(0).intT = 0 And Define.gSPFlg = 0) Then
                            'hoptの下位桁が0でない，かつ値が不正ならhoptを10にする
                            Define.JUGYO(c2).intDnum(c4) = 0
                            Define.JUGYO(c2).intHnum(c4) = 0
                            Define.JUGYO(c2).intHOPT(c4) = Define.JUGYO(c2).intHOPT(c4) - 10
                        End If
                    Else
                        'hoptの下位桁が０なら固定情報(intDnum(c4),intHnum(c4))を削除
                        If Define.JUGYO(c2).CRLT(0).intC = 0 Or (Define.JUGYO(c2).CRLT(0).intR = 0 And Define.gSPFlg2 = 0) Or Define.JUGYO(c2).CRLT(0).intL = 0 Or (Define.JUGYO(c2).CRLT(0).intT = 0 And Define.gSPFlg = 0) Then
                            Define.JUGYO(c2).intDnum(c4) = 0
                            Define.JUGYO(c2).intHnum(c4) = 0
                        End If
                    End If
                Next
            End If
        Next

        For c3 = 1 To Define.gintSJyugyo
            c6 = 0
            ' For Sentaku a class or lesson of 0 is always invalid, while room and teacher follow
            ' the gSPFlg2 and gSPFlg rules; c6 marks the group once any row fails.
            If Define.Sentaku(c3).intCRLTMAX > 0 Then
                For c4 = 1 To Define.Sentaku(c3).intCRLTMAX
                    If Define.Sentaku(c3).CRLT(c4).intC > Define.gintClass Or Define.Sentaku(c3).CRLT(c4).intC = 0 Then
                        Define.Sentaku(c3).CRLT(c4).intC = 0
                        c6 = 1
                    End If
                    If Define.Sentaku(c3).CRLT(c4).intR > Define.gintRoom Or (Define.Sentaku(c3).CRLT(c4).intR = 0 And Define.gSPFlg2 = 0) Then
                        Define.Sentaku(c3).CRLT(c4).intR = 0
                        c6 = 1
                    End If
                    If Define.Sentaku(c3).CRLT(c4).intL > Define.gintLesson Or Define.Sentaku(c3).CRLT(c4).intL = 0 Then
                        Define.Sentaku(c3).CRLT(c4).intL = 0
                        c6 = 1
                    End If
                    If Define.Sentaku(c3).CRLT(c4).intT > Define.gintTeach Or (Define.Sentaku(c3).CRLT(c4).intT = 0 And Define.gSPFlg = 0) Then
                        Define.Sentaku(c3).CRLT(c4).intT = 0
                        c6 = 1
                    End If
                Next
            End If

            ' One bad row clears the day and hour of every period of the group, and intHOPT above
            ' 39 also loses 10, so 40 becomes 30.
            If c6 = 1 And Define.Sentaku(c3).numMAX > 0 Then
                For c4 = 1 To Define.Sentaku(c3).numMAX
                    If Define.Sentaku(c3).intHOPT(c4) > 39 Then
                        'hoptの下位桁が0でない，かつ値が不正ならhoptを10にする
                        Define.Sentaku(c3).intDnum(c4) = 0
                        Define.Sentaku(c3).intHnum(c4) = 0
                        Define.Sentaku(c3).intHOPT(c4) = Define.Sentaku(c3).intHOPT(c4) - 10
                    Else
                        'hoptの下位桁が０なら固定情報(intDnum(c4),intHnum(c4))を削除
                        Define.Sentaku(c3).intDnum(c4) = 0
                        Define.Sentaku(c3).intHnum(c4) = 0
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Moves every class, room and teacher up one grade index, removes classes and rooms of the
    ''' highest grade, and inserts the requested number of new classes and rooms of the lowest grade
    ''' at the front of both lists. Teachers of the highest grade move to the lowest, and a
    ''' teacher's strZoku3 holding an old class name follows the rename. The undo memory is cleared
    ''' before the first change, and the user may clear all lessons at the end.
    ''' </summary>
    Public Sub NendoHenko()
        Dim C2, C3, Z7, Z8, Z9, Z10 As Integer
        Dim strNenO, NenNameS, NenNameO As String
        Dim strNenC As Integer

        If Define.gintClass <= 0 Then
            MsgBox("年度変更するクラスが登録されていません", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "年度変更（持ち上がり）の設定")
            Exit Sub
        End If

        ' Sized before any new class is added, with one spare element, indexed by class.
        ReDim strNenS(Define.gintClass + 1), strNenD(Define.gintClass + 1)

        ' Z7 tracks the lowest grade index found and Z9 the highest below 16; Z7 starts at 15, so
        ' only grades 1 to 14 can lower it.
        Z7 = 15 : Z9 = 0
        '最も高い学年と自動設定値を求める　学年の上限値になったら自動設定せず　2007/4/12
        For C2 = 1 To Define.gintClass
            ' The comparison is exact, without Trim; a class matching none of indexes 1 to 16
            ' leaves C3 at 17 and is ignored by both tests.
            For C3 = 1 To 16
                If Define.Class_Renamed(C2).strZoku1 = Define.gstrNEN(C3) Then
                    Exit For
                End If
            Next C3
            If C3 < Z7 Then
                Z7 = C3
                ' The name of the first class found in the lowest grade becomes the pattern for
                ' the new classes' names.
                NenNameS = Define.Class_Renamed(C2).strName
            End If
            ' strNenC counts the classes of the highest grade, restarting at 1 whenever a higher
            ' grade appears, and is offered as the default number of new classes: with three
            ' classes in grade 1 and two in grade 3, Z7 is 1, Z9 is 3 and strNenC is 2.
            If C3 > Z9 And C3 < 16 Then
                Z9 = C3
                strNenC = 1
            ElseIf C3 = Z9 Then
                strNenC = strNenC + 1
            End If
        Next C2

        ' Both bounds still at their start values means no class has a grade in range;
        ' subClassNenSet is offered and the bounds are recomputed, without taking a name pattern.
        If Z7 = 15 And Z9 = 0 Then
            If MsgBoxResult.Ok = MsgBox("クラスに学年が登録されていません。学年を自動判別してよろしいですか？", MsgBoxStyle.OkCancel, "学年が未設定") Then
                subClassNenSet()
                For C2 = 1 To Define.gintClass
                    For C3 = 1 To 16
                        If Define.Class_Renamed(C2).strZoku1 = Define.gstrNEN(C3) Then
                            Exit For
                        End If
                    Next C3
                    If C3 < Z7 Then
                        Z7 = C3
                    End If
                    If C3 > Z9 And C3 < 16 Then
                        Z9 = C3
                        strNenC = 1
                    ElseIf C3 = Z9 Then
                        strNenC = strNenC + 1
                    End If
                Next C2
                If Z7 = 15 And Z9 = 0 Then
                    MsgBox("学年を自動判別できませんでした。クラスに学年を登録してから年度変更を行ってください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "学年が未設定")
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If
        strNenO = FenteRio.InhInputBox("年度変更（持ち上がり）の処理を行います。一手戻しの記憶はクリアされます。" & vbCrLf & gstrNEN(Z9) & "を削除し、一学年持ち上がります。新" & gstrNEN(Z7) & "のクラス数を入力してください。", "年度変更（クラス数の入力）", strNenC)
        ' An empty answer cancels before anything has changed.
        If strNenO = "" Then Exit Sub
        Call ItteModosi.sItteCLEAR()
        ' CShort raises an exception out of this method when the answer is not a number.
        Z10 = CShort(strNenO)
        ' Z8 is one past the larger of the class and room counts, so one loop walks both lists by
        ' the same index.
        Z8 = Define.gintClass + 1
        If Z8 <= Define.gintRoom Then Z8 = Define.gintRoom + 1
        For C2 = 1 To Z8 - 1
            If C2 <= Define.gintClass Then
                For C3 = 1 To 16
                    If Define.Class_Renamed(C2).strZoku1 = Define.gstrNEN(C3) Then Exit For
                Next C3
                ' C3 is 1 to 15 here. A class below the highest grade moves to gstrNEN(C3 + 1) and
                ' is renamed by fsNenUP, with old and new names kept in strNenS and strNenD; a
                ' class in the highest grade gets an empty name, which marks it for removal below.
                If C3 < 16 And C3 <> 0 Then
                    If Not C3 = Z9 Then
                        Define.Class_Renamed(C2).strZoku1 = Define.gstrNEN(C3 + 1)
                        strNenS(C2) = Define.Class_Renamed(C2).strName
                        Define.Class_Renamed(C2).strName = fsNenUP(Define.Class_Renamed(C2).strName) '2020.8.6
                        strNenD(C2) = Define.Class_Renamed(C2).strName
                        Define.Class_Renamed(C2).strName1 = fsNenUP(Define.Class_Renamed(C2).strName1) '2020.8.6
                        Define.Class_Renamed(C2).strName2 = fsNenUP(Define.Class_Renamed(C2).strName2) '2020.8.6
                    ElseIf C3 = Z9 Then
                        strNenS(C2) = Define.Class_Renamed(C2).strName
                        Define.Class_Renamed(C2).strName = ""
                        strNenD(C2) = Define.Class_Renamed(C2).strName
                    End If
                End If
            End If
            ' Rooms follow the same rule as classes, without recording names.
            If C2 <= Define.gintRoom Then
                For C3 = 1 To 16
                    If Define.Room(C2).strZoku1 = Define.gstrNEN(C3) Then Exit For
                Next C3

                If C3 >= 16 Or C3 = 0 Then
                Else
                    If Not C3 = Z9 Then
                        Define.Room(C2).strZoku1 = Define.gstrNEN(C3 + 1)
                        Define.Room(C2).strName = fsNenUP(Define.Room(C2).strName) '2020.8.6
                        Define.Room(C2).strName1 = fsNenUP(Define.Room(C2).strName1) '2020.8.6
                        Define.Room(C2).strName2 = fsNenUP(Define.Room(C2).strName2) '2020.8.6
                    ElseIf C3 = Z9 Then
                        Define.Room(C2).strName = ""
                    End If
                End If
            End If
        Next C2

        ' Teachers also move up one index, but those in the highest grade wrap round to
        ' gstrNEN(Z7), the lowest grade, instead of being removed.
        For C2 = 1 To Define.gintTeach
            For C3 = 1 To 16
                If Define.Teach(C2).strZoku1 = Define.gstrNEN(C3) Then Exit For
            Next C3
            If C3 >= 16 Or C3 = 0 Then
            Else
                If Not C3 = Z9 Then
                    Define.Teach(C2).strZoku1 = Define.gstrNEN(C3 + 1)
                ElseIf C3 = Z9 Then
                    Define.Teach(C2).strZoku1 = Define.gstrNEN(Z7)
                End If
            End If
            ' A strZoku3 equal to an old class name becomes that class's new name, which is empty
            ' for a removed class.
            If Not Define.Teach(C2).strZoku3 = "" Then
                For C3 = 1 To Define.gintClass
                    If Define.Teach(C2).strZoku3 = Trim(strNenS(C3)) Then
                        Define.Teach(C2).strZoku3 = Trim(strNenD(C3)) : Exit For
                    End If
                Next
            End If
        Next C2
        ' Walking from the end lets a removal shift later entries down without skipping any;
        ' InClass2020 shifts alongside to stay index-aligned.
        For C2 = Define.gintClass To 1 Step -1
            If Trim(Define.Class_Renamed(C2).strName) = "" Then
                If C2 < Define.gintClass Then
                    For C3 = C2 + 1 To Define.gintClass
                        Define.Class_Renamed(C3 - 1) = Define.Class_Renamed(C3).Clones
                        InClass2020(C3 - 1) = InClass2020(C3).Clones
                        InClass2020(C3 - 1) = InClass2020(C3).Clones
                    Next
                    Define.gintClass = Define.gintClass - 1
                Else
                    Define.gintClass = Define.gintClass - 1
                End If
            End If
            Call ReNumClass()
        Next
        For C2 = Define.gintRoom To 1 Step -1
            If Trim(Define.Room(C2).strName) = "" Then
                If C2 < Define.gintRoom Then
                    For C3 = C2 + 1 To Define.gintRoom
                        Define.Room(C3 - 1) = Define.Room(C3).Clones
                        InRoom2020(C3 - 1) = InRoom2020(C3).Clones
                        InRoom2020(C3 - 1) = InRoom2020(C3).Clones
                    Next
                    Define.gintRoom = Define.gintRoom - 1
                Else
                    Define.gintRoom = Define.gintRoom - 1
                End If
            End If
            Call ReNumRoom()
        Next
        '最も高い学年の次の学年設定　Z9+1
        If Z10 <= 0 Then
            ' With 0 new classes the method ends here, without the lesson question or the closing
            ' message.
            Exit Sub
        End If

        ' A missing pattern, including the case where the grades came from subClassNenSet, falls
        ' back to the default prefix.
        If NenNameS = "" Then
            NenNameS = "１－"
        End If

        ' Scans from the last character leftwards for a separator. For example, with "１－２"
        ' it stops at "－", giving NenNameS "１－" and NenNameO "１". If no separator is found,
        ' the whole name is kept and NenNameO stays unset.
        For C2 = Len(NenNameS) To 1 Step -1
            If Mid(NenNameS, C2, 1) = "-" Or Mid(NenNameS, C2, 1) = "－" Or Mid(NenNameS, C2, 1) = "ー" Or Mid(NenNameS, C2, 1) = "の" Or Mid(NenNameS, C2, 1) = "年" Then
                NenNameS = Left(NenNameS, C2)
                If C2 > 1 Then
                    NenNameO = Left(NenNameS, C2 - 1)
                Else
                    NenNameO = NenNameS
                End If
                Exit For
            End If
        Next
        ' Counting down and inserting each new class at index 1 leaves them in order 1 to Z10 at
        ' the front. With pattern "１－" and prefix "１", class 2 gets strName "１－２", strName1 "1-2"
        ' and strName2 "12" after StrConv to narrow.
        For C2 = Z10 To 1 Step -1
            gintClass = gintClass + 1
            ReDim Preserve InClass2020(gintClass + 2)
            ReDim Preserve InClass2020(gintClass + 2)
            ReDim Preserve Define.Class_Renamed(gintClass + 2)
            For C3 = gintClass To 2 Step -1
                Define.Class_Renamed(C3) = Define.Class_Renamed(C3 - 1).Clones
                InClass2020(C3) = InClass2020(C3 - 1).Clones
                InClass2020(C3) = InClass2020(C3 - 1).Clones
            Next C3
            ' Each new class takes the lowest grade and the base grid; intNum starts as the new
            ' count and ReNumClass runs after the insert.
            Define.Class_Renamed(1) = New Define.tblClass(True)
            Define.Class_Renamed(1).intNum = Define.gintClass
            Define.Class_Renamed(1).strsCHOOL = Define.gstrGakkoFLG
            Define.Class_Renamed(1).iOPT.iNM = Define.gintKihon.iNM.Clone
            Define.Class_Renamed(1).intLEN = 1
            Define.Class_Renamed(1).strZoku1 = Define.gstrNEN(Z7)
            Define.Class_Renamed(1).strName = NenNameS & StrConv(CStr(C2), vbWide) '2020.8.6
            Define.Class_Renamed(1).strName1 = StrConv(Trim(Define.Class_Renamed(1).strName), vbNarrow)
            Define.Class_Renamed(1).strName2 = StrConv(NenNameO & CStr(C2), vbNarrow)
            InClass2020(1) = New TblIN2020(True)
            Call ReNumClass()

            ' A room of the same name is inserted at the front of Room the same way, with
            ' InRoom2020 shifted alongside.
            gintRoom = gintRoom + 1
            ReDim Preserve Define.Room(gintRoom + 2)
            ReDim Preserve InRoom2020(gintRoom + 2)
            ReDim Preserve InRoom2020(gintRoom + 2)
            For C3 = gintRoom To 2 Step -1
                Define.Room(C3) = Define.Room(C3 - 1).Clones
                InRoom2020(C3) = InRoom2020(C3 - 1).Clones
                InRoom2020(C3) = InRoom2020(C3 - 1).Clones
            Next C3
            Define.Room(1) = New Define.tblClass(True)
            Define.Room(1).intNum = Define.gintRoom
            Define.Room(1).strsCHOOL = Define.gstrGakkoFLG
            Define.Room(1).iOPT.iNM = Define.gintKihon.iNM.Clone
            Define.Room(1).intLEN = 1
            Define.Room(1).strZoku1 = Define.gstrNEN(Z7)
            Define.Room(1).strName = NenNameS & StrConv(CStr(C2), vbWide)
            Define.Room(1).strName1 = StrConv(Trim(Define.Room(1).strName), vbNarrow) '2020.11.4A
            Define.Room(1).strName2 = StrConv(NenNameO & CStr(C2), vbNarrow)
            InRoom2020(1) = New TblIN2020(True)
            Call ReNumRoom()
        Next

        '授業チェック
        If MsgBoxResult.Yes = MsgBox("あらたに授業を登録しなおす必要があります。" & vbCrLf & "現在登録されている授業を削除しますか？", MsgBoxStyle.YesNo, "年度変更（持ち上がり）の設定") Then
            ' Only the counts are reset; the entry arrays keep their contents.
            Define.gintJyugyo = 0
            Define.gintSJyugyo = 0
        End If
        MsgBox("年度変更（持ち上がり）の設定を終わりました。", MsgBoxStyle.OkOnly, "年度変更（持ち上がり）の設定")

    End Sub
    ''' <summary>
    ''' Raises the first digit in the text by one and leaves the rest as it was, recognizing
    ''' half-width and full-width digits and the Roman numerals Ⅰ to Ⅸ. "1-2" gives "2-2", "A3"
    ''' gives "A4", and 9 becomes 0 with no carry, so "9" gives "0". Empty text gives an empty
    ''' result and text without a digit comes back unchanged.
    ''' </summary>
    Function fsNenUP(ByVal instrA As String) As String
        Dim I As Integer
        Dim T_Str As String
        Dim OKFLG As Integer = 0
        fsNenUP = ""
        If instrA = "" Then Exit Function
        fsNenUP = instrA
        For I = 1 To Len(fsNenUP)
            T_Str = Mid(fsNenUP, I, 1)
            Select Case T_Str
                Case "1"
                    T_Str = "2" : OKFLG = 1
                Case "2"
                    T_Str = "3" : OKFLG = 1
                Case "3"
                    T_Str = "4" : OKFLG = 1
                Case "4"
                    T_Str = "5" : OKFLG = 1
                Case "5"
                    T_Str = "6" : OKFLG = 1
                Case "6"
                    T_Str = "7" : OKFLG = 1
                Case "7"
                    T_Str = "8" : OKFLG = 1
                Case "8"
                    T_Str = "9" : OKFLG = 1
                Case "9"
                    T_Str = "0" : OKFLG = 1
                Case "１"
                    T_Str = "２" : OKFLG = 1
                Case "２"
                    T_Str = "３" : OKFLG = 1
                Case "３"
                    T_Str = "４" : OKFLG = 1
                Case "４"
                    T_Str = "５" : OKFLG = 1
                Case "５"
                    T_Str = "６" : OKFLG = 1
                Case "６"
                    T_Str = "７" : OKFLG = 1
                Case "７"
                    T_Str = "８" : OKFLG = 1
                Case "８"
                    T_Str = "９" : OKFLG = 1
                Case "９"
                    T_Str = "０" : OKFLG = 1
                Case "Ⅰ"
                    T_Str = "Ⅱ" : OKFLG = 1
                Case "Ⅱ"
                    T_Str = "Ⅲ" : OKFLG = 1
                Case "Ⅲ"
                    T_Str = "Ⅳ" : OKFLG = 1
                Case "Ⅳ"
                    T_Str = "Ⅴ" : OKFLG = 1
                Case "Ⅴ"
                    T_Str = "Ⅵ" : OKFLG = 1
                Case "Ⅵ"
                    T_Str = "Ⅶ" : OKFLG = 1
                Case "Ⅶ"
                    T_Str = "Ⅷ" : OKFLG = 1
                Case "Ⅷ"
                    T_Str = "Ⅸ" : OKFLG = 1
                Case "Ⅸ"
                    T_Str = "Ⅹ" : OKFLG = 1
            End Select
            Mid(fsNenUP, I, 1) = T_Str
            If OKFLG > 0 Then Exit For
        Next I
    End Function
    ''' <summary>
    ''' Normalizes a class split string in place and expands it into TWake: commas separate groups
    ''' and hyphens separate classes in a group, each class given as its ordinal among the classes
    ''' of grade igNen, resolved through wkClsTbl. The result is 0 when no part was converted or
    ''' dropped, 2 when hyphens became commas or a part was dropped, and 9 when the split is or
    ''' becomes empty.
    ''' </summary>
    Public Function fKantanClass(ByRef strWake As String, ByVal igNen As Integer, ByVal SenFlg As Integer) As Integer
        Dim WkFLG, C2, C3, Z2 As Integer
        Dim MyWakeData
        Dim MyWakeBackD
        Dim MyBackNum As Integer

        fKantanClass = 0
        If strWake = "" Then
            fKantanClass = 9
            Exit Function
        End If
        ' Outside a selection group (SenFlg 0) hyphens are read as commas, so "1-2,3" becomes
        ' "1,2,3" with result 2 and each class forms its own group.
        If SenFlg = 0 Then
            MyWakeData = Split(strWake, "-", 100, CompareMethod.Text)
            MyBackNum = UBound(MyWakeData)
            If MyBackNum > 0 Then
                fKantanClass = 2
            End If
            strWake = Join(MyWakeData, ",")
        End If

        ' A grade index outside 0 to 16 is treated as 0.
        If igNen < 0 Or igNen > 16 Then
            igNen = 0
        End If

        ' wkClsTbl is rebuilt on every call, mapping ordinal k to the k-th class of the grade;
        ' WkFLG ends as the grade's class count and bounds the accepted ordinals.
        ReDim wkClsTbl(Define.gintClass)
        '指定された学年のクラス数の取得：wkFLG

        WkFLG = 0
        For C2 = 1 To Define.gintClass
            If Trim(Define.Class_Renamed(C2).strZoku1) = Define.gstrNEN(igNen) Then
                WkFLG = WkFLG + 1
                wkClsTbl(WkFLG) = C2
            End If
        Next C2
        'クラス評価用変数へ展開
        MyWakeData = Split(strWake, ",", 100, CompareMethod.Text)
        MyBackNum = UBound(MyWakeData)
        iWkNum = MyBackNum + 1
        ' TWake is sized for the groups plus two, and ConvertAll gives every element its own
        ' 33-slot array; element 0 stores the group count.
        ReDim TWake(iWkNum + 1)
        TWake = Array.ConvertAll(TWake, Function(wk As tblWake) New tblWake(True))
        TWake(0).iWakeCLS(0) = iWkNum
        For C2 = 0 To MyBackNum
            ' The limit of 32 parts keeps index C3 + 1 within the 0 to 32 range of iWakeCLS.
            MyWakeBackD = Split(MyWakeData(C2), "-", 32, CompareMethod.Text)
            '文字の数値だとうまくいかないこともある
            Z2 = UBound(MyWakeBackD)
            TWake(C2 + 1).iWakeCLS(0) = Z2 + 1
            For C3 = 0 To Z2
                If IsNumeric(MyWakeBackD(C3)) Then
                    ' With 3 classes in the grade "2" is kept, while "5" or "x" is blanked and the
                    ' result becomes 2; a blanked part leaves 0 in its TWake slot.
                    If Val(MyWakeBackD(C3)) <= WkFLG Then
                        TWake(C2 + 1).iWakeCLS(C3 + 1) = Val(MyWakeBackD(C3))
                    Else
                        fKantanClass = 2 : MyWakeBackD(C3) = ""
                    End If
                Else
                    fKantanClass = 2 : MyWakeBackD(C3) = ""
                End If
            Next C3
            ' A group whose parts were all dropped becomes empty, leaving an empty item between
            ' commas for the next steps to remove.
            If Join(MyWakeBackD, "") = "" Then
                MyWakeData(C2) = Join(MyWakeBackD, "")
            Else
                MyWakeData(C2) = Join(MyWakeBackD, "-")
            End If
        Next C2
        ' The caller's string now holds the cleaned groups joined by commas.
        strWake = Join(MyWakeData, ",")
        If strWake = "" Then
            fKantanClass = 9
            Exit Function
        End If
        '腐った葡萄を食べさせないために表示用の余分な文字列を取り去る
        MyWakeData = Split(strWake, ",,", 32, CompareMethod.Text)
        Do While MyWakeData(0) <> strWake
            strWake = Join(MyWakeData, ",")
            MyWakeData = Split(strWake, ",,", 32, CompareMethod.Text)
        Loop

        If Right(strWake, 1) = "," Then
            If Len(strWake) > 1 Then
                strWake = Left(strWake, Len(strWake) - 1)
            Else
                strWake = ""
            End If
        End If
        If strWake = "" Then
            fKantanClass = 9
            Exit Function
        End If
        '追加2003/4/3
        MyWakeData = Split(strWake, "--", 32, CompareMethod.Text)
        Do While MyWakeData(0) <> strWake
            strWake = Join(MyWakeData, "-")
            MyWakeData = Split(strWake, "--", 32, CompareMethod.Text)
        Loop

        If Right(strWake, 1) = "-" Then
            If Len(strWake) > 1 Then
                strWake = Left(strWake, Len(strWake) - 1)
            Else
                strWake = ""
            End If
        End If

    End Function
End Module

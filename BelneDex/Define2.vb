' Shared timetable state plus the value types for lessons and the day-by-hour boards they occupy.
' A TblAllJYUGYO holds tblCRLT rows that name class, room, lesson and teacher indexes and mark
' with "○" the slots each row takes part in. S_PrepareForAI, or J_PrepareForAI for row 0 only,
' turns those rows, the module boards and the Room, Lesson and Teach tables into lookup
' dictionaries, available days and CannotIn. GetTblTEIANs later reads TblIN2020 boards through
' GetAt and GetAtRoom using those dictionaries. InsertRange, RemoveRange and RemoveCRLT keep CRLT
' and the name arrays aligned at a fixed length, and CL_OPT_DAYS_ONOFF parses and writes three
' flag tables.
Imports System.Collections.Concurrent
Imports System.Runtime.CompilerServices

Module Define2

    Friend GintLearnAnNOKORI As Integer
    Friend Gint_OPT_DAYS_ONOFF As Integer
    ''' <summary>
    ''' Board arrays. In the code shown, InClass2020 is indexed by a row's intC, InRoom2020 by intR
    ''' and InTeach2020 by intT. Each element's DDHH is then indexed by day and hour to reach one
    ''' tblINDH2020 cell.
    ''' </summary>
    Friend InClass2020() As TblIN2020
    Friend InRoom2020() As TblIN2020
    Friend InLesson2020() As TblIN2020
    Friend InTeach2020() As TblIN2020
    Friend HnClass2020() As TblIN2020
    Friend HnRoom2020() As TblIN2020
    Friend HnTeach2020() As TblIN2020
    Friend GSTRLHRname As String
    ''' <summary>
    ''' Module-wide instance that starts with three empty tables. Until it is filled or replaced,
    ''' GENERATE_SAVESTRING on it writes -1 for every key from 0 to gintDay.
    ''' </summary>
    Friend CLOPT_DAYS_ONOFF As CL_OPT_DAYS_ONOFF = New CL_OPT_DAYS_ONOFF()
    ''' <summary>
    ''' Seven lesson-option labels, indexed 0 to 6.
    ''' </summary>
    Public OPTstringsLesson As String() = {"授業としてカウントしない(ノーカウント)", "２単位の時のみ二日連続で配置しない(連続不可)", "週末曜日と週先頭曜日を連続可とする", "２単位以上の時一つは午前に配置", "２単位の時のみ適用", "１日に２度授業しない指定でも1日２時限まで配置(２時限可)", "授業可能な日には必ず１単位は配置"}
    Friend GIntOptTimeBaloon As Integer = 2000

    ''' <summary>
    ''' Returns Clones of target. CRLT, the name arrays and the slot arrays are copied, but the
    ''' dictionary and HashSet fields come across through MemberwiseClone, so the copy and target
    ''' share them.
    ''' </summary>
    Friend Function tblGoudoClones(ByVal target As TblAllJYUGYO) As TblAllJYUGYO
        Return target.Clones()
    End Function

    ''' <summary>
    ''' The array goes into the local tbls because a VB lambda cannot capture a ByRef parameter;
    ''' both names refer to the same array. Elements are structures, so tbls(i).Initialize() runs on
    ''' the stored element itself, and each parallel iteration touches only its own index.
    ''' </summary>
    Friend Sub InitTbGOUDO(ByRef tbl As TblAllJYUGYO())
        Dim tbls As TblAllJYUGYO() = tbl
        Parallel.For(0, tbl.Length, Sub(i As Integer)
                                        tbls(i).Initialize()
                                    End Sub)
    End Sub

    ''' <summary>
    ''' Resizes every board in place, one after another, to gintDay + 1 days by gintHour + 1 hours
    ''' with 21-entry cells, keeping what each board already holds. gintDay and gintHour must be set
    ''' before this runs.
    ''' </summary>
    Friend Sub InitTbINand2(ByRef tbl As TblIN2020())
        Dim i As Integer
        For i = 0 To tbl.Length - 1
            tbl(i).Initialize()
        Next
    End Sub

#Region "クラス定義"

    ''' <summary>
    ''' Three tables keyed by an index, each value 0 or -1 when built from text. The string
    ''' constructor parses them, Clone copies them, and GENERATE_SAVESTRING writes them back as
    ''' three colon-separated lists joined by commas, with each list position matching the key the
    ''' constructor assigns.
    ''' </summary>
    Friend Class CL_OPT_DAYS_ONOFF
        ''' <summary>
        ''' Matches the three tables below and the three non-empty names in STR_OPT_NAMES.
        ''' </summary>
        Friend ElementCount As Integer = 3
        Friend DIC_OPT_OPTREN_ONOFF As ConcurrentDictionary(Of Integer, Integer)
        Friend DIC_OPT_OPTMAX_ONOFF As ConcurrentDictionary(Of Integer, Integer)
        Friend DIC_OPT_OPT1JKN_ONOFF As ConcurrentDictionary(Of Integer, Integer)
        ''' <summary>
        ''' Index 0 is the empty string, so the three names sit at indexes 1 to 3, the same count as
        ''' ElementCount.
        ''' </summary>
        Friend STR_OPT_NAMES As String() = {"", "先生の連続数制限", "先生の一日の時間数制限", "一日に最低Ｎ時間空ける"}

        Friend Sub New()
            DIC_OPT_OPTREN_ONOFF = New ConcurrentDictionary(Of Integer, Integer)
            DIC_OPT_OPTMAX_ONOFF = New ConcurrentDictionary(Of Integer, Integer)
            DIC_OPT_OPT1JKN_ONOFF = New ConcurrentDictionary(Of Integer, Integer)
        End Sub

        ''' <summary>
        ''' Builds fresh dictionaries and adds every key-value pair. The values are Integers, so
        ''' later changes to either object do not reach the other. TryAdd cannot meet a duplicate
        ''' here because the targets start empty and the source keys are unique.
        ''' </summary>
        Friend Function Clone() As CL_OPT_DAYS_ONOFF
            Dim wkclone As CL_OPT_DAYS_ONOFF = New CL_OPT_DAYS_ONOFF()
            For Each kvp As KeyValuePair(Of Integer, Integer) In DIC_OPT_OPTREN_ONOFF
                wkclone.DIC_OPT_OPTREN_ONOFF.TryAdd(kvp.Key, kvp.Value)
            Next
            For Each kvp As KeyValuePair(Of Integer, Integer) In DIC_OPT_OPTMAX_ONOFF
                wkclone.DIC_OPT_OPTMAX_ONOFF.TryAdd(kvp.Key, kvp.Value)
            Next
            For Each kvp As KeyValuePair(Of Integer, Integer) In DIC_OPT_OPT1JKN_ONOFF
                wkclone.DIC_OPT_OPT1JKN_ONOFF.TryAdd(kvp.Key, kvp.Value)
            Next
            Return wkclone
        End Function

        ''' <summary>
        ''' Element 0 of each array is skipped, so array index i becomes key i from 1 upward. Each
        ''' entry that parses becomes 0 when zero and -1 otherwise; entries that do not parse leave
        ''' their key absent. Example: itemsren = {"x", "0", "5", "a"} gives {1: 0, 2: -1} with no
        ''' key 3. Arrays of length 0 or 1 leave that table empty.
        ''' </summary>
        Friend Sub New(ByVal itemsren As String(), ByVal itemsmax As String(), ByVal itemsoptijkn As String())
            DIC_OPT_OPTREN_ONOFF = New ConcurrentDictionary(Of Integer, Integer)
            DIC_OPT_OPTMAX_ONOFF = New ConcurrentDictionary(Of Integer, Integer)
            DIC_OPT_OPT1JKN_ONOFF = New ConcurrentDictionary(Of Integer, Integer)
            Dim wkval As Integer
            If itemsren.Length > 1 Then
                For iren As Integer = 1 To itemsren.Length - 1
                    If Integer.TryParse(itemsren(iren), wkval) Then
                        If wkval <> 0 Then wkval = -1
                        DIC_OPT_OPTREN_ONOFF.TryAdd(iren, wkval)
                    End If
                Next
            End If
            If itemsmax.Length > 1 Then
                For imax As Integer = 1 To itemsmax.Length - 1
                    If Integer.TryParse(itemsmax(imax), wkval) Then
                        If wkval <> 0 Then wkval = -1
                        DIC_OPT_OPTMAX_ONOFF.TryAdd(imax, wkval)
                    End If
                Next
            End If
            If itemsoptijkn.Length > 1 Then
                For ijkn As Integer = 1 To itemsoptijkn.Length - 1
                    If Integer.TryParse(itemsoptijkn(ijkn), wkval) Then
                        If wkval <> 0 Then wkval = -1
                        DIC_OPT_OPT1JKN_ONOFF.TryAdd(ijkn, wkval)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Each table is written as the values for keys 0 to gintDay joined by ':', with a missing
        ''' key written as -1. When the table has more than gintDay entries, ':' and the values for
        ''' keys gintDay + 1 through its Count follow. Example: gintDay = 3 and {1: 0, 2: -1} give
        ''' "-1:0:-1:-1". The lists come in the order DIC_OPT_OPTREN_ONOFF, DIC_OPT_OPTMAX_ONOFF,
        ''' DIC_OPT_OPT1JKN_ONOFF, joined by commas.
        ''' </summary>
        Friend Function GENERATE_SAVESTRING() As String
            Dim strRen As String = ""
            Dim strMax As String = ""
            Dim str1JKN As String = ""
            Dim iday As Integer
            For iday = 0 To gintDay
                If DIC_OPT_OPTREN_ONOFF.ContainsKey(iday) Then
                    strRen &= DIC_OPT_OPTREN_ONOFF(iday).ToString()
                Else
                    ' The string constructor never fills key 0, so the first field of each list is
                    ' -1 unless key 0 was added some other way.
                    strRen &= CStr(-1)
                End If
                If Not iday = gintDay Then strRen &= ":"
            Next
            ' Example: gintDay = 2 with keys 1 to 4 present (Count 4). The first loop writes keys
            ' 0 to 2, and this branch appends ':' and then keys 3 and 4, giving five fields. With
            ' Count at or below gintDay nothing is appended.
            If DIC_OPT_OPTREN_ONOFF.Count > gintDay Then
                strRen &= ":"
                For iday = gintDay + 1 To DIC_OPT_OPTREN_ONOFF.Count
                    If DIC_OPT_OPTREN_ONOFF.ContainsKey(iday) Then
                        strRen &= DIC_OPT_OPTREN_ONOFF(iday).ToString()
                    Else
                        strRen &= CStr(-1)
                    End If
                    If Not iday = DIC_OPT_OPTREN_ONOFF.Count Then strRen &= ":"
                Next
            End If
            For iday = 0 To gintDay
                If DIC_OPT_OPTMAX_ONOFF.ContainsKey(iday) Then
                    strMax &= DIC_OPT_OPTMAX_ONOFF(iday).ToString()
                Else
                    strMax &= CStr(-1)
                End If
                If Not iday = gintDay Then strMax &= ":"
            Next
            If DIC_OPT_OPTMAX_ONOFF.Count > gintDay Then
                strMax &= ":"
                For iday = gintDay + 1 To DIC_OPT_OPTMAX_ONOFF.Count
                    If DIC_OPT_OPTMAX_ONOFF.ContainsKey(iday) Then
                        strMax &= DIC_OPT_OPTMAX_ONOFF(iday).ToString()
                    Else
                        strMax &= CStr(-1)
                    End If
                    If Not iday = DIC_OPT_OPTMAX_ONOFF.Count Then strMax &= ":"
                Next
            End If
            For iday = 0 To gintDay
                If DIC_OPT_OPT1JKN_ONOFF.ContainsKey(iday) Then
                    str1JKN &= DIC_OPT_OPT1JKN_ONOFF(iday).ToString()
                Else
                    str1JKN &= CStr(-1)
                End If
                If Not iday = gintDay Then str1JKN &= ":"
            Next
            If DIC_OPT_OPT1JKN_ONOFF.Count > gintDay Then
                str1JKN &= ":"
                For iday = gintDay + 1 To DIC_OPT_OPT1JKN_ONOFF.Count
                    If DIC_OPT_OPT1JKN_ONOFF.ContainsKey(iday) Then
                        str1JKN &= DIC_OPT_OPT1JKN_ONOFF(iday).ToString()
                    Else
                        str1JKN &= CStr(-1)
                    End If
                    If Not iday = DIC_OPT_OPT1JKN_ONOFF.Count Then str1JKN &= ":"
                Next
            End If
            Return strRen & "," & strMax & "," & str1JKN
        End Function
    End Class

    ''' <summary>
    ''' One assignment row of a lesson. intC, intR, intL and intT index the class, room, lesson and
    ''' teacher tables and boards, and the preparation code treats 0 as no entry. intG selects a
    ''' group. jFlg holds 33 characters, where "○" at index j - 1 marks that the row takes part in
    ''' slot j.
    ''' </summary>
    Friend Structure tblCRLT
        Public intC As Integer
        Public intR As Integer
        Public intL As Integer
        Public intT As Integer
        Public intG As Integer
        Public jFlg() As Char
        Public intSQ As Integer
        ''' <summary>
        ''' Allocates 33 characters, indexes 0 to 32, all Chr(0). The Boolean only picks this
        ''' overload and its value is not read.
        ''' </summary>
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Sub New(ByVal reNew As Boolean)
            ReDim jFlg(32)
        End Sub
        ''' <summary>
        ''' Keeps existing marks and pads with Chr(0) or cuts to 33 characters; a null jFlg becomes
        ''' 33 Chr(0).
        ''' </summary>
        Friend Sub Initialize()
            ReDim Preserve jFlg(32)
        End Sub

        ''' <summary>
        ''' FindLastIndex gives -1 when there is no "○", so the result is then 0; otherwise it is
        ''' the highest marked slot. Example: marks at indexes 0 and 2 give 3, even though index 1
        ''' is unmarked.
        ''' </summary>
        Friend Function JFlgCount() As Integer
            Dim lastIndex = Array.FindLastIndex(jFlg, Function(cc As Char) cc = "○"c)
            Return lastIndex + 1
        End Function
        ''' <summary>
        ''' A missing, empty or shorter-than-32 jFlg is replaced with 33 Chr(0). Otherwise every
        ''' index from Maximum to 32 becomes a full-width space, clearing marks for slots above
        ''' Maximum, while indexes below Maximum stay. Example: Maximum = 5 keeps indexes 0 to 4 and
        ''' blanks 5 to 32. A Maximum above 32 changes nothing.
        ''' </summary>
        Friend Sub ConvertMax(ByVal Maximum As Integer)
            If jFlg Is Nothing OrElse New String(jFlg) = "" OrElse jFlg.Length < 32 Then
                ReDim jFlg(32)
            Else
                For iii As Integer = 0 To 32
                    If iii >= Maximum Then
                        jFlg(iii) = "　"c
                    End If
                Next
            End If

        End Sub
        ''' <summary>
        ''' Compares only intC, intR, intL and intT; intG, jFlg and intSQ are ignored. This is an
        ''' overload, not an override, so ArrayList.IndexOf and other Object-based lookups do not
        ''' call it.
        ''' </summary>
        Friend Function Equals(ByVal target As tblCRLT) As Boolean
            If target.intC = intC AndAlso target.intR = intR AndAlso target.intL = intL AndAlso target.intT = intT Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' MemberwiseClone copies the Integer fields. jFlg is then cloned so that marks changed on
        ''' the copy do not show in the source row.
        ''' </summary>
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function Clones() As tblCRLT
            Dim fcrlt As tblCRLT = CType(Me.MemberwiseClone, tblCRLT)
            fcrlt.jFlg = CType(jFlg.Clone, Char())
            Return fcrlt
        End Function
    End Structure
    ''' <summary>
    ''' One lesson record. CRLT rows 1 to intCRLTMAX describe a multi-row lesson and row 0 a
    ''' single-row one. JName, JName1 and JName2 run parallel to CRLT, and the Short arrays are
    ''' indexed by slot 1 to numMAX. The ConcurrentDictionary and HashSet fields are derived data
    ''' rebuilt by S_PrepareForAI or J_PrepareForAI.
    ''' </summary>
    Friend Structure TblAllJYUGYO
        Public lngColor As Integer
        Public intPRTJun As Integer
        Public intNum As Integer
        Public strName As String
        Public strName1 As String
        Public strName2 As String
        Public CannotIn As Boolean
        Public FileState As Integer
        ''' <summary>
        ''' Keyed by slot number (1 to numMAX), holding the distinct class, room, lesson and teacher
        ''' indexes of the rows marked for that slot. GetTblTEIANs looks them up by teianWK.intJnum
        ''' plus an hour offset.
        ''' </summary>
        Public KCCdict As ConcurrentDictionary(Of Short, Integer())
        Public KRRdict As ConcurrentDictionary(Of Short, Integer())
        Public KLLdict As ConcurrentDictionary(Of Short, Integer())
        Public KTTdict As ConcurrentDictionary(Of Short, Integer())

        ''' <summary>
        ''' Keyed by slot, holding the lesson indexes that gintOPTKam triples link to a lesson used
        ''' in that slot. Only slots with at least one link get a key.
        ''' </summary>
        Public KABCdictLL As ConcurrentDictionary(Of Short, HashSet(Of Integer))
        ''' <summary>
        ''' Keyed by intJnum value. Holds the days, 1 to gintDay, that have at least one hour where
        ''' no marked row is blocked; only available days are stored, each with True.
        ''' </summary>
        Public AvailableDays As ConcurrentDictionary(Of Short, ConcurrentDictionary(Of Integer, Boolean))
        ''' <summary>
        ''' Same contents as the K dictionaries but keyed by the slot's intJnum value, so slots that
        ''' share an intJnum share one merged entry.
        ''' </summary>
        Public JCCdict As ConcurrentDictionary(Of Short, Integer())
        Public JRRdict As ConcurrentDictionary(Of Short, Integer())
        Public JLLdict As ConcurrentDictionary(Of Short, Integer())
        Public JTTdict As ConcurrentDictionary(Of Short, Integer())
        ''' <summary>
        ''' Keyed by intJnum value, holding the product of Lesson(...).intNOCount over the lessons
        ''' found for that number.
        ''' </summary>
        Public JOPT_NoCountOrnot As ConcurrentDictionary(Of Short, Integer)
        ''' <summary>
        ''' Slot numbers, not intJnum values, for which no marked row supplied a class, room, lesson
        ''' or teacher.
        ''' </summary>
        Public DisabledJnums As HashSet(Of Short)
        ''' <summary>
        ''' Keyed by room index. Each value is a Short array indexed by slot, counting the rows
        ''' (without groups) or distinct groups (with groups) that use that room in the slot, capped
        ''' at the room's intLEN. GetTblTEIANs reads it as the number of room entries it must
        ''' account for.
        ''' </summary>
        Public DiciRR_Renamed As ConcurrentDictionary(Of Integer, Short())
        ''' <summary>
        ''' Teacher to lessons, teacher to classes and class to lessons, gathered from marked rows.
        ''' DicTTandCC and DicCCandLL are filled differently depending on bolGroupEnabled.
        ''' </summary>
        Public DicTTandLL As ConcurrentDictionary(Of Integer, HashSet(Of Integer))
        Public DicTTandCC As ConcurrentDictionary(Of Integer, HashSet(Of Integer))
        Public DicCCandLL As ConcurrentDictionary(Of Integer, HashSet(Of Integer))
        Public iLock As Integer

        Public iOPT(,) As Integer
        ''' <summary>
        ''' Number of rows in use in CRLT, counting from 1; row 0 is not included.
        ''' </summary>
        Public intCRLTMAX As Integer
        ''' <summary>
        ''' 51 rows, indexes 0 to 50. InsertRange, RemoveRange and RemoveCRLT keep the array length
        ''' unchanged by dropping or appending rows at the end.
        ''' </summary>
        Public CRLT() As tblCRLT
        ''' <summary>
        ''' Row names with the same indexes as CRLT; blank names are sixteen spaces.
        ''' </summary>
        Public JName() As String
        Public JName1() As String
        Public JName2() As String
        Public numMAX As Integer
        ''' <summary>
        ''' Per-slot arrays of 33 entries. Slots use indexes 1 to numMAX, and index 0 is not read by
        ''' the loops here. Several slots may carry the same intJnum, which LenGET counts.
        ''' </summary>
        Public intJnum() As Short
        Public intDnum() As Short
        Public intHnum() As Short
        Public intLenJ() As Short

        ''' <summary>
        ''' Working copies of intDnum and intHnum, refreshed from them at the start of each
        ''' preparation. fLL2NoAfterNoon reads these copies.
        ''' </summary>
        Public WK_Dnum() As Short
        Public WK_Hnum() As Short

        Public intHOPT() As Short
        Public intKnum() As Short
        Public intDifficulty As Integer
        Public intDifficulty2 As Integer
        Public intGroupMax As Short
        ''' <summary>
        ''' Chooses how room counts and class links are derived in S_PrepareForAI: per group when
        ''' True, per row when False.
        ''' </summary>
        Public bolGroupEnabled As Boolean
        Public intPRjnum As Short
        Public intNotUsed2 As Short
        ''' <summary>
        ''' Allocates every array at its working size: iOPT 13 by 17, 51 blank rows, 51
        ''' sixteen-space names per name array and 33-entry slot arrays. The Boolean only picks this
        ''' overload. Dictionary fields stay Nothing until a preparation method runs.
        ''' </summary>
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Sub New(ByVal reNew As Boolean)
            ReDim iOPT(12, 16)
            ReDim CRLT(50)
            CRLT = Array.ConvertAll(CRLT, Function(a) New tblCRLT(True))
            ReDim JName(50)
            ReDim JName1(50)
            ReDim JName2(50)
            ' JName1 and JName2 start with the same string instances as JName. Strings are
            ' immutable, so assigning a new name in one array leaves the others unchanged.
            JName = Array.ConvertAll(JName, Function(str) New String(" "c, 16))
            Array.Copy(JName, JName1, JName.Length)
            Array.Copy(JName, JName2, JName.Length)
            ' ReDim Preserve on a Nothing array allocates 33 zeros, so these lines also work on a
            ' fresh structure.
            ReDim Preserve intJnum(32)
            ReDim Preserve intDnum(32)
            ReDim Preserve intHnum(32)
            ReDim Preserve intHOPT(32)
            ReDim Preserve intKnum(32)
            ReDim Preserve intLenJ(32)
            ReDim Preserve WK_Dnum(32)
            ReDim Preserve WK_Hnum(32)
        End Sub
        ''' <summary>
        ''' Same allocation as the Boolean constructor, after which every row gets its own clone of
        ''' inherit_jflg. Later edits to one row's marks therefore leave the other rows and the
        ''' caller's array alone.
        ''' </summary>
        Friend Sub New(ByVal inherit_jflg As Char())
            ReDim iOPT(12, 16)
            ReDim CRLT(50)
            CRLT = Array.ConvertAll(CRLT, Function(a) New tblCRLT(True))
            ReDim JName(50)
            ReDim JName1(50)
            ReDim JName2(50)
            JName = Array.ConvertAll(JName, Function(str) New String(" "c, 16))
            Array.Copy(JName, JName1, JName.Length)
            Array.Copy(JName, JName2, JName.Length)
            CRLT = Array.ConvertAll(CRLT, Function(wkcrlt As tblCRLT) As tblCRLT
                                              ' An inherit_jflg that is Nothing or shorter than 33
                                              ' characters is ignored, and the rows keep 33
                                              ' Chr(0).
                                              If Not (inherit_jflg Is Nothing OrElse inherit_jflg.Length < 33) Then
                                                  wkcrlt.jFlg = CType(inherit_jflg.Clone(), Char())
                                              End If
                                              Return wkcrlt
                                          End Function
            )
            ReDim Preserve intJnum(32)
            ReDim Preserve intDnum(32)
            ReDim Preserve intHnum(32)
            ReDim Preserve intHOPT(32)
            ReDim Preserve intKnum(32)
            ReDim Preserve intLenJ(32)
            ReDim Preserve WK_Dnum(32)
            ReDim Preserve WK_Hnum(32)
        End Sub
        ''' <summary>
        ''' Replaces every row's jFlg with 33 spaces, removing every "○" mark, so JFlgCount then
        ''' returns 0 for each row. Returns False only when an exception is caught, for example when
        ''' CRLT is Nothing.
        ''' </summary>
        Friend Function DeleteCircle() As Boolean
            Try
                CRLT = Array.ConvertAll(CRLT, Function(wkinside As tblCRLT) As tblCRLT
                                                  wkinside.jFlg = New String(CType("", Char())).PadRight(33).ToCharArray()
                                                  Return wkinside
                                              End Function)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Returns 0 when some other slot already has both a day and an hour in WK_Dnum and WK_Hnum
        ''' and that hour is at or before gintHiruyasumi; otherwise 40. It is also 40 whenever
        ''' numMAX is below 2. Example: jnum = 1, WK_Dnum(2) = 3, WK_Hnum(2) = 2 and gintHiruyasumi
        ''' = 4 give 0; WK_Hnum(2) = 5 gives 40. A slot with day or hour 0 is ignored.
        ''' </summary>
        Friend Function fLL2NoAfterNoon(ByVal jnum As Integer) As Integer
            If numMAX >= 2 Then
                For jjj = 1 To numMAX
                    If jjj <> jnum Then
                        If WK_Dnum(jjj) > 0 AndAlso WK_Hnum(jjj) > 0 Then
                            If WK_Hnum(jjj) <= gintHiruyasumi Then
                                Return 0
                            End If
                        End If
                    End If
                Next
            End If
            Return 40
        End Function
        ''' <summary>
        ''' Derives the per-lesson lookup data from the rows and the shared boards. A first pass
        ''' walks slots and marked rows, filling temporary sets keyed by slot, intJnum, group, class
        ''' and teacher; these become the K and J dictionaries, DiciRR_Renamed, DicCCandLL and
        ''' DicTTandCC. A second pass scans boards and Room, Lesson and Teach options hour by hour
        ''' to fill AvailableDays and CannotIn. A last pass fills KABCdictLL and JOPT_NoCountOrnot.
        ''' Returns True only when intNum is 0 and nothing was built.
        ''' </summary>
        Friend Function S_PrepareForAI() As Boolean
            ' With intNum 0 every derived field keeps whatever it held before.
            If intNum = 0 Then Return True
            Dim bolCannotInOpt As Boolean = False
            ' gint_DayAfterOtherHalf is simply intGroupMax here. intG values on marked rows must
            ' not exceed it, because they index inner Boolean arrays sized by it.
            Dim gint_DayAfterOtherHalf As Short = intGroupMax
            Dim numMAXs As Short = CShort(numMAX)
            Dim di_HashSet As ConcurrentDictionary(Of Integer, HashSet(Of Integer)) = New ConcurrentDictionary(Of Integer, HashSet(Of Integer))
            Dim K2CCList As ConcurrentDictionary(Of Integer, HashSet(Of Integer)) = New ConcurrentDictionary(Of Integer, HashSet(Of Integer))
            Dim T2ClassList As ConcurrentDictionary(Of Integer, HashSet(Of Integer)) = New ConcurrentDictionary(Of Integer, HashSet(Of Integer))
            ReDim Preserve WK_Dnum(32)
            ReDim Preserve WK_Hnum(32)
            ' WK_Dnum and WK_Hnum take fresh copies, so fLL2NoAfterNoon works from the current day
            ' and hour settings. Edits to the working copies do not touch intDnum or intHnum.
            WK_Dnum = CType(intDnum.Clone, Short())
            WK_Hnum = CType(intHnum.Clone, Short())

            Dim dicK2cList As New Dictionary(Of Short, HashSet(Of Integer))
            Dim dicK2rList As New Dictionary(Of Short, HashSet(Of Integer))
            Dim dicK2lList As New Dictionary(Of Short, HashSet(Of Integer))
            Dim dicK2tList As New Dictionary(Of Short, HashSet(Of Integer))

            Dim dicJ2cList As New Dictionary(Of Short, HashSet(Of Integer))
            Dim dicJ2rList As New Dictionary(Of Short, HashSet(Of Integer))
            Dim dicJ2lList As New Dictionary(Of Short, HashSet(Of Integer))
            Dim dicJ2tList As New Dictionary(Of Short, HashSet(Of Integer))

            Me.DisabledJnums = New HashSet(Of Short)
            ' Groups mode only. Maps a room index to a table of numMAX + 1 slots by intGroupMax +
            ' 1 groups, True where a marked row of that group uses the room in that slot.
            Dim hashRenameInRoom = New Dictionary(Of Integer, Boolean()())
            '1～Me.numMAX
            Dim wkGroups(numMAXs)() As Boolean
            wkGroups = Array.ConvertAll(wkGroups, Function(wkinside As Boolean()) New Boolean(gint_DayAfterOtherHalf) {})

            Me.DicTTandLL = New ConcurrentDictionary(Of Integer, HashSet(Of Integer))
            Me.DicCCandLL = New ConcurrentDictionary(Of Integer, HashSet(Of Integer))
            Me.DicTTandCC = New ConcurrentDictionary(Of Integer, HashSet(Of Integer))

            KCCdict = New ConcurrentDictionary(Of Short, Integer())
            KRRdict = New ConcurrentDictionary(Of Short, Integer())
            KLLdict = New ConcurrentDictionary(Of Short, Integer())
            KTTdict = New ConcurrentDictionary(Of Short, Integer())
            JCCdict = New ConcurrentDictionary(Of Short, Integer())
            JRRdict = New ConcurrentDictionary(Of Short, Integer())
            JLLdict = New ConcurrentDictionary(Of Short, Integer())
            JTTdict = New ConcurrentDictionary(Of Short, Integer())
            JOPT_NoCountOrnot = New ConcurrentDictionary(Of Short, Integer)
            CannotIn = False
            ' Without groups, DiciRR_Renamed is filled inside the row loop and so is emptied
            ' first. With groups, it is rebuilt from hashRenameInRoom after the loop.
            If Me.bolGroupEnabled = False Then
                Me.DiciRR_Renamed = New ConcurrentDictionary(Of Integer, Short())
            End If

            For jjj = 1 To Me.numMAX
                ' Example: intJnum(1..3) = 5, 5, 7 gives intLenJ = 2, 2, 1.
                Me.intLenJ(jjj) = CShort(Me.LenGET(Me.intJnum(jjj)))
                For crlti = 1 To Me.intCRLTMAX
                    ' Only rows whose jFlg marks this slot contribute; index jjj - 1 is the slot's
                    ' position in jFlg.
                    If Me.CRLT(crlti).jFlg(jjj - 1) = "○"c Then
                        'CRLT(crlti).intG は ひとつの生徒に対する先生の分け方番号
                        If Me.bolGroupEnabled Then
                            If Not hashRenameInRoom.ContainsKey(CRLT(crlti).intR) Then
                                ' A new room gets its own table. The outer array is cleared and
                                ' refilled with new inner arrays, so an earlier room's stored
                                ' table, a clone sharing the old inner arrays, is not touched.
                                Array.Clear(wkGroups, 0, wkGroups.Length)
                                wkGroups = Array.ConvertAll(wkGroups, Function(wkinside As Boolean()) New Boolean(gint_DayAfterOtherHalf) {})
                                wkGroups(jjj)(CRLT(crlti).intG) = True
                                hashRenameInRoom.Add(CRLT(crlti).intR, CType(wkGroups.Clone, Boolean()()))
                            Else
                                hashRenameInRoom(CRLT(crlti).intR)(jjj)(CRLT(crlti).intG) = True
                            End If
                        Else
                            ' Without groups, rows are counted per room and slot. Example: two
                            ' marked rows with room 3 in slot 2 leave DiciRR_Renamed(3)(2) = 2.
                            Dim ShorGroup(numMAXs) As Short
                            If Not DiciRR_Renamed.ContainsKey(CRLT(crlti).intR) Then
                                Array.Clear(ShorGroup, 0, ShorGroup.Length)
                                DiciRR_Renamed.TryAdd(CRLT(crlti).intR, CType(ShorGroup.Clone, Short()))
                                DiciRR_Renamed(CRLT(crlti).intR)(jjj) += 1S
                            Else
                                DiciRR_Renamed(CRLT(crlti).intR)(jjj) += 1S
                            End If
                        End If

                        ' The K sets are keyed by slot number, so each slot keeps its own class,
                        ' room, lesson and teacher sets even when slots share an intJnum.
                        If dicK2cList.ContainsKey(CShort(jjj)) = True Then
                            dicK2cList(CShort(jjj)).Add(CRLT(crlti).intC)
                        Else
                            dicK2cList.Add(CShort(jjj), New HashSet(Of Integer)({CRLT(crlti).intC}))
                        End If

                        If dicK2rList.ContainsKey(CShort(jjj)) = True Then
                            dicK2rList(CShort(jjj)).Add(CRLT(crlti).intR)
                        Else
                            dicK2rList.Add(CShort(jjj), New HashSet(Of Integer)({CRLT(crlti).intR}))
                        End If
                        If dicK2lList.ContainsKey(CShort(jjj)) = True Then
                            dicK2lList(CShort(jjj)).Add(CRLT(crlti).intL)
                        Else
                            dicK2lList.Add(CShort(jjj), New HashSet(Of Integer)({CRLT(crlti).intL}))
                        End If
                        If dicK2tList.ContainsKey(CShort(jjj)) = True Then
                            dicK2tList(CShort(jjj)).Add(CRLT(crlti).intT)
                        Else
                            dicK2tList.Add(CShort(jjj), New HashSet(Of Integer)({CRLT(crlti).intT}))
                        End If
                        If Me.DicTTandLL.ContainsKey(CRLT(crlti).intT) Then
                            Me.DicTTandLL(CRLT(crlti).intT).Add(CRLT(crlti).intL)
                        Else
                            Me.DicTTandLL.TryAdd(CRLT(crlti).intT, New HashSet(Of Integer)({CRLT(crlti).intL}))
                        End If

                        ' The J sets are keyed by the slot's intJnum, so slots with the same
                        ' number merge into one set.
                        If dicJ2cList.ContainsKey(Me.intJnum(jjj)) = True Then
                            dicJ2cList(Me.intJnum(jjj)).Add(CRLT(crlti).intC)
                        Else
                            dicJ2cList.Add(Me.intJnum(jjj), New HashSet(Of Integer)({CRLT(crlti).intC}))
                        End If
                        If dicJ2rList.ContainsKey(Me.intJnum(jjj)) = True Then
                            dicJ2rList(Me.intJnum(jjj)).Add(CRLT(crlti).intR)
                        Else
                            dicJ2rList.Add(Me.intJnum(jjj), New HashSet(Of Integer)({CRLT(crlti).intR}))
                        End If
                        If dicJ2lList.ContainsKey(Me.intJnum(jjj)) = True Then
                            dicJ2lList(Me.intJnum(jjj)).Add(CRLT(crlti).intL)
                        Else
                            dicJ2lList.Add(Me.intJnum(jjj), New HashSet(Of Integer)({CRLT(crlti).intL}))
                        End If
                        If dicJ2tList.ContainsKey(Me.intJnum(jjj)) = True Then
                            dicJ2tList(Me.intJnum(jjj)).Add(CRLT(crlti).intT)
                        Else
                            dicJ2tList.Add(Me.intJnum(jjj), New HashSet(Of Integer)({CRLT(crlti).intT}))
                        End If

                        ' di_HashSet maps group to lessons, K2CCList maps class to groups and
                        ' T2ClassList maps teacher to groups. They feed DicCCandLL and DicTTandCC
                        ' after the loop.
                        If di_HashSet.ContainsKey(CRLT(crlti).intG) = True Then
                            di_HashSet(CRLT(crlti).intG).Add(CRLT(crlti).intL)
                        Else
                            di_HashSet.TryAdd(CRLT(crlti).intG, New HashSet(Of Integer)({CRLT(crlti).intL}))
                        End If

                        If K2CCList.ContainsKey(CRLT(crlti).intC) = True Then
                            K2CCList(CRLT(crlti).intC).Add(CRLT(crlti).intG)
                        Else
                            K2CCList.TryAdd(CRLT(crlti).intC, New HashSet(Of Integer)({CRLT(crlti).intG}))
                        End If
                        If T2ClassList.ContainsKey(CRLT(crlti).intT) = True Then
                            T2ClassList(CRLT(crlti).intT).Add(CRLT(crlti).intG)
                        Else
                            T2ClassList.TryAdd(CRLT(crlti).intT, New HashSet(Of Integer)({CRLT(crlti).intG}))
                        End If

                        'スケジュール表示で使用
                        If Me.bolGroupEnabled = False Then
                            ' Without groups, teachers link straight to the classes on the same
                            ' row. With groups, DicTTandCC is derived from shared groups after the
                            ' loop.
                            If Me.DicTTandCC.ContainsKey(CRLT(crlti).intT) = True Then
                                Me.DicTTandCC(CRLT(crlti).intT).Add(CRLT(crlti).intC)
                            Else
                                Me.DicTTandCC.TryAdd(CRLT(crlti).intT, New HashSet(Of Integer)({CRLT(crlti).intC}))
                            End If
                        End If
                    End If
                Next crlti

                ' The four J sets are always added together, so testing all four equals testing
                ' one. Because they are keyed by intJnum, a slot with no marked row is still not
                ' disabled when an earlier slot with the same intJnum had one.
                If dicJ2cList.ContainsKey(Me.intJnum(jjj)) = False OrElse
                    dicJ2rList.ContainsKey(Me.intJnum(jjj)) = False OrElse
                    dicJ2lList.ContainsKey(Me.intJnum(jjj)) = False OrElse
                    dicJ2tList.ContainsKey(Me.intJnum(jjj)) = False Then
                    Me.DisabledJnums.Add(CShort(jjj))
                End If
            Next jjj

            ' The sets become arrays in no particular order, since HashSet order is not defined;
            ' code reading these arrays must not rely on position.
            For Each kvp As KeyValuePair(Of Short, HashSet(Of Integer)) In dicK2cList
                KCCdict.TryAdd(kvp.Key, kvp.Value.ToArray())
            Next
            For Each kvp As KeyValuePair(Of Short, HashSet(Of Integer)) In dicK2rList
                KRRdict.TryAdd(kvp.Key, kvp.Value.ToArray())
            Next
            For Each kvp As KeyValuePair(Of Short, HashSet(Of Integer)) In dicK2lList
                KLLdict.TryAdd(kvp.Key, kvp.Value.ToArray())
            Next
            For Each kvp As KeyValuePair(Of Short, HashSet(Of Integer)) In dicK2tList
                KTTdict.TryAdd(kvp.Key, kvp.Value.ToArray())
            Next
            For Each kvp As KeyValuePair(Of Short, HashSet(Of Integer)) In dicJ2cList
                JCCdict.TryAdd(kvp.Key, kvp.Value.ToArray())
            Next
            For Each kvp As KeyValuePair(Of Short, HashSet(Of Integer)) In dicJ2rList
                JRRdict.TryAdd(kvp.Key, kvp.Value.ToArray())
            Next
            For Each kvp As KeyValuePair(Of Short, HashSet(Of Integer)) In dicJ2lList
                JLLdict.TryAdd(kvp.Key, kvp.Value.ToArray())
            Next
            For Each kvp As KeyValuePair(Of Short, HashSet(Of Integer)) In dicJ2tList
                JTTdict.TryAdd(kvp.Key, kvp.Value.ToArray())
            Next

            Dim wkRen(numMAXs) As Short
            If Me.bolGroupEnabled Then
                Me.DiciRR_Renamed = New ConcurrentDictionary(Of Integer, Short())
                ' With groups, a room's count for a slot is the number of distinct groups marked
                ' there. Example: room 4 used by groups 1 and 2 in slot 3 gives
                ' DiciRR_Renamed(4)(3) = 2, however many rows each group has.
                For Each kvp As KeyValuePair(Of Integer, Boolean()()) In hashRenameInRoom
                    Array.Clear(wkRen, 0, wkRen.Length)
                    For id As Integer = 1 To numMAXs
                        Array.ForEach(kvp.Value(id), Sub(wkwkbol As Boolean)
                                                         If wkwkbol Then wkRen(id) += 1S
                                                     End Sub)
                        If wkRen(id) = 0 Then wkRen(id) = 0
                    Next
                    ' wkRen is reused for every room, so a clone is stored.
                    Me.DiciRR_Renamed.TryAdd(kvp.Key, CType(wkRen.Clone(), Short()))
                Next
            Else
                ' Without groups, when JName(0) equals the literal tested here, every count for
                ' every room becomes 1, index 0 included.
                If Me.JName IsNot Nothing AndAlso Me.JName(0) IsNot Nothing AndAlso Me.JName(0) = "ＴＴ(ﾁｰﾑﾃｨｰﾁﾝｸﾞ)" Then
                    For Each kvp As KeyValuePair(Of Integer, Short()) In Me.DiciRR_Renamed
                        Dim warr = CType(kvp.Value.Clone, Short())
                        warr = Array.ConvertAll(warr, Function(wkinside As Short) As Short
                                                          Return 1S
                                                      End Function)

                        ' ConcurrentDictionary allows updates while it is enumerated. The
                        ' comparand is the array currently stored, so the update goes through
                        ' unless another thread replaced it.
                        Me.DiciRR_Renamed.TryUpdate(kvp.Key, CType(warr.Clone(), Short()), kvp.Value)
                    Next
                End If
            End If

            ' Caps each count at the room's intLEN for rooms whose index lies inside Room.
            ' Example: intLEN = 2 turns {0, 3, 1} into {0, 2, 1}. Rooms with an index at or past
            ' Room.Length keep their counts.
            If Me.DiciRR_Renamed IsNot Nothing Then
                For Each kvp As KeyValuePair(Of Integer, Short()) In Me.DiciRR_Renamed
                    If kvp.Key < Room.Length Then
                        Dim warr = CType(kvp.Value.Clone, Short())
                        warr = Array.ConvertAll(warr, Function(wkinside As Short) As Short
                                                          If Room(kvp.Key).intLEN < wkinside Then
                                                              Return CShort(Room(kvp.Key).intLEN)
                                                          Else
                                                              Return wkinside
                                                          End If
                                                      End Function
                                                )
                        Me.DiciRR_Renamed.TryUpdate(kvp.Key, warr, kvp.Value)
                    End If
                Next
            End If

            Dim ckcc As HashSet(Of Integer)
            Dim cctt As HashSet(Of Integer)
            If Me.bolGroupEnabled Then
                ' With groups, a class's lessons are the union of the lessons of every group the
                ' class appears with. A group absent from di_HashSet adds nothing.
                For Each kvp As KeyValuePair(Of Integer, HashSet(Of Integer)) In K2CCList
                    ckcc = kvp.Value
                    Dim ckcckey = kvp.Key
                    If DicCCandLL.ContainsKey(ckcckey) Then
                        For Each iicc In ckcc
                            If di_HashSet.ContainsKey(iicc) Then
                                For Each iPrjkLL In di_HashSet(iicc)
                                    DicCCandLL(ckcckey).Add(iPrjkLL)
                                Next
                            End If
                        Next
                    Else
                        DicCCandLL.TryAdd(ckcckey, New HashSet(Of Integer))
                        For Each iicc In ckcc
                            If di_HashSet.ContainsKey(iicc) Then
                                For Each iPrjkLL In di_HashSet(iicc)
                                    DicCCandLL(ckcckey).Add(iPrjkLL)
                                Next
                            End If
                        Next
                    End If
                Next
                ' Each teacher key gets the classes whose groups share a group with that
                ' teacher's groups.
                For Each kvp As KeyValuePair(Of Integer, HashSet(Of Integer)) In T2ClassList
                    cctt = kvp.Value
                    Dim ckcckey = kvp.Key
                    If DicTTandCC.ContainsKey(ckcckey) Then
                        For Each iicc In K2CCList
                            If iicc.Value.Overlaps(cctt) Then
                                DicTTandCC(ckcckey).Add(iicc.Key)
                            End If
                        Next
                    Else
                        DicTTandCC.TryAdd(ckcckey, New HashSet(Of Integer))
                        For Each iicc In K2CCList
                            If iicc.Value.Overlaps(cctt) Then
                                DicTTandCC(ckcckey).Add(iicc.Key)
                            End If
                        Next
                    End If
                Next
            Else
                ' Without groups, every class gets the same set: every lesson of every group found
                ' on the marked rows.
                For Each kvp As KeyValuePair(Of Integer, HashSet(Of Integer)) In K2CCList
                    ckcc = kvp.Value
                    Dim ckcckey As Integer = kvp.Key
                    If DicCCandLL.ContainsKey(ckcckey) = True Then
                        For Each iicc In di_HashSet.Values
                            For Each iPrjkLL In iicc
                                DicCCandLL(ckcckey).Add(iPrjkLL)
                            Next
                        Next
                    Else
                        DicCCandLL.TryAdd(ckcckey, New HashSet(Of Integer))
                        For Each iicc In di_HashSet.Values
                            For Each iPrjkLL In iicc
                                DicCCandLL(ckcckey).Add(iPrjkLL)
                            Next
                        Next
                    End If
                Next
            End If
            ' A day is available for a slot's intJnum when at least one hour that day passes every
            ' check below for all marked rows. The availability sets are rebuilt from scratch on
            ' each call.
            Me.AvailableDays = New ConcurrentDictionary(Of Short, ConcurrentDictionary(Of Integer, Boolean))
            ' hashJnum has numMAX + 1 entries but is indexed by the intJnum value, so each intJnum
            ' must lie between 0 and numMAX.
            Dim hashJnum(numMAX) As HashSet(Of Short)
            '配列の1～Me.numMAX
            hashJnum = Array.ConvertAll(hashJnum, Function(wkparent As HashSet(Of Short)) New HashSet(Of Short))
            Dim bolGetJKendama As Boolean
            For jjj = 1 To Me.numMAX
                Me.AvailableDays.TryAdd(Me.intJnum(jjj), New ConcurrentDictionary(Of Integer, Boolean))
                For zzzday = 1 To gintDay
                    For zzzhour = 1 To gintHour
                        ' A single failing check blocks the hour. CannotIn is updated in the same
                        ' pass because its checks depend only on the row.
                        bolGetJKendama = True
                        For lllcountall = 1 To Me.intCRLTMAX
                            If Me.CRLT(lllcountall).jFlg(jjj - 1) = "○"c Then
                                ' A class-board entry with a code from 20 to 23 or 40 to 43 blocks
                                ' the hour, and the first such code ends the scan of that cell.
                                If Me.CRLT(lllcountall).intC > 0 AndAlso InClass2020(Me.CRLT(lllcountall).intC).DDHH(zzzday)(zzzhour).intNum(0) > 0 Then
                                    For xxx2num = 1 To InClass2020(Me.CRLT(lllcountall).intC).DDHH(zzzday)(zzzhour).intNum(0)
                                        Select Case InClass2020(CRLT(lllcountall).intC).DDHH(zzzday)(zzzhour).intHOPT(xxx2num)
                                            Case 20, 21, 22, 23
                                                bolGetJKendama = False
                                                Exit For
                                            Case 40, 41, 42, 43
                                                bolGetJKendama = False
                                                Exit For
                                        End Select
                                    Next xxx2num
                                End If

                                ' Room option codes 0, 90 and 99 in iNM for this day and hour
                                ' block it; other codes leave it open.
                                If Me.CRLT(lllcountall).intR > 0 Then
                                    '教室も同様にチェックし部屋が空いていることを追加
                                    Select Case Room(Me.CRLT(lllcountall).intR).iOPT.iNM(zzzday, zzzhour)
                                        Case 0
                                            bolGetJKendama = False
                                        Case 90
                                            bolGetJKendama = False
                                        Case 99
                                            bolGetJKendama = False
                                    End Select
                                Else
                                    ' A marked row without a room sets CannotIn unless gSPFlg2 is
                                    ' nonzero.
                                    If gSPFlg2 = 0 Then
                                        Me.CannotIn = True
                                    End If
                                End If

                                ' Lesson option codes 0, 90, 91 and 99 block the hour.
                                If Me.CRLT(lllcountall).intL > 0 Then
                                    Select Case Lesson(Me.CRLT(lllcountall).intL).iOPT.iNM(zzzday, zzzhour)
                                        Case 0
                                            bolGetJKendama = False
                                        Case 90, 91
                                            bolGetJKendama = False
                                        Case 99
                                            bolGetJKendama = False
                                    End Select
                                End If

                                ' Teacher option codes 0, 90, 91 and 99 block the hour, and so
                                ' does any teacher-board entry coded 20 to 23 or 40 to 43. Unlike
                                ' the class check, this scan does not stop early, but the outcome
                                ' is the same.
                                If Me.CRLT(lllcountall).intT > 0 Then
                                    Select Case Teach(Me.CRLT(lllcountall).intT).iOPT.iNM(zzzday, zzzhour)
                                        Case 0, 90, 91, 99
                                            bolGetJKendama = False
                                    End Select
                                    If InTeach2020(Me.CRLT(lllcountall).intT).DDHH(zzzday)(zzzhour).intNum(0) > 0 Then
                                        For xxx2num = 1 To InTeach2020(Me.CRLT(lllcountall).intT).DDHH(zzzday)(zzzhour).intNum(0)
                                            Select Case InTeach2020(Me.CRLT(lllcountall).intT).DDHH(zzzday)(zzzhour).intHOPT(xxx2num)
                                                Case 20, 21, 22, 23
                                                    bolGetJKendama = False
                                                Case 40, 41, 42, 43
                                                    bolGetJKendama = False
                                            End Select
                                        Next xxx2num
                                    End If
                                Else
                                    ' A marked row without a teacher sets CannotIn unless gSPFlg
                                    ' is nonzero.
                                    If gSPFlg = 0 Then
                                        Me.CannotIn = True
                                    End If
                                End If

                                ' A missing class or lesson on a marked row sets CannotIn, and no
                                ' flag relaxes this.
                                If Me.CRLT(lllcountall).intC = 0 OrElse Me.CRLT(lllcountall).intL = 0 Then
                                    Me.CannotIn = True
                                End If
                            Else
                                ' Rows up to intCRLTMAX that are not marked for this slot are
                                ' still checked for a missing class or lesson.
                                If Me.CRLT(lllcountall).intC = 0 OrElse Me.CRLT(lllcountall).intL = 0 Then
                                    Me.CannotIn = True
                                End If
                            End If
                        Next lllcountall
                        ' The first open hour settles the day, so later hours of that day are not
                        ' scanned.
                        If bolGetJKendama Then
                            hashJnum(CInt(intJnum(jjj))).Add(CShort(zzzday))
                            Exit For
                        End If
                    Next zzzhour
                    If hashJnum(CInt(intJnum(jjj))).Contains(CShort(zzzday)) Then
                        AvailableDays(intJnum(jjj)).TryAdd(zzzday, True)
                    End If
                Next zzzday
            Next jjj

            ' CannotIn ends True when a row check above set it, or when no slot had a marked row,
            ' which leaves all four J dictionaries empty together. Otherwise it stays False from
            ' the reset at the start.
            If CannotIn OrElse JCCdict.Count = 0 OrElse JRRdict.Count = 0 OrElse JLLdict.Count = 0 OrElse JTTdict.Count = 0 Then
                CannotIn = True
            Else
                CannotIn = False
            End If

            ' For each slot, and only when gintABC is nonzero, every gintOPTKam triple whose first
            ' member is positive is compared with the slot's lessons. When a lesson equals one
            ' member, the other positive members are added. Example: triple (4, 7, 0) with slot
            ' lessons {7} gives KABCdictLL(slot) = {4}.
            Me.KABCdictLL = New ConcurrentDictionary(Of Short, HashSet(Of Integer))
            Dim OPTNUM As Integer
            For zzzkknum = 1 To numMAX
                If gintABC <> 0 Then
                    For tempindex = 1 To gintOPTKamMAX
                        If KLLdict.ContainsKey(CShort(zzzkknum)) Then
                            Dim LLarray = Me.KLLdict(CShort(zzzkknum))
                            For ix = 0 To LLarray.Length - 1 Step 1
                                OPTNUM = LLarray(ix)
                                'kamが空なら検索の必要はない
                                If gintOPTKam(1, tempindex) > 0 Then
                                    If gintOPTKam(1, tempindex) = OPTNUM OrElse
                                        gintOPTKam(2, tempindex) = OPTNUM OrElse
                                        gintOPTKam(3, tempindex) = OPTNUM Then

                                        If KABCdictLL.ContainsKey(CShort(zzzkknum)) Then
                                        Else
                                            KABCdictLL.TryAdd(CShort(zzzkknum), New HashSet(Of Integer))
                                        End If
                                    End If

                                    ' The If/ElseIf chain takes the first member that matches, so
                                    ' a lesson equal to two members of one triple is handled as
                                    ' the earlier one.
                                    If gintOPTKam(1, tempindex) = OPTNUM Then
                                        If gintOPTKam(2, tempindex) > 0 Then
                                            KABCdictLL(CShort(zzzkknum)).Add(gintOPTKam(2, tempindex))
                                        End If
                                        If gintOPTKam(3, tempindex) > 0 Then
                                            KABCdictLL(CShort(zzzkknum)).Add(gintOPTKam(3, tempindex))
                                        End If
                                    ElseIf (gintOPTKam(2, tempindex) = OPTNUM) Then
                                        If gintOPTKam(1, tempindex) > 0 Then
                                            KABCdictLL(CShort(zzzkknum)).Add(gintOPTKam(1, tempindex))
                                        End If
                                        If gintOPTKam(3, tempindex) > 0 Then
                                            KABCdictLL(CShort(zzzkknum)).Add(gintOPTKam(3, tempindex))
                                        End If
                                    ElseIf (gintOPTKam(3, tempindex) = OPTNUM) Then
                                        If gintOPTKam(1, tempindex) > 0 Then
                                            KABCdictLL(CShort(zzzkknum)).Add(gintOPTKam(1, tempindex))
                                        End If
                                        If gintOPTKam(2, tempindex) > 0 Then
                                            KABCdictLL(CShort(zzzkknum)).Add(gintOPTKam(2, tempindex))
                                        End If
                                    End If
                                End If
                            Next ix
                        End If
                    Next tempindex
                End If
                ' Multiplies the intNOCount of each lesson found for this slot's intJnum. The loop
                ' runs per slot, so an intJnum shared by two slots multiplies the same lessons in
                ' twice.
                If JLLdict.ContainsKey(intJnum(zzzkknum)) Then
                    Dim warr2 = JLLdict(intJnum(zzzkknum))
                    For wjc = 0 To warr2.Length - 1 Step 1
                        Dim jc = warr2(wjc)
                        If JOPT_NoCountOrnot.ContainsKey(intJnum(zzzkknum)) Then
                            JOPT_NoCountOrnot(intJnum(zzzkknum)) *= Lesson(jc).intNOCount
                        Else
                            JOPT_NoCountOrnot.TryAdd(intJnum(zzzkknum), Lesson(jc).intNOCount)
                        End If
                    Next
                End If
            Next zzzkknum
            ' False here only means preparation ran; the outcome is in CannotIn and the rebuilt
            ' fields.
            Return False
        End Function
        ''' <summary>
        ''' Preparation for a lesson that uses row 0 only. It rebuilds WK_Dnum, WK_Hnum, intLenJ,
        ''' AvailableDays and JOPT_NoCountOrnot with the same hour checks S_PrepareForAI applies,
        ''' here to CRLT(0). It builds no K or J dictionaries and can set CannotIn to True but never
        ''' clears it.
        ''' </summary>
        Friend Sub J_PrepareForAI()
            ReDim Preserve WK_Dnum(32)
            ReDim Preserve WK_Hnum(32)
            WK_Dnum = CType(intDnum.Clone, Short())
            WK_Hnum = CType(intHnum.Clone, Short())
            Me.AvailableDays = New ConcurrentDictionary(Of Short, ConcurrentDictionary(Of Integer, Boolean))
            Dim hashJnum(numMAX) As HashSet(Of Short)
            hashJnum = Array.ConvertAll(hashJnum, Function(wkparent As HashSet(Of Short)) New HashSet(Of Short))
            Me.JOPT_NoCountOrnot = New ConcurrentDictionary(Of Short, Integer)
            Dim bolGetJKendama As Boolean = True
            For jjj = 1 To numMAX
                Me.AvailableDays.TryAdd(intJnum(jjj), New ConcurrentDictionary(Of Integer, Boolean))
                Me.intLenJ(jjj) = CShort(Me.LenGET(Me.intJnum(jjj)))
                For zzzday = 1 To gintDay
                    For zzzhour = 1 To gintHour
                        bolGetJKendama = True
                        ' Same blocking codes as in S_PrepareForAI, applied to row 0's class,
                        ' room, lesson and teacher.
                        If Me.CRLT(0).intC > 0 AndAlso InClass2020(Me.CRLT(0).intC).DDHH(zzzday)(zzzhour).intNum(0) > 0 Then
                            For xxx2num = 1 To InClass2020(Me.CRLT(0).intC).DDHH(zzzday)(zzzhour).intNum(0)
                                Select Case InClass2020(Me.CRLT(0).intC).DDHH(zzzday)(zzzhour).intHOPT(xxx2num)
                                    Case 20, 21, 22, 23
                                        bolGetJKendama = False
                                        Exit For
                                    Case 40, 41, 42, 43
                                        bolGetJKendama = False
                                        Exit For
                                End Select
                            Next xxx2num
                        End If

                        If Me.CRLT(0).intR > 0 Then
                            '教室も同様にチェックし部屋が空いていることを追加
                            Select Case Room(Me.CRLT(0).intR).iOPT.iNM(zzzday, zzzhour)
                                Case 0
                                    bolGetJKendama = False
                                Case 90
                                    bolGetJKendama = False
                                Case 99
                                    bolGetJKendama = False
                            End Select
                        Else
                            If gSPFlg2 = 0 Then
                                Me.CannotIn = True
                            End If
                        End If

                        If Me.CRLT(0).intL > 0 Then
                            Select Case Lesson(Me.CRLT(0).intL).iOPT.iNM(zzzday, zzzhour)
                                Case 0
                                    bolGetJKendama = False
                                Case 90, 91
                                    bolGetJKendama = False
                                Case 99
                                    bolGetJKendama = False
                            End Select
                        End If

                        If Me.CRLT(0).intT > 0 Then
                            Select Case Teach(Me.CRLT(0).intT).iOPT.iNM(zzzday, zzzhour)
                                Case 0, 90, 91, 99
                                    bolGetJKendama = False
                            End Select
                            If InTeach2020(Me.CRLT(0).intT).DDHH(zzzday)(zzzhour).intNum(0) > 0 Then
                                For xxx2num = 1 To InTeach2020(Me.CRLT(0).intT).DDHH(zzzday)(zzzhour).intNum(0)
                                    Select Case InTeach2020(Me.CRLT(0).intT).DDHH(zzzday)(zzzhour).intHOPT(xxx2num)
                                        Case 20, 21, 22, 23
                                            bolGetJKendama = False
                                        Case 40, 41, 42, 43
                                            bolGetJKendama = False
                                    End Select
                                Next xxx2num
                            End If
                        Else
                            If gSPFlg = 0 Then
                                Me.CannotIn = True
                            End If
                        End If
                        ' Checked for every hour scanned; a row 0 without a class or lesson sets
                        ' CannotIn.
                        If Me.CRLT(0).intC = 0 OrElse Me.CRLT(0).intL = 0 Then
                            Me.CannotIn = True
                        End If

                        If bolGetJKendama Then
                            hashJnum(CInt(intJnum(jjj))).Add(CShort(zzzday))
                            Exit For
                        End If
                    Next zzzhour
                    If hashJnum(CInt(intJnum(jjj))).Contains(CShort(zzzday)) Then
                        AvailableDays(intJnum(jjj)).TryAdd(zzzday, True)
                    End If
                Next zzzday
                ' One factor per slot, so slots sharing an intJnum multiply the stored value once
                ' each. Example: two such slots whose row 0 lesson has intNOCount 3 store 9.
                If JOPT_NoCountOrnot.ContainsKey(intJnum(jjj)) Then
                    JOPT_NoCountOrnot(intJnum(jjj)) *= Lesson(Me.CRLT(0).intL).intNOCount
                Else
                    JOPT_NoCountOrnot.TryAdd(intJnum(jjj), Lesson(Me.CRLT(0).intL).intNOCount)
                End If

            Next jjj
        End Sub
        ''' <summary>
        ''' Counts the slots 1 to numMAX whose intJnum equals jnum, using the function name as a
        ''' counter that starts at 0. Example: intJnum(1..4) = 2, 2, 3, 2 and jnum = 2 give 3.
        ''' </summary>
        Friend Function LenGET(ByVal jnum As Short) As Integer
            For xxx = 1 To numMAX
                If intJnum(xxx) = jnum Then
                    LenGET += 1
                End If
            Next xxx
        End Function
        ''' <summary>
        ''' True when the two lessons share a teacher, class or room in any pair of rows. type and
        ''' tbAllType pick row 0 (value 1) or rows 1 to intCRLTMAX (value 2), and each side uses
        ''' its own intCRLTMAX. A value of 0 on both sides also counts as shared.
        ''' </summary>
        Friend Function HasAnyRelationships(ByVal tbAll As TblAllJYUGYO, ByVal [type] As Short, ByVal tbAllType As Short) As Boolean
            Dim i As Integer
            Const SingleJyugyo As Short = 1
            Const MultiJyugyo As Short = 2
            ' A type or tbAllType other than 1 or 2 matches no case, and the function returns
            ' False.
            Select Case [type]
                Case SingleJyugyo
                    Select Case tbAllType
                        Case SingleJyugyo
                            If ((tbAll.CRLT(0).intT = CRLT(0).intT) OrElse (tbAll.CRLT(0).intC = CRLT(0).intC)) OrElse tbAll.CRLT(0).intR = CRLT(0).intR Then
                                Return True
                            End If
                        Case MultiJyugyo
                            For i = 1 To tbAll.intCRLTMAX
                                If ((tbAll.CRLT(i).intT = CRLT(0).intT) OrElse (tbAll.CRLT(i).intC = CRLT(0).intC)) OrElse tbAll.CRLT(i).intR = CRLT(0).intR Then
                                    Return True
                                End If
                            Next i
                    End Select
                Case MultiJyugyo
                    For ii As Integer = 1 To intCRLTMAX
                        Select Case tbAllType
                            Case SingleJyugyo
                                If ((tbAll.CRLT(0).intT = CRLT(ii).intT) OrElse (tbAll.CRLT(0).intC = CRLT(ii).intC)) OrElse tbAll.CRLT(0).intR = CRLT(ii).intR Then
                                    Return True
                                End If
                            Case MultiJyugyo
                                For i = 1 To tbAll.intCRLTMAX
                                    If ((tbAll.CRLT(i).intT = CRLT(ii).intT) OrElse (tbAll.CRLT(i).intC = CRLT(ii).intC)) OrElse tbAll.CRLT(i).intR = CRLT(ii).intR Then
                                        Return True
                                    End If
                                Next i
                        End Select
                    Next ii
            End Select
            Return False
        End Function

        ''' <summary>
        ''' True when some pair of rows shares both class and lesson, choosing rows the same way as
        ''' HasAnyRelationships: 1 uses row 0 and 2 uses rows 1 to intCRLTMAX of that side. Zero
        ''' equals zero here too, so two rows lacking class and lesson count as a match.
        ''' </summary>
        Friend Function HasStrongRelationships(ByVal tbAll As TblAllJYUGYO, ByVal [type] As Short, ByVal tbAllType As Short) As Boolean
            Dim i As Integer
            Const SingleJyugyo As Short = 1
            Const MultiJyugyo As Short = 2
            Select Case [type]
                Case SingleJyugyo
                    Select Case tbAllType
                        Case SingleJyugyo
                            If tbAll.CRLT(0).intC = CRLT(0).intC AndAlso tbAll.CRLT(0).intL = CRLT(0).intL Then
                                Return True
                            End If
                        Case MultiJyugyo
                            For i = 1 To tbAll.intCRLTMAX
                                If tbAll.CRLT(i).intC = CRLT(0).intC AndAlso tbAll.CRLT(i).intL = CRLT(0).intL Then
                                    Return True
                                End If
                            Next i
                    End Select
                Case MultiJyugyo
                    For ii As Integer = 1 To intCRLTMAX
                        Select Case tbAllType
                            Case SingleJyugyo
                                If tbAll.CRLT(0).intC = CRLT(ii).intC AndAlso tbAll.CRLT(0).intL = CRLT(ii).intL Then
                                    Return True
                                End If
                            Case MultiJyugyo
                                For i = 1 To tbAll.intCRLTMAX
                                    If tbAll.CRLT(i).intC = CRLT(ii).intC AndAlso tbAll.CRLT(i).intL = CRLT(ii).intL Then
                                        Return True
                                    End If
                                Next i
                        End Select
                    Next ii
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Collects the distinct placements already on the boards that occupy day DD, hours HH to
        ''' HH + intLEN - 1, for the classes, teachers and rooms this lesson would use. Returns
        ''' Nothing when the span runs past gintHour, when a class or teacher cell's first entry has
        ''' a code GetAt does not know, when a room cannot account for the needed entries, or when
        ''' teianWK itself is among the results. Multi-row lessons read the K dictionaries and
        ''' DiciRR_Renamed, so S_PrepareForAI must run first.
        ''' </summary>
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function GetTblTEIANs(ByVal teianWK As TENAOSI.tblTEIAN, ByVal DD As Integer, ByVal HH As Integer) As TENAOSI.tblTEIAN()
            Dim tempTeian As TENAOSI.tblTEIAN
            Dim ibuf As Integer = teianWK.intLEN
            Dim iBadNo As Short
            Dim ccc As Integer, www As Integer
            Dim iOK As Short

            Dim hashreturn = New ConcurrentDictionary(Of TENAOSI.tblTEIAN, Boolean)

            ' Example: gintHour = 6, HH = 5 and intLEN = 3 need hours 5 to 7, so Nothing is
            ' returned.
            If HH + ibuf - 1 > gintHour Then
                Return Nothing
            End If

            Dim wkB() As Short
            Dim ccLen As Integer
            Dim candidates = New Short(ibuf - 1) {}
            Dim wkHH As Integer, wkIdx As Integer

            ' Any intSJ other than 1 takes the multi-row branch; intSJ 1 uses row 0 directly.
            If teianWK.intSJ <> 1 Then
                For iii = 1 To ibuf
                    wkIdx = iii - 1
                    ' Hour offset wkIdx is checked against slot teianWK.intJnum + wkIdx. Example:
                    ' intJnum 3, intLEN 2 and HH 4 check slot 3 at hour 4 and slot 4 at hour 5.
                    wkHH = HH + wkIdx
                    'クラスの盤面と衝突しない点を調べる
                    If KCCdict.ContainsKey(CShort(teianWK.intJnum + wkIdx)) = True Then
                        For Each ccc In KCCdict(CShort(teianWK.intJnum + wkIdx))
                            With InClass2020(ccc).DDHH(DD)(wkHH)
                                If ccc <> 0 AndAlso .intNum(0) > 0 Then
                                    ' tempTeian is reset for this day and hour, then GetAt fills
                                    ' it from the cell's first entry only. The dictionary keys
                                    ' keep each placement once.
                                    tempTeian.ClearAsInGTT(DD, wkHH)
                                    .GetAt(tempTeian)
                                    ' intSJ -1 means the first entry's code is not one GetAt
                                    ' recognises, and the whole search is abandoned.
                                    If tempTeian.intSJ = -1 Then
                                        Return Nothing
                                    Else
                                        If tempTeian.intNum <> 0 AndAlso Not hashreturn.ContainsKey(tempTeian) Then
                                            hashreturn.TryAdd(tempTeian, True)
                                        End If
                                    End If
                                End If
                            End With
                        Next
                    End If

                    '先生の盤面と衝突しない点を調べる
                    If KTTdict.ContainsKey(CShort(teianWK.intJnum + wkIdx)) = True Then
                        ' Same check against each teacher board.
                        For Each ccc In KTTdict(CShort(teianWK.intJnum + wkIdx))
                            With InTeach2020(ccc).DDHH(DD)(wkHH)
                                If ccc <> 0 AndAlso .intNum(0) > 0 Then
                                    tempTeian.ClearAsInGTT(DD, wkHH)
                                    .GetAt(tempTeian)
                                    If tempTeian.intSJ = -1 Then
                                        Return Nothing
                                    Else
                                        If tempTeian.intNum <> 0 AndAlso Not hashreturn.ContainsKey(tempTeian) Then
                                            hashreturn.TryAdd(tempTeian, True)
                                        End If
                                    End If
                                End If
                            End With
                        Next
                    End If

                    If Me.KRRdict.ContainsKey(CShort(teianWK.intJnum + wkIdx)) = True Then
                        For Each ccc In KRRdict(CShort(teianWK.intJnum + wkIdx))
                            With InRoom2020(ccc).DDHH(DD)(wkHH)
                                ccLen = Room(ccc).intLEN
                                If ccc <> 0 AndAlso .intNum(0) > 0 Then
                                    ' The number of room entries to account for at this slot comes
                                    ' from DiciRR_Renamed. candidates and wkB are the same array,
                                    ' and only index wkIdx is used.
                                    iBadNo = DiciRR_Renamed(ccc)(teianWK.intJnum + wkIdx)
                                    For www = 0 To ibuf - 1
                                        candidates(www) = iBadNo
                                    Next www

                                    wkB = candidates
                                    iOK = 1S
                                    ' Walks room entries from 1. Each empty entry, and each read
                                    ' entry with a lesson number and intSJ 1 or 2, lowers the
                                    ' remaining need by one. A result with intSJ -1, or with no
                                    ' lesson number and intSJ other than 0, only moves on. The
                                    ' loop ends when the need reaches 0, and running past the
                                    ' room's intLEN with need left returns Nothing. Example:
                                    ' intLEN 2 and need 3, with both entries counted, push iOK to
                                    ' 3 and return Nothing.
                                    Do While (.intNum(0) > 0 AndAlso wkB(wkIdx) <> 0)
                                        If iOK > ccLen Then
                                            Return Nothing
                                        End If
                                        If .intNum(iOK) > 0 Then
                                            tempTeian.ClearAsInGTT(DD, wkHH)
                                            ' GetAtRoom may advance TeNumber past entries it
                                            ' skips. iOK is a Short passed to a ByRef Integer, so
                                            ' VB copies the advanced value back into iOK after the
                                            ' call.
                                            .GetAtRoom(iOK, CShort(ccLen), tempTeian)
                                            If tempTeian.intNum <> 0 AndAlso
                                                Not hashreturn.ContainsKey(tempTeian) Then
                                                hashreturn.TryAdd(tempTeian, True)
                                            End If
                                            If tempTeian.intSJ = -1 Then
                                                iOK += 1S
                                            ElseIf tempTeian.intNum <> 0 Then
                                                If tempTeian.intSJ = 1 Then
                                                    '予約との衝突回数が判明する
                                                    wkB(wkIdx) -= 1S
                                                    iOK += 1S
                                                ElseIf tempTeian.intSJ = 2 Then
                                                    wkB(wkIdx) -= 1S
                                                    iOK += 1S
                                                End If
                                            ElseIf tempTeian.intSJ = 0 Then
                                                wkB(wkIdx) -= 1S
                                                iOK += 1S
                                                If iOK > ccLen Then
                                                    If ccLen - iOK >= wkB(wkIdx) Then
                                                        wkB(wkIdx) = 0
                                                    End If
                                                End If
                                            Else
                                                iOK += 1S
                                            End If
                                        Else
                                            ' An entry with no lesson number counts toward the
                                            ' need without its code being read.
                                            wkB(wkIdx) -= 1S
                                            iOK += 1S
                                        End If
                                    Loop
                                End If
                            End With
                        Next
                    End If
                Next
            Else
                ' Single-row lesson: checks row 0's class and teacher cells as above, then row 0's
                ' room with a need of one entry per hour.
                For iii = 1 To ibuf
                    wkIdx = iii - 1
                    wkHH = HH + wkIdx
                    ccc = CRLT(0).intC
                    With InClass2020(ccc).DDHH(DD)(wkHH)
                        If ccc <> 0 AndAlso .intNum(0) > 0 Then
                            tempTeian.ClearAsInGTT(DD, wkHH)
                            .GetAt(tempTeian)
                            If tempTeian.intSJ = -1 Then
                                Return Nothing
                            Else
                                If tempTeian.intNum <> 0 AndAlso Not hashreturn.ContainsKey(tempTeian) Then
                                    hashreturn.TryAdd(tempTeian, True)
                                End If
                            End If
                        End If
                    End With
                    ccc = CRLT(0).intT
                    With InTeach2020(ccc).DDHH(DD)(wkHH)
                        If ccc <> 0 AndAlso .intNum(0) > 0 Then
                            tempTeian.ClearAsInGTT(DD, wkHH)
                            .GetAt(tempTeian)
                            If tempTeian.intSJ = -1 Then
                                Return Nothing
                            Else
                                If tempTeian.intNum <> 0 AndAlso Not hashreturn.ContainsKey(tempTeian) Then
                                    hashreturn.TryAdd(tempTeian, True)
                                End If
                            End If
                        End If
                    End With
                    ccc = CRLT(0).intR
                    For www = 0 To ibuf - 1
                        candidates(www) = 1S
                    Next www
                    wkB = candidates
                    iOK = 1S
                    With InRoom2020(ccc).DDHH(DD)(wkHH)
                        '対応部屋の問題確認
                        If ccc <> 0 AndAlso .intNum(0) > 0 Then
                            ccLen = Room(ccc).intLEN
                            ' Same room walk as in the multi-row branch, starting from a need of
                            ' 1.
                            Do While (.intNum(0) > 0 AndAlso wkB(wkIdx) <> 0)
                                If iOK > ccLen Then
                                    Return Nothing
                                End If
                                If .intNum(iOK) > 0 Then
                                    tempTeian.ClearAsInGTT(DD, wkHH)
                                    .GetAtRoom(iOK, CShort(ccLen), tempTeian)
                                    If tempTeian.intNum <> 0 AndAlso Not hashreturn.ContainsKey(tempTeian) Then
                                        hashreturn.TryAdd(tempTeian, True)
                                    End If
                                    If tempTeian.intSJ = -1 Then
                                        iOK += 1S
                                    ElseIf tempTeian.intNum <> 0 Then
                                        If tempTeian.intSJ = 1S Then
                                            wkB(wkIdx) -= 1S
                                            iOK += 1S
                                        ElseIf tempTeian.intSJ = 2S Then
                                            wkB(wkIdx) -= 1S
                                            iOK += 1S
                                        End If
                                    ElseIf tempTeian.intSJ = 0 Then
                                        wkB(wkIdx) -= 1S
                                        iOK += 1S
                                        If iOK > ccLen Then
                                            If ccLen - iOK >= wkB(wkIdx) Then
                                                wkB(wkIdx) = 0
                                            End If
                                        End If
                                    Else
                                        iOK += 1S
                                    End If
                                Else
                                    wkB(wkIdx) -= 1S
                                    iOK += 1S
                                End If
                            Loop
                        End If
                    End With
                Next
            End If

            If hashreturn.ContainsKey(teianWK) Then
                '授業自身が足跡の場合は表示させない
                Return Nothing
            Else
                ' The return variable is sized to the number of placements and filled from the
                ' keys, whose order ConcurrentDictionary does not define.
                Array.Resize(GetTblTEIANs, hashreturn.Count)
                hashreturn.Keys.CopyTo(GetTblTEIANs, 0)
                GetTblTEIANs = Array.ConvertAll(GetTblTEIANs,
                       Function(tbt As TENAOSI.tblTEIAN) As TENAOSI.tblTEIAN
                           ' Placements found without a length take it from intLenJ at their slot:
                           ' from JUGYO(intNum) when intSJ is 1, otherwise from Sentaku(intNum).
                           If tbt.intSJ = 1S AndAlso tbt.intLEN = 0 Then
                               tbt.intLEN = JUGYO(tbt.intNum).intLenJ(tbt.intJnum)
                           ElseIf tbt.intLEN = 0 Then
                               tbt.intLEN = Sentaku(tbt.intNum).intLenJ(tbt.intJnum)
                           End If
                           Return tbt
                       End Function
                )
            End If
        End Function

        ''' <summary>
        ''' TENAOSI手直し時にのみ利用可能のCRLT登録用InsertRange
        ''' </summary>
        ''' <param name="FromIndex">挿入開始位置を指定</param>
        ''' <param name="JArray">挿入する配列を指定（選択授業は１つの時も配列の１次元目</param>
        ''' <returns>成功すればTrue，失敗すればFalse</returns>
        Friend Function InsertRange(ByVal FromIndex As Short, ByVal JArray As TblAllJYUGYO()) As Boolean

            ' Any exception is caught and the function returns False.
            Try
                ' Only CRLT(0) and the three names of each JArray item are used. Rows are inserted
                ' at FromIndex and as many rows are dropped from the end, so lengths stay
                ' unchanged. With 51 rows and at most 50 used rows allowed, the dropped tail lies
                ' past every used row. Over the limit, a message is shown and False is returned.
                If intCRLTMAX + JArray.Length > 50 Then
                    MsgBox("選択授業は50行までしか登録できません。選択授業の変更を中止します。", , "イデアのＡＩ時間割 2021 Pro 体験版　")
                    Return False
                End If
                ' numMAX is captured for the jFlg trim below.
                Dim jitemcount As Integer = Me.numMAX
                Dim alCrlt As ArrayList = New ArrayList(Me.CRLT)
                Dim stJname As ArrayList = New ArrayList(Me.JName)
                Dim stJname1 As ArrayList = New ArrayList(Me.JName1)
                Dim stJname2 As ArrayList = New ArrayList(Me.JName2)

                ' VB treats "" and Nothing as equal in string comparisons, so both null and empty
                ' names become "".
                Dim arNEWJYUGYO = Array.ConvertAll(JArray, Function(wkinside As TblAllJYUGYO) As TblAllJYUGYO
                                                               If wkinside.strName = Nothing Then
                                                                   wkinside.strName = ""
                                                               End If
                                                               If wkinside.strName1 = Nothing Then
                                                                   wkinside.strName1 = ""
                                                               End If
                                                               If wkinside.strName2 = Nothing Then
                                                                   wkinside.strName2 = ""
                                                               End If
                                                               Return wkinside
                                                           End Function)
                Dim NewNumber As Short = CShort(arNEWJYUGYO.Length)

                ' Filled with row 0 and the three names of each new lesson, in JArray order.
                Dim AltRn As ArrayList = New ArrayList(New tblCRLT(-1) {})
                Dim AltName As ArrayList = New ArrayList(New String(-1) {})
                Dim AltName1 As ArrayList = New ArrayList(New String(-1) {})
                Dim AltName2 As ArrayList = New ArrayList(New String(-1) {})
                Array.ForEach(arNEWJYUGYO, Sub(tbj As TblAllJYUGYO)
                                               AltName.Add(tbj.strName)
                                               AltName1.Add(tbj.strName1)
                                               AltName2.Add(tbj.strName2)
                                               AltRn.Add(tbj.CRLT(0))
                                           End Sub)
                ' The count grows by the number of new rows, which the limit check keeps at 50 or
                ' below.
                Me.intCRLTMAX += arNEWJYUGYO.Length

                alCrlt.InsertRange(FromIndex, AltRn)
                stJname.InsertRange(FromIndex, AltName)
                stJname1.InsertRange(FromIndex, AltName1)
                stJname2.InsertRange(FromIndex, AltName2)

                ' Removing from the end, where the rows were unused padding, restores the original
                ' length of CRLT and each name array.
                alCrlt.RemoveRange(alCrlt.Count - AltRn.Count, AltRn.Count)
                stJname.RemoveRange(stJname.Count - AltName.Count, AltName.Count)
                stJname1.RemoveRange(stJname1.Count - AltName1.Count, AltName1.Count)
                stJname2.RemoveRange(stJname2.Count - AltName2.Count, AltName2.Count)

                CRLT = CType(alCrlt.ToArray(GetType(tblCRLT)), tblCRLT())
                ' When numMAX is positive, every row's jFlg is cut to numMAX characters and padded
                ' with spaces to 33, clearing marks past the lesson's slots. Example: numMAX 3
                ' keeps indexes 0 to 2 and sets 3 to 32 to spaces. jFlg is replaced by a new
                ' array, so the rows it came from keep their marks.
                CRLT = Array.ConvertAll(CRLT, Function(wkcrlt As tblCRLT) As tblCRLT
                                                  If jitemcount > 0 Then
                                                      Array.Resize(wkcrlt.jFlg, jitemcount)
                                                      wkcrlt.jFlg = New String(wkcrlt.jFlg).PadRight(33).ToCharArray()
                                                  End If
                                                  Return wkcrlt
                                              End Function)
                JName = CType(stJname.ToArray(GetType(String)), String())
                JName1 = CType(stJname1.ToArray(GetType(String)), String())
                JName2 = CType(stJname2.ToArray(GetType(String)), String())
                Return True
            Catch ex As Exception
            End Try
            Return False
        End Function

        ''' <summary>
        ''' TENAOSI手直し時にのみ利用可能のCRLT消去用RemoveRange
        ''' </summary>
        ''' <param name="FromIndex">消去開始位置を指定</param>
        ''' <param name="ToIndex">消去終了位置を指定</param>
        ''' <returns>成功すればTrue，失敗すればFalse</returns>
        Friend Function RemoveRange(ByVal FromIndex As Short, ByRef ToIndex As Short) As Boolean
            ' Removes rows FromIndex to ToIndex with their names, appends as many blank rows and
            ' sixteen-space names to keep the length, and lowers intCRLTMAX by the count. ToIndex
            ' is ByRef and clamped to intCRLTMAX, so the caller sees the clamp. Example:
            ' intCRLTMAX 5, FromIndex 2, ToIndex 9 make ToIndex 5, remove four rows and leave
            ' intCRLTMAX 1. Fields are assigned only after every list step succeeds, so a caught
            ' exception returns False with them unchanged.
            Try
                Dim alCrlt As ArrayList = New ArrayList(Me.CRLT)
                Dim stJname As ArrayList = New ArrayList(Me.JName)
                Dim stJname1 As ArrayList = New ArrayList(Me.JName1)
                Dim stJname2 As ArrayList = New ArrayList(Me.JName2)
                If ToIndex > Me.intCRLTMAX Then
                    ToIndex = CShort(Me.intCRLTMAX)
                End If
                Dim NewNumber As Short = CShort(ToIndex - FromIndex) + 1S

                alCrlt.RemoveRange(FromIndex, NewNumber)
                stJname.RemoveRange(FromIndex, NewNumber)
                stJname1.RemoveRange(FromIndex, NewNumber)
                stJname2.RemoveRange(FromIndex, NewNumber)

                ' Blank rows come from the Boolean constructor, so each has a 33-character jFlg.
                alCrlt.AddRange(Array.ConvertAll(New tblCRLT(NewNumber - 1) {}, Function(a As tblCRLT) New tblCRLT(True)))
                stJname.AddRange(Array.ConvertAll(New String(NewNumber - 1) {}, Function(a As String) New String(" "c, 16)))
                stJname1.AddRange(Array.ConvertAll(New String(NewNumber - 1) {}, Function(a As String) New String(" "c, 16)))
                stJname2.AddRange(Array.ConvertAll(New String(NewNumber - 1) {}, Function(a As String) New String(" "c, 16)))
                CRLT = CType(alCrlt.ToArray(GetType(tblCRLT)), tblCRLT())
                JName = CType(stJname.ToArray(GetType(String)), String())
                JName1 = CType(stJname1.ToArray(GetType(String)), String())
                JName2 = CType(stJname2.ToArray(GetType(String)), String())
                intCRLTMAX -= NewNumber

                Return True
            Catch ex As Exception
            End Try
            Return False
        End Function

        ''' <summary>
        ''' Multiplies each row's class, room, lesson and teacher indexes by the matching fields of
        ''' tbCRLT, including row 0 and unused rows. With factors of 0 and 1 this clears chosen
        ''' fields and keeps the rest. Example: a tbCRLT with intR 0 and the others 1 removes the
        ''' room from every row. A Nothing CRLT is initialised instead. Returns -1 on success and 0
        ''' if an exception is caught.
        ''' </summary>
        Friend Function DeadOrAliveCRLT(ByVal tbCRLT As tblCRLT) As SByte
            Try
                If Me.CRLT IsNot Nothing Then
                    Me.CRLT = Array.ConvertAll(Me.CRLT, Function(tcrlt As tblCRLT) As tblCRLT
                                                            tcrlt.intC *= tbCRLT.intC
                                                            tcrlt.intR *= tbCRLT.intR
                                                            tcrlt.intL *= tbCRLT.intL
                                                            tcrlt.intT *= tbCRLT.intT
                                                            Return tcrlt
                                                        End Function
                    )
                Else
                    Call Initialize()
                End If
                Return -1
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Removes every row that shares any nonzero field of tbCRLT (class, lesson, room or
        ''' teacher), appends a blank row and blank names for each so lengths stay the same, and
        ''' lowers intCRLTMAX by the number removed. Returns -2 when nothing matches, the new
        ''' intCRLTMAX on success, and -1 if an exception is caught.
        ''' </summary>
        Friend Function RemoveCRLT(ByVal tbCRLT As tblCRLT) As SByte
            Try
                Dim alCrlt As ArrayList = New ArrayList(Me.CRLT)
                Dim AltRn As ArrayList = New ArrayList(New tblCRLT(-1) {})
                Dim stJname As ArrayList = New ArrayList(Me.JName)
                Dim stJname1 As ArrayList = New ArrayList(Me.JName1)
                Dim stJname2 As ArrayList = New ArrayList(Me.JName2)

                ' All CRLT rows are scanned, row 0 and rows past intCRLTMAX included, and every
                ' match lowers intCRLTMAX.
                Array.ForEach(Me.CRLT, Sub(wkcrlt As tblCRLT)
                                           If (tbCRLT.intC <> 0 AndAlso tbCRLT.intC = wkcrlt.intC) OrElse
                                               (tbCRLT.intL <> 0 AndAlso tbCRLT.intL = wkcrlt.intL) OrElse
                                               (tbCRLT.intR <> 0 AndAlso tbCRLT.intR = wkcrlt.intR) OrElse
                                               (tbCRLT.intT <> 0 AndAlso tbCRLT.intT = wkcrlt.intT) Then
                                               AltRn.Add(wkcrlt)
                                           End If
                                       End Sub)
                If AltRn.Count = 0 Then Return -2

                Array.ForEach(AltRn.ToArray, Sub(wkcrlt As tblCRLT)
                                                 Dim ii As Integer
                                                 ' ArrayList.IndexOf uses Object.Equals, which for
                                                 ' this structure compares every field, jFlg by
                                                 ' reference, rather than the four-field Equals
                                                 ' overload. Since each match was taken from CRLT,
                                                 ' the first row equal in every field is removed.
                                                 ii = alCrlt.IndexOf(wkcrlt)
                                                 alCrlt.RemoveAt(ii)
                                                 ' Each removal appends a blank row and blank names
                                                 ' so the arrays keep their length.
                                                 alCrlt.Add(New tblCRLT(True))
                                                 stJname.RemoveAt(ii)
                                                 stJname.Add("                ")
                                                 stJname1.RemoveAt(ii)
                                                 stJname1.Add("                ")
                                                 stJname2.RemoveAt(ii)
                                                 stJname2.Add("                ")
                                             End Sub)
                CRLT = CType(alCrlt.ToArray(GetType(tblCRLT)), tblCRLT())
                JName = CType(stJname.ToArray(GetType(String)), String())
                JName1 = CType(stJname1.ToArray(GetType(String)), String())
                JName2 = CType(stJname2.ToArray(GetType(String)), String())
                intCRLTMAX -= AltRn.Count
                Return CSByte(intCRLTMAX)
            Catch ex As Exception
            End Try
            Return -1
        End Function

        ''' <summary>
        ''' Brings every array to its working size while keeping its contents: iOPT 13 by 17, 51
        ''' rows and names, 33-entry slot arrays and a 33-character jFlg per row. Unlike the
        ''' constructors, existing names and rows are kept.
        ''' </summary>
        Friend Sub Initialize()
            ReDim Preserve iOPT(12, 16)
            ReDim Preserve CRLT(50)
            ReDim Preserve JName(50)
            ReDim Preserve JName1(50)
            ReDim Preserve JName2(50)

            ' In VB a string compares equal to Nothing when it is null or "", so both become
            ' sixteen spaces.
            Me.JName = Array.ConvertAll(JName, Function(strs As String)
                                                   If strs = Nothing Then
                                                       strs = "                "
                                                   End If
                                                   Return strs
                                               End Function)
            Me.JName1 = Array.ConvertAll(JName1, Function(strs As String)
                                                     If strs = Nothing Then
                                                         strs = "                "
                                                     End If
                                                     Return strs
                                                 End Function)
            Me.JName2 = Array.ConvertAll(JName2, Function(strs As String)
                                                     If strs = Nothing Then
                                                         strs = "                "
                                                     End If
                                                     Return strs
                                                 End Function)

            ReDim Preserve intJnum(32)
            ReDim Preserve intDnum(32)
            ReDim Preserve intHnum(32)
            ReDim Preserve intHOPT(32)
            ReDim Preserve intKnum(32)
            ReDim Preserve intLenJ(32)
            ReDim Preserve WK_Dnum(32)
            ReDim Preserve WK_Hnum(32)
            ' The Byte counter covers rows 0 to 50, matching the length set above.
            For kkk As Byte = 0 To 50
                ReDim Preserve Me.CRLT(kkk).jFlg(32)
            Next
        End Sub
        ''' <summary>
        ''' Copies the structure, then clones iOPT, CRLT (each row through tblCRLT.Clones), the name
        ''' arrays and the slot arrays. The dictionary and HashSet fields are not cloned, so the
        ''' copy and the source share AvailableDays, the K and J dictionaries and the rest until one
        ''' side rebuilds them.
        ''' </summary>
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function Clones() As TblAllJYUGYO
            Dim fjyugyo As TblAllJYUGYO = CType(Me.MemberwiseClone, TblAllJYUGYO)
            fjyugyo.iOPT = CType(iOPT.Clone(), Integer(,))
            fjyugyo.CRLT = Array.ConvertAll(CRLT, Function(fcrlt As tblCRLT) fcrlt.Clones())
            fjyugyo.JName = CType(JName.Clone, String())
            fjyugyo.JName1 = CType(JName1.Clone, String())
            fjyugyo.JName2 = CType(JName2.Clone, String())
            fjyugyo.intJnum = CType(intJnum.Clone, Short())
            fjyugyo.intLenJ = CType(intLenJ.Clone, Short())
            fjyugyo.intDnum = CType(intDnum.Clone, Short())
            fjyugyo.intHnum = CType(intHnum.Clone, Short())
            fjyugyo.WK_Dnum = CType(WK_Dnum.Clone, Short())
            fjyugyo.WK_Hnum = CType(WK_Hnum.Clone, Short())
            fjyugyo.intHOPT = CType(intHOPT.Clone, Short())
            fjyugyo.intKnum = CType(intKnum.Clone, Short())
            Return fjyugyo
        End Function
        ''' <summary>
        ''' Turns rows FromIndex to ToIndex into separate single-row lessons. Each gets its row
        ''' cloned into CRLT(0), the same numMAX, slots 1 to numMAX numbered to themselves with
        ''' intHOPT 10, and the row's three names. FromIndex is ByRef, and 0 is raised to 1 before
        ''' the size is taken. Examples: 0 to 3 gives three lessons from rows 1 to 3; 0 to 0 gives
        ''' an empty array; ToIndex below FromIndex gives Nothing.
        ''' </summary>
        Friend Function ConvertToJyugyo(ByRef FromIndex As Short, ByVal ToIndex As Short) As TblAllJYUGYO()
            Dim ii As Short
            If CShort(ToIndex - FromIndex) < 0 Then
                Return Nothing
            Else
                If FromIndex = 0 Then FromIndex = 1
                ReDim ConvertToJyugyo(CShort(ToIndex - FromIndex))
                ConvertToJyugyo = Array.ConvertAll(ConvertToJyugyo, Function(wkperent As TblAllJYUGYO) New TblAllJYUGYO(True))
                ' wkJyugyo refers to the same array as the return value, so writes through its
                ' elements' CRLT arrays land in the returned lessons.
                Dim wkJyugyo As TblAllJYUGYO() = ConvertToJyugyo
                For iiirr1 As Short = FromIndex To ToIndex
                    wkJyugyo(ii).CRLT(0) = CRLT(iiirr1).Clones()
                    wkJyugyo(ii).numMAX = Me.numMAX
                    For iiirr2 As Short = 1S To CShort(Me.numMAX)
                        wkJyugyo(ii).intHOPT(iiirr2) = 10
                        wkJyugyo(ii).intJnum(iiirr2) = iiirr2
                        wkJyugyo(ii).intKnum(iiirr2) = iiirr2
                    Next iiirr2
                    wkJyugyo(ii).strName = Me.JName(iiirr1)
                    wkJyugyo(ii).strName1 = Me.JName1(iiirr1)
                    wkJyugyo(ii).strName2 = Me.JName2(iiirr1)
                    ii += 1S
                Next
            End If

        End Function

        ''' <summary>
        ''' Writes JArray items back as rows starting at FromIndex, with values of 0 or less
        ''' becoming 1. Row i gets a clone of the item's CRLT(0) with intG 1 and the item's three
        ''' names. intGroupMax is raised to 1 when below, and intCRLTMAX is raised to cover the last
        ''' row written but never lowered.
        ''' </summary>
        Friend Sub ConvertFromJyugyo(ByRef JArray As TblAllJYUGYO(), FromIndex As Integer)
            If FromIndex > 0 Then
            Else
                FromIndex = 1
            End If
            Dim i As Short = CShort(FromIndex)
            For Each tbAll As TblAllJYUGYO In JArray
                Me.JName(i) = tbAll.strName
                Me.JName1(i) = tbAll.strName1
                Me.JName2(i) = tbAll.strName2
                ' tbAll is a copy of the structure but shares its CRLT array with the JArray item,
                ' so this also sets intG to 1 in the caller's lesson.
                tbAll.CRLT(0).intG = 1
                Me.CRLT(i) = tbAll.CRLT(0).Clones()
                i += 1S
            Next
            If intGroupMax <= 0 Then intGroupMax = 1
            If intCRLTMAX < FromIndex + JArray.Length - 1 Then intCRLTMAX = FromIndex + JArray.Length - 1
        End Sub

    End Structure

    ''' <summary>
    ''' One day-and-hour cell of a board. intNum(0) holds the number of entries, and entries 1 to
    ''' intNum(0) are spread over intNum, intKnum, intJnum and intHOPT at the same index. intHOPT
    ''' codes 10 to 13 and 30 to 33 read as intSJ 1 and 2, while 20 to 23 and 40 to 43 make HOPTsafe
    ''' fail and block an hour in the preparation methods.
    ''' </summary>
    Friend Structure tblINDH2020
        Public intNum() As Short
        Public intKnum() As Short
        Public intJnum() As Short
        Public intHOPT() As Short
        Public IntNumS As Short
        Public iBADCount As Byte
        Public iBadFLG1 As Byte
        Public iBadFLG2 As Byte
        Public iBadFLG3 As Byte
        Public iBadFLG4 As Byte
        Public iBadFLG5 As Byte
        ''' <summary>
        ''' Zeroes the four arrays, the count included, and the iBAD fields; IntNumS is left as it
        ''' is.
        ''' </summary>
        Friend Sub ClearAll()
            Array.Clear(intNum, 0, intNum.Length)
            Array.Clear(intKnum, 0, intKnum.Length)
            Array.Clear(intJnum, 0, intJnum.Length)
            Array.Clear(intHOPT, 0, intHOPT.Length)
            Me.iBADCount = 0
            Me.iBadFLG1 = 0
            Me.iBadFLG2 = 0
            Me.iBadFLG3 = 0
            Me.iBadFLG4 = 0
            Me.iBadFLG5 = 0
        End Sub
        ''' <summary>
        ''' 21 entries per array: for intNum, index 0 holds the count and indexes 1 to 20 the
        ''' entries. The Boolean only picks this overload.
        ''' </summary>
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Sub New(ByVal reNew As Boolean)
            ReDim intNum(20)
            ReDim intKnum(20)
            ReDim intJnum(20)
            ReDim intHOPT(20)
        End Sub

        ''' <summary>コマの履歴を削除して詰める</summary>
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Sub OutKoma(ByVal sno As Integer, ByVal jnum As Short, ByVal hpt As Short)
            ' Removes every entry of lesson sno at slot jnum whose code is in the range chosen by
            ' hpt (2: above 29, 1: below 29), then shifts later entries left. zzzJ marks the first
            ' freed index and moves forward as entries are copied into it. Example: entries A, B,
            ' C with B removed put C at index 2, zero index 3 and leave a count of 2. A code of
            ' exactly 29 never matches, and other hpt values remove nothing.
            Dim zzzI As Short, zzzJ As Short
            For zzzI = 1 To intNum(0)
                If intNum(zzzI) = sno AndAlso intJnum(zzzI) = jnum AndAlso ((hpt = 2 AndAlso intHOPT(zzzI) > 29) OrElse (hpt = 1 AndAlso intHOPT(zzzI) < 29)) Then
                    intNum(zzzI) = 0 : intKnum(zzzI) = 0 : intJnum(zzzI) = 0 : intHOPT(zzzI) = 0
                    If zzzJ = 0 Then zzzJ = zzzI
                ElseIf zzzJ > 0 Then
                    intNum(zzzJ) = intNum(zzzI) : intKnum(zzzJ) = intKnum(zzzI) : intJnum(zzzJ) = intJnum(zzzI) : intHOPT(zzzJ) = intHOPT(zzzI)
                    zzzJ += 1S
                    intNum(zzzI) = 0 : intKnum(zzzI) = 0 : intJnum(zzzI) = 0 : intHOPT(zzzI) = 0
                End If
            Next zzzI
            ' The new count is the last nonzero index of intNum. Index 0 still holds the old count
            ' and is nonzero, so an emptied cell gives 0.
            zzzJ = CShort(Array.FindLastIndex(intNum, Function(iii As Short) iii <> 0))
            If zzzJ < 0 Then zzzJ = 0S
            intNum(0) = zzzJ
        End Sub
        ''' <summary>このコマの定数取得</summary>
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Sub GetAt(ByRef TeintWK As TENAOSI.tblTEIAN)
            ' Only entry 1 is read. Codes 10 and 11 give intSJ 1 and codes 30 and 31 give intSJ 2,
            ' with intLEN set to 1 for 10 and 30 only, and all four then copy intNum, intKnum and
            ' intJnum. Any other code, 0 included, gives intSJ -1 and copies nothing.
            Select Case intHOPT(1)
                Case 10
                    TeintWK.intSJ = 1 : TeintWK.intLEN = 1
                Case 11
                    TeintWK.intSJ = 1
                Case 30
                    TeintWK.intSJ = 2 : TeintWK.intLEN = 1
                Case 31
                    TeintWK.intSJ = 2
                Case 12
                    TeintWK.intSJ = 1S
                    TeintWK.intNum = Me.intNum(1)
                    TeintWK.intKnum = Me.intKnum(1)
                    TeintWK.intJnum = Me.intJnum(1)
                    Dim wkJnum As Short = TeintWK.intJnum
                    ' Codes 12, 13, 32 and 33 also move intSHH back by intKnum - intJnum and then
                    ' set intKnum to intJnum. Example: intKnum 4, intJnum 2 and intSHH 5 leave
                    ' intSHH 3 and intKnum 2.
                    TeintWK.intSHH -= CShort(TeintWK.intKnum - wkJnum)
                    TeintWK.intKnum = wkJnum
                    Exit Sub
                Case 13
                    TeintWK.intSJ = 1S
                    TeintWK.intNum = Me.intNum(1)
                    TeintWK.intKnum = Me.intKnum(1)
                    TeintWK.intJnum = Me.intJnum(1)
                    Dim wkJnum As Short = TeintWK.intJnum
                    TeintWK.intSHH -= CShort(TeintWK.intKnum - wkJnum)
                    TeintWK.intKnum = wkJnum
                    Exit Sub
                Case 32
                    TeintWK.intSJ = 2S
                    TeintWK.intNum = Me.intNum(1)
                    TeintWK.intKnum = Me.intKnum(1)
                    TeintWK.intJnum = Me.intJnum(1)
                    Dim wkJnum As Short = TeintWK.intJnum
                    TeintWK.intSHH -= CShort(TeintWK.intKnum - wkJnum)
                    TeintWK.intKnum = wkJnum
                    Exit Sub
                Case 33
                    TeintWK.intSJ = 2S
                    TeintWK.intNum = Me.intNum(1)
                    TeintWK.intKnum = Me.intKnum(1)
                    TeintWK.intJnum = Me.intJnum(1)
                    Dim wkJnum As Short = TeintWK.intJnum
                    TeintWK.intSHH -= CShort(TeintWK.intKnum - wkJnum)
                    TeintWK.intKnum = wkJnum
                    Exit Sub
                Case Else
                    TeintWK.intSJ = -1S
                    Exit Sub
            End Select
            TeintWK.intNum = Me.intNum(1)
            TeintWK.intKnum = Me.intKnum(1)
            TeintWK.intJnum = Me.intJnum(1)
        End Sub
        ''' <summary>教室のコマ情報の取得</summary>
        ''' <param name="TeNumber">検索を始めるコマの番号</param>
        ''' <param name="Length">教室の長さ</param>
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Sub GetAtRoom(ByRef TeNumber As Integer, ByVal Length As Short, ByRef TeintWK As TENAOSI.tblTEIAN)
            ' Scans from TeNumber forward; TeNumber is ByRef, so the caller sees where the scan
            ' stopped. Code 0 ends the scan with TeintWK untouched. Codes 10, 11, 30 and 31 set
            ' intSJ (intLEN 1 for 10 and 30) and copy the entry at TeNumber, and codes 12, 13, 32
            ' and 33 behave as in GetAt. Other codes move on, and give intSJ -1 once TeNumber has
            ' reached Length. Example: codes 20, 10 from TeNumber 1 with Length 3 stop at 2 and
            ' copy entry 2.
            Do
                Select Case intHOPT(TeNumber)
                    Case 0
                        Exit Sub
                    Case 10
                        TeintWK.intSJ = 1S : TeintWK.intLEN = 1
                        Exit Do
                    Case 11
                        TeintWK.intSJ = 1S
                        Exit Do
                    Case 30
                        TeintWK.intLEN = 1 : TeintWK.intSJ = 2S
                        Exit Do
                    Case 31
                        TeintWK.intSJ = 2S
                        Exit Do
                    Case 12
                        TeintWK.intSJ = 1S
                        TeintWK.intNum = Me.intNum(TeNumber)
                        TeintWK.intKnum = Me.intKnum(TeNumber)
                        TeintWK.intJnum = Me.intJnum(TeNumber)
                        Dim wkJnum As Short = TeintWK.intJnum
                        TeintWK.intSHH -= CShort(TeintWK.intKnum - wkJnum)
                        TeintWK.intKnum = wkJnum
                        Exit Sub
                    Case 13
                        TeintWK.intSJ = 1S
                        TeintWK.intNum = Me.intNum(TeNumber)
                        TeintWK.intKnum = Me.intKnum(TeNumber)
                        TeintWK.intJnum = Me.intJnum(TeNumber)
                        Dim wkJnum As Short = TeintWK.intJnum
                        TeintWK.intSHH -= CShort(TeintWK.intKnum - wkJnum)
                        TeintWK.intKnum = wkJnum
                        Exit Sub
                    Case 32
                        TeintWK.intSJ = 2S
                        TeintWK.intNum = Me.intNum(TeNumber)
                        TeintWK.intKnum = Me.intKnum(TeNumber)
                        TeintWK.intJnum = Me.intJnum(TeNumber)
                        Dim wkJnum As Short = TeintWK.intJnum
                        TeintWK.intSHH -= CShort(TeintWK.intKnum - wkJnum)
                        TeintWK.intKnum = wkJnum
                        Exit Sub
                    Case 33
                        TeintWK.intSJ = 2S
                        TeintWK.intNum = Me.intNum(TeNumber)
                        TeintWK.intKnum = Me.intKnum(TeNumber)
                        TeintWK.intJnum = Me.intJnum(TeNumber)
                        Dim wkJnum As Short = TeintWK.intJnum
                        TeintWK.intSHH -= CShort(TeintWK.intKnum - wkJnum)
                        TeintWK.intKnum = wkJnum
                        Exit Sub
                    Case Else
                        If TeNumber >= Length Then
                            TeintWK.intSJ = -1S
                            Exit Sub
                        End If
                End Select
                TeNumber += 1
            Loop
            TeintWK.intNum = Me.intNum(TeNumber)
            TeintWK.intKnum = Me.intKnum(TeNumber)
            TeintWK.intJnum = Me.intJnum(TeNumber)
        End Sub
        ''' <summary>HOPTの数を調べる</summary>
        ''' <returns>調べた結果のHOPTの数(1～2)</returns>
        Friend Function HOPTkinds(ByVal TeNumber As Integer) As Short
            ' Codes 0 and 10 to 13 count as kind 1 and 30 to 33 as kind 2. Any other code leaves
            ' the Short return at its default, 0, which equals neither intSJ 1 nor 2 in
            ' tblTEIANfind.
            If Me.intHOPT(TeNumber) = 0 OrElse (Me.intHOPT(TeNumber) >= 10 AndAlso Me.intHOPT(TeNumber) <= 13) Then
                Return 1S
            ElseIf Me.intHOPT(TeNumber) >= 30 AndAlso Me.intHOPT(TeNumber) <= 33 Then
                Return 2S
            Else

            End If
        End Function
        Friend Function JnumFind(num() As Short, Optional ByRef i As Integer = 0) As Boolean
            ' Finds the last index of intJnum, 0 included, whose value appears anywhere in num,
            ' element 0 of num included, and returns True when that index is above 0. i receives
            ' the index, or -1 when none matches. Example: intJnum 0, 3, 5, 3 and num {3} give i =
            ' 3 and True. A 0 in num also matches unused trailing entries.
            i = Array.FindLastIndex(intJnum, Function(ii As Integer) As Boolean
                                                 Return Array.Exists(num, Function(iii As Short) iii = ii)
                                             End Function)
            If i <> 0 AndAlso i > 0 Then
                Return True
            Else
                Return False
            End If
        End Function
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function JnumFind(ByVal num As Integer, Optional ByRef i As Integer = 0) As Boolean
            ' Returns the first index from 1 whose intJnum equals num, writing i only when found.
            ' The scan covers the whole array, not only the counted entries.
            For iii = 1 To intJnum.Length - 1
                If Me.intJnum(iii) = num Then
                    i = iii
                    Return True
                End If
            Next
            Return False
        End Function
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function HOPTFind(ByVal num As Integer, Optional ByRef i As Integer = 0) As Boolean
            ' Same first-match search over the intHOPT codes.
            For iii = 1 To intHOPT.Length - 1
                If intHOPT(iii) = num Then
                    i = iii
                    Return True
                End If
            Next
            Return False
        End Function
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function HOPTsafe() As Boolean
            ' False when any element, index 0 and entries past the count included, holds a code
            ' from 20 to 23 or 40 to 43; every other value passes.
            Return Array.TrueForAll(intHOPT, Function(hpt As Short) As Boolean
                                                 Select Case hpt
                                                     Case 0, 10, 11, 12, 13, 30, 31, 32, 33
                                                         Return True
                                                     Case 20, 21, 22, 23, 40, 41, 42, 43
                                                         Return False
                                                 End Select
                                                 Return True
                                             End Function
            )
        End Function
        ''' <summary>
        ''' Counts acceptable codes (0, 10 to 13, 30 to 33) among entries 1 to Len, treating Len of
        ''' 0 or below as 1. Returns True once the count reaches needCount, or when Len is 1 and the
        ''' first entry is acceptable. A Len above 20 returns False without scanning. Example: Len
        ''' 3, needCount 2 and codes 20, 10, 0 reach the count at entry 3.
        ''' </summary>
        Friend Function HOPTsafeRoom(Len As Integer, needCount As Integer) As Boolean
            Dim okCount As Integer
            Dim wkLen As Integer = Len
            If wkLen <= intHOPT.Length - 1 Then
                If wkLen <= 0 Then
                    wkLen = 1
                End If
                For iiii = 1 To wkLen
                    Select Case intHOPT(iiii)
                        Case 0, 10, 11, 12, 13, 30, 31, 32, 33
                            okCount += 1
                    End Select
                    If okCount >= needCount OrElse (Len = 1 AndAlso okCount = 1) Then
                        Return True
                    End If
                Next iiii
            End If
            Return False
        End Function
        Friend Function HOPTsafe(ByRef LIndex As Integer) As Boolean
            ' LIndex receives the last index holding a nonzero code, or -1 when there is none. The
            ' result is the same test as HOPTsafe().
            LIndex = Array.FindLastIndex(intHOPT, Function(hpt As Short) hpt <> 0)
            Return Array.TrueForAll(intHOPT, Function(hpt As Short) As Boolean
                                                 Select Case hpt
                                                     Case 0, 10, 11, 12, 13, 30, 31, 32, 33
                                                         Return True
                                                     Case 20, 21, 22, 23, 40, 41, 42, 43
                                                         Return False
                                                 End Select
                                                 Return True
                                             End Function
            )
        End Function
        ''' <summary>NUMに完全一致があるときはtrueリターン</summary>
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function INumFind(ByVal num As Short) As Boolean
            ' True when num is positive, the cell has entries and num appears at any index from 1
            ' to 20, past the count included.
            If num > 0 AndAlso intNum(0) > 0 Then
                For iii = 1 To intNum.Length - 1
                    If intNum(iii) = num Then
                        Return True
                    End If
                Next iii
            End If
            Return False
        End Function
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function INumJnumFind(ByVal inum As Short, ByVal jnum As Short) As Boolean
            If inum > 0 AndAlso intNum(0) > 0 Then
                ' Only the last occurrence of inum is checked. Example: entries for lesson 7 at
                ' slots 2 and then 4 give True for jnum 4 and False for jnum 2.
                Dim iii As Integer = Array.LastIndexOf(intNum, inum)
                If iii > 0 Then

                    Return (intJnum(iii) = jnum)
                End If
            End If
            Return False
        End Function

        Friend Function INumARFind(ByVal ARnum() As Short) As Boolean
            Dim IntNumWk As Short() = CType(intNum.Clone, Short())
            Dim bolTF As Boolean = False
            Dim iiCount As Short = 0
            Dim iCount2 As Short = 0
            Array.ForEach(Of Short)(IntNumWk, Sub(EEE As Short)
                                                  ' True when a positive entry from 1 to intNum(0)
                                                  ' equals one of ARnum(1) to ARnum(ARnum(0)), so
                                                  ' ARnum uses the same count-in-element-0 layout. The
                                                  ' counters skip element 0 of each array, and bolTF
                                                  ' stops further matching once set.
                                                  If iiCount > 0 AndAlso bolTF = False AndAlso iiCount <= IntNumWk(0) AndAlso EEE > 0 Then
                                                      iCount2 = 0
                                                      Array.ForEach(Of Short)(ARnum, Sub(EEE2 As Short)
                                                                                         If iCount2 > 0 AndAlso bolTF = False AndAlso
                                                                                            iCount2 <= ARnum(0) Then
                                                                                             If EEE = EEE2 Then
                                                                                                 bolTF = True
                                                                                             End If
                                                                                         End If
                                                                                         iCount2 += 1S
                                                                                     End Sub)
                                                  End If
                                                  iiCount += 1S
                                              End Sub
            )
            Return bolTF
        End Function
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function tblTEIANfind(ByVal tbt As TENAOSI.tblTEIAN) As Boolean
            ' True when a counted entry has the placement's lesson number and slot and a HOPTkinds
            ' equal to its intSJ; entries with code 0 count as kind 1.
            For iii = 1 To intNum(0)
                If intNum(iii) = tbt.intNum AndAlso
                   HOPTkinds(iii) = tbt.intSJ AndAlso
                   intJnum(iii) = tbt.intJnum Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Keeps contents and brings each array to 21 entries; a null array becomes 21 zeros.
        ''' </summary>
        Friend Sub Initialize()
            ReDim Preserve intNum(20)
            ReDim Preserve intKnum(20)
            ReDim Preserve intJnum(20) : ReDim Preserve intHOPT(20)
        End Sub
        ''' <summary>
        ''' Copies the counters and flags, then clones the four arrays so the copy's entries are
        ''' separate from the source.
        ''' </summary>
        Friend Function Clones() As tblINDH2020
            Dim findh As tblINDH2020 = CType(Me.MemberwiseClone, tblINDH2020)
            findh.intNum = CType(intNum.Clone, Short())
            findh.intKnum = CType(intKnum.Clone, Short())
            findh.intJnum = CType(intJnum.Clone, Short())
            findh.intHOPT = CType(intHOPT.Clone, Short())
            Return findh
        End Function
    End Structure

    ''' <summary>
    ''' One board: DDHH(day)(hour), with days 0 to gintDay and hours 0 to gintHour, each a
    ''' tblINDH2020 cell. Sizes follow gintDay and gintHour at the time the board is built or
    ''' initialised, so a board keeps its old size after those values change until Initialize runs.
    ''' </summary>
    Friend Structure TblIN2020
        Public DDHH As tblINDH2020()()
        '曜日,Arrayのインデックス
        '時限,Array内のtblINDH2020の中
        Friend Sub New(ByVal reNew As Boolean)
            ' Each day's array is created by Array.Resize on the lambda parameter and filled with
            ' new 21-entry cells. The Boolean only picks this overload.
            ReDim DDHH(gintDay)
            DDHH = Array.ConvertAll(DDHH, Function(wkar As tblINDH2020()) As tblINDH2020()
                                              Array.Resize(wkar, gintHour + 1)
                                              Return Array.ConvertAll(wkar, Function(a As tblINDH2020) New tblINDH2020(True))
                                          End Function
            )
        End Sub

        ''' <summary>
        ''' Resizes days and hours while keeping existing cells, and completes each cell's arrays.
        ''' gintDay and gintHour must fit in a Byte for these loops.
        ''' </summary>
        Friend Sub Initialize()
            Array.Resize(DDHH, gintDay + 1)
            For idd As Byte = 0 To CByte(gintDay)
                Array.Resize(DDHH(idd), gintHour + 1)
                For ihh As Byte = 0 To CByte(gintHour)
                    DDHH(idd)(ihh).Initialize()
                Next
            Next
        End Sub

        ''' <summary>
        ''' Starts from a fresh board at the current size and clones each cell that also exists in
        ''' the source. Cells the source lacks stay empty, and source cells beyond the current size
        ''' are dropped.
        ''' </summary>
        Friend Function Clones() As TblIN2020
            Dim fin20 = New TblIN2020(True)
            For idd As Byte = 0 To CByte(gintDay)
                If DDHH IsNot Nothing AndAlso Not (idd > DDHH.Length - 1) Then
                    For ihh As Byte = 0 To CByte(gintHour)
                        If Not (ihh > DDHH(idd).Length - 1) Then
                            fin20.DDHH(idd)(ihh) = DDHH(idd)(ihh).Clones()
                        End If
                    Next
                End If
            Next
            Return fin20
        End Function

        ''' <summary>
        ''' Adds to intLEN, without resetting it, one for each consecutive hour from intSHH on day
        ''' intSDD whose cell holds the placement. It stops at the first hour that does not, or at
        ''' gintHour. Example: the placement found at hours 2 and 3 but not 4, with intSHH 2, adds
        ''' 2.
        ''' </summary>
        Friend Sub SetLenAt(ByRef TeintWK As TENAOSI.tblTEIAN)
            Dim i As Integer
            For i = TeintWK.intSHH To gintHour
                If Me.DDHH(TeintWK.intSDD)(i).tblTEIANfind(TeintWK) Then
                    TeintWK.intLEN += 1
                Else
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' When DDHH is Nothing the return value is a new board. Otherwise every cell of this board
        ''' is cleared in place and the return value is not assigned.
        ''' </summary>
        Friend Function ClearAll() As TblIN2020
            If DDHH Is Nothing Then
                Return New TblIN2020(True)
            End If
            For idd As Integer = 0 To gintDay
                For ihh As Integer = 0 To gintHour
                    DDHH(idd)(ihh).ClearAll()
                Next
            Next
        End Function
    End Structure

#End Region
End Module

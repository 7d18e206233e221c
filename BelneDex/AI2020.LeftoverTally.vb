' Tallies leftover entries into frequency counters. Each call to LeftoverTally.TallyEntry takes
' one entry, and a LeftoverTallyFilter decides by length which entries reach the counters. A
' type-0 entry is looked up in JUGYO and counted through the first slot of its CRLT list. A type-1
' entry is looked up in Sentaku and counted through each distinct CRLT slot, plus per-Jnum class,
' room, lesson and teacher arrays. The CountOf and AnCountOf counter families are fed side by
' side, and a CRLT whose count passes one and a half times GintLoopCounts is added to AlwaysCRLT;
' Filter and TalliedSentakuJnums must be assigned before entries arrive.
Partial Module AI2020
    Partial Friend NotInheritable Class LeftoverTally
        ''' <summary>
        ''' Starts at 0 and becomes 1 on the first TallyEntry call; nothing in this class lowers or
        ''' resets it.
        ''' </summary>
        Public SkipCount As Integer
        ''' <summary>
        ''' Sum of type-0 lengths plus slot-weighted elective lengths, for entries with positive
        ''' intNum after the first call.
        ''' </summary>
        Public LengthSum As Short
        Public JugyoEntryCount As Integer

        ''' <summary>
        ''' Keyed by elective intNum, each set holding the intJnum values already tallied; it is
        ''' read without a null check, so it must be assigned before any type-1 entry reaches
        ''' TallyEntry.
        ''' </summary>
        Public TalliedSentakuJnums As Dictionary(Of Integer, HashSet(Of Integer))
        Public SentakuEntryCount As Integer
        ''' <summary>
        ''' Read for every type-0 and type-1 entry, so it must be non-null before those reach
        ''' TallyEntry.
        ''' </summary>
        Public Filter As LeftoverTallyFilter

        ''' <summary>
        ''' Tallies one leftover entry. The first call only raises SkipCount and counts nothing. SkipCount is
        ''' never raised again, so every later call is tallied. Entries with intNum of zero or less
        ''' are skipped.
        ''' </summary>
        Friend Sub TallyEntry(NKR As AIgogo.tblNOKORI)
            ' That first call returns without reading NKR, so its entry adds nothing to LengthSum
            ' or either entry count either.
            If SkipCount = 0 Then
                SkipCount += 1
            Else

                ' Because the running totals sit inside this test, an entry with intNum of zero or
                ' less also leaves LengthSum, JugyoEntryCount and SentakuEntryCount unchanged.
                If NKR.intNum > 0 Then
                    ' Ktype values other than 0 and 1 fall through the Select without any effect.
                    Select Case NKR.Ktype
                        Case 0
                            ' With LengthFilter 0, type-0 entries of any length from 1 up are counted.
                            ' Below 2, only single-length entries count; at exactly 2, none do;
                            ' above 2, only multi-length ones. Lengths of zero or less never
                            ' count.
                            If (Filter.LengthFilter < 2 AndAlso NKR.intLEN = 1) OrElse ((Filter.LengthFilter > 2 OrElse Filter.LengthFilter = 0) AndAlso NKR.intLEN > 1) Then

                                ' Every lookup in this branch goes through
                                ' JUGYO(NKR.intNum).CRLT(0), so only the first slot of a type-0
                                ' entry's CRLT list is counted; the CountOf family gets CRLT,
                                ' class, teacher, Gakunen and JUGYO counts, but no room or lesson
                                ' count.
                                If Not CountOfCRLT.ContainsKey(JUGYO(NKR.intNum).CRLT(0)) Then
                                    CountOfCRLT.Add(JUGYO(NKR.intNum).CRLT(0), 1)
                                Else
                                    CountOfCRLT(JUGYO(NKR.intNum).CRLT(0)) += 1
                                End If

                                ' The count must exceed one and a half times GintLoopCounts, and
                                ' only once GintLoopCounts is above 20: with GintLoopCounts 30, a
                                ' count of 45 gives 30, not above 30, while 46 gives about 30.67
                                ' and adds the CRLT. The test runs on every increment, so a CRLT
                                ' that stays above the line is passed to AlwaysCRLT.Add again on
                                ' later calls.
                                If CountOfCRLT(JUGYO(NKR.intNum).CRLT(0)) * 2 / 3 > GintLoopCounts AndAlso GintLoopCounts > 20 Then
                                    AlwaysCRLT.Add(JUGYO(NKR.intNum).CRLT(0))
                                End If

                                If Not CountOfClass.ContainsKey(JUGYO(NKR.intNum).CRLT(0).intC) Then
                                    CountOfClass.Add(JUGYO(NKR.intNum).CRLT(0).intC, 1)
                                Else
                                    CountOfClass(JUGYO(NKR.intNum).CRLT(0).intC) += 1
                                End If

                                If Not CountOfTeach.ContainsKey(JUGYO(NKR.intNum).CRLT(0).intT) Then
                                    CountOfTeach.Add(JUGYO(NKR.intNum).CRLT(0).intT, 1)
                                Else
                                    CountOfTeach(JUGYO(NKR.intNum).CRLT(0).intT) += 1
                                End If

                                ' Gakunen counts are keyed by the class's strZoku1 and are skipped
                                ' when it is Nothing or empty, while the class and teacher counts
                                ' above still run for that entry.
                                If Class_Renamed(JUGYO(NKR.intNum).CRLT(0).intC).strZoku1 IsNot Nothing AndAlso Class_Renamed(JUGYO(NKR.intNum).CRLT(0).intC).strZoku1 <> "" Then
                                    If Not CountOfGakunen.ContainsKey(Class_Renamed(JUGYO(NKR.intNum).CRLT(0).intC).strZoku1) Then
                                        CountOfGakunen.Add(Class_Renamed(JUGYO(NKR.intNum).CRLT(0).intC).strZoku1, 1)
                                    Else
                                        CountOfGakunen(Class_Renamed(JUGYO(NKR.intNum).CRLT(0).intC).strZoku1) += 1
                                    End If
                                End If
                                ' Keyed by intNum itself, so it counts how often each JUGYO entry
                                ' passed the length filter.
                                If CountOfJUGYO.ContainsKey(NKR.intNum) Then
                                    CountOfJUGYO(NKR.intNum) += 1
                                Else
                                    CountOfJUGYO.Add(NKR.intNum, 1)
                                End If

                                ' The AnCountOf family repeats the CountOf updates and adds room
                                ' and lesson counts, so it covers every part of the first CRLT
                                ' slot.
                                If Not AnCountOfCRLT.ContainsKey(JUGYO(NKR.intNum).CRLT(0)) Then
                                    AnCountOfCRLT.Add(JUGYO(NKR.intNum).CRLT(0), 1)
                                Else
                                    AnCountOfCRLT(JUGYO(NKR.intNum).CRLT(0)) += 1
                                End If


                                ' Same threshold as above but tested against AnCountOfCRLT, so
                                ' either family can offer a CRLT to AlwaysCRLT.
                                If AnCountOfCRLT(JUGYO(NKR.intNum).CRLT(0)) * 2 / 3 > GintLoopCounts AndAlso GintLoopCounts > 20 Then
                                    AlwaysCRLT.Add(JUGYO(NKR.intNum).CRLT(0))
                                End If


                                If Not AnCountOfClass.ContainsKey(JUGYO(NKR.intNum).CRLT(0).intC) Then
                                    AnCountOfClass.Add(JUGYO(NKR.intNum).CRLT(0).intC, 1)
                                Else
                                    AnCountOfClass(JUGYO(NKR.intNum).CRLT(0).intC) += 1
                                End If

                                If Not AnCountOfRoom.ContainsKey(JUGYO(NKR.intNum).CRLT(0).intR) Then
                                    AnCountOfRoom.Add(JUGYO(NKR.intNum).CRLT(0).intR, 1)
                                Else
                                    AnCountOfRoom(JUGYO(NKR.intNum).CRLT(0).intR) += 1
                                End If
                                If Not AnCountOfLesson.ContainsKey(JUGYO(NKR.intNum).CRLT(0).intL) Then
                                    AnCountOfLesson.Add(JUGYO(NKR.intNum).CRLT(0).intL, 1)
                                Else
                                    AnCountOfLesson(JUGYO(NKR.intNum).CRLT(0).intL) += 1
                                End If
                                If Not AnCountOfTeach.ContainsKey(JUGYO(NKR.intNum).CRLT(0).intT) Then
                                    AnCountOfTeach.Add(JUGYO(NKR.intNum).CRLT(0).intT, 1)
                                Else
                                    AnCountOfTeach(JUGYO(NKR.intNum).CRLT(0).intT) += 1
                                End If
                                If Class_Renamed(JUGYO(NKR.intNum).CRLT(0).intC).strZoku1 IsNot Nothing AndAlso Class_Renamed(JUGYO(NKR.intNum).CRLT(0).intC).strZoku1 <> "" Then
                                    If Not AnCountOfGakunen.ContainsKey(Class_Renamed(JUGYO(NKR.intNum).CRLT(0).intC).strZoku1) Then
                                        AnCountOfGakunen.Add(Class_Renamed(JUGYO(NKR.intNum).CRLT(0).intC).strZoku1, 1)
                                    Else
                                        AnCountOfGakunen(Class_Renamed(JUGYO(NKR.intNum).CRLT(0).intC).strZoku1) += 1
                                    End If

                                End If
                                If AnCountOfJUGYO.ContainsKey(NKR.intNum) Then
                                    AnCountOfJUGYO(NKR.intNum) += 1
                                Else
                                    AnCountOfJUGYO.Add(NKR.intNum, 1)
                                End If
                            End If


                            ' Runs for every type-0 entry, whether counted above or not. LengthSum is a
                            ' Short, so the summed lengths must stay within 32767.
                            LengthSum += NKR.intLEN
                            ' Counts each type-0 entry with positive intNum, including ones the
                            ' length filter rejected, so it can exceed the number of entries
                            ' actually tallied.
                            JugyoEntryCount += 1
                        ' Electives are tallied only when LengthFilter is 0 or above 2, whatever
                        ' their own intLEN; with LengthFilter 1 or 2 they only add to LengthSum
                        ' and SentakuEntryCount.
                        Case 1
                            ' TalliedSentakuJnums records which Jnum of each elective has already been tallied, so
                            ' a repeated (intNum, intJnum) pair is counted once for the life of
                            ' this object.
                            If (Filter.LengthFilter > 2 OrElse Filter.LengthFilter = 0) AndAlso (Not TalliedSentakuJnums.ContainsKey(NKR.intNum) OrElse Not TalliedSentakuJnums(NKR.intNum).Contains(NKR.intJnum)) Then
                                ' Creates the set for an intNum on first sight; the pair is
                                ' recorded before counting, so a later entry with the same intNum
                                ' and intJnum skips every counter below.
                                If Not TalliedSentakuJnums.ContainsKey(NKR.intNum) Then
                                    TalliedSentakuJnums.Add(NKR.intNum, New HashSet(Of Integer)())
                                End If
                                TalliedSentakuJnums(NKR.intNum).Add(NKR.intJnum)
                                Dim jcnt As Integer


                                ' Holds CRLTs already counted for this entry, so a CRLT listed in
                                ' several slots of one elective adds one, not several, to each
                                ' CRLT count; sameness follows tblCRLT's own equality.
                                Dim SenCRLTTable As New HashSet(Of tblCRLT)()
                                ' Slots run from 1 to intCRLTMAX, so slot 0 is never read for
                                ' electives, and an intCRLTMAX of zero or less counts no CRLT at
                                ' all.
                                For jcnt = 1 To Sentaku(NKR.intNum).intCRLTMAX
                                    If Not SenCRLTTable.Contains(Sentaku(NKR.intNum).CRLT(jcnt)) Then
                                        If Not CountOfCRLT.ContainsKey(Sentaku(NKR.intNum).CRLT(jcnt)) Then
                                            CountOfCRLT.Add(Sentaku(NKR.intNum).CRLT(jcnt), 1)
                                        Else
                                            CountOfCRLT(Sentaku(NKR.intNum).CRLT(jcnt)) += 1
                                        End If
                                        ' Same threshold as for type-0 entries: the count must
                                        ' pass one and a half times GintLoopCounts, with
                                        ' GintLoopCounts above 20.
                                        If CountOfCRLT(Sentaku(NKR.intNum).CRLT(jcnt)) * 2 / 3 > GintLoopCounts AndAlso GintLoopCounts > 20 Then
                                            AlwaysCRLT.Add(Sentaku(NKR.intNum).CRLT(jcnt))
                                        End If
                                        SenCRLTTable.Add(Sentaku(NKR.intNum).CRLT(jcnt))
                                        If Not AnCountOfCRLT.ContainsKey(Sentaku(NKR.intNum).CRLT(jcnt)) Then
                                            AnCountOfCRLT.Add(Sentaku(NKR.intNum).CRLT(jcnt), 1)
                                        Else
                                            AnCountOfCRLT(Sentaku(NKR.intNum).CRLT(jcnt)) += 1
                                        End If

                                        If AnCountOfCRLT(Sentaku(NKR.intNum).CRLT(jcnt)) * 2 / 3 > GintLoopCounts AndAlso GintLoopCounts > 20 Then
                                            AlwaysCRLT.Add(Sentaku(NKR.intNum).CRLT(jcnt))
                                        End If
                                    End If
                                Next

                                ' For an elective, class, room, lesson and teacher counts come
                                ' from the per-Jnum arrays rather than the CRLT slots, and only
                                ' the AnCountOf family receives them; if any of the four
                                ' dictionaries is Nothing, none of the four is counted. Electives
                                ' add nothing to CountOfClass, CountOfTeach or either Gakunen
                                ' count.
                                If Sentaku(NKR.intNum).JCCdict IsNot Nothing AndAlso Sentaku(NKR.intNum).JRRdict IsNot Nothing AndAlso Sentaku(NKR.intNum).JLLdict IsNot Nothing AndAlso Sentaku(NKR.intNum).JTTdict IsNot Nothing Then
                                    Dim arr As Integer()
                                    ' The key is intJnum as a Short, so a Jnum outside the Short
                                    ' range makes CShort throw an OverflowException. A missing key
                                    ' skips just that category, and each array element adds one,
                                    ' so a value listed twice counts twice.
                                    If Sentaku(NKR.intNum).JCCdict.TryGetValue(CShort(NKR.intJnum), arr) Then
                                        For Each fi As Integer In arr
                                            If Not AnCountOfClass.ContainsKey(fi) Then
                                                AnCountOfClass.Add(fi, 1)
                                            Else
                                                AnCountOfClass(fi) += 1
                                            End If
                                        Next
                                    End If
                                    If Sentaku(NKR.intNum).JRRdict.TryGetValue(CShort(NKR.intJnum), arr) Then
                                        For Each fi As Integer In arr
                                            If Not AnCountOfRoom.ContainsKey(fi) Then
                                                AnCountOfRoom.Add(fi, 1)
                                            Else
                                                AnCountOfRoom(fi) += 1
                                            End If
                                        Next
                                    End If
                                    If Sentaku(NKR.intNum).JLLdict.TryGetValue(CShort(NKR.intJnum), arr) Then
                                        For Each fi As Integer In arr
                                            If Not AnCountOfLesson.ContainsKey(fi) Then
                                                AnCountOfLesson.Add(fi, 1)
                                            Else
                                                AnCountOfLesson(fi) += 1
                                            End If
                                        Next
                                    End If
                                    If Sentaku(NKR.intNum).JTTdict.TryGetValue(CShort(NKR.intJnum), arr) Then
                                        For Each fi As Integer In arr
                                            If Not AnCountOfTeach.ContainsKey(fi) Then
                                                AnCountOfTeach.Add(fi, 1)
                                            Else
                                                AnCountOfTeach(fi) += 1
                                            End If
                                        Next
                                    End If
                                End If

                                ' Both elective counts advance once per new (intNum, intJnum)
                                ' pair, so an elective seen with three different Jnums reaches 3
                                ' however often each pair repeats.
                                If CountOfSentaku.ContainsKey(NKR.intNum) Then
                                    CountOfSentaku(NKR.intNum) += 1
                                Else
                                    CountOfSentaku.Add(NKR.intNum, 1)
                                End If

                                If AnCountOfSentaku.ContainsKey(NKR.intNum) Then
                                    AnCountOfSentaku(NKR.intNum) += 1
                                Else
                                    AnCountOfSentaku.Add(NKR.intNum, 1)
                                End If
                            End If
                            ' Weighted by the number of CRLT slots: 3 slots of length 2 add 6.
                            ' Like SentakuEntryCount, this runs even when the pair was already counted.
                            LengthSum += Sentaku(NKR.intNum).intCRLTMAX * NKR.intLEN
                            SentakuEntryCount += 1
                    End Select
                End If
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Holds LengthFilter, which decides which entry lengths LeftoverTally.TallyEntry counts.
    ''' </summary>
    Friend NotInheritable Class LeftoverTallyFilter
        Public LengthFilter As Short
        ''' <summary>
        ''' Copies LengthFilter from other. With Nothing, LengthFilter stays 0, which makes LeftoverTally.TallyEntry count type-0 entries
        ''' of every positive length.
        ''' </summary>
        Public Sub New(other As LeftoverTallyFilter)
            If other IsNot Nothing Then
                ' LengthFilter is a Short, so this copies the value, and later changes to other do
                ' not reach this filter.
                LengthFilter = other.LengthFilter
            End If
        End Sub
    End Class
End Module

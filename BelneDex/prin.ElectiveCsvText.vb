' Builds the CSV text for one elective group: optionally the group's own name, followed by the
' names of the teachers, lessons, classes or rooms of its member entries. fstrSenCSV walks
' Sentaku(SS).CRLT in array order and keeps only entries whose jFlg has "○" at position JNKoma.
' When gintCSVSenMeiflg is set, it also keeps only entries whose chosen field equals iCRLT, and it
' joins the names of what remains. The shared settings decide the rest: gintCSVRYAKU, gintprnRYAKU
' and gintLetters pick and shorten the names, and gintCSVSenflg, gintCSVSenUchiflg and
' gintSenClsflg control the group-name prefix, the bracket wrapping and the merged class or room
' form. Those globals and the Sentaku, Teach, Lesson, Class_Renamed and Room tables must be filled
' before the call.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module prin

    '-----------------------------------------------------------------------------
    '   S関数名    : fstrSenCSV
    '   I 機能     : 選択科目を間に区切り記号入れてCSVで出力
    '   I 戻り値   : 変換後文字列
    '   I 備考     : 2010/11/01
    '-----------------------------------------------------------------------------
    Public Function fstrSenCSV(ByVal SS As Integer, ByVal SFlg As Integer, ByVal JNKoma As Integer, ByVal iCRLTFlg As Integer, ByVal iCRLT As Integer) As String
        ' intkamoku holds the table index of the last item appended and starts at 0. An item is
        ' appended only when its index differs from it, so consecutive repeats collapse but
        ' repeats separated by another item are appended again. An index of 0 is not appended
        ' while intkamoku still holds its initial 0.
        Dim intkamoku As Integer
        ' intCnt walks the group's entries; intCnt0 rescans the entries before intCnt when class
        ' or room names are merged.
        Dim intCnt, intCnt0 As Integer
        ' strT is the piece built for one class or room in the merged form; strSenName is the
        ' result being built.
        Dim strT, strSenName As String
        ' strTemp collects the joined member names; strTemp0 is produced by fstrSepa from two
        ' distinct classes or rooms and is then reused for every later one.
        Dim strTemp, strTemp0 As String

        intkamoku = 0

        strT = ""
        strTemp = ""
        strTemp0 = ""
        strSenName = ""
        ' The group's own name leads the result only when SFlg is 2 and gintCSVSenflg is 0, and
        ' gintCSVRYAKU picks strName, strName1 or strName2. In every other case the result starts
        ' empty and holds just the member list.
        If (SFlg = 2 And gintCSVSenflg = 0) Then
            Select Case gintCSVRYAKU
                Case 0
                    strSenName = Trim(Sentaku(SS).strName)
                Case 1
                    strSenName = Trim(Sentaku(SS).strName1)
                Case 2
                    strSenName = Trim(Sentaku(SS).strName2)
            End Select
        End If

        ' When gintCSVSenUchiflg is 1 in that same case, no members are read and the result is the
        ' group name alone.
        If SFlg = 2 And gintCSVSenUchiflg = 1 And gintCSVSenflg = 0 Then

        Else
            ' Only the case that keeps the group name wraps the list in " (" and " )". For
            ' example, group "Sel" with lessons "Math" and "Art" gives "Sel (Math、Art )" when
            ' gintLetters is 6 or more.
            If (SFlg = 2 And gintCSVSenUchiflg = 0 And gintCSVSenflg = 0) Then
                strSenName = strSenName & " ("
            End If
            ' Entries are read from 1 to intCRLTMAX, so the order of CRLT decides both the output
            ' order and which repeats count as consecutive.
            For intCnt = 1 To Sentaku(SS).intCRLTMAX
                ' When gintCSVSenMeiflg is non-zero, only entries whose field chosen by iCRLTFlg
                ' equals iCRLT are used. iCRLTFlg numbers the fields differently from SFlg: 1 is
                ' intC, 2 intR, 3 intL and 4 intT, and any other value filters nothing out.
                If (gintCSVSenMeiflg <> 0) Then
                    Select Case iCRLTFlg
                        Case 4
                            If (iCRLT <> Sentaku(SS).CRLT(intCnt).intT) Then
                                GoTo NextCRLT
                            End If
                        Case 3
                            If (iCRLT <> Sentaku(SS).CRLT(intCnt).intL) Then
                                GoTo NextCRLT
                            End If
                        Case 1
                            If (iCRLT <> Sentaku(SS).CRLT(intCnt).intC) Then
                                GoTo NextCRLT
                            End If
                        Case 2
                            If (iCRLT <> Sentaku(SS).CRLT(intCnt).intR) Then
                                GoTo NextCRLT
                            End If
                    End Select
                End If

                ' An entry takes part only if the character at position JNKoma of its jFlg is "○".
                ' A JNKoma past the end of the string makes Mid return "", so the entry is
                ' skipped, and JNKoma must be at least 1 because Mid rejects a start below 1.
                If (Mid(Sentaku(SS).CRLT(intCnt).jFlg, JNKoma, 1) = "○") Then
                    ' SFlg picks the kind of member listed: 1 is teachers (intT into Teach), 2 is
                    ' lessons (intL into Lesson), 3 is classes (intC into Class_Renamed) and 4 is
                    ' rooms (intR into Room).
                    Select Case SFlg
                        Case 1
                            If (intkamoku <> Sentaku(SS).CRLT(intCnt).intT) Then
                                intkamoku = Sentaku(SS).CRLT(intCnt).intT
                                ' "、" goes between names and never before the first.
                                If (strTemp <> "") Then
                                    strTemp = strTemp & "、"
                                End If

                                ' gintprnRYAKU chooses strName, strName1 or strName2. When
                                ' gintLetters is below 6, the name goes through fstrMoji with
                                ' gintLetters and 1; otherwise it is only trimmed.
                                Select Case gintprnRYAKU
                                    Case 0
                                        If gintLetters < 6 Then
                                            strTemp = strTemp & fstrMoji(Teach(Sentaku(SS).CRLT(intCnt).intT).strName, gintLetters, 1)
                                        Else
                                            strTemp = strTemp & Trim(Teach(Sentaku(SS).CRLT(intCnt).intT).strName)
                                        End If
                                    Case 1
                                        If gintLetters < 6 Then
                                            strTemp = strTemp & fstrMoji(Teach(Sentaku(SS).CRLT(intCnt).intT).strName1, gintLetters, 1)
                                        Else
                                            strTemp = strTemp & Trim(Teach(Sentaku(SS).CRLT(intCnt).intT).strName1)
                                        End If
                                    Case 2
                                        If gintLetters < 6 Then
                                            strTemp = strTemp & fstrMoji(Teach(Sentaku(SS).CRLT(intCnt).intT).strName2, gintLetters, 1)
                                        Else
                                            strTemp = strTemp & Trim(Teach(Sentaku(SS).CRLT(intCnt).intT).strName2)
                                        End If
                                End Select
                            End If
                        ' Lessons follow the same collapse, separator and naming rules as
                        ' teachers, keyed on intL.
                        Case 2
                            If (intkamoku <> Sentaku(SS).CRLT(intCnt).intL) Then
                                intkamoku = Sentaku(SS).CRLT(intCnt).intL
                                If (strTemp <> "") Then
                                    strTemp = strTemp & "、"
                                End If

                                Select Case gintprnRYAKU
                                    Case 0
                                        If gintLetters < 6 Then
                                            strTemp = strTemp & fstrMoji(Lesson(Sentaku(SS).CRLT(intCnt).intL).strName, gintLetters, 1)
                                        Else
                                            strTemp = strTemp & Trim(Lesson(Sentaku(SS).CRLT(intCnt).intL).strName)
                                        End If
                                    Case 1
                                        If gintLetters < 6 Then
                                            strTemp = strTemp & fstrMoji(Lesson(Sentaku(SS).CRLT(intCnt).intL).strName1, gintLetters, 1)
                                        Else
                                            strTemp = strTemp & Trim(Lesson(Sentaku(SS).CRLT(intCnt).intL).strName1)
                                        End If
                                    Case 2
                                        If gintLetters < 6 Then
                                            strTemp = strTemp & fstrMoji(Lesson(Sentaku(SS).CRLT(intCnt).intL).strName2, gintLetters, 1)
                                        Else
                                            strTemp = strTemp & Trim(Lesson(Sentaku(SS).CRLT(intCnt).intL).strName2)
                                        End If
                                End Select
                            End If
                        ' Classes are keyed on intC; the repeat test against intkamoku comes
                        ' before the choice of form.
                        Case 3
                            If (intkamoku <> Sentaku(SS).CRLT(intCnt).intC) Then
                                ' With gintSenClsflg at 0, classes are listed like teachers and
                                ' lessons. Otherwise the merged form below is used, which appends
                                ' pieces without any "、" separator.
                                If gintSenClsflg = 0 Then
                                    intkamoku = Sentaku(SS).CRLT(intCnt).intC
                                    If (strTemp <> "") Then
                                        strTemp = strTemp & "、"
                                    End If

                                    Select Case gintprnRYAKU
                                        Case 0
                                            If gintLetters < 6 Then
                                                strTemp = strTemp & fstrMoji(Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName, gintLetters, 1)
                                            Else
                                                strTemp = strTemp & Trim(Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName)
                                            End If
                                        Case 1
                                            If gintLetters < 6 Then
                                                strTemp = strTemp & fstrMoji(Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName1, gintLetters, 1)
                                            Else
                                                strTemp = strTemp & Trim(Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName1)
                                            End If
                                        Case 2
                                            If gintLetters < 6 Then
                                                strTemp = strTemp & fstrMoji(Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName2, gintLetters, 1)
                                            Else
                                                strTemp = strTemp & Trim(Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName2)
                                            End If
                                    End Select
                                Else
                                    ' strTemp0 is made from the previously appended class and the
                                    ' current one, so it can only be set once a first class
                                    ' exists. After it becomes non-empty it is kept for the rest
                                    ' of the loop.
                                    If (strTemp0 = "" And intkamoku <> 0) Then
                                        Select Case gintprnRYAKU
                                            Case 0
                                                strTemp0 = fstrSepa(Class_Renamed(intkamoku).strName, Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName)
                                            Case 1
                                                strTemp0 = fstrSepa(Class_Renamed(intkamoku).strName1, Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName1)
                                            Case 2
                                                strTemp0 = fstrSepa(Class_Renamed(intkamoku).strName2, Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName2)
                                        End Select
                                    End If
                                    ' The first class piece always goes through fstrMoji with
                                    ' gintLetters, whatever gintLetters is. Later pieces come from
                                    ' fstrHead with the current class name and strTemp0.
                                    If strTemp = "" Then
                                        Select Case gintprnRYAKU
                                            Case 0
                                                strT = fstrMoji(Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName, gintLetters, 1)
                                            Case 1
                                                strT = fstrMoji(Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName1, gintLetters, 1)
                                            Case 2
                                                strT = fstrMoji(Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName2, gintLetters, 1)
                                        End Select
                                    Else
                                        Select Case gintprnRYAKU
                                            Case 0
                                                strT = fstrHead(Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName, strTemp0)
                                            Case 1
                                                strT = fstrHead(Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName1, strTemp0)
                                            Case 2
                                                strT = fstrHead(Class_Renamed(Sentaku(SS).CRLT(intCnt).intC).strName2, strTemp0)

                                        End Select
                                        ' A later class piece is dropped when an earlier entry has
                                        ' the same class and that entry's field chosen by iCRLTFlg
                                        ' equals iCRLT; this check reads neither the earlier
                                        ' entry's jFlg nor gintCSVSenMeiflg. Example: with
                                        ' iCRLTFlg 4 and iCRLT 3, suppose entries 1 and 3 are in
                                        ' class 2, entry 2 is in another class, and entry 1 has
                                        ' intT 3. Then entry 3's piece becomes "".
                                        For intCnt0 = 1 To intCnt - 1
                                            If Sentaku(SS).CRLT(intCnt).intC = Sentaku(SS).CRLT(intCnt0).intC Then
                                                Select Case iCRLTFlg
                                                    Case 4
                                                        If (iCRLT = Sentaku(SS).CRLT(intCnt0).intT) Then
                                                            strT = ""
                                                        End If
                                                    Case 3
                                                        If (iCRLT = Sentaku(SS).CRLT(intCnt0).intL) Then
                                                            strT = ""
                                                        End If
                                                    Case 1
                                                        If (iCRLT = Sentaku(SS).CRLT(intCnt0).intC) Then
                                                            strT = ""
                                                        End If
                                                    Case 2
                                                        If (iCRLT = Sentaku(SS).CRLT(intCnt0).intR) Then
                                                            strT = ""
                                                        End If
                                                End Select
                                            End If
                                        Next intCnt0
                                    End If
                                    ' intkamoku is updated even when the piece was dropped, so a
                                    ' following entry of the same class counts as a repeat and
                                    ' adds nothing.
                                    intkamoku = Sentaku(SS).CRLT(intCnt).intC
                                    strTemp = strTemp & Trim(strT)
                                End If


                            End If
                        ' Rooms use the same two forms as classes, keyed on intR into Room, with
                        ' gintSenClsflg choosing between them.
                        Case 4
                            If (intkamoku <> Sentaku(SS).CRLT(intCnt).intR) Then
                                If gintSenClsflg = 0 Then
                                    intkamoku = Sentaku(SS).CRLT(intCnt).intR
                                    If (strTemp <> "") Then
                                        strTemp = strTemp & "、"
                                    End If

                                    Select Case gintprnRYAKU
                                        Case 0
                                            If gintLetters < 6 Then
                                                strTemp = strTemp & fstrMoji(Room(Sentaku(SS).CRLT(intCnt).intR).strName, gintLetters, 1)
                                            Else
                                                strTemp = strTemp & Trim(Room(Sentaku(SS).CRLT(intCnt).intR).strName)
                                            End If
                                        Case 1
                                            If gintLetters < 6 Then
                                                strTemp = strTemp & fstrMoji(Room(Sentaku(SS).CRLT(intCnt).intR).strName1, gintLetters, 1)
                                            Else
                                                strTemp = strTemp & Trim(Room(Sentaku(SS).CRLT(intCnt).intR).strName1)
                                            End If
                                        Case 2
                                            If gintLetters < 6 Then
                                                strTemp = strTemp & fstrMoji(Room(Sentaku(SS).CRLT(intCnt).intR).strName2, gintLetters, 1)
                                            Else
                                                strTemp = strTemp & Trim(Room(Sentaku(SS).CRLT(intCnt).intR).strName2)
                                            End If
                                    End Select
                                Else
                                    ' As with classes, strTemp0 comes from the previously appended
                                    ' room and the current one, and stays fixed once it is
                                    ' non-empty.
                                    If (strTemp0 = "" And intkamoku <> 0) Then
                                        Select Case gintprnRYAKU
                                            Case 0
                                                strTemp0 = fstrSepa(Room(intkamoku).strName, Room(Sentaku(SS).CRLT(intCnt).intR).strName)
                                            Case 1
                                                strTemp0 = fstrSepa(Room(intkamoku).strName1, Room(Sentaku(SS).CRLT(intCnt).intR).strName1)
                                            Case 2
                                                strTemp0 = fstrSepa(Room(intkamoku).strName2, Room(Sentaku(SS).CRLT(intCnt).intR).strName2)
                                        End Select
                                    End If
                                    ' The first room piece uses fstrMoji with gintLetters; later
                                    ' ones use fstrHead with strTemp0.
                                    If strTemp = "" Then
                                        Select Case gintprnRYAKU
                                            Case 0
                                                strT = fstrMoji(Room(Sentaku(SS).CRLT(intCnt).intR).strName, gintLetters, 1)
                                            Case 1
                                                strT = fstrMoji(Room(Sentaku(SS).CRLT(intCnt).intR).strName1, gintLetters, 1)
                                            Case 2
                                                strT = fstrMoji(Room(Sentaku(SS).CRLT(intCnt).intR).strName2, gintLetters, 1)
                                        End Select
                                    Else
                                        Select Case gintprnRYAKU
                                            Case 0
                                                strT = fstrHead(Room(Sentaku(SS).CRLT(intCnt).intR).strName, strTemp0)
                                            Case 1
                                                strT = fstrHead(Room(Sentaku(SS).CRLT(intCnt).intR).strName1, strTemp0)
                                            Case 2
                                                strT = fstrHead(Room(Sentaku(SS).CRLT(intCnt).intR).strName2, strTemp0)

                                        End Select
                                        ' A room piece is dropped when an earlier entry in the
                                        ' same room matches iCRLT on the field chosen by iCRLTFlg,
                                        ' using the same rule as for classes.
                                        For intCnt0 = 1 To intCnt - 1
                                            If Sentaku(SS).CRLT(intCnt).intR = Sentaku(SS).CRLT(intCnt0).intR Then
                                                Select Case iCRLTFlg
                                                    Case 4
                                                        If (iCRLT = Sentaku(SS).CRLT(intCnt0).intT) Then
                                                            strT = ""
                                                        End If
                                                    Case 3
                                                        If (iCRLT = Sentaku(SS).CRLT(intCnt0).intL) Then
                                                            strT = ""
                                                        End If
                                                    Case 1
                                                        If (iCRLT = Sentaku(SS).CRLT(intCnt0).intC) Then
                                                            strT = ""
                                                        End If
                                                    Case 2
                                                        If (iCRLT = Sentaku(SS).CRLT(intCnt0).intR) Then
                                                            strT = ""
                                                        End If
                                                End Select
                                            End If
                                        Next intCnt0
                                    End If
                                    ' Recording the room even when its piece was dropped makes a
                                    ' directly following entry in the same room count as a repeat.
                                    intkamoku = Sentaku(SS).CRLT(intCnt).intR
                                    strTemp = strTemp & Trim(strT)
                                End If

                            End If

                    End Select
                End If
' Entries rejected by the gintCSVSenMeiflg filter jump here and leave intkamoku unchanged, so
' matching entries on either side of them still count as consecutive.
NextCRLT:
            Next intCnt

            ' The collected list follows any prefix. When nothing qualified, strTemp is "" and, in
            ' the wrapped case, the result is like "Sel ( )".
            strSenName = strSenName & strTemp

            If (SFlg = 2 And gintCSVSenUchiflg = 0 And gintCSVSenflg = 0) Then
                strSenName = strSenName & " )"
            End If

        End If

        ' The result is the group name alone, the list alone, or the name with the bracketed list,
        ' depending on SFlg and the CSV flags checked above.
        fstrSenCSV = strSenName

    End Function

End Module

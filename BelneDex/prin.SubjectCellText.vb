' Builds the text shown in one timetable cell from a tblINDH2020 record, where intNum(0) is the
' entry count and each entry 1..count carries a number, a type code (intHOPT) and a sub-code
' (intKnum). fstrJSLH and fstrJSL walk every entry: a single entry writes one lesson name found
' through JUGYO and Lesson, and an entry with a type code above 29 writes the members of a Sentaku
' group whose jFlg text has "○" at the sub-code position. fstrJSLH builds group text itself and
' can wrap names in HTML font color tags, while fstrJSL hands group text to fstrSenCSV. fstrSS
' lists only the member names of the group in the first entry. All three read module-level
' settings: gintprnRYAKU picks the name variant and intLetters is passed to fstrMoji. In the text
' they build themselves, a name equal to the one written just before it is left out.
Imports BelneDex.Define
Imports BelneDex.Define2

Partial Module prin

    ''' <summary>
    ''' Returns the entries of InNK separated by spaces, optionally with HTML color tags. A single
    ''' entry becomes its lesson name; a group entry becomes its marked member lessons. cntT and
    ''' cntFLG are only read, as the member filter used when gintSenflg is not 1.
    ''' </summary>
    Function fstrJSLH(ByRef InNK As tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
        fstrJSLH = ""
        Dim strZENR As String = "", i As Integer, j As Integer, k As Integer, intSUBCD As Integer, InNKLcd As Integer
        Dim strZENN As String = "", strZENNS As String = ""
        ' strZENN is the last name written, kept across entries for the duplicate check. ZENLflg
        ' is 1 after a group or a group member, 2 after a single entry, and 0 before any entry.
        Dim ZENLflg As Integer, ZENRflg As Integer
        ' ZENS holds the last group number written. A group entry with the same number is skipped
        ' entirely, even if single entries came in between.
        Dim ZENS As Integer = 0

        ' With an entry count of 0 or less the loop does not run and the result stays empty.
        For k = 1 To InNK.intNum(0)
            ' Before each later entry the text is trimmed and one space is added. The Trim also
            ' removes a separator left behind when the previous entry added nothing.
            If k > 1 Then fstrJSLH = Trim(fstrJSLH) & " "

            i = InNK.intNum(k)
            ' j is reused below as the member loop index once this type-code test is done.
            j = InNK.intHOPT(k)
            InNKLcd = InNK.intJnum(k)
            intSUBCD = InNK.intKnum(k)

            ' For a group, i indexes Sentaku rather than JUGYO.
            If j > 29 Then 'グループ
                If i <> ZENS Then
                    ZENS = i
                    ' With gintSenflg 1 the group name is written with all marked members inside
                    ' parentheses. Otherwise only members whose chosen column equals cntT are
                    ' written, with no group name.
                    If gintSenflg = 1 Then
                        ' gintprnRYAKU 0, 1 and 2 pick strName, strName1 and strName2 for group
                        ' and lesson names alike. Any other value writes nothing for the entry.
                        Select Case gintprnRYAKU
                            Case 0
                                fstrJSLH = fstrJSLH & Trim(Sentaku(i).strName) & "("
                                For j = 1 To Sentaku(i).intCRLTMAX
                                    ' A member belongs to this cell when its jFlg text has "○" at
                                    ' position intSUBCD. Mid returns an empty string past the end
                                    ' of the text, so such members are left out.
                                    If Mid(New String(Sentaku(i).CRLT(j).jFlg), intSUBCD, 1) = "○" Then
                                        ' ZENLflg 2 means the previous entry was a single, so the
                                        ' first member is written even if it repeats that name;
                                        ' later duplicates inside the group are dropped. If
                                        ' fstrMoji returns names unchanged, single Math then group
                                        ' G with members Math, Math, Art gives "Math G( Math Art
                                        ' )".
                                        If strZENN <> Trim(Lesson(Sentaku(i).CRLT(j).intL).strName) Or ZENLflg = 2 Then
                                            If gintLColorFlg = 1 Then
                                                ' With gintLColorFlg 1 each member is wrapped in a
                                                ' font tag whose color comes from fstrRGBbColor of
                                                ' the lesson's lngColor. In both forms the leading
                                                ' space sits outside any tag.
                                                fstrJSLH = fstrJSLH & " <font color=" & fstrRGBbColor(Lesson(Sentaku(i).CRLT(j).intL).lngColor) & ">" & Trim(fstrMoji(Lesson(Sentaku(i).CRLT(j).intL).strName, intLetters, 1)) & "</font>"
                                            Else
                                                fstrJSLH = fstrJSLH & " " & Trim(fstrMoji(Lesson(Sentaku(i).CRLT(j).intL).strName, intLetters, 1))
                                            End If
                                            ' strZENN keeps the trimmed full name, not the
                                            ' fstrMoji result, so duplicates are judged on the
                                            ' full name.
                                            strZENN = Trim(Lesson(Sentaku(i).CRLT(j).intL).strName)
                                            ZENLflg = 1
                                        End If
                                    End If
                                Next j
                                ' The closing parenthesis is written even when no member matched,
                                ' giving the group name followed by "( )".
                                fstrJSLH = fstrJSLH & " )"
                            Case 1
                                fstrJSLH = fstrJSLH & Trim(Sentaku(i).strName1) & "("
                                For j = 1 To Sentaku(i).intCRLTMAX
                                    If Mid(New String(Sentaku(i).CRLT(j).jFlg), intSUBCD, 1) = "○" Then
                                        If strZENN <> Trim(Lesson(Sentaku(i).CRLT(j).intL).strName1) Or ZENLflg = 2 Then
                                            If gintLColorFlg = 1 Then
                                                fstrJSLH = fstrJSLH & " <font color=" & fstrRGBbColor(Lesson(Sentaku(i).CRLT(j).intL).lngColor) & ">" & Trim(fstrMoji(Lesson(Sentaku(i).CRLT(j).intL).strName1, intLetters, 1)) & "</font>"
                                            Else
                                                fstrJSLH = fstrJSLH & " " & Trim(fstrMoji(Lesson(Sentaku(i).CRLT(j).intL).strName1, intLetters, 1))
                                            End If
                                            strZENN = Trim(Lesson(Sentaku(i).CRLT(j).intL).strName1)
                                            ZENLflg = 1
                                        End If
                                    End If
                                Next j
                                fstrJSLH = fstrJSLH & " )"
                            Case 2
                                fstrJSLH = fstrJSLH & Trim(Sentaku(i).strName2) & "("
                                For j = 1 To Sentaku(i).intCRLTMAX
                                    If Mid(New String(Sentaku(i).CRLT(j).jFlg), intSUBCD, 1) = "○" Then
                                        If strZENN <> Trim(Lesson(Sentaku(i).CRLT(j).intL).strName2) Or ZENLflg = 2 Then
                                            If gintLColorFlg = 1 Then
                                                fstrJSLH = fstrJSLH & " <font color=" & fstrRGBbColor(Lesson(Sentaku(i).CRLT(j).intL).lngColor) & ">" & Trim(fstrMoji(Lesson(Sentaku(i).CRLT(j).intL).strName2, intLetters, 1)) & "</font>"
                                            Else
                                                fstrJSLH = fstrJSLH & " " & Trim(fstrMoji(Lesson(Sentaku(i).CRLT(j).intL).strName2, intLetters, 1))
                                            End If
                                            strZENN = Trim(Lesson(Sentaku(i).CRLT(j).intL).strName2)
                                            ZENLflg = 1
                                        End If
                                    End If
                                Next j
                                fstrJSLH = fstrJSLH & " )"
                        End Select
                    Else
                        For j = 1 To Sentaku(i).intCRLTMAX
                            ' If cntFLG is outside 1 to 4, ZENRflg stays -1, so a member is
                            ' written only when cntT is also -1.
                            ZENRflg = -1
                            ' cntFLG chooses which member column must equal cntT: intC, intR, intL
                            ' or intT.
                            Select Case cntFLG
                                Case 1
                                    ZENRflg = Sentaku(i).CRLT(j).intC
                                Case 2
                                    ZENRflg = Sentaku(i).CRLT(j).intR
                                Case 3
                                    ZENRflg = Sentaku(i).CRLT(j).intL
                                Case 4
                                    ZENRflg = Sentaku(i).CRLT(j).intT
                            End Select
                            Select Case gintprnRYAKU
                                Case 0
                                    If ZENRflg = cntT And Mid(New String(Sentaku(i).CRLT(j).jFlg), intSUBCD, 1) = "○" Then
                                        ' This branch has no ZENLflg test, so a member whose name
                                        ' repeats the single entry just before the group is
                                        ' dropped.
                                        If strZENN <> Trim(Lesson(Sentaku(i).CRLT(j).intL).strName) Then
                                            If gintLColorFlg = 1 Then
                                                fstrJSLH = fstrJSLH & " <font color=" & fstrRGBbColor(Lesson(Sentaku(i).CRLT(j).intL).lngColor) & ">" & Trim(fstrMoji(Lesson(Sentaku(i).CRLT(j).intL).strName, intLetters, 1)) & "</font>"
                                            Else
                                                fstrJSLH = fstrJSLH & " " & Trim(fstrMoji(Lesson(Sentaku(i).CRLT(j).intL).strName, intLetters, 1))
                                            End If
                                            strZENN = Trim(Lesson(Sentaku(i).CRLT(j).intL).strName)
                                            ZENLflg = 1
                                        End If
                                    End If
                                Case 1
                                    If ZENRflg = cntT And Mid(New String(Sentaku(i).CRLT(j).jFlg), intSUBCD, 1) = "○" Then
                                        If strZENN <> Trim(Lesson(Sentaku(i).CRLT(j).intL).strName1) Then
                                            If gintLColorFlg = 1 Then
                                                fstrJSLH = fstrJSLH & " <font color=" & fstrRGBbColor(Lesson(Sentaku(i).CRLT(j).intL).lngColor) & ">" & Trim(fstrMoji(Lesson(Sentaku(i).CRLT(j).intL).strName1, intLetters, 1)) & "</font>"
                                            Else
                                                fstrJSLH = fstrJSLH & " " & Trim(fstrMoji(Lesson(Sentaku(i).CRLT(j).intL).strName1, intLetters, 1))
                                            End If
                                            strZENN = Trim(Lesson(Sentaku(i).CRLT(j).intL).strName1)
                                            ZENLflg = 1
                                        End If
                                    End If
                                Case 2
                                    If ZENRflg = cntT And Mid(New String(Sentaku(i).CRLT(j).jFlg), intSUBCD, 1) = "○" Then
                                        If strZENN <> Trim(Lesson(Sentaku(i).CRLT(j).intL).strName2) Then
                                            If gintLColorFlg = 1 Then
                                                fstrJSLH = fstrJSLH & " <font color=" & fstrRGBbColor(Lesson(Sentaku(i).CRLT(j).intL).lngColor) & ">" & Trim(fstrMoji(Lesson(Sentaku(i).CRLT(j).intL).strName2, intLetters, 1)) & "</font>"
                                            Else
                                                fstrJSLH = fstrJSLH & " " & Trim(fstrMoji(Lesson(Sentaku(i).CRLT(j).intL).strName2, intLetters, 1))
                                            End If
                                            strZENN = Trim(Lesson(Sentaku(i).CRLT(j).intL).strName2)
                                            ZENLflg = 1
                                        End If
                                    End If
                            End Select
                        Next j
                    End If
                End If
                ' The next entry now counts as following a group, even if this group was skipped
                ' as a repeat. That makes the next single entry always written.
                ZENLflg = 1
            Else
                ' A single entry's lesson is found through JUGYO(i).CRLT(0).intL. Unlike group
                ' members, the fstrMoji result is not trimmed and gets no leading space; the
                ' separator comes from the top of the loop.
                Select Case gintprnRYAKU
                    Case 0
                        ' Consecutive singles with the same name collapse to one: Math, Math, Art
                        ' gives "Math Art", because the second pass adds only a space, which the
                        ' third pass trims away.
                        If Trim(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName) <> strZENN Or ZENLflg = 1 Then
                            If gintLColorFlg = 1 Then
                                fstrJSLH = fstrJSLH & "<font color=" & fstrRGBbColor(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).lngColor) & ">" & fstrMoji(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName, intLetters, 1) & "</font>"
                            Else
                                fstrJSLH = fstrJSLH & fstrMoji(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName, intLetters, 1)
                            End If
                            strZENN = Trim(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName)
                        End If
                    Case 1
                        If Trim(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName1) <> strZENN Or ZENLflg = 1 Then
                            If gintLColorFlg = 1 Then
                                fstrJSLH = fstrJSLH & "<font color=" & fstrRGBbColor(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).lngColor) & ">" & fstrMoji(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName1, intLetters, 1) & "</font>"
                            Else
                                fstrJSLH = fstrJSLH & fstrMoji(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName1, intLetters, 1)
                            End If
                            strZENN = Trim(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName1)
                        End If
                    Case 2
                        If Trim(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName2) <> strZENN Or ZENLflg = 1 Then
                            If gintLColorFlg = 1 Then
                                fstrJSLH = fstrJSLH & "<font color=" & fstrRGBbColor(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).lngColor) & ">" & fstrMoji(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName2, intLetters, 1) & "</font>"
                            Else
                                fstrJSLH = fstrJSLH & fstrMoji(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName2, intLetters, 1)
                            End If
                            strZENN = Trim(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName2)
                        End If
                End Select
                ' Setting 2 lets the next group write its first member even if it repeats this
                ' name.
                ZENLflg = 2
            End If
        Next k
    End Function


    ''' <summary>
    ''' Same entry walk as fstrJSLH, but plain text only. Single entries follow the same duplicate
    ''' rules without color tags. Each new group number is written by fstrSenCSV with mode 2, the
    ''' sub-code and the cntFLG and cntT filter.
    ''' </summary>
    Function fstrJSL(ByRef InNK As tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
        fstrJSL = ""
        Dim strZENR As String = "", i As Integer, j As Integer, k As Integer, intSUBCD As Integer, InNKLcd As Integer
        Dim strZENN As String = "", strZENNS As String = ""
        ' ZENSflg holds the last group number passed to fstrSenCSV. ZENLflg is 1 after a group and
        ' 2 after a single entry, as in fstrJSLH.
        Dim ZENSflg As Integer, ZENLflg As Integer

        For k = 1 To InNK.intNum(0)
            If k > 1 Then fstrJSL = Trim(fstrJSL) & " "
            i = InNK.intNum(k)
            j = InNK.intHOPT(k)
            InNKLcd = InNK.intJnum(k)
            intSUBCD = InNK.intKnum(k)
            If j > 29 Then 'グループ
                ' A group number equal to the last one written is skipped, even with singles
                ' between them, but ZENLflg is still set to 1.
                If i <> ZENSflg Then
                    ZENSflg = i
                    fstrJSL = fstrJSL & fstrSenCSV(i, 2, intSUBCD, cntFLG, cntT)
                End If
                ZENLflg = 1
            Else
                Select Case gintprnRYAKU
                    Case 0
                        ' Group text never updates strZENN here, so after a group it still holds
                        ' the last single's name. The ZENLflg test forces the next single to be
                        ' written anyway.
                        If Trim(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName) <> strZENN Or ZENLflg = 1 Then
                            fstrJSL = fstrJSL & fstrMoji(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName, intLetters, 1)
                            strZENN = Trim(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName)
                        End If
                    Case 1
                        If Trim(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName1) <> strZENN Or ZENLflg = 1 Then
                            fstrJSL = fstrJSL & fstrMoji(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName1, intLetters, 1)
                            strZENN = Trim(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName1)
                        End If
                    Case 2
                        If Trim(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName2) <> strZENN Or ZENLflg = 1 Then
                            fstrJSL = fstrJSL & fstrMoji(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName2, intLetters, 1)
                            strZENN = Trim(Lesson(JUGYO(InNK.intNum(k)).CRLT(0).intL).strName2)
                        End If
                End Select
                ZENLflg = 2
            End If
        Next k
    End Function

    ''' <summary>
    ''' Lists the JName of each marked member of the group in InNK's first entry only; the count and
    ''' any later entries are ignored. When gintCSVSenMeiflg is not 0, a member must also match cntT
    ''' on the column chosen by cntFLG.
    ''' </summary>
    Function fstrSS(ByRef InNK As tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
        Dim j As Integer, strZENN As String
        Dim intSUBCD As Integer, InNKLcd As Integer
        Dim ZENSflg As String, ZENLflg As String, ZENRflg As Integer

        InNKLcd = InNK.intNum(1)
        intSUBCD = InNK.intKnum(1)
        ' sPH marks the start. While the result still equals it, the next name is appended without
        ' a space. Names follow sPH directly, so a non-empty list keeps sPH as its prefix.
        fstrSS = sPH  ' 20090304
        strZENN = ""
        ZENSflg = ""
        ZENLflg = ""
        ' Only gintprnRYAKU 0 to 2 produce names. JName is used for each of them, so here the
        ' setting only turns the listing on or off.
        If gintCSVSenMeiflg = 0 Then
            Select Case gintprnRYAKU
                Case 0, 1, 2
                    For j = 1 To Sentaku(InNKLcd).intCRLTMAX
                        If Mid(New String(Sentaku(InNKLcd).CRLT(j).jFlg), intSUBCD, 1) = "○" Then
                            ' Consecutive members with the same trimmed JName are written once, so
                            ' members A, A, B give A and B separated by one space.
                            If strZENN <> Trim(Sentaku(InNKLcd).JName(j)) Then
                                If fstrSS <> sPH Then
                                    fstrSS = fstrSS & " " & Trim(fstrMoji(Sentaku(InNKLcd).JName(j), intLetters, 1))
                                Else
                                    fstrSS = fstrSS & Trim(fstrMoji(Sentaku(InNKLcd).JName(j), intLetters, 1))
                                End If
                                strZENN = Trim(Sentaku(InNKLcd).JName(j))
                            End If
                        End If
                    Next
            End Select
        Else
            For j = 1 To Sentaku(InNKLcd).intCRLTMAX
                ' If cntFLG is outside 1 to 4, ZENRflg stays -1, so only a cntT of -1 matches.
                ZENRflg = -1
                Select Case cntFLG
                    Case 1
                        ZENRflg = Sentaku(InNKLcd).CRLT(j).intC
                    Case 2
                        ZENRflg = Sentaku(InNKLcd).CRLT(j).intR
                    Case 3
                        ZENRflg = Sentaku(InNKLcd).CRLT(j).intL
                    Case 4
                        ZENRflg = Sentaku(InNKLcd).CRLT(j).intT
                End Select
                Select Case gintprnRYAKU
                    Case 0
                        If ZENRflg = cntT And Mid(New String(Sentaku(InNKLcd).CRLT(j).jFlg), intSUBCD, 1) = "○" Then
                            If strZENN <> Trim(Sentaku(InNKLcd).JName(j)) Then
                                If fstrSS <> sPH Then
                                    fstrSS = fstrSS & " " & Trim(fstrMoji(Sentaku(InNKLcd).JName(j), intLetters, 1))
                                Else
                                    fstrSS = fstrSS & Trim(fstrMoji(Sentaku(InNKLcd).JName(j), intLetters, 1))
                                End If
                                strZENN = Trim(Sentaku(InNKLcd).JName(j))
                            End If
                        End If
                    Case 1
                        If ZENRflg = cntT And Mid(New String(Sentaku(InNKLcd).CRLT(j).jFlg), intSUBCD, 1) = "○" Then
                            If strZENN <> Trim(Sentaku(InNKLcd).JName(j)) Then
                                If fstrSS <> sPH Then
                                    fstrSS = fstrSS & " " & Trim(fstrMoji(Sentaku(InNKLcd).JName(j), intLetters, 1))
                                Else
                                    fstrSS = fstrSS & Trim(fstrMoji(Sentaku(InNKLcd).JName(j), intLetters, 1))
                                End If
                                strZENN = Trim(Sentaku(InNKLcd).JName(j))
                            End If
                        End If
                    Case 2
                        If ZENRflg = cntT And Mid(New String(Sentaku(InNKLcd).CRLT(j).jFlg), intSUBCD, 1) = "○" Then
                            If strZENN <> Trim(Sentaku(InNKLcd).JName(j)) Then
                                If fstrSS <> sPH Then
                                    fstrSS = fstrSS & " " & Trim(fstrMoji(Sentaku(InNKLcd).JName(j), intLetters, 1))
                                Else
                                    fstrSS = fstrSS & Trim(fstrMoji(Sentaku(InNKLcd).JName(j), intLetters, 1))
                                End If
                                strZENN = Trim(Sentaku(InNKLcd).JName(j))
                            End If
                        End If
                End Select
            Next
        End If
        ' When no name was added, the marker alone is replaced by an empty string.
        If fstrSS = sPH Then fstrSS = ""
    End Function
End Module

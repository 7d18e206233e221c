' Builds the teacher-name text for a timetable cell and provides two helpers for shared leading
' text. fstrJSTH and fstrJST walk the entries of a tblINDH2020 record, reading regular lessons
' from JUGYO and elective groups (intHOPT above 29) from Sentaku, and look names up in Teach. The
' global gintprnRYAKU picks strName, strName1 or strName2. Both keep the last written name in
' strckBEF and a state flag in intprint, so a teacher repeated across consecutive regular entries
' is written once, while a switch between elective and regular text forces the name out again.
' fstrJSTH assembles elective teachers itself and can wrap names in font tags, whereas fstrJST
' hands elective text to fstrSenCSV and adds no colour. fstrSepa returns the common leading part
' of two strings, and fstrHead strips such a part from a string.
Partial Module prin

    ''' <summary>
    ''' Returns the space-joined teacher names for every entry of InNK; when gintTColorFlg is 1,
    ''' each name is wrapped in a font tag coloured from the teacher's lngColor through
    ''' fstrRGBbColor.
    ''' </summary>
    Public Function fstrJSTH(ByRef InNK As tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
        Dim strRet As String = ""
        Dim strckBEF As String = ""
        Dim intT As Integer
        Dim cnt As Integer
        Dim j As Integer
        Dim k As Integer
        Dim intK As Integer
        Dim strCRLT As String = ""
        Dim strBEF As String = ""
        Dim i As Integer
        Dim intSENFLG As Integer = 0
        Dim intprint As Integer = 0 '0:未出力 1:教師名出力 2:教師名位置
        ' intNum(0) holds the entry count and entries start at index 1, so a count of 0 returns an
        ' empty string.
        For j = 1 To InNK.intNum(0)
            ' Trailing blanks are trimmed before each later entry, so entries that write nothing
            ' do not pile up spaces between names.
            If j > 1 Then strRet = Trim(strRet) & " "
            cnt = InNK.intNum(j)
            i = InNK.intHOPT(j)
            intT = InNK.intJnum(j) '2011.2.2
            intK = InNK.intKnum(j)
            ' An intHOPT above 29 marks an elective group, whose teachers come from Sentaku(cnt);
            ' lower values are regular lessons read from JUGYO.
            If InNK.intHOPT(j) > 29 Then
                ' An elective group is written only once per consecutive run of the same cnt. For
                ' cnt values 5, 5, 7, 5, the group is written for the first 5, for 7 and again for
                ' the last 5. Because intSENFLG starts at 0, a cnt of 0 is never written.
                If cnt <> intSENFLG Then
                    intSENFLG = cnt
                    ' With gintSenflg at 1, every teacher flagged for this period is listed;
                    ' otherwise only the teacher whose field, chosen by cntFLG, equals cntT.
                    If gintSenflg = 1 Then
                        ' The three cases are identical apart from which name field, strName,
                        ' strName1 or strName2, is printed and remembered.
                        Select Case gintprnRYAKU
                            Case 0
                                For k = 1 To Sentaku(cnt).intCRLTMAX
                                    ' jFlg holds one character per period and intK selects the
                                    ' position; only a "○" there counts the teacher for this cell.
                                    If Mid(Sentaku(cnt).CRLT(k).jFlg, intK, 1) = "○" Then
                                        ' A name equal to the last one written is skipped, unless
                                        ' the previous entry was a regular lesson (intprint 2). In
                                        ' that case it is repeated, so the elective still shows
                                        ' its own teacher.
                                        If strckBEF <> Trim(Teach(Sentaku(cnt).CRLT(k).intT).strName) Or intprint = 2 Then
                                            If gintTColorFlg = 1 Then
                                                ' In the elective branches, the fstrMoji result is
                                                ' trimmed before it is appended.
                                                strRet = strRet & " " & "<font color=" & fstrRGBbColor(Teach(Sentaku(cnt).CRLT(k).intT).lngColor) & ">" & Trim(fstrMoji(Teach(Sentaku(cnt).CRLT(k).intT).strName, intLetters, 1)) & "</font>"
                                            Else
                                                strRet = strRet & " " & Trim(fstrMoji(Teach(Sentaku(cnt).CRLT(k).intT).strName, intLetters, 1))
                                            End If
                                            ' strckBEF keeps the trimmed full field, not the
                                            ' shortened text, so later comparisons work on whole
                                            ' names.
                                            strckBEF = Trim(Teach(Sentaku(cnt).CRLT(k).intT).strName)
                                            intprint = 1
                                        End If
                                    End If
                                Next k
                            Case 1
                                For k = 1 To Sentaku(cnt).intCRLTMAX
                                    If Mid(Sentaku(cnt).CRLT(k).jFlg, intK, 1) = "○" Then
                                        If strckBEF <> Trim(Teach(Sentaku(cnt).CRLT(k).intT).strName1) Or intprint = 2 Then
                                            If gintTColorFlg = 1 Then
                                                strRet = strRet & " " & "<font color=" & fstrRGBbColor(Teach(Sentaku(cnt).CRLT(k).intT).lngColor) & ">" & Trim(fstrMoji(Teach(Sentaku(cnt).CRLT(k).intT).strName1, intLetters, 1)) & "</font>"
                                            Else
                                                strRet = strRet & " " & Trim(fstrMoji(Teach(Sentaku(cnt).CRLT(k).intT).strName1, intLetters, 1))
                                            End If
                                            strckBEF = Trim(Teach(Sentaku(cnt).CRLT(k).intT).strName1)
                                            intprint = 1
                                        End If
                                    End If
                                Next k
                            Case 2
                                For k = 1 To Sentaku(cnt).intCRLTMAX
                                    If Mid(Sentaku(cnt).CRLT(k).jFlg, intK, 1) = "○" Then
                                        If strckBEF <> Trim(Teach(Sentaku(cnt).CRLT(k).intT).strName2) Or intprint = 2 Then
                                            If gintTColorFlg = 1 Then
                                                strRet = strRet & " " & "<font color=" & fstrRGBbColor(Teach(Sentaku(cnt).CRLT(k).intT).lngColor) & ">" & Trim(fstrMoji(Teach(Sentaku(cnt).CRLT(k).intT).strName2, intLetters, 1)) & "</font>"
                                            Else
                                                strRet = strRet & " " & Trim(fstrMoji(Teach(Sentaku(cnt).CRLT(k).intT).strName2, intLetters, 1))
                                            End If
                                            strckBEF = Trim(Teach(Sentaku(cnt).CRLT(k).intT).strName2)
                                            intprint = 1
                                        End If
                                    End If
                                Next k
                        End Select
                    Else
                        For k = 1 To Sentaku(cnt).intCRLTMAX
                            ' Resetting to -1 means a cntFLG outside 1 to 4 matches no teacher
                            ' unless cntT is itself -1.
                            intT = -1
                            Select Case cntFLG
                                Case 1
                                    intT = Sentaku(cnt).CRLT(k).intC
                                Case 2
                                    intT = Sentaku(cnt).CRLT(k).intR
                                Case 3
                                    intT = Sentaku(cnt).CRLT(k).intL
                                Case 4
                                    intT = Sentaku(cnt).CRLT(k).intT
                            End Select
                            Select Case gintprnRYAKU
                                Case 0
                                    ' Here the teacher must both match cntT and be flagged for the
                                    ' period. Unlike the gintSenflg branch, a preceding regular
                                    ' entry does not force a repeated name.
                                    If intT = cntT And Mid(Sentaku(cnt).CRLT(k).jFlg, intK, 1) = "○" Then
                                        If strckBEF <> Trim(Teach(Sentaku(cnt).CRLT(k).intT).strName) Then
                                            If gintTColorFlg = 1 Then
                                                strRet = strRet & " " & "<font color=" & fstrRGBbColor(Teach(Sentaku(cnt).CRLT(k).intT).lngColor) & ">" & Trim(fstrMoji(Teach(Sentaku(cnt).CRLT(k).intT).strName, intLetters, 1)) & "</font>"
                                            Else
                                                strRet = strRet & " " & Trim(fstrMoji(Teach(Sentaku(cnt).CRLT(k).intT).strName, intLetters, 1))
                                            End If
                                            strckBEF = Trim(Teach(Sentaku(cnt).CRLT(k).intT).strName)
                                            intprint = 1
                                        End If
                                    End If
                                Case 1
                                    If intT = cntT And Mid(Sentaku(cnt).CRLT(k).jFlg, intK, 1) = "○" Then
                                        If strckBEF <> Trim(Teach(Sentaku(cnt).CRLT(k).intT).strName1) Then
                                            If gintTColorFlg = 1 Then
                                                strRet = strRet & " " & "<font color=" & fstrRGBbColor(Teach(Sentaku(cnt).CRLT(k).intT).lngColor) & ">" & Trim(fstrMoji(Teach(Sentaku(cnt).CRLT(k).intT).strName1, intLetters, 1)) & "</font>"
                                            Else
                                                strRet = strRet & " " & Trim(fstrMoji(Teach(Sentaku(cnt).CRLT(k).intT).strName1, intLetters, 1))
                                            End If
                                            strckBEF = Trim(Teach(Sentaku(cnt).CRLT(k).intT).strName1)
                                            intprint = 1
                                        End If
                                    End If
                                Case 2
                                    If intT = cntT And Mid(Sentaku(cnt).CRLT(k).jFlg, intK, 1) = "○" Then
                                        If strckBEF <> Trim(Teach(Sentaku(cnt).CRLT(k).intT).strName2) Then
                                            If gintTColorFlg = 1 Then
                                                strRet = strRet & " " & "<font color=" & fstrRGBbColor(Teach(Sentaku(cnt).CRLT(k).intT).lngColor) & ">" & Trim(fstrMoji(Teach(Sentaku(cnt).CRLT(k).intT).strName2, intLetters, 1)) & "</font>"
                                            Else
                                                strRet = strRet & " " & Trim(fstrMoji(Teach(Sentaku(cnt).CRLT(k).intT).strName2, intLetters, 1))
                                            End If
                                            strckBEF = Trim(Teach(Sentaku(cnt).CRLT(k).intT).strName2)
                                            intprint = 1
                                        End If
                                    End If
                            End Select
                        Next k
                    End If
                End If
            Else
                ' A regular lesson shows only the teacher at CRLT(0) of JUGYO(intNum(j)).
                Select Case gintprnRYAKU
                    Case 0
                        ' intprint 1 means elective text was written last, so the name is written
                        ' even if it equals strckBEF. For example, an elective that ends with
                        ' teacher A followed by a regular lesson of A still prints A, but two
                        ' regular lessons of A in a row print it once.
                        If Trim(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName) <> strckBEF Or intprint = 1 Then
                            If gintTColorFlg = 1 Then
                                ' This branch appends the fstrMoji result without trimming, while
                                ' the comparison above uses the trimmed field.
                                strRet = strRet & " " & "<font color=" & fstrRGBbColor(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).lngColor) & ">" & fstrMoji(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName, intLetters, 1) & "</font>"
                            Else
                                strRet = strRet & " " & fstrMoji(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName, intLetters, 1)
                            End If
                            strckBEF = Trim(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName)
                        End If
                    Case 1
                        If Trim(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName1) <> strckBEF Or intprint = 1 Then
                            If gintTColorFlg = 1 Then
                                strRet = strRet & " " & "<font color=" & fstrRGBbColor(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).lngColor) & ">" & fstrMoji(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName1, intLetters, 1) & "</font>"
                            Else
                                strRet = strRet & " " & fstrMoji(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName1, intLetters, 1)
                            End If
                            strckBEF = Trim(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName1)
                        End If
                    Case 2
                        If Trim(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName2) <> strckBEF Or intprint = 1 Then
                            If gintTColorFlg = 1 Then
                                strRet = strRet & " " & "<font color=" & fstrRGBbColor(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).lngColor) & ">" & fstrMoji(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName2, intLetters, 1) & "</font>"
                            Else
                                strRet = strRet & " " & fstrMoji(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName2, intLetters, 1)
                            End If
                            strckBEF = Trim(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName2)
                        End If
                End Select
                ' This is set after every regular entry, even when its name was suppressed, so the
                ' next elective entry may repeat its names.
                intprint = 2
            End If
        Next j
        ' Each name is prefixed with a space, so a non-empty result can begin with a blank.
        Return strRet
    End Function
    ''' <summary>
    ''' This follows fstrJSTH for regular lessons, but never colours names. Elective text comes from
    ''' fstrSenCSV, which receives the period from intKnum together with cntFLG and cntT.
    ''' </summary>
    Public Function fstrJST(ByRef InNK As tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
        Dim strRet As String = ""
        Dim strckBEF As String = ""
        Dim k As Integer
        Dim intT As Integer
        Dim cnt As Integer
        Dim j As Integer
        Dim strCRLT As String = ""
        Dim strBEF As String = ""
        Dim i As Integer
        Dim intSENFLG As Integer = 0
        Dim intprint As Integer = 0 '0:未出力 1:教師名出力 2:教師名位置
        For j = 1 To InNK.intNum(0)
            If j > 1 Then strRet = Trim(strRet) & " "
            cnt = InNK.intNum(j)
            i = InNK.intHOPT(j)
            intT = InNK.intJnum(j) '2011.2.2
            ' In this function, k carries the period position that fstrJSTH keeps in intK.
            k = InNK.intKnum(j)
            If InNK.intHOPT(j) > 29 Then
                ' As in fstrJSTH, only the first of a consecutive run of equal cnt values is
                ' rendered, and a cnt of 0 never is.
                If cnt <> intSENFLG Then
                    intSENFLG = cnt
                    Dim strSen As String = fstrSenCSV(cnt, 1, k, cntFLG, cntT)
                    ' The fstrSenCSV text is appended as returned, with no space added before it.
                    strRet = strRet & strSen
                    ' The next regular lesson is forced to repeat its teacher only when the
                    ' elective text was not blank.
                    If Trim(strSen) <> "" Then intprint = 1
                End If
            Else
                Select Case gintprnRYAKU
                    Case 0
                        ' Same rule as fstrJSTH: a changed name, or a preceding non-blank
                        ' elective, causes the regular teacher to be written.
                        If Trim(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName) <> strckBEF Or intprint = 1 Then
                            strRet = strRet & " " & fstrMoji(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName, intLetters, 1)
                            strckBEF = Trim(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName)
                        End If
                    Case 1
                        If Trim(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName1) <> strckBEF Or intprint = 1 Then
                            strRet = strRet & " " & fstrMoji(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName1, intLetters, 1)
                            strckBEF = Trim(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName1)
                        End If
                    Case 2
                        If Trim(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName2) <> strckBEF Or intprint = 1 Then
                            strRet = strRet & " " & fstrMoji(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName2, intLetters, 1)
                            strckBEF = Trim(Teach(JUGYO(InNK.intNum(j)).CRLT(0).intT).strName2)
                        End If
                End Select
                ' Marks a regular lesson as the last entry. fstrJST never reads the value 2
                ' itself, but it stops later regular entries from being forced out.
                intprint = 2
            End If
        Next j
        Return strRet
    End Function

    ''' <summary>
    ''' Returns the characters shared at the start of str1 and str2, stopping after the first shared
    ''' hyphen. Half-width and full-width hyphens both count, because each character is narrowed
    ''' before the test.
    ''' </summary>
    Public Function fstrSepa(ByRef str1 As String, ByRef str2 As String) As String
        Dim strRet As String = ""
        Dim i As Integer
        Dim j As Integer
        ' If either string is empty, the result is an empty string.
        If str1 = "" Or str2 = "" Then Return strRet
        ' Only the length of the shorter string is scanned, so Mid never runs past either string.
        If Len(str1) > Len(str2) Then
            j = Len(str2)
        Else
            j = Len(str1)
        End If
        For i = 1 To j
            If Mid(str1, i, 1) = Mid(str2, i, 1) Then
                strRet = strRet & Mid(str1, i, 1)
                ' The hyphen is kept in the result before stopping. For "1-2A" and "1-3B" the
                ' result is "1-", while "ABC" and "ABD" give "AB".
                If StrConv(Mid(str1, i, 1), VbStrConv.Narrow) = "-" Then Exit For
            Else
                Exit For
            End If
        Next i
        Return strRet
    End Function
    ''' <summary>
    ''' Returns strIN without its leading strSP. When the start of strIN differs from strSP, strSP
    ''' is overwritten, through ByRef, with the part that did match.
    ''' </summary>
    Public Function fstrHead(ByRef strIN As String, ByRef strSP As String) As String
        Dim strRet As String = ""
        ' When there is nothing to strip or no input, "、" is put in front of strIN unchanged.
        If strSP = "" Or strIN = "" Then
            strRet = "、" & strIN
        Else
            ' An input shorter than the prefix is returned whole and strSP is left untouched.
            If Len(strIN) < Len(strSP) Then
                strRet = strIN
            Else  '文字省略　文字数同じ
                Dim i As Integer
                Dim k As Integer = 0
                For i = 1 To Len(strSP)
                    If Mid(strIN, i, 1) <> Mid(strSP, i, 1) Then
                        ' This assignment changes the caller's variable. With strIN "1A" and strSP
                        ' "1-", strSP becomes "1" and "A" is returned.
                        strSP = Mid(strIN, 1, i - 1)
                        ' A mismatch at the first character means nothing was shared. The whole
                        ' input is then returned behind "、"; for example, strIN "2-1A" with strSP
                        ' "1-" gives "、2-1A" and strSP becomes "".
                        If strSP = "" Then
                            strRet = "、" & Mid(strIN, i)
                        Else
                            strRet = Mid(strIN, i)
                        End If
                        Return strRet
                    End If
                Next i
                ' After a full match, i equals Len(strSP) + 1. So "1-3B" with "1-" gives "3B", and
                ' an input equal to strSP gives an empty string.
                strRet = Mid(strIN, i)
            End If
        End If
        Return strRet
    End Function
End Module

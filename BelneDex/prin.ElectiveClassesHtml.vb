' Builds a string of class names for one Sentaku entry, optionally wrapped in HTML font tags.
' fstrSCH reads the entry number and a flag position from the record. It then walks the entry's
' CRLT rows in order and keeps each row whose jFlg character at that position is "○". For each
' kept row it appends a name field of the Class_Renamed row that the row's intC points to.
' Module-level switches decide four things: which rows qualify, which name field is printed,
' whether colour tags are added, and whether names are shortened with a shared separator through
' fstrSepa and fstrHead.
Imports VB = Microsoft.VisualBasic

Partial Module prin

    ''' <summary>
    ''' Returns the assembled names, or an empty string when no row qualifies or gintprnRYAKU is not
    ''' 0, 1 or 2. InNK, cntT and cntFLG are passed ByRef but are only read here.
    ''' </summary>
    Public Function fstrSCH(ByRef InNK As tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
        Dim intI, intJ, intK, intM, intX, cntC As Integer
        Dim strAN, strANnew, strKS, strKSnew As String

        ' intJ selects the Sentaku entry and intK is a 1-based character position in each row's
        ' jFlg. Mid throws when its start is below 1, so intK must be at least 1. A position past
        ' the end of jFlg yields "" and that row is simply skipped.
        intJ = InNK.intNum(1)
        intK = InNK.intKnum(1)

        ' strAN holds the trimmed name of the last row that passed, so a row repeating the
        ' immediately preceding name is skipped. strKS holds the separator that fstrSepa derives
        ' once per call.
        strAN = "" : strANnew = ""
        strKS = "" : strKSnew = ""


        ' When gintSenflg is 1, every row with "○" qualifies and cntT and cntFLG are ignored. Any
        ' other value takes the filtered branch further down.
        If gintSenflg = 1 Then
            ' gintprnRYAKU picks the printed field: 0 uses strName, 1 uses strName1 and 2 uses
            ' strName2. The three cases are otherwise identical, so a change to one usually has to
            ' be copied to the others. There is no Case Else, so any other value returns "".
            Select Case gintprnRYAKU
                Case 0
                    ' Plain listing mode. Only adjacent repeats are dropped. For example,
                    ' qualifying names A, A, B, A produce " A B A".
                    If gintSenClsflg = 0 Then
                        cntC = Sentaku(intJ).intCRLTMAX
                        For intI = 1 To cntC
                            If Mid(CStr(Sentaku(intJ).CRLT(intI).jFlg), intK, 1) = "○" Then
                                If strAN <> Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName) Then
                                    ' In colour mode each name is preceded by a space and wrapped
                                    ' in a font tag whose colour fstrRGBbColor derives from the
                                    ' class's lngColor. The name is first passed through fstrMoji
                                    ' with intLetters.
                                    If gintCColorFlg = 1 Then
                                        strANnew = strANnew & " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).lngColor) & ">" & Trim(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName, intLetters, 1)) & "</font>"
                                    Else
                                        strANnew = strANnew & " " & Trim(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName, intLetters, 1))
                                    End If
                                    strAN = Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName)
                                End If
                            End If
                        Next intI
                    Else
                        ' A single space marks "nothing appended yet", and that leading space
                        ' stays at the front of the result.
                        strANnew = " "
                        cntC = Sentaku(intJ).intCRLTMAX
                        For intI = 1 To cntC
                            ' The "○" test and the adjacent-name test are combined here, so rows
                            ' that fail either one leave strAN, strKS and the output untouched.
                            If Mid(CStr(Sentaku(intJ).CRLT(intI).jFlg), intK, 1) = "○" And strAN <> Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName) Then
                                ' The separator is derived once, from the first two distinct
                                ' qualifying names. It then stays fixed for every later name in
                                ' this call.
                                If strKS = "" And strAN <> "" Then strKS = fstrSepa(strAN, Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName)
                                ' The first name is formatted with fstrMoji and gintLetters. Every
                                ' later name goes through fstrHead together with the shared
                                ' separator.
                                If strANnew = " " Then
                                    strKSnew = fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName, gintLetters, 1)
                                Else
                                    strKSnew = fstrHead(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName, strKS)
                                    ' Earlier rows 1 to intI-1 are scanned whether or not they
                                    ' carried "○". If any of them references the same class, this
                                    ' name is blanked. For example, rows with intC 5, 7, 5 give an
                                    ' empty piece for the third row. The first appended name is
                                    ' never checked this way.
                                    For intM = 1 To intI - 1
                                        If Sentaku(intJ).CRLT(intI).intC = Sentaku(intJ).CRLT(intM).intC Then
                                            strKSnew = "" : Exit For
                                        End If
                                    Next intM
                                End If
                                ' strAN is updated even when the piece was blanked, so the
                                ' adjacent-name test keeps comparing against this row's name.
                                strAN = Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName)
                                If gintCColorFlg = 1 Then
                                    ' When the piece starts with "、", that separator is written
                                    ' outside the font tag and only the remainder is coloured. A
                                    ' blanked piece still appends an empty font tag in colour
                                    ' mode.
                                    If Left(strKSnew, 1) = "、" Then
                                        strANnew = strANnew & "、 <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).lngColor) & ">" & Trim(Mid(strKSnew, 2)) & "</font>"
                                    Else
                                        strANnew = strANnew & " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).lngColor) & ">" & Trim(strKSnew) & "</font>"
                                    End If
                                Else
                                    ' Without colour no space is added, so whatever fstrHead
                                    ' returns is the only thing between names. If the first piece
                                    ' trims to empty, strANnew is still " " and the next name is
                                    ' treated as the first.
                                    strANnew = strANnew & Trim(strKSnew)
                                End If
                            End If
                        Next intI
                    End If
                ' Same logic as case 0, using strName1.
                Case 1
                    If gintSenClsflg = 0 Then
                        cntC = Sentaku(intJ).intCRLTMAX
                        For intI = 1 To cntC
                            If Mid(CStr(Sentaku(intJ).CRLT(intI).jFlg), intK, 1) = "○" Then
                                If strAN <> Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1) Then
                                    If gintCColorFlg = 1 Then
                                        strANnew = strANnew & " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).lngColor) & ">" & Trim(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1, intLetters, 1)) & "</font>"
                                    Else
                                        strANnew = strANnew & " " & Trim(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1, intLetters, 1))
                                    End If
                                    strAN = Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1)
                                End If
                            End If
                        Next intI
                    Else
                        ' Same sentinel and shortening logic as case 0, applied to strName1.
                        strANnew = " "
                        cntC = Sentaku(intJ).intCRLTMAX
                        For intI = 1 To cntC
                            If Mid(CStr(Sentaku(intJ).CRLT(intI).jFlg), intK, 1) = "○" And strAN <> Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1) Then
                                If strKS = "" And strAN <> "" Then strKS = fstrSepa(strAN, Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1)
                                If strANnew = " " Then
                                    strKSnew = fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1, gintLetters, 1)
                                Else
                                    strKSnew = fstrHead(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1, strKS)
                                    For intM = 1 To intI - 1
                                        If Sentaku(intJ).CRLT(intI).intC = Sentaku(intJ).CRLT(intM).intC Then
                                            strKSnew = "" : Exit For
                                        End If
                                    Next intM
                                End If
                                strAN = Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1)

                                If gintCColorFlg = 1 Then
                                    If Left(strKSnew, 1) = "、" Then
                                        strANnew = strANnew & "、 <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).lngColor) & ">" & Trim(Mid(strKSnew, 2)) & "</font>"
                                    Else
                                        strANnew = strANnew & " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).lngColor) & ">" & Trim(strKSnew) & "</font>"
                                    End If
                                Else
                                    strANnew = strANnew & Trim(strKSnew)
                                End If
                            End If
                        Next intI
                    End If
                ' Same logic as case 0, using strName2.
                Case 2
                    If gintSenClsflg = 0 Then
                        cntC = Sentaku(intJ).intCRLTMAX
                        For intI = 1 To cntC
                            If Mid(CStr(Sentaku(intJ).CRLT(intI).jFlg), intK, 1) = "○" Then
                                If strAN <> Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2) Then
                                    If gintCColorFlg = 1 Then
                                        strANnew = strANnew & " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).lngColor) & ">" & Trim(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2, intLetters, 1)) & "</font>"
                                    Else
                                        strANnew = strANnew & " " & Trim(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2, intLetters, 1))
                                    End If
                                    strAN = Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2)
                                End If
                            End If
                        Next intI
                    Else
                        ' Same sentinel and shortening logic as case 0, applied to strName2.
                        strANnew = " "
                        cntC = Sentaku(intJ).intCRLTMAX
                        For intI = 1 To cntC
                            If Mid(CStr(Sentaku(intJ).CRLT(intI).jFlg), intK, 1) = "○" And strAN <> Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2) Then
                                If strKS = "" And strAN <> "" Then strKS = fstrSepa(strAN, Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2)
                                If strANnew = " " Then
                                    strKSnew = fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2, gintLetters, 1)
                                Else
                                    strKSnew = fstrHead(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2, strKS)
                                    For intM = 1 To intI - 1
                                        If Sentaku(intJ).CRLT(intI).intC = Sentaku(intJ).CRLT(intM).intC Then
                                            strKSnew = "" : Exit For
                                        End If
                                    Next intM
                                End If
                                strAN = Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2)
                                If gintCColorFlg = 1 Then
                                    If Left(strKSnew, 1) = "、" Then
                                        strANnew = strANnew & "、 <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).lngColor) & ">" & Trim(Mid(strKSnew, 2)) & "</font>"
                                    Else
                                        strANnew = strANnew & " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).lngColor) & ">" & Trim(strKSnew) & "</font>"
                                    End If
                                Else
                                    strANnew = strANnew & Trim(strKSnew)
                                End If
                            End If
                        Next intI
                    End If
            End Select
        Else
            ' Filtered branch. Only rows whose selected column equals cntT qualify. Here
            ' gintSenClsflg is not consulted, so names are always listed in the plain
            ' adjacent-duplicate style.
            cntC = Sentaku(intJ).intCRLTMAX
            For intI = 1 To cntC
                ' Reset for every row. When cntFLG is outside 1 to 4, intX stays -1 and a row
                ' matches only if cntT is -1.
                intX = -1
                ' cntFLG selects which column of the row is compared with cntT: 1 uses intC, 2
                ' uses intR, 3 uses intL and 4 uses intT.
                Select Case cntFLG
                    Case 1 : intX = Sentaku(intJ).CRLT(intI).intC
                    Case 2 : intX = Sentaku(intJ).CRLT(intI).intR
                    Case 3 : intX = Sentaku(intJ).CRLT(intI).intL
                    Case 4 : intX = Sentaku(intJ).CRLT(intI).intT
                End Select
                Select Case gintprnRYAKU
                    Case 0
                        ' A row must match cntT and carry "○" at position intK. For example, with
                        ' cntFLG 2 and cntT 3, only flagged rows whose intR is 3 are listed.
                        If intX = cntT And Mid(CStr(Sentaku(intJ).CRLT(intI).jFlg), intK, 1) = "○" Then
                            If strAN <> Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName) Then
                                If gintCColorFlg = 1 Then
                                    strANnew = strANnew & " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).lngColor) & ">" & Trim(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName, intLetters, 1)) & "</font>"
                                Else
                                    strANnew = strANnew & " " & Trim(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName, intLetters, 1))
                                End If
                                strAN = Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName)
                            End If
                        End If
                    Case 1
                        ' Same filter as case 0, printing strName1.
                        If intX = cntT And Mid(CStr(Sentaku(intJ).CRLT(intI).jFlg), intK, 1) = "○" Then
                            If strAN <> Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1) Then
                                If gintCColorFlg = 1 Then
                                    strANnew = strANnew & " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).lngColor) & ">" & Trim(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1, intLetters, 1)) & "</font>"
                                Else
                                    strANnew = strANnew & " " & Trim(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1, intLetters, 1))
                                End If
                                strAN = Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName1)
                            End If
                        End If
                    Case 2
                        ' Same filter as case 0, printing strName2.
                        If intX = cntT And Mid(CStr(Sentaku(intJ).CRLT(intI).jFlg), intK, 1) = "○" Then
                            If strAN <> Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2) Then
                                If gintCColorFlg = 1 Then
                                    strANnew = strANnew & " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).lngColor) & ">" & Trim(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2, intLetters, 1)) & "</font>"
                                Else
                                    strANnew = strANnew & " " & Trim(fstrMoji(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2, intLetters, 1))
                                End If
                                strAN = Trim(Class_Renamed(Sentaku(intJ).CRLT(intI).intC).strName2)
                            End If
                        End If
                End Select
            Next intI
        End If
        ' The result starts with a space whenever something was appended. In shortening mode it is
        ' at least " " even when nothing qualified.
        fstrSCH = strANnew


    End Function

End Module

' Builds the text shown in one timetable cell from a tblINDH2020 record whose entries (their count
' held in intNum(0)) each point either at a regular lesson in Define.JUGYO or, when intHOPT
' exceeds 29, at an elective group in Define.Sentaku. fstrJSCH produces markup text and can wrap
' each class name in a font color tag. fstrJSC produces the plain form and leaves elective groups
' to fstrSenCSV in mode 3. fstrSR returns only the first entry's elective text, from fstrSenCSV
' mode 4, behind the sPH prefix. The three functions share the globals gintprnRYAKU (0, 1 or 2
' picks strName, strName1 or strName2) and intLetters. Within one call, v4 remembers the last name
' written and DY tracks the kind of the last entry, so repeated names are collapsed except where
' regular and elective entries meet.
Partial Module prin

    ''' <summary>
    ''' Walks the entries in order and returns the accumulated string. It reads gintSenflg,
    ''' gintSenClsflg and Define.gintCColorFlg. cntT and cntFLG are only consulted when gintSenflg
    ''' is not 1. If gintprnRYAKU is outside 0 to 2, nothing is appended for any entry.
    ''' </summary>
    Public Function fstrJSCH(ByRef InNK As Define2.tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String

        Dim vv, v4, Mojiretsu4, Mojiretsu0 As String
        Dim jj, DH1, DH2, z, w, DH4, DH5, DH8, k As Integer

        ' Holds the last elective group index handled, so a run of entries for one group is
        ' rendered once. Regular entries never reset it, so elective 5, then a regular lesson,
        ' then elective 5 again skips the second group.
        Dim DX As Integer = 0
        ' Starts at 0. It becomes 1 after an elective name is appended and 2 after any regular
        ' entry; each branch uses it to force a name out across a switch of kind.
        Dim DY As Integer = 0

        ' v4 keeps the last appended name, trimmed, for duplicate checks. Mojiretsu0 is a
        ' separator built once per call and reused for every later fstrHead call, even in later
        ' entries.
        vv = ""
        v4 = ""
        Mojiretsu0 = ""
        Mojiretsu4 = ""

        ' Entries are numbered 1 to intNum(0); a count of zero or less skips the loop and returns
        ' an empty string.
        DH1 = InNK.intNum(0)

        For jj = 1 To DH1 'テーブルの数ループ

            ' Trimming first keeps one space only, even when the previous entry appended nothing.
            ' For example, "A " becomes "A" and then "A " again rather than "A  ".
            If jj > 1 Then
                vv = Trim(vv) & " "
            End If

            DH2 = InNK.intNum(jj)
            DH4 = InNK.intHOPT(jj)
            DH5 = InNK.intJnum(jj)
            ' DH8 is the 1-based character position inside each member's jFlg; a "○" there means
            ' the member belongs to this entry.
            DH8 = InNK.intKnum(jj)

            ' Values above 29 select the elective path through Define.Sentaku(DH2); all others
            ' take the regular lesson path through Define.JUGYO.
            If DH4 > 29 Then

                If DH2 <> DX Then

                    DX = DH2
                    ' With gintSenflg = 1 every marked member is listed. Otherwise only members
                    ' whose field chosen by cntFLG equals cntT are listed.
                    If gintSenflg = 1 Then

                        ' The three cases repeat the same logic, differing only in which name
                        ' field they read.
                        Select Case gintprnRYAKU
                            Case 0

                                ' A value of 0 appends each marked name whole through fstrMoji
                                ' with intLetters. Any other value joins later names in the
                                ' shortened form built by fstrHead.
                                If gintSenClsflg = 0 Then

                                    For z = 1 To Define.Sentaku(DH2).intCRLTMAX

                                        If Mid(Define.Sentaku(DH2).CRLT(z).jFlg, DH8, 1) = "○" Then

                                            ' DY = 2 means a regular lesson came just before, so
                                            ' the first marked name is written even if it equals
                                            ' that lesson's name. After that DY is 1 and only
                                            ' consecutive repeats are dropped: marked members X,
                                            ' X, Y give " X Y".
                                            If v4 <> Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName) Or DY = 2 Then

                                                ' The color comes from the class's lngColor through
                                                ' fstrRGBbColor, and each name is wrapped in its own
                                                ' font tag.
                                                If Define.gintCColorFlg = 1 Then
                                                    vv = vv & " <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).lngColor) & _
                                                                                 ">" & Trim(fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName, intLetters, 1)) & "</font>"
                                                Else
                                                    vv = vv & " " & Trim(fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName, intLetters, 1))
                                                End If

                                                v4 = Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName)
                                                DY = 1

                                            End If

                                        End If

                                    Next

                                Else

                                    ' The mark test and the name-change test are combined here, so
                                    ' an unmarked member never touches v4 or Mojiretsu0.
                                    For z = 1 To Define.Sentaku(DH2).intCRLTMAX

                                        If Mid(Define.Sentaku(DH2).CRLT(z).jFlg, DH8, 1) = "○" And (v4 <> Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName) _
                        Or DY = 2) Then

                                            ' This runs at the second distinct name, the first
                                            ' time v4 is set. The separator is derived from the
                                            ' previous and the current name and then kept for the
                                            ' rest of the call.
                                            If Mojiretsu0 = "" And v4 <> "" Then

                                                Mojiretsu0 = fstrSepa(v4, Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName)

                                            End If

                                            ' vv is empty only while nothing has been written in
                                            ' the first entry, because from the second entry on it
                                            ' is at least " ". Only that first name goes through
                                            ' fstrMoji with gintLetters.
                                            If vv = "" Then

                                                Mojiretsu4 = fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName, gintLetters, 1)

                                            Else

                                                Mojiretsu4 = fstrHead(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName, Mojiretsu0)

                                                ' If the same class index intC sits at any earlier
                                                ' position in the member list, the text is blanked.
                                                ' The earlier member's jFlg mark is not checked
                                                ' here.
                                                For w = 1 To z - 1

                                                    If Define.Sentaku(DH2).CRLT(z).intC = Define.Sentaku(DH2).CRLT(w).intC Then
                                                        Mojiretsu4 = ""
                                                        Exit For
                                                    End If

                                                Next

                                            End If

                                            ' v4 and DY are updated even when the text was blanked
                                            ' above, so the next member is still compared against
                                            ' this name.
                                            DY = 1
                                            v4 = Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName)

                                            If Define.gintCColorFlg = 1 Then

                                                ' When the fstrHead result starts with "、", that
                                                ' mark is moved in front of the font tag and removed
                                                ' from inside it; otherwise a space goes before the
                                                ' tag.
                                                If Left(Mojiretsu4, 1) = "、" Then
                                                    vv = vv & "、 <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).lngColor) & ">" & Trim(Mid(Mojiretsu4, 2)) & "</font>"
                                                Else
                                                    vv = vv & " <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).lngColor) & ">" & Trim(Mojiretsu4) & "</font>"
                                                End If

                                            Else
                                                ' Without color the piece is appended with no space,
                                                ' so separation depends entirely on what fstrMoji or
                                                ' fstrHead returned.
                                                vv = vv & Trim(Mojiretsu4)
                                            End If

                                        End If

                                    Next

                                End If

                            ' Same two modes as case 0, reading strName1.
                            Case 1

                                If gintSenClsflg = 0 Then

                                    For z = 1 To Define.Sentaku(DH2).intCRLTMAX

                                        If Mid(Define.Sentaku(DH2).CRLT(z).jFlg, DH8, 1) = "○" Then

                                            If v4 <> Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1) Or DY = 2 Then

                                                If Define.gintCColorFlg = 1 Then
                                                    vv = vv & " <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).lngColor) & _
                                                                          ">" & Trim(fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1, intLetters, 1)) & "</font>"

                                                Else
                                                    vv = vv & " " & Trim(fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1, intLetters, 1))
                                                End If
                                                v4 = Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1)
                                                DY = 1

                                            End If

                                        End If

                                    Next

                                Else

                                    For z = 1 To Define.Sentaku(DH2).intCRLTMAX

                                        If Mid(Define.Sentaku(DH2).CRLT(z).jFlg, DH8, 1) = "○" And (v4 <> Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1) Or DY = 2) Then

                                            If Mojiretsu0 = "" And v4 <> "" Then
                                                Mojiretsu0 = fstrSepa(v4, Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1)
                                            End If

                                            If vv = "" Then
                                                Mojiretsu4 = fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1, gintLetters, 1)
                                            Else

                                                Mojiretsu4 = fstrHead(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1, Mojiretsu0)

                                                For w = 1 To z - 1
                                                    If Define.Sentaku(DH2).CRLT(z).intC = Define.Sentaku(DH2).CRLT(w).intC Then
                                                        Mojiretsu4 = ""
                                                        Exit For
                                                    End If
                                                Next
                                            End If

                                            DY = 1
                                            v4 = Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1)

                                            If Define.gintCColorFlg = 1 Then
                                                If Left(Mojiretsu4, 1) = "、" Then
                                                    vv = vv & "、 <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).lngColor) & ">" & Trim(Mid(Mojiretsu4, 2)) & "</font>"
                                                Else
                                                    vv = vv & " <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).lngColor) & ">" & Trim(Mojiretsu4) & "</font>"
                                                End If
                                            Else
                                                vv = vv & Trim(Mojiretsu4)
                                            End If

                                        End If

                                    Next

                                End If

                            ' Same two modes as case 0, reading strName2.
                            Case 2

                                If gintSenClsflg = 0 Then

                                    For z = 1 To Define.Sentaku(DH2).intCRLTMAX
                                        If Mid(Define.Sentaku(DH2).CRLT(z).jFlg, DH8, 1) = "○" Then
                                            If v4 <> Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2) Or DY = 2 Then
                                                If Define.gintCColorFlg = 1 Then
                                                    vv = vv & " <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).lngColor) & _
                                                                                 ">" & Trim(fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2, intLetters, 1)) & "</font>"
                                                Else
                                                    vv = vv & " " & Trim(fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2, intLetters, 1))
                                                End If
                                                v4 = Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2)
                                                DY = 1
                                            End If
                                        End If
                                    Next

                                Else

                                    For z = 1 To Define.Sentaku(DH2).intCRLTMAX

                                        If Mid(Define.Sentaku(DH2).CRLT(z).jFlg, DH8, 1) = "○" And (v4 <> Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2) _
                        Or DY = 2) Then

                                            If Mojiretsu0 = "" And v4 <> "" Then
                                                Mojiretsu0 = fstrSepa(v4, Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2)
                                            End If

                                            If vv = "" Then
                                                Mojiretsu4 = fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2, gintLetters, 1)
                                            Else
                                                Mojiretsu4 = fstrHead(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2, Mojiretsu0)
                                                For w = 1 To z - 1
                                                    If Define.Sentaku(DH2).CRLT(z).intC = Define.Sentaku(DH2).CRLT(w).intC Then
                                                        Mojiretsu4 = ""
                                                        Exit For
                                                    End If
                                                Next
                                            End If

                                            DY = 1
                                            v4 = Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2)

                                            If Define.gintCColorFlg = 1 Then
                                                If Left(Mojiretsu4, 1) = "、" Then
                                                    vv = vv & "、 <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).lngColor) & ">" & Trim(Mid(Mojiretsu4, 2)) & "</font>"
                                                Else
                                                    vv = vv & " <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).lngColor) & ">" & Trim(Mojiretsu4) & "</font>"
                                                End If
                                            Else
                                                vv = vv & Trim(Mojiretsu4)
                                            End If

                                        End If

                                    Next
                                End If
                        End Select

                    Else

                        ' Filtered listing: each member is kept only if its field chosen by cntFLG
                        ' matches cntT.
                        For z = 1 To Define.Sentaku(DH2).intCRLTMAX
                            ' Reset for every member, so a cntFLG outside 1 to 4 compares -1 with
                            ' cntT.
                            k = -1
                            ' The mapping is 1 to intC, 2 to intR, 3 to intL and 4 to intT.
                            Select Case cntFLG
                                Case 1
                                    k = Define.Sentaku(DH2).CRLT(z).intC
                                Case 2
                                    k = Define.Sentaku(DH2).CRLT(z).intR
                                Case 3
                                    k = Define.Sentaku(DH2).CRLT(z).intL
                                Case 4
                                    k = Define.Sentaku(DH2).CRLT(z).intT
                            End Select
                            Select Case gintprnRYAKU
                                Case 0

                                    ' This path has no DY = 2 override, so a matching name equal
                                    ' to the preceding regular lesson's name is not repeated.
                                    If k = cntT And Mid(Define.Sentaku(DH2).CRLT(z).jFlg, DH8, 1) = "○" Then
                                        If v4 <> Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName) Then
                                            If Define.gintCColorFlg = 1 Then
                                                vv = vv & " <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).lngColor) & _
                                                                     ">" & Trim(fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName, intLetters, 1)) & "</font>"
                                            Else
                                                vv = vv & " " & Trim(fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName, intLetters, 1))
                                            End If
                                            v4 = Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName)
                                            DY = 1
                                        End If
                                    End If

                                Case 1

                                    If k = cntT And Mid(Define.Sentaku(DH2).CRLT(z).jFlg, DH8, 1) = "○" Then
                                        If v4 <> Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1) Then
                                            If Define.gintCColorFlg = 1 Then
                                                vv = vv & " <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).lngColor) & _
                                                                       ">" & Trim(fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1, intLetters, 1)) & "</font>"
                                            Else
                                                vv = vv & " " & Trim(fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1, intLetters, 1))
                                            End If
                                            v4 = Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName1)
                                            DY = 1
                                        End If
                                    End If

                                Case 2

                                    If k = cntT And Mid(Define.Sentaku(DH2).CRLT(z).jFlg, DH8, 1) = "○" Then
                                        If v4 <> Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2) Then
                                            If Define.gintCColorFlg = 1 Then
                                                vv = vv & " <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).lngColor) & _
                                                                        ">" & Trim(fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2, intLetters, 1)) & "</font>"
                                            Else
                                                vv = vv & " " & Trim(fstrMoji(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2, intLetters, 1))
                                            End If
                                            v4 = Trim(Define.Class_Renamed(Define.Sentaku(DH2).CRLT(z).intC).strName2)
                                            DY = 1
                                        End If
                                    End If
                            End Select
                        Next

                    End If

                End If

            Else

                ' A regular lesson shows only the class referenced by CRLT(0) of
                ' Define.JUGYO(intNum(jj)).
                Select Case gintprnRYAKU
                    Case 0

                        ' The name is written when it differs from the last one or when DY = 1,
                        ' meaning an elective name came just before. Unlike the elective path, the
                        ' fstrMoji result is not trimmed.
                        If Trim(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName) <> v4 Or DY = 1 Then
                            If Define.gintCColorFlg = 1 Then
                                vv = vv & " <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).lngColor) & _
                                                     ">" & fstrMoji(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName, intLetters, 1) & "</font>"
                            Else
                                vv = vv & " " & fstrMoji(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName, intLetters, 1)
                            End If
                            v4 = Trim(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName)
                        End If

                    Case 1

                        If Trim(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName1) <> v4 Or DY = 1 Then
                            If Define.gintCColorFlg = 1 Then
                                vv = vv & " <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).lngColor) & _
                                                     ">" & fstrMoji(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName1, intLetters, 1) & "</font>"
                            Else
                                vv = vv & " " & fstrMoji(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName1, intLetters, 1)
                            End If
                            v4 = Trim(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName1)
                        End If

                    Case 2

                        If Trim(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName2) <> v4 Or DY = 1 Then
                            If Define.gintCColorFlg = 1 Then
                                vv = vv & " <font color=" & fstrRGBbColor(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).lngColor) & _
                                                     ">" & fstrMoji(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName2, intLetters, 1) & "</font>"
                            Else
                                vv = vv & " " & fstrMoji(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName2, intLetters, 1)
                            End If
                            v4 = Trim(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName2)
                        End If

                End Select

                ' Set even when nothing was appended, so the next elective group in gintSenflg = 1
                ' mode writes its first marked name unconditionally.
                DY = 2

            End If

        Next

        ' The result may end in a space left by the separator step.
        fstrJSCH = vv

    End Function

    ''' <summary>
    ''' Plain-text counterpart of fstrJSCH with the same entry walk and duplicate rules. Elective
    ''' groups are rendered entirely by fstrSenCSV in mode 3, with cntFLG and cntT passed through,
    ''' and no color tags are produced.
    ''' </summary>
    Public Function fstrJSC(ByRef InNK As Define2.tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String

        Dim vv, v4 As String
        Dim x, y As String
        Dim jj, DH1, DH2, DH4, DH5, DH8 As Integer
        Dim DX As Integer = 0
        Dim DY As Integer = 0

        vv = "" : v4 = ""
        x = "" : y = ""

        ' As in fstrJSCH, entries are 1 to intNum(0) and an empty record yields "".
        DH1 = InNK.intNum(0)

        For jj = 1 To DH1

            If jj > 1 Then
                vv = Trim(vv) & " "
            End If

            DH2 = InNK.intNum(jj)
            DH4 = InNK.intHOPT(jj)
            DH5 = InNK.intJnum(jj)
            DH8 = InNK.intKnum(jj)

            If DH4 > 29 Then
                ' Consecutive entries for the same group produce one call to fstrSenCSV.
                If DH2 <> DX Then
                    DX = DH2
                    ' The result is appended as is, and v4 is not updated from it, so later
                    ' comparisons still use the last regular name.
                    x = fstrSenCSV(DH2, 3, DH8, cntFLG, cntT)
                    vv = vv & x
                    ' DY becomes 1 only if the group produced visible text. Regular A, an empty
                    ' elective, then regular A gives "A " with A once; a visible elective in the
                    ' middle makes A appear twice.
                    If Trim(x) <> "" Then DY = 1
                End If
            Else

                Select Case gintprnRYAKU
                    Case 0

                        ' Same rule as the regular path of fstrJSCH, without color.
                        If Trim(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName) <> v4 Or DY = 1 Then
                            vv = vv & " " & fstrMoji(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName, intLetters, 1)
                            v4 = Trim(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName)
                        End If

                    Case 1

                        If Trim(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName1) <> v4 Or DY = 1 Then
                            vv = vv & " " & fstrMoji(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName1, intLetters, 1)
                            v4 = Trim(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName1)
                        End If

                    Case 2

                        If Trim(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName2) <> v4 Or DY = 1 Then
                            vv = vv & " " & fstrMoji(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName2, intLetters, 1)
                            v4 = Trim(Define.Class_Renamed(Define.JUGYO(InNK.intNum(jj)).CRLT(0).intC).strName2)
                        End If

                End Select

                ' Marks that a regular entry was seen, whether or not its name was appended.
                DY = 2

            End If
        Next
        ' Like fstrJSCH, the result can keep a trailing space.
        fstrJSC = vv
    End Function

    ''' <summary>
    ''' Reads only the first entry, intNum(1) and intKnum(1), whatever intNum(0) or intHOPT(1) hold,
    ''' and passes it to fstrSenCSV in mode 4.
    ''' </summary>
    Public Function fstrSR(ByRef InNK As Define2.tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String

        Dim vv, v4 As String
        Dim DH2, DH8 As Integer

        DH2 = InNK.intNum(1)
        DH8 = InNK.intKnum(1)
        ' Starts from the sPH prefix so the elective text follows it.
        vv = sPH
        v4 = ""

        Dim x As String = ""
        Dim y As String = ""
        vv = vv & fstrSenCSV(DH2, 4, DH8, cntFLG, cntT)
        ' If fstrSenCSV added nothing, vv still equals sPH, and an empty string is returned
        ' instead of the bare prefix.
        If vv = sPH Then vv = ""
        fstrSR = vv

    End Function

End Module

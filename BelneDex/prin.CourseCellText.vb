' Builds display strings of subject names from the Sentaku and JUGYO tables for the entries listed
' in a tblINDH2020 record, optionally wrapping each name in a font color tag. The color comes from
' the Class_Renamed, Room, Lesson or Teach row selected by gintJColorFlg. Sentaku rows only
' contribute names whose jFlg string carries "○" at the record's intKnum position. In some modes a
' row must also match cntT on the index field chosen by cntFLG. All functions only read the
' globals gintSenflg, gintprnRYAKU, gintJColorFlg, gintCSVSenMeiflg and intLetters, so these must
' be set before any call.
Option Strict Off
Option Explicit On

Partial Module prin


        '選択科目用
        Function fstrSSH(ByRef InNK As Define2.tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
            ' Colored name list for one selection group: only the record's first entry is used,
            ' and with gintSenflg = 1 every marked row is listed, otherwise only marked rows whose
            ' cntFLG-selected index equals cntT.
            With InNK
                Dim Sc, ii, Sx As Integer
                ' ii indexes Sentaku and Sx is a 1-based character position inside each row's jFlg
                ' string; entries beyond the first in intNum/intKnum are ignored here.
                ii = .intNum(1)
                Sx = .intKnum(1)

                Dim JName As String
                Dim cName As String

                JName = ""
                cName = ""

                Dim cFGname As String
                Dim JFGname As String
                cFGname = ""
                JFGname = ""

                Dim Tno As Integer

                ' Every appended name is closed with this tag, so each name becomes its own
                ' colored span rather than one span for the whole string.
                Dim fcol As String = "</font>"
                '選択登録用処理
                If gintSenflg = 1 Then
                    ' Only print modes 0, 1 and 2 produce output; any other gintprnRYAKU value
                    ' leaves the result empty.
                    Select Case gintprnRYAKU
                        Case 0, 1, 2
                            For Sc = 1 To Sentaku(ii).intCRLTMAX
                                ' Mid returns an empty string when Sx is past the end of jFlg, so
                                ' such rows never match; an Sx below 1 makes Mid throw instead.
                                If Mid(Sentaku(ii).CRLT(Sc).jFlg, Sx, 1) = "○" Then
                                    ' The opening tag's color is looked up through the row's
                                    ' class, room, lesson or teacher index, so that index must be
                                    ' valid in its table whenever the matching case is selected.
                                    Select Case gintJColorFlg
                                        Case 0
                                            cFGname = " <font color=" & fstrRGBbColor(0) & ">"
                                        Case 1
                                            cFGname = " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(ii).CRLT(Sc).intC).lngColor) & ">"
                                        Case 2
                                            cFGname = " <font color=" & fstrRGBbColor(Room(Sentaku(ii).CRLT(Sc).intR).lngColor) & ">"
                                        Case 3
                                            cFGname = " <font color=" & fstrRGBbColor(Lesson(Sentaku(ii).CRLT(Sc).intL).lngColor) & ">"
                                        Case 4
                                            cFGname = " <font color=" & fstrRGBbColor(Teach(Sentaku(ii).CRLT(Sc).intT).lngColor) & ">"

                                    End Select
                                    ' Duplicates are dropped only against the last name appended,
                                    ' so rows named A, A, B, A give " A B A" (each with its tag),
                                    ' not " A B".
                                    If JName <> Trim(Sentaku(ii).JName(Sc)) Then
                                        ' fstrMoji is applied with intLetters before trimming, and
                                        ' the trimmed raw name is kept for the next comparison, so
                                        ' the comparison uses the full name, not the shortened
                                        ' text.
                                        JFGname = JFGname & cFGname & " " & Trim(fstrMoji(Sentaku(ii).JName(Sc), intLetters, 1)) & fcol
                                        JName = Trim(Sentaku(ii).JName(Sc))
                                    End If
                                End If

                            Next Sc
                    End Select
                Else
                    For Sc = 1 To Sentaku(ii).intCRLTMAX
                        ' Reset per row; a cntFLG outside 1–4 leaves -1, so a row can then match
                        ' only when cntT is also -1.
                        Tno = -1
                        Select Case cntFLG
                            Case 1
                                Tno = Sentaku(ii).CRLT(Sc).intC
                            Case 2
                                Tno = Sentaku(ii).CRLT(Sc).intR
                            Case 3
                                Tno = Sentaku(ii).CRLT(Sc).intL
                            Case 4
                                Tno = Sentaku(ii).CRLT(Sc).intT
                        End Select

                        ' The color is looked up for every row, including rows the filter below
                        ' rejects, so all indices of every CRLT entry must be in range for the
                        ' selected table.
                        Select Case gintJColorFlg
                            Case 0
                                cFGname = " <font color=" & fstrRGBbColor(0) & ">"
                            Case 1
                                cFGname = " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(ii).CRLT(Sc).intC).lngColor) & ">"
                            Case 2
                                cFGname = " <font color=" & fstrRGBbColor(Room(Sentaku(ii).CRLT(Sc).intR).lngColor) & ">"
                            Case 3
                                cFGname = " <font color=" & fstrRGBbColor(Lesson(Sentaku(ii).CRLT(Sc).intL).lngColor) & ">"
                            Case 4
                                cFGname = " <font color=" & fstrRGBbColor(Teach(Sentaku(ii).CRLT(Sc).intT).lngColor) & ">"
                        End Select
                        ' The three print modes apply the same test: the selected index must equal
                        ' cntT and the jFlg mark must be set.
                        Select Case gintprnRYAKU
                            Case 0 '選択用　SETリセット後
                                If Tno = cntT And Mid(Sentaku(ii).CRLT(Sc).jFlg, Sx, 1) = "○" Then
                                    If JName <> Trim(Sentaku(ii).JName(Sc)) Then
                                        JFGname = JFGname & cFGname & " " & Trim(fstrMoji(Sentaku(ii).JName(Sc), intLetters, 1)) & fcol
                                        JName = Trim(Sentaku(ii).JName(Sc))

                                    End If


                                End If
                            Case 1 '選択用　３１以降科目　セット済

                                If Tno = cntT And Mid(Sentaku(ii).CRLT(Sc).jFlg, Sx, 1) = "○" Then
                                    If JName <> Trim(Sentaku(ii).JName(Sc)) Then
                                        JFGname = JFGname & cFGname & " " & Trim(fstrMoji(Sentaku(ii).JName(Sc), intLetters, 1)) & fcol
                                        JName = Trim(Sentaku(ii).JName(Sc))
                                    End If


                                End If

                            Case 2
                                If Tno = cntT And Mid(Sentaku(ii).CRLT(Sc).jFlg, Sx, 1) = "○" Then
                                    If JName <> Trim(Sentaku(ii).JName(Sc)) Then
                                        JFGname = JFGname & cFGname & " " & Trim(fstrMoji(Sentaku(ii).JName(Sc), intLetters, 1)) & fcol
                                        JName = Trim(Sentaku(ii).JName(Sc))

                                    End If


                                End If

                        End Select

                    Next Sc
                End If
                ' An empty string means no row passed the mark and filter tests.
                Return JFGname
            End With

        End Function


        '非選択用
        Function fstrJJSS(ByRef InNK As Define2.tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
            ' Plain-text name list over all entries of the record: entries with intHOPT above 29
            ' draw names from Sentaku rows, the rest draw a single name from JUGYO, and no color
            ' tags are added.
            With InNK
                Dim Sc, Tno, ii, Si, Sx As Integer

                Dim JName As String
                Dim cName As String
                Dim pName As String

                JName = ""
                cName = ""
                pName = ""

                Dim cFGname As String
                Dim JFGname As String
                Dim pFGname As String
                cFGname = ""
                JFGname = ""
                pFGname = ""

                Dim Hc As Integer
                Dim BTno As Integer

                ' BTno remembers the last Sentaku index handled, so consecutive entries that share
                ' the same Si are expanded only once; starting at 0 also skips an Si of 0 when it
                ' comes first.
                BTno = 0
                Dim Tno1 As Integer
                Dim Kno As Integer
                Dim ishalf As Integer
                ishalf = 0
                Kno = 0
                '選択用　３１以降科目　未セット
                '科目数分のループ
                For ii = 1 To .intNum(0)
                    ' intNum(0) holds the entry count. Trimming before adding the separator gives,
                    ' for names A then B, " A" after the first entry and "A  B" after the second
                    ' (two spaces, since each name brings its own leading space).
                    If ii > 1 Then JFGname = Trim(JFGname) & " "
                    Si = .intNum(ii)
                    Hc = .intHOPT(ii)
                    Tno = .intJnum(ii)
                    Sx = .intKnum(ii)
                    ' The intHOPT value splits entries: above 29 they are resolved through Sentaku
                    ' rows and the jFlg mark, otherwise directly through JUGYO.
                    If Hc > 29 Then
                        If Si <> BTno Then
                            BTno = Si
                            ' With gintCSVSenMeiflg = 0 every marked row is listed regardless of
                            ' cntT; any other value adds the cntFLG/cntT filter below.
                            If gintCSVSenMeiflg = 0 Then


                                Select Case gintprnRYAKU
                                    Case 0, 1, 2
                                        For Sc = 1 To Sentaku(Si).intCRLTMAX
                                            ' Sx comes from this entry's intKnum, so different
                                            ' entries can test different mark positions in the
                                            ' same jFlg string.
                                            If Mid(Sentaku(Si).CRLT(Sc).jFlg, Sx, 1) = "○" Then
                                                If JName <> Trim(Sentaku(Si).JName(Sc)) Then
                                                    JFGname = JFGname & " " & Trim(fstrMoji(Sentaku(Si).JName(Sc), intLetters, 1))
                                                    JName = Trim(Sentaku(Si).JName(Sc))
                                                    ishalf = 1
                                                End If
                                            End If
                                        Next Sc
                                End Select

                            Else


                                For Sc = 1 To Sentaku(Si).intCRLTMAX
                                    ' Same selection as in fstrSSH: cntFLG picks class, room,
                                    ' lesson or teacher index, and -1 stays when cntFLG is outside
                                    ' 1–4.
                                    Tno1 = -1
                                    Select Case cntFLG
                                        Case 1
                                            Tno1 = Sentaku(Si).CRLT(Sc).intC
                                        Case 2
                                            Tno1 = Sentaku(Si).CRLT(Sc).intR
                                        Case 3
                                            Tno1 = Sentaku(Si).CRLT(Sc).intL
                                        Case 4
                                            Tno1 = Sentaku(Si).CRLT(Sc).intT
                                    End Select

                                    Select Case gintprnRYAKU
                                        Case 0, 1, 2
                                            If Tno1 = cntT And Mid(Sentaku(Si).CRLT(Sc).jFlg, Sx, 1) = "○" Then
                                                If JName <> Trim(Sentaku(Si).JName(Sc)) Then
                                                    JFGname = JFGname & " " & Trim(fstrMoji(Sentaku(Si).JName(Sc), intLetters, 1))
                                                    JName = Trim(Sentaku(Si).JName(Sc))
                                                    ishalf = 1
                                                End If
                                            End If
                                    End Select
                                Next Sc
                            End If

                        End If
                    Else
                        ' JName is shared with the Sentaku branch, so a JUGYO name equal to the
                        ' previously appended name, from either branch, is not repeated.
                        Select Case gintprnRYAKU
                            Case 0, 1, 2
                                If Trim(JUGYO(InNK.intNum(ii)).strName) <> JName Then
                                    ' The comparison uses the trimmed name, but the text appended
                                    ' is fstrMoji's result without trimming.
                                    JFGname = JFGname & " " & fstrMoji(JUGYO(InNK.intNum(ii)).strName, intLetters, 1)
                                    JName = Trim(JUGYO(InNK.intNum(ii)).strName)
                                End If
                        End Select
                        '教師なし
                        ishalf = 2
                    End If
                Next ii

                ' Outside print modes 0–2 no names are appended, but the separators still leave
                ' the result as entry-count minus one trailing spaces trimmed down to at most one.
                Return JFGname
            End With

        End Function

        Function fstrJJSSH(ByRef InNK As Define2.tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
            ' Colored counterpart of fstrJJSS: the same walk over all entries, but each name is
            ' wrapped in a font tag, and gintSenflg rather than gintCSVSenMeiflg decides whether
            ' Sentaku rows are filtered by cntT.
            With InNK
                Dim Sc, Tno, ii, Si, Sx As Integer

                Dim JName As String
                Dim cName As String
                Dim pName As String

                JName = ""
                cName = ""
                pName = ""

                Dim cFGname As String
                Dim JFGname As String
                Dim pFGname As String
                cFGname = ""
                JFGname = ""
                pFGname = ""

                Dim Hc As Integer
                Dim BTno As Integer

                BTno = 0
                Dim Tno1 As Integer
                Dim Kno As Integer
                Dim ishalf As Integer
                ishalf = 0
                Kno = 0
                '選択用　３１以降科目　未セット
                Dim fcol As String = "</font>"

                '科目数分のループ
                For ii = 1 To .intNum(0)
                    ' Trimming here also strips the leading space of the first opening tag, since
                    ' each tag starts with a space.
                    If ii > 1 Then JFGname = Trim(JFGname) & " "
                    Si = .intNum(ii)
                    Hc = .intHOPT(ii)
                    Tno = .intJnum(ii)
                    Sx = .intKnum(ii)
                    If Hc > 29 Then
                        If Si <> BTno Then
                            BTno = Si
                            ' gintSenflg = 1 lists every marked row without the cntT filter; other
                            ' values apply the filter in the Else branch.
                            If gintSenflg = 1 Then
                                For Sc = 1 To Sentaku(Si).intCRLTMAX

                                    If Mid(Sentaku(Si).CRLT(Sc).jFlg, Sx, 1) = "○" Then


                                        ' In this branch the color is looked up only for marked
                                        ' rows, so unmarked rows' indices are never dereferenced
                                        ' here, unlike the filtered branch below.
                                        Select Case gintJColorFlg
                                            Case 0
                                                cFGname = " <font color=" & fstrRGBbColor(0) & ">"
                                            Case 1
                                                cFGname = " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(Si).CRLT(Sc).intC).lngColor) & ">"
                                            Case 2
                                                cFGname = " <font color=" & fstrRGBbColor(Room(Sentaku(Si).CRLT(Sc).intR).lngColor) & ">"
                                            Case 3
                                                cFGname = " <font color=" & fstrRGBbColor(Lesson(Sentaku(Si).CRLT(Sc).intL).lngColor) & ">"
                                            Case 4
                                                cFGname = " <font color=" & fstrRGBbColor(Teach(Sentaku(Si).CRLT(Sc).intT).lngColor) & ">"
                                        End Select
                                        ' The three cases append identically; print modes outside
                                        ' 0–2 skip the row even though it is marked.
                                        Select Case gintprnRYAKU
                                            Case 0
                                                If JName <> Trim(Sentaku(Si).JName(Sc)) Then
                                                    JFGname = JFGname & cFGname & " " & Trim(fstrMoji(Sentaku(Si).JName(Sc), intLetters, 1)) & fcol
                                                    JName = Trim(Sentaku(Si).JName(Sc))
                                                    ishalf = 1
                                                End If
                                            Case 1
                                                If JName <> Trim(Sentaku(Si).JName(Sc)) Then
                                                    JFGname = JFGname & cFGname & " " & Trim(fstrMoji(Sentaku(Si).JName(Sc), intLetters, 1)) & fcol
                                                    JName = Trim(Sentaku(Si).JName(Sc))
                                                    ishalf = 1
                                                End If
                                            Case 2
                                                If JName <> Trim(Sentaku(Si).JName(Sc)) Then
                                                    JFGname = JFGname & cFGname & " " & Trim(fstrMoji(Sentaku(Si).JName(Sc), intLetters, 1)) & fcol
                                                    JName = Trim(Sentaku(Si).JName(Sc))
                                                    ishalf = 1
                                                End If
                                        End Select
                                    End If
                                Next Sc

                            Else


                                For Sc = 1 To Sentaku(Si).intCRLTMAX
                                    Tno1 = -1
                                    Select Case cntFLG
                                        Case 1
                                            Tno1 = Sentaku(Si).CRLT(Sc).intC
                                        Case 2
                                            Tno1 = Sentaku(Si).CRLT(Sc).intR
                                        Case 3
                                            Tno1 = Sentaku(Si).CRLT(Sc).intL
                                        Case 4
                                            Tno1 = Sentaku(Si).CRLT(Sc).intT
                                    End Select

                                    ' Here the color lookup runs for every row before the filter,
                                    ' so every row's index for the chosen table must be valid.
                                    Select Case gintJColorFlg
                                        Case 0
                                            cFGname = " <font color=" & fstrRGBbColor(0) & ">"
                                        Case 1
                                            cFGname = " <font color=" & fstrRGBbColor(Class_Renamed(Sentaku(Si).CRLT(Sc).intC).lngColor) & ">"
                                        Case 2
                                            cFGname = " <font color=" & fstrRGBbColor(Room(Sentaku(Si).CRLT(Sc).intR).lngColor) & ">"
                                        Case 3
                                            cFGname = " <font color=" & fstrRGBbColor(Lesson(Sentaku(Si).CRLT(Sc).intL).lngColor) & ">"
                                        Case 4
                                            cFGname = " <font color=" & fstrRGBbColor(Teach(Sentaku(Si).CRLT(Sc).intT).lngColor) & ">"
                                    End Select
                                    Select Case gintprnRYAKU
                                        Case 0, 1, 2
                                            If Tno1 = cntT And Mid(Sentaku(Si).CRLT(Sc).jFlg, Sx, 1) = "○" Then
                                                If JName <> Trim(Sentaku(Si).JName(Sc)) Then
                                                    JFGname = JFGname & cFGname & " " & Trim(fstrMoji(Sentaku(Si).JName(Sc), intLetters, 1)) & fcol
                                                    JName = Trim(Sentaku(Si).JName(Sc))
                                                    ishalf = 1
                                                End If
                                            End If
                                    End Select
                                Next Sc
                            End If

                        End If
                    Else
                        Select Case gintprnRYAKU
                            Case 0, 1, 2
                                ' A JUGYO entry's color indices are taken from its CRLT(0)
                                ' element.
                                Select Case gintJColorFlg
                                    Case 0
                                        cFGname = " <font color=" & fstrRGBbColor(0) & ">"
                                    Case 1
                                        cFGname = " <font color=" & fstrRGBbColor(Class_Renamed(JUGYO(InNK.intNum(ii)).CRLT(0).intC).lngColor) & ">"
                                    Case 2
                                        cFGname = " <font color=" & fstrRGBbColor(Room(JUGYO(InNK.intNum(ii)).CRLT(0).intR).lngColor) & ">"
                                    Case 3
                                        cFGname = " <font color=" & fstrRGBbColor(Lesson(JUGYO(InNK.intNum(ii)).CRLT(0).intL).lngColor) & ">"
                                    Case 4
                                        cFGname = " <font color=" & fstrRGBbColor(Teach(JUGYO(InNK.intNum(ii)).CRLT(0).intT).lngColor) & ">"
                                End Select
                                '教師なし
                                If Trim(JUGYO(InNK.intNum(ii)).strName) <> JName Then
                                    ' The space before the name sits inside the font tag, after
                                    ' the space that starts the tag itself.
                                    JFGname = JFGname & cFGname & " " & fstrMoji(JUGYO(InNK.intNum(ii)).strName, intLetters, 1) & fcol
                                    JName = Trim(JUGYO(InNK.intNum(ii)).strName)
                                End If
                        End Select

                        ishalf = 2
                    End If
                Next ii

                ' JName carries across entries, so two consecutive entries resolving to the same
                ' name produce it once.
                Return JFGname
            End With

        End Function
        Function fstrST(ByRef InNK As Define2.tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
            ' Starts from sPH, appends what fstrSenCSV returns for the first entry, and reports an
            ' empty string when nothing was appended.
            With InNK
                Dim ii, Sx As Integer
                ' Only the first entry's Sentaku index and mark position are passed on; the
                ' constant 1 is the second argument to fstrSenCSV.
                ii = .intNum(1)
                Sx = .intKnum(1)

                Dim JName As String
                Dim cName As String

                JName = ""
                cName = ""

                Dim cFGname As String
                Dim JFGname As String
                cFGname = ""
                JFGname = sPH

                '選択登録用処理

                JFGname = JFGname & fstrSenCSV(ii, 1, Sx, cntFLG, cntT)

                ' Comparing against sPH detects an empty fstrSenCSV result, so callers never
                ' receive sPH on its own.
                If JFGname = sPH Then
                    JFGname = ""
                End If
                Return JFGname
            End With

        End Function

    End Module

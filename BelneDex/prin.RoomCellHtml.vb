' Builds the room-name text shown in one timetable cell, as plain text or with each name wrapped
' in an HTML font-color tag. fstrJSRH walks every entry of the cell's tblINDH2020 record. It reads
' room names from Sentaku rows when an entry's intHOPT is 30 or more, and from row 0 of JUGYO
' otherwise. Module-wide flags choose which name field to use, whether to colour names, and how
' rooms of one selection are listed. fstrSL instead passes only the first entry to fstrSenCSV and
' returns empty text when that adds nothing after sPH.
Option Strict Off
Option Explicit On

Partial Module prin
    '-------------------------------------------
    'Function Name:fstrJSRH
    'Arguments:InNK:jugyoNo.
    '          cntT:時間
    '          cntFLG:教室順　cntFLG=1　学級順  cntFLG=2　教師順  cntFLG=3
    Public Function fstrJSRH(ByRef InNK As tblINDH2020,
                ByRef cntT As Integer, ByRef cntFLG As Integer) As String
        ' The result is built by appending to strWork in entry order. strKyo holds the last name
        ' written, so a name equal to it is normally not repeated. strKyo starts as Nothing, which
        ' VB string comparison treats as an empty string.
        Dim strWork As String = ""
        Dim strName As String = ""
        Dim strNamewk As String = ""
        Dim nCnt, nCntKyo, nSen, nCYoubi, nJnum, nKnum, intKyoCnt, nCntDup As Integer
        Dim intTADD, CCR As Integer
        Dim strKyo As String
        Dim strSepa As String = ""
        Dim strKyo1 As String
        ' Holds the Sentaku index of the last selection entry handled. It is not reset by JUGYO
        ' entries, so a selection entry whose index matches it is skipped even when other entries
        ' lie between them.
        Dim cSenBk As Integer = 0
        ' Takes the value 1 after a selection room is written and 2 after any JUGYO entry. Each
        ' branch tests the other kind's value so that the first name after a change of kind is
        ' written even when it equals strKyo.
        intKyoCnt = 0 ' 教室の数
        ' intNum(0) holds the entry count, so a count of 0 returns an empty string.
        For nCnt = 1 To InNK.intNum(0)
            ' Trimming before adding one space removes the leading space of the first name. For
            ' example, " A" becomes "A " and the next name appended as " B" follows it.
            If nCnt > 1 Then strWork = Trim(strWork) & " "
            nSen = InNK.intNum(nCnt)
            nCYoubi = InNK.intHOPT(nCnt)
            nJnum = InNK.intJnum(nCnt)
            ' Used as a 1-based character position in each Sentaku row's jFlg, which picks out
            ' this lesson's mark.
            nKnum = InNK.intKnum(nCnt) '選択授業回数
            '============================
            If nCYoubi >= 30 Then
                ' Only the first of several entries carrying the same selection index writes
                ' rooms, so a selection spanning several entries lists its rooms once.
                If nSen <> cSenBk Then
                    cSenBk = nSen
                    '------------------ver2.6
                    If gintSenflg = 1 Then '選択情報を表示する
                        ' With gintSenflg = 1, every marked row of the selection is listed and
                        ' cntT is ignored. gintprnRYAKU picks the name field: 0 uses strName, 1
                        ' uses strName1 and 2 uses strName2, and each case repeats the same logic
                        ' on its field.
                        Select Case gintprnRYAKU
                            Case 0 'composite
                                ' In this mode each marked row writes its own name, shortened by
                                ' fstrMoji with intLetters, behind a single space.
                                If gintSenClsflg = 0 Then '分割学級を一緒に表示しない
                                    For CCR = 1 To Sentaku(nSen).intCRLTMAX
                                        ' For example, with jFlg "○×○" and nKnum 2, Mid gives "×"
                                        ' and the row is skipped, while nKnum 3 gives "○" and the
                                        ' row is used.
                                        If Mid(Sentaku(nSen).CRLT(CCR).jFlg, nKnum, 1) = "○" Then
                                            ' Consecutive marked rows naming the same room write
                                            ' it once. For rooms A, A, B the output is " A B". The
                                            ' intKyoCnt = 2 test still writes A when the previous
                                            ' entry was a JUGYO lesson that wrote A.
                                            If strKyo <> Trim(Room(Sentaku(nSen).CRLT(CCR).intR).strName) Or intKyoCnt = 2 Then
                                                '教室 
                                                If gintRColorFlg = 1 Then
                                                    ' fstrRGBbColor turns the room's lngColor into the
                                                    ' attribute value. Only the shortened name goes
                                                    ' inside the tag.
                                                    strWork = strWork & " <font color=" & fstrRGBbColor(Room(Sentaku(nSen).CRLT(CCR).intR).lngColor) & ">" & Trim(fstrMoji(Room(Sentaku(nSen).CRLT(CCR).intR).strName, intLetters, 1)) & "</font>"
                                                Else
                                                    strWork = strWork & " " & Trim(fstrMoji(Room(Sentaku(nSen).CRLT(CCR).intR).strName, intLetters, 1))
                                                End If
                                                ' The full trimmed name is stored rather than the
                                                ' shortened one, so later comparisons use full
                                                ' names.
                                                strKyo = Trim(Room(Sentaku(nSen).CRLT(CCR).intR).strName)
                                                intKyoCnt = 1
                                            End If
                                        End If
                                    Next CCR
                                Else
                                    '選択情報を表示する  分割学級を一緒に表示する
                                    For CCR = 1 To Sentaku(nSen).intCRLTMAX
                                        ' The mark and repeat tests are joined in one condition
                                        ' here, but the rule is the same as in the per-row mode.
                                        If Mid(Sentaku(nSen).CRLT(CCR).jFlg, nKnum, 1) = "○" And (strKyo <> Trim(Room(Sentaku(nSen).CRLT(CCR).intR).strName) Or intKyoCnt = 2) Then
                                            ' strSepa is set only once per call, from the first
                                            ' pair of different names met. It is then reused for
                                            ' every later name, including names in later entries.
                                            If strSepa = "" And strKyo <> "" Then strSepa = fstrSepa(strKyo, Room(Sentaku(nSen).CRLT(CCR).intR).strName)
                                            ' The first name of the whole cell is shortened with
                                            ' gintLetters by fstrMoji. Every later name goes
                                            ' through fstrHead with the stored separator.
                                            If strWork = "" Then
                                                strKyo1 = fstrMoji(Room(Sentaku(nSen).CRLT(CCR).intR).strName, gintLetters, 1)
                                            Else
                                                ' A later name is blanked when its room index
                                                ' already appears in any earlier row of this
                                                ' selection. The check does not look at that earlier
                                                ' row's mark.
                                                strKyo1 = fstrHead(Room(Sentaku(nSen).CRLT(CCR).intR).strName, strSepa)
                                                ' 重複の合成の場合、同じ名称を表示しない
                                                For nCntDup = 1 To CCR - 1
                                                    If Sentaku(nSen).CRLT(CCR).intR = Sentaku(nSen).CRLT(nCntDup).intR Then
                                                        strKyo1 = ""
                                                        Exit For
                                                    End If
                                                Next

                                            End If
                                            intKyoCnt = 1
                                            strKyo = Trim(Room(Sentaku(nSen).CRLT(CCR).intR).strName)
                                            If gintRColorFlg = 1 Then
                                                ' When fstrHead's result begins with "、", the mark
                                                ' stays outside the tag. For example, "、B" is
                                                ' written as "、 <font color=…>B</font>".
                                                If Left(strKyo1, 1) = "、" Then
                                                    strWork = strWork & "、 <font color=" & fstrRGBbColor(Room(Sentaku(nSen).CRLT(CCR).intR).lngColor) & ">" & Trim(Mid(strKyo1, 2)) & "</font>"
                                                Else
                                                    strWork = strWork & " <font color=" & fstrRGBbColor(Room(Sentaku(nSen).CRLT(CCR).intR).lngColor) & ">" & Trim(strKyo1) & "</font>"
                                                End If
                                            Else
                                                ' Without colour, the name is appended with no space
                                                ' of its own.
                                                strWork = strWork & Trim(strKyo1)
                                            End If
                                        End If
                                    Next CCR
                                End If
                                'add ver2.2
                            Case 1 'name1
                                ' Same as case 0, but every name read, compared and stored comes
                                ' from strName1.
                                If gintSenClsflg = 0 Then '分割学級を一緒に表示しない
                                    For CCR = 1 To Sentaku(nSen).intCRLTMAX
                                        If Mid(Sentaku(nSen).CRLT(CCR).jFlg, nKnum, 1) = "○" Then
                                            If strKyo <> Trim(Room(Sentaku(nSen).CRLT(CCR).intR).strName1) Or intKyoCnt = 2 Then
                                                '教室 
                                                If gintRColorFlg = 1 Then
                                                    strWork = strWork & " <font color=" & fstrRGBbColor(Room(Sentaku(nSen).CRLT(CCR).intR).lngColor) & ">" & Trim(fstrMoji(Room(Sentaku(nSen).CRLT(CCR).intR).strName1, intLetters, 1)) & "</font>"
                                                Else
                                                    strWork = strWork & " " & Trim(fstrMoji(Room(Sentaku(nSen).CRLT(CCR).intR).strName1, intLetters, 1))
                                                End If
                                                strKyo = Trim(Room(Sentaku(nSen).CRLT(CCR).intR).strName1)
                                                intKyoCnt = 1
                                            End If
                                        End If
                                    Next CCR
                                Else
                                    '選択情報を表示する  分割学級を一緒に表示する
                                    For CCR = 1 To Sentaku(nSen).intCRLTMAX
                                        ' Cases 1 and 2 compare against strName1 or strName2, the
                                        ' name strKyo stores.
                                        If Mid(Sentaku(nSen).CRLT(CCR).jFlg, nKnum, 1) = "○" And (strKyo <> Trim(Room(Sentaku(nSen).CRLT(CCR).intR).strName1) Or intKyoCnt = 2) Then
                                            If strSepa = "" And strKyo <> "" Then strSepa = fstrSepa(strKyo, Room(Sentaku(nSen).CRLT(CCR).intR).strName1)
                                            If strWork = "" Then
                                                strKyo1 = fstrMoji(Room(Sentaku(nSen).CRLT(CCR).intR).strName1, gintLetters, 1)
                                            Else
                                                strKyo1 = fstrHead(Room(Sentaku(nSen).CRLT(CCR).intR).strName1, strSepa)
                                                ' 重複の合成の場合、同じ名称を表示しない
                                                For nCntDup = 1 To CCR - 1
                                                    If Sentaku(nSen).CRLT(CCR).intR = Sentaku(nSen).CRLT(nCntDup).intR Then
                                                        strKyo1 = ""
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            intKyoCnt = 1
                                            strKyo = Trim(Room(Sentaku(nSen).CRLT(CCR).intR).strName1)
                                            If gintRColorFlg = 1 Then
                                                If Left(strKyo1, 1) = "、" Then
                                                    strWork = strWork & "、 <font color=" & fstrRGBbColor(Room(Sentaku(nSen).CRLT(CCR).intR).lngColor) & ">" & Trim(Mid(strKyo1, 2)) & "</font>"
                                                Else
                                                    strWork = strWork & " <font color=" & fstrRGBbColor(Room(Sentaku(nSen).CRLT(CCR).intR).lngColor) & ">" & Trim(strKyo1) & "</font>"
                                                End If
                                            Else
                                                strWork = strWork & Trim(strKyo1)
                                            End If
                                        End If
                                    Next CCR
                                End If
                            ' Same as case 0, but every name read, compared and stored comes from
                            ' strName2.
                            Case 2 'name2
                                If gintSenClsflg = 0 Then '分割学級を一緒に表示しない
                                    For CCR = 1 To Sentaku(nSen).intCRLTMAX
                                        If Mid(Sentaku(nSen).CRLT(CCR).jFlg, nKnum, 1) = "○" Then
                                            If strKyo <> Trim(Room(Sentaku(nSen).CRLT(CCR).intR).strName2) Or intKyoCnt = 2 Then
                                                '教室 
                                                If gintRColorFlg = 1 Then
                                                    strWork = strWork & " <font color=" & fstrRGBbColor(Room(Sentaku(nSen).CRLT(CCR).intR).lngColor) & ">" & Trim(fstrMoji(Room(Sentaku(nSen).CRLT(CCR).intR).strName2, intLetters, 1)) & "</font>"
                                                Else
                                                    strWork = strWork & " " & Trim(fstrMoji(Room(Sentaku(nSen).CRLT(CCR).intR).strName2, intLetters, 1))
                                                End If
                                                strKyo = Trim(Room(Sentaku(nSen).CRLT(CCR).intR).strName2)
                                                intKyoCnt = 1
                                            End If
                                        End If
                                    Next CCR
                                Else
                                    '選択情報を表示する  分割学級を一緒に表示する
                                    For CCR = 1 To Sentaku(nSen).intCRLTMAX
                                        If Mid(Sentaku(nSen).CRLT(CCR).jFlg, nKnum, 1) = "○" And (strKyo <> Trim(Room(Sentaku(nSen).CRLT(CCR).intR).strName2) Or intKyoCnt = 2) Then
                                            If strSepa = "" And strKyo <> "" Then strSepa = fstrSepa(strKyo, Room(Sentaku(nSen).CRLT(CCR).intR).strName2)
                                            If strWork = "" Then
                                                strKyo1 = fstrMoji(Room(Sentaku(nSen).CRLT(CCR).intR).strName2, gintLetters, 1)
                                            Else
                                                strKyo1 = fstrHead(Room(Sentaku(nSen).CRLT(CCR).intR).strName2, strSepa)
                                                ' 重複の合成の場合、同じ名称を表示しない
                                                For nCntDup = 1 To CCR - 1
                                                    If Sentaku(nSen).CRLT(CCR).intR = Sentaku(nSen).CRLT(nCntDup).intR Then
                                                        strKyo1 = ""
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                            intKyoCnt = 1
                                            strKyo = Trim(Room(Sentaku(nSen).CRLT(CCR).intR).strName2)
                                            If gintRColorFlg = 1 Then
                                                If Left(strKyo1, 1) = "、" Then
                                                    strWork = strWork & "、 <font color=" & fstrRGBbColor(Room(Sentaku(nSen).CRLT(CCR).intR).lngColor) & ">" & Trim(Mid(strKyo1, 2)) & "</font>"
                                                Else
                                                    strWork = strWork & " <font color=" & fstrRGBbColor(Room(Sentaku(nSen).CRLT(CCR).intR).lngColor) & ">" & Trim(strKyo1) & "</font>"
                                                End If
                                            Else
                                                strWork = strWork & Trim(strKyo1)
                                            End If
                                        End If
                                    Next CCR
                                End If

                        End Select
                    Else
                        ' With gintSenflg other than 1, only rows whose field chosen by cntFLG
                        ' equals cntT are listed. For example, cntFLG 2 compares the row's room
                        ' index intR with cntT.
                        For nCntKyo = 1 To Sentaku(nSen).intCRLTMAX
                            ' The -1 default means a cntFLG outside 1 to 4 matches no row, unless
                            ' cntT is itself -1.
                            intTADD = -1
                            Select Case cntFLG
                                Case 1
                                    intTADD = Sentaku(nSen).CRLT(nCntKyo).intC
                                Case 2
                                    intTADD = Sentaku(nSen).CRLT(nCntKyo).intR
                                Case 3
                                    intTADD = Sentaku(nSen).CRLT(nCntKyo).intL
                                Case 4
                                    intTADD = Sentaku(nSen).CRLT(nCntKyo).intT
                            End Select
                            Select Case gintprnRYAKU
                                Case 0 'composite
                                    If intTADD = cntT And Mid(Sentaku(nSen).CRLT(nCntKyo).jFlg, nKnum, 1) = "○" Then
                                        ' Unlike the gintSenflg = 1 path, this test has no
                                        ' intKyoCnt override. A matching name equal to the last
                                        ' one written is skipped even right after a JUGYO entry.
                                        If strKyo <> Trim(Room(Sentaku(nSen).CRLT(nCntKyo).intR).strName) Then
                                            '教室 
                                            If gintRColorFlg = 1 Then
                                                strWork = strWork & " <font color=" & fstrRGBbColor(Room(Sentaku(nSen).CRLT(nCntKyo).intR).lngColor) & ">" & Trim(fstrMoji(Room(Sentaku(nSen).CRLT(nCntKyo).intR).strName, intLetters, 1)) & "</font>"
                                            Else
                                                strWork = strWork & " " & Trim(fstrMoji(Room(Sentaku(nSen).CRLT(nCntKyo).intR).strName, intLetters, 1))
                                            End If
                                            strKyo = Trim(Room(Sentaku(nSen).CRLT(nCntKyo).intR).strName)
                                            intKyoCnt = 1
                                        End If
                                    End If
                                ' Same filtering as case 0, using strName1.
                                Case 1 'add ver2.2
                                    If intTADD = cntT And Mid(Sentaku(nSen).CRLT(nCntKyo).jFlg, nKnum, 1) = "○" Then
                                        If strKyo <> Trim(Room(Sentaku(nSen).CRLT(nCntKyo).intR).strName1) Then
                                            '教室 
                                            If gintRColorFlg = 1 Then
                                                strWork = strWork & " <font color=" & fstrRGBbColor(Room(Sentaku(nSen).CRLT(nCntKyo).intR).lngColor) & ">" & Trim(fstrMoji(Room(Sentaku(nSen).CRLT(nCntKyo).intR).strName1, intLetters, 1)) & "</font>"
                                            Else
                                                strWork = strWork & " " & Trim(fstrMoji(Room(Sentaku(nSen).CRLT(nCntKyo).intR).strName1, intLetters, 1))
                                            End If
                                            strKyo = Trim(Room(Sentaku(nSen).CRLT(nCntKyo).intR).strName1)
                                            intKyoCnt = 1
                                        End If
                                    End If
                                ' Same filtering as case 0, using strName2.
                                Case 2
                                    If intTADD = cntT And Mid(Sentaku(nSen).CRLT(nCntKyo).jFlg, nKnum, 1) = "○" Then
                                        If strKyo <> Trim(Room(Sentaku(nSen).CRLT(nCntKyo).intR).strName2) Then
                                            '教室 
                                            If gintRColorFlg = 1 Then
                                                strWork = strWork & " <font color=" & fstrRGBbColor(Room(Sentaku(nSen).CRLT(nCntKyo).intR).lngColor) & ">" & Trim(fstrMoji(Room(Sentaku(nSen).CRLT(nCntKyo).intR).strName2, intLetters, 1)) & "</font>"
                                            Else
                                                strWork = strWork & " " & Trim(fstrMoji(Room(Sentaku(nSen).CRLT(nCntKyo).intR).strName2, intLetters, 1))
                                            End If
                                            strKyo = Trim(Room(Sentaku(nSen).CRLT(nCntKyo).intR).strName2)
                                            intKyoCnt = 1
                                        End If
                                    End If
                            End Select
                        Next nCntKyo
                    End If
                End If
                'Endif 選択科
            Else
                ' -----------tblJUGYO() を探す
                Select Case gintprnRYAKU
                    ' A plain lesson shows only the room of its JUGYO row 0, looked up through the
                    ' entry's intNum value.
                    Case 0
                        ' intKyoCnt = 1 forces the name to be written when the previous entry
                        ' wrote a selection room. Otherwise a name equal to strKyo is skipped.
                        If Trim(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).strName) <> strKyo Or intKyoCnt = 1 Then
                            '教室 
                            If gintRColorFlg = 1 Then
                                ' Unlike the selection branch, the shortened name is not trimmed
                                ' here, so padding returned by fstrMoji stays in the output.
                                strWork = strWork & " <font color=" & fstrRGBbColor(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).lngColor) & ">" & fstrMoji(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).strName, intLetters, 1) & "</font>"
                            Else
                                strWork = strWork & " " & fstrMoji(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).strName, intLetters, 1)
                            End If
                            ' Trimmed for comparison only, matching how the selection branch
                            ' stores names.
                            strKyo = Trim(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).strName)
                        End If
                    Case 1
                        If Trim(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).strName1) <> strKyo Or intKyoCnt = 1 Then
                            '教室 
                            If gintRColorFlg = 1 Then
                                strWork = strWork & " <font color=" & fstrRGBbColor(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).lngColor) & ">" & fstrMoji(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).strName1, intLetters, 1) & "</font>"
                            Else
                                strWork = strWork & " " & fstrMoji(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).strName1, intLetters, 1)
                            End If
                            strKyo = Trim(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).strName1)
                        End If
                    Case 2
                        If Trim(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).strName2) <> strKyo Or intKyoCnt = 1 Then
                            '教室 
                            If gintRColorFlg = 1 Then
                                strWork = strWork & " <font color=" & fstrRGBbColor(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).lngColor) & ">" & fstrMoji(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).strName2, intLetters, 1) & "</font>"
                            Else
                                strWork = strWork & " " & fstrMoji(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).strName2, intLetters, 1)
                            End If
                            strKyo = Trim(Room(JUGYO(InNK.intNum(nCnt)).CRLT(0).intR).strName2)
                        End If
                End Select
                ' Set whether or not a name was written, so the next selection entry writes its
                ' first room unconditionally.
                intKyoCnt = 2
            End If
        Next nCnt

        ' When the cell has one entry, the leading space written before its first name is still
        ' present in the returned text.
        Return strWork

    End Function

    '-------------------------------------------
    'Function Name:fstrSL
    'Arguments:InNK:jugyoNo.
    '          cntT:時間
    '          cntFLG:教室順　cntFLG=1　学級順  cntFLG=2　教師順  cntFLG=3
    Public Function fstrSL(ByRef InNK As tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
        ' Unlike fstrJSRH, this function does not walk the entries itself; fstrSenCSV builds the
        ' whole text.
        Dim strWork, strName, strNamewk As String
        Dim nSYoubi As Integer
        Dim nKnum As Integer

        ' Only entry 1 is read. Its intNum value is passed on as nSYoubi, and any further entries
        ' are ignored.
        nSYoubi = InNK.intNum(1)

        ' 授業コマ数をカウント
        nKnum = InNK.intKnum(1)
        ' Starting from sPH makes it possible to tell afterwards whether fstrSenCSV appended
        ' anything.
        strWork = sPH
        strName = ""
        strNamewk = ""
        ' cntFLG and cntT are passed on unchanged, along with the first entry's nKnum.
        strWork = strWork & fstrSenCSV(nSYoubi, 2, nKnum, cntFLG, cntT)
        ' When fstrSenCSV adds nothing, an empty string is returned instead of the bare sPH
        ' prefix.
        If strWork = sPH Then strWork = ""
        Return strWork

    End Function

End Module

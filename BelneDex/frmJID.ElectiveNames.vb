' Builds name text for elective items and a preview of name text for regular lessons. In both,
' class, room, lesson and teacher names are joined in an order the user types into numbered text
' boxes. sJIDSset either clears the JName, JName1 and JName2 arrays of the Sentaku items or writes
' a composed name into them for each CRLT entry, limited by the Option1 mode. It also raises the
' operation counters and refreshes the status display through sItteS. sJIDJpreV only reads the
' JUGYO items and shows the first non-empty composed text in lblJIGPrV. It stores nothing. Both
' index the shared Class_Renamed, Room, Lesson and Teach tables with the intC, intR, intL and intT
' values of a CRLT entry.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmJID
	Inherits System.Windows.Forms.Form
	
#Region "Windows Form Designer generated code "
#End Region 

#Region "３　講座　設定"
    ''' <summary>
    ''' Applies the current settings to the elective names. Option1(9) and Option1(8) clear names.
    ''' Any other mode composes one name per CRLT entry from the parts whose order numbers are typed
    ''' in txtS(0) to txtS(5), and writes it wherever the mode allows.
    ''' </summary>
    Private Sub sJIDSset()

        Dim iCntR As Integer
        Dim ii As Integer
        Dim i As Integer
        Dim kv As Integer
        Dim ist As Integer
        Dim istK As Integer
        Dim jstr As String
        Dim shcn As Integer
        Dim ink As String
        Dim mvst As String
        ' Declared as Object so it can hold the String array returned by Split and be handed back
        ' to Join.
        Dim mvst1 As Object
        Dim mvst2 As String
        Dim mvch As String
        Dim mvchR As String
        Dim mvchL As String
        Dim mvchT As String
        Dim mvst0K As String
        Dim ik As Integer

        '集計を行う
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        ' The update flag is set before the mode is checked, so a clear also marks the data as
        ' changed.
        gintUpdateFlg = 1
        '状態表示の作成
        Call sItteS(0)

        ' Option1(9) blanks indices 0 to 40 of all three name arrays for every elective item.
        ' Option1(8) does the same for the selected item giJIDSS only. Neither path composes any
        ' text.
        If Option1(9).Checked = True Then
            For i = 1 To gintSJyugyo
                With Sentaku(i)
                    For kv = 0 To 40
                        .JName(kv) = ""
                        .JName1(kv) = ""
                        .JName2(kv) = ""
                    Next kv
                End With
            Next
        ElseIf Option1(8).Checked = True Then

            With Sentaku(giJIDSS)
                For kv = 0 To 40
                    .JName(kv) = ""
                    .JName1(kv) = ""
                    .JName2(kv) = ""
                Next kv
            End With
        Else
            ' shcn counts the checked chkS boxes. The position loop later runs from 1 to shcn + 1,
            ' so an order number larger than that is never reached and its part is left out.
            shcn = 0
            For kv = 0 To 5
                If chkS(kv).CheckState = CheckState.Checked Then
                    shcn = shcn + 1
                End If
            Next kv
            ' For each elective item, the merged variants of each part are built first from all of
            ' its CRLT entries; only then does each entry get its own composed name.
            For i = 1 To gintSJyugyo
                jstr = ""
                mvch = ""
                mvchR = ""
                mvchL = ""
                mvchT = ""
                ' Prefixing "0" turns an empty order box into 0, which switches the part off,
                ' while "3" becomes "03", read as 3. Option Optsc(11) merges the class names of
                ' all entries into a single string.
                If CShort("0" & Trim(txtS(0).Text)) > 0 And Optsc(11).Checked = True Then
                    mvst = ""
                    mvst0K = ""
                    mvst2 = ""
                    For iCntR = 1 To Sentaku(i).intCRLTMAX
                        ' An entry whose trimmed class name equals the previous one is skipped. At
                        ' the second distinct name, fstrSepa receives the previous and current
                        ' names, and its result stays in mvst for every later name.
                        If mvst0K <> Trim(Class_Renamed(Sentaku(i).CRLT(iCntR).intC).strName) Then
                            If mvst = "" And mvst0K <> "" Then
                                mvst = fstrSepa(mvst0K, Class_Renamed(Sentaku(i).CRLT(iCntR).intC).strName)
                            End If
                            ' The first class name is appended whole. Later ones go through
                            ' fstrHead with mvst, and are blanked if the same class index appeared
                            ' earlier in the list, so a class returning after a different one is
                            ' not added again.
                            If mvch = "" Then
                                mvst2 = Trim(Class_Renamed(Sentaku(i).CRLT(iCntR).intC).strName)
                            Else
                                mvst2 = fstrHead(Class_Renamed(Sentaku(i).CRLT(iCntR).intC).strName, mvst)
                                For ii = 1 To iCntR - 1
                                    If Sentaku(i).CRLT(iCntR).intC = Sentaku(i).CRLT(ii).intC Then
                                        mvst2 = ""
                                        Exit For
                                    End If
                                Next ii
                            End If
                            ' mvst0K records the last name seen even when its text was blanked as
                            ' a duplicate, so the next comparison is against it.
                            mvst0K = Trim(Class_Renamed(Sentaku(i).CRLT(iCntR).intC).strName)
                            mvch = mvch & Trim(mvst2)
                        End If
                    Next iCntR
                End If
                ' Optsc(13) concatenates strName2 once per distinct class index, in entry order.
                ' For example, indices 4, 7, 4 yield the strName2 of class 4 followed by that of
                ' class 7.
                If CShort("0" & Trim(txtS(0).Text)) > 0 And Optsc(13).Checked = True Then
                    For iCntR = 1 To Sentaku(i).intCRLTMAX
                        mvst2 = Trim(Class_Renamed(Sentaku(i).CRLT(iCntR).intC).strName2)
                        If iCntR > 1 Then
                            For ii = 1 To iCntR - 1

                                If Sentaku(i).CRLT(iCntR).intC = Sentaku(i).CRLT(ii).intC Then
                                    mvst2 = ""
                                    Exit For
                                End If
                            Next ii
                        End If
                        mvch = mvch & Trim(mvst2)
                    Next iCntR
                End If

                If CShort("0" & Trim(txtS(1).Text)) > 0 And Optsr(12).Checked = True Then
                    mvst = ""
                    mvst0K = ""
                    mvst2 = ""
                    For iCntR = 1 To Sentaku(i).intCRLTMAX



                        ' Optsr(12) removes the ASCII hyphen, the full-width hyphen-minus and the
                        ' long sound mark from the room name. It then passes the name, padded with
                        ' two spaces, to fstrMoji. A room index already used by an earlier entry
                        ' contributes nothing.
                        mvst1 = Split(Room(Sentaku(i).CRLT(iCntR).intR).strName, "-")
                        ink = Trim(Join(mvst1, ""))
                        mvst1 = Split(ink, "－")
                        ink = Trim(Join(mvst1, ""))
                        mvst1 = Split(ink, "ー")
                        ink = Trim(Join(mvst1, ""))
                        mvst2 = fstrMoji(ink & "  ", 2, 1)
                        If iCntR > 1 Then
                            For ii = 1 To iCntR - 1

                                If Sentaku(i).CRLT(iCntR).intR = Sentaku(i).CRLT(ii).intR Then
                                    mvst2 = ""
                                    Exit For
                                End If
                            Next ii
                        End If
                        mvchR = mvchR & Trim(mvst2)
                    Next iCntR
                End If

                ' Works like the strName2 merge for classes, but duplicates are detected by the
                ' room index intR.
                If CShort("0" & Trim(txtS(1).Text)) > 0 And Optsr(13).Checked = True Then
                    For iCntR = 1 To Sentaku(i).intCRLTMAX
                        mvst2 = Trim(Room(Sentaku(i).CRLT(iCntR).intR).strName2)
                        If iCntR > 1 Then
                            For ii = 1 To iCntR - 1

                                If Sentaku(i).CRLT(iCntR).intR = Sentaku(i).CRLT(ii).intR Then
                                    mvst2 = ""
                                    Exit For
                                End If
                            Next ii
                        End If
                        mvchR = mvchR & Trim(mvst2)
                    Next iCntR
                End If

                ' Lessons are merged the same way and deduplicated by intL. The short form goes
                ' straight to fstrMoji, without the hyphen removal applied to rooms.
                If CShort("0" & Trim(txtS(2).Text)) > 0 And Optsl(12).Checked = True Then
                    mvst = ""
                    mvst0K = ""
                    mvst2 = ""
                    For iCntR = 1 To Sentaku(i).intCRLTMAX
                        '講座名を表示する処理
                        mvst2 = fstrMoji(Lesson(Sentaku(i).CRLT(iCntR).intL).strName & "  ", 2, 1)
                        If iCntR > 1 Then
                            For ii = 1 To iCntR - 1

                                If Sentaku(i).CRLT(iCntR).intL = Sentaku(i).CRLT(ii).intL Then
                                    mvst2 = ""
                                    Exit For
                                End If
                            Next ii
                        End If
                        mvchL = mvchL & Trim(mvst2)
                    Next iCntR
                End If

                If CShort("0" & Trim(txtS(2).Text)) > 0 And Optsl(13).Checked = True Then
                    For iCntR = 1 To Sentaku(i).intCRLTMAX

                        mvst2 = Trim(Lesson(Sentaku(i).CRLT(iCntR).intL).strName2)
                        If iCntR > 1 Then
                            For ii = 1 To iCntR - 1

                                If Sentaku(i).CRLT(iCntR).intL = Sentaku(i).CRLT(ii).intL Then
                                    mvst2 = ""
                                    Exit For
                                End If
                            Next ii
                        End If
                        mvchL = mvchL & Trim(mvst2)
                    Next iCntR
                End If
                ' Teachers are merged likewise into mvchT, deduplicated by intT.
                If CShort("0" & Trim(txtS(3).Text)) > 0 And Optst(12).Checked = True Then
                    mvst = ""
                    mvst0K = ""
                    mvst2 = ""
                    For iCntR = 1 To Sentaku(i).intCRLTMAX
                        mvst2 = fstrMoji(Teach(Sentaku(i).CRLT(iCntR).intT).strName & "  ", 2, 1)
                        If iCntR > 1 Then
                            For ii = 1 To iCntR - 1

                                If Sentaku(i).CRLT(iCntR).intT = Sentaku(i).CRLT(ii).intT Then
                                    mvst2 = ""
                                    Exit For
                                End If
                            Next ii
                        End If
                        mvchT = mvchT & Trim(mvst2)
                    Next iCntR
                End If

                If CShort("0" & Trim(txtS(3).Text)) > 0 And Optst(13).Checked = True Then
                    For iCntR = 1 To Sentaku(i).intCRLTMAX
                        mvst2 = Trim(Teach(Sentaku(i).CRLT(iCntR).intT).strName2)
                        If iCntR > 1 Then
                            For ii = 1 To iCntR - 1

                                If Sentaku(i).CRLT(iCntR).intT = Sentaku(i).CRLT(ii).intT Then
                                    mvst2 = ""
                                    Exit For
                                End If
                            Next ii
                        End If
                        mvchT = mvchT & Trim(mvst2)
                    Next iCntR
                End If

                ' Each entry starts from an empty name. kv and ii are reused here as the entry's
                ' lesson and teacher indices, which overwrites their earlier loop roles.
                For iCntR = 1 To Sentaku(i).intCRLTMAX
                    jstr = ""
                    ist = Sentaku(i).CRLT(iCntR).intC
                    istK = Sentaku(i).CRLT(iCntR).intR
                    kv = Sentaku(i).CRLT(iCntR).intL
                    ii = Sentaku(i).CRLT(iCntR).intT
                    ' Example: with two chkS boxes checked, shcn = 2 and ik runs from 1 to 3. If
                    ' txtS(2) = "1" and txtS(0) = "2", ik = 1 appends the lesson and ik = 2 the
                    ' class, giving lesson then class. Two parts with the same number are both
                    ' appended at that position, in the order class, room, lesson, teacher,
                    ' student, free text.
                    For ik = 1 To shcn + 1
                        ' With the merged options 11 and 13, every entry of the item receives the
                        ' same merged class text rather than its own class.
                        If ik = CShort("0" & Trim(txtS(0).Text)) Then
                            If Optsc(0).Checked = True Then
                                jstr = jstr & Trim(Class_Renamed(ist).strName)

                            ElseIf Optsc(1).Checked = True Then
                                jstr = jstr & Trim(Class_Renamed(ist).strName1)
                            ElseIf Optsc(2).Checked = True Then
                                jstr = jstr & Trim(Class_Renamed(ist).strName2)
                            ElseIf Optsc(3).Checked = True Then
                                ' Right of the trimmed name keeps its last two characters; option
                                ' 4 below keeps only the last one.
                                jstr = jstr & Trim(Microsoft.VisualBasic.Right("  " & Trim(Class_Renamed(ist).strName), 2))
                            ElseIf Optsc(4).Checked = True Then
                                jstr = jstr & Trim(Microsoft.VisualBasic.Right(" " & Trim(Class_Renamed(ist).strName), 1))
                            ElseIf Optsc(11).Checked = True Or Optsc(13).Checked = True Then
                                jstr = jstr & Trim(mvch)
                            End If
                        End If
                        If ik = CShort("0" & Trim(txtS(1).Text)) Then
                            If Optsr(0).Checked = True Then
                                jstr = jstr & Trim(Room(istK).strName)
                            ElseIf Optsr(1).Checked = True Then
                                jstr = jstr & Trim(Room(istK).strName1)
                            ElseIf Optsr(2).Checked = True Then
                                jstr = jstr & Trim(Room(istK).strName2)
                            ElseIf Optsr(3).Checked = True Then
                                jstr = jstr & Trim(Microsoft.VisualBasic.Right("  " & Trim(Room(istK).strName), 2))
                            ElseIf Optsr(6).Checked = True Then
                                ' Room option 6 passes the untrimmed name to fstrMoji, unlike the
                                ' hyphen-free form used when merging.
                                jstr = jstr & fstrMoji(Room(istK).strName, 2, 1)
                            ElseIf Optsr(12).Checked = True Or Optsr(13).Checked = True Then
                                jstr = jstr & Trim(mvchR)
                            End If
                        End If
                        If ik = CShort("0" & Trim(txtS(2).Text)) Then
                            If Optsl(0).Checked = True Then
                                jstr = jstr & Trim(Lesson(kv).strName)
                            ElseIf Optsl(1).Checked = True Then
                                jstr = jstr & Trim(Lesson(kv).strName1)
                            ElseIf Optsl(2).Checked = True Then
                                jstr = jstr & Trim(Lesson(kv).strName2)
                            ElseIf Optsl(6).Checked = True Then
                                jstr = jstr & fstrMoji(Lesson(kv).strName, 2, 1)
                            ElseIf Optsl(7).Checked = True Then
                                ' Option 7 keeps only the first character of the trimmed lesson
                                ' name.
                                jstr = jstr & Trim(Microsoft.VisualBasic.Left(Trim(Lesson(kv).strName) & " ", 1))
                            ElseIf Optsl(12).Checked = True Or Optsl(13).Checked = True Then
                                jstr = jstr & Trim(mvchL)
                            End If
                        End If
                        If ik = CShort("0" & Trim(txtS(3).Text)) Then
                            If Optst(0).Checked = True Then
                                jstr = jstr & Trim(Teach(ii).strName)
                            ElseIf Optst(1).Checked = True Then
                                jstr = jstr & Trim(Teach(ii).strName1)
                            ElseIf Optst(2).Checked = True Then
                                jstr = jstr & Trim(Teach(ii).strName2)

                            ElseIf Optst(6).Checked = True Then
                                jstr = jstr & fstrMoji(Teach(ii).strName, 2, 1)
                            ElseIf Optst(7).Checked = True Then
                                jstr = jstr & Trim(Microsoft.VisualBasic.Left(Trim(Teach(ii).strName) & " ", 1))
                            ElseIf Optst(12).Checked = True Or Optst(13).Checked = True Then
                                jstr = jstr & Trim(mvchT)
                            End If
                        End If
                        '受講生
                        If ik = CShort("0" & Trim(txtS(4).Text)) Then
                            If Optss(0).Checked = True Then
                                ' Student parts are cut to at most senLetters characters, and
                                ' unlike the other parts they are not trimmed.
                                jstr = jstr & Microsoft.VisualBasic.Left(Sentaku(i).strName, senLetters)
                            ElseIf Optss(1).Checked = True Then
                                jstr = jstr & Microsoft.VisualBasic.Left(Sentaku(i).strName1, senLetters)
                            ElseIf Optss(2).Checked = True Then
                                jstr = jstr & Microsoft.VisualBasic.Left(Sentaku(i).strName2, senLetters)
                            ElseIf Optss(3).Checked = True Then
                                ' Options 3 to 5 instead drop senLetters characters from the end.
                                ' With senLetters = 2 and a five-character name, Left keeps the
                                ' first three. A name no longer than senLetters goes through
                                ' fstrMoji(name, 1, 1).
                                If Len(Trim(Sentaku(i).strName)) <= senLetters Then
                                    jstr = jstr & fstrMoji(Sentaku(i).strName, 1, 1)
                                Else
                                    jstr = jstr & Microsoft.VisualBasic.Left(Sentaku(i).strName, Len(Trim(Sentaku(i).strName)) - senLetters)
                                End If
                            ElseIf Optss(4).Checked = True Then
                                If Len(Trim(Sentaku(i).strName1)) <= senLetters Then
                                    jstr = jstr & fstrMoji(Sentaku(i).strName1, 1, 1)
                                Else
                                    jstr = jstr & Microsoft.VisualBasic.Left(Sentaku(i).strName1, Len(Trim(Sentaku(i).strName1)) - senLetters)
                                End If
                            ElseIf Optss(5).Checked = True Then
                                If Len(Trim(Sentaku(i).strName2)) <= senLetters Then
                                    jstr = jstr & fstrMoji(Sentaku(i).strName2, 1, 1)
                                Else
                                    jstr = jstr & Microsoft.VisualBasic.Left(Sentaku(i).strName2, Len(Trim(Sentaku(i).strName2)) - senLetters)
                                End If
                            End If
                        End If

                        ' The free text in TextS is appended exactly as typed, spaces included.
                        If ik = CShort("0" & Trim(txtS(5).Text)) Then
                            jstr = jstr & TextS.Text
                        End If
                    Next ik

                    ' The mode decides which entries are overwritten. Mode 0 writes every entry,
                    ' mode 1 only entries with an empty JName, and mode 2 only the selected item
                    ' giJIDSS. Mode 3 writes entries whose lesson index equals the comboL
                    ' selection, and mode 4 entries whose current JName equals the TextT text.
                    ' Other modes compose but store nothing, and all three arrays get the same
                    ' fstrCRcut result.
                    If Option1(0).Checked = True Or (Option1(1).Checked = True And Trim(Sentaku(i).JName(iCntR)) = "") Or (Option1(2).Checked = True And i = giJIDSS) Or (Option1(3).Checked = True And Sentaku(i).CRLT(iCntR).intL = comboL.SelectedIndex) Or (Option1(4).Checked = True And Trim(Sentaku(i).JName(iCntR)) = Trim(TextT.Text)) Then
                        Sentaku(i).JName(iCntR) = fstrCRcut(jstr, 0)
                        Sentaku(i).JName1(iCntR) = fstrCRcut(jstr, 0)
                        Sentaku(i).JName2(iCntR) = fstrCRcut(jstr, 0)

                    ElseIf Option1(5).Checked = True Then
                        ' Mode 5 first passes the current name and the composed text to sJIDCHG.
                        ' It then stores jstr as it stands after that call, for every entry.
                        Call sJIDCHG(Sentaku(i).JName(iCntR), jstr)
                        Sentaku(i).JName(iCntR) = fstrCRcut(jstr, 0)
                        Sentaku(i).JName1(iCntR) = fstrCRcut(jstr, 0)
                        Sentaku(i).JName2(iCntR) = fstrCRcut(jstr, 0)

                    End If
                Next iCntR
            Next


        End If

    End Sub
#End Region
#Region "２　授業　プレビュー"
    ''' <summary>
    ''' Shows a sample name for the regular lessons. For each JUGYO item that passes the Option1
    ''' filter, only its CRLT(0) entry is composed. The loop stops at the first non-empty result.
    ''' </summary>
    Private Sub sJIDJpreV()
        Dim iCntR As Integer
        Dim i As Integer
        Dim kv As Integer
        Dim ii As Integer
        Dim ist As Integer
        Dim istK As Integer
        Dim jstr As String
        Dim kj As String
        Dim jcn As Integer
        kj = ""

        ' jcn counts the checked chkJ boxes, and positions run from 1 to jcn + 1, as with the
        ' elective names.
        jcn = 0
        For kv = 0 To 4
            If chkJ(kv).CheckState = CheckState.Checked Then
                jcn = jcn + 1
            End If
        Next kv
        For i = 1 To gintJyugyo
            ' Modes 1 and 4 accept every item here, because there is no stored name to compare.
            ' Mode 3 compares only the lesson index of CRLT(0), and AndAlso skips reading JUGYO(i)
            ' when Option1(3) is off.
            If Option1(0).Checked = True Or Option1(1).Checked = True Or (Option1(2).Checked = True And i = giJIDJJ) Or (Option1(3).Checked = True AndAlso JUGYO(i).CRLT(0).intL = comboL.SelectedIndex) Or Option1(4).Checked = True Then
                jstr = ""
                ist = JUGYO(i).CRLT(0).intC
                istK = JUGYO(i).CRLT(0).intR
                kv = JUGYO(i).CRLT(0).intL
                ii = JUGYO(i).CRLT(0).intT
                For iCntR = 1 To jcn + 1
                    ' Class parts come from _Optjc_0 to _Optjc_2 and Optjc(3), Optjc(4); the
                    ' merged class options of the elective form have no counterpart here.
                    If iCntR = CShort("0" & Trim(txtJ(0).Text)) Then
                        If _Optjc_0.Checked = True Then
                            jstr = jstr & Trim(Class_Renamed(ist).strName)
                        ElseIf _Optjc_1.Checked = True Then
                            jstr = jstr & Trim(Class_Renamed(ist).strName1)
                        ElseIf _Optjc_2.Checked = True Then
                            jstr = jstr & Trim(Class_Renamed(ist).strName2)
                        ElseIf Optjc(3).Checked = True Then
                            jstr = jstr & Trim(Microsoft.VisualBasic.Right("  " & Trim(Class_Renamed(ist).strName), 2))
                        ElseIf Optjc(4).Checked = True Then
                            jstr = jstr & Trim(Microsoft.VisualBasic.Right(" " & Trim(Class_Renamed(ist).strName), 1))
                        End If
                    End If

                    If iCntR = CShort("0" & Trim(txtJ(1).Text)) Then
                        If Optjr(0).Checked = True Then
                            jstr = jstr & Trim(Room(istK).strName)
                        ElseIf Optjr(1).Checked = True Then
                            jstr = jstr & Trim(Room(istK).strName1)
                        ElseIf Optjr(2).Checked = True Then
                            jstr = jstr & Trim(Room(istK).strName2)
                        ElseIf Optjr(3).Checked = True Then
                            jstr = jstr & Trim(Microsoft.VisualBasic.Right("  " & Trim(Room(istK).strName), 2))
                        ElseIf Optjr(6).Checked = True Then
                            jstr = jstr & fstrMoji(Room(istK).strName, 2, 1)
                        End If
                    End If
                    ' Lesson options 6 and 7 behave as in the elective form: fstrMoji on the raw
                    ' name, or the first character of the trimmed name.
                    If iCntR = CShort("0" & Trim(txtJ(2).Text)) Then
                        If Optjl(0).Checked = True Then
                            jstr = jstr & Trim(Lesson(kv).strName)
                        ElseIf Optjl(1).Checked = True Then
                            jstr = jstr & Trim(Lesson(kv).strName1)
                        ElseIf Optjl(2).Checked = True Then
                            jstr = jstr & Trim(Lesson(kv).strName2)
                        ElseIf Optjl(6).Checked = True Then
                            jstr = jstr & fstrMoji(Lesson(kv).strName, 2, 1)
                        ElseIf Optjl(7).Checked = True Then
                            jstr = jstr & Trim(Microsoft.VisualBasic.Left(Trim(Lesson(kv).strName) & " ", 1))
                        End If
                    End If
                    If iCntR = CShort("0" & Trim(txtJ(3).Text)) Then
                        If Optjt(0).Checked = True Then
                            jstr = jstr & Trim(Teach(ii).strName)
                        ElseIf Optjt(1).Checked = True Then
                            jstr = jstr & Trim(Teach(ii).strName1)
                        ElseIf Optjt(2).Checked = True Then
                            jstr = jstr & Trim(Teach(ii).strName2)
                        ElseIf Optjt(6).Checked = True Then
                            jstr = jstr & fstrMoji(Teach(ii).strName, 2, 1)
                        ElseIf Optjt(7).Checked = True Then
                            jstr = jstr & Trim(Microsoft.VisualBasic.Left(Trim(Teach(ii).strName) & " ", 1))
                        End If
                    End If
                    ' The free text from TextJ is appended untrimmed at its chosen position.
                    If iCntR = CShort("0" & Trim(txtJ(4).Text)) Then
                        jstr = jstr & TextJ.Text
                    End If
                Next iCntR
                kj = jstr
            ElseIf Option1(5).Checked = True Then
                ' In mode 5, kj is cleared for every item, so the loop never stops early and the
                ' label ends up empty.
                kj = ""
            End If
            If kj <> "" Then
                Exit For
            End If
        Next i
        ' If no item matched, or every composed text was empty, the label is cleared.
        lblJIGPrV.Text = kj
    End Sub
#End Region
End Class

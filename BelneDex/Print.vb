' Builds and prints the text of one cell on a printed page from the entries of a selection record.
' subSenPRN walks Sentaku(SS).CRLT and keeps the entries marked for the requested column and
' passing an optional filter. It joins the teacher, lesson, class or room names those entries
' point to, and draws the result at PrintXY with PFont and PBrush. PFont, PBrush and PrintXY are
' shared with the rest of the module: the routine sets PBrush, swaps PFont for a smaller one only
' while drawing, and can leave PrintXY.Y moved down after a two-line draw. Every name is looked up
' in Teach, Lesson, Class_Renamed or Room, using the variant chosen by gintprnRYAKU.
Partial Module prin

    ''' <summary>
    ''' SS picks the Sentaku record and SFlg picks which name table to print (1 Teach, 2 Lesson, 3
    ''' Class_Renamed, 4 Room); an SFlg outside 1 to 4 builds an empty string. JNKoma is a 1-based
    ''' character position in each entry's jFlg. iCRLTFlg and iCRLT filter entries only when
    ''' gintSenMeiflg is nonzero.
    ''' </summary>
    Public Sub subSenPRN(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByVal Ysize As Integer,
                          ByVal SS As Integer, ByVal SFlg As Integer, ByVal JNKoma As Integer,
                          ByVal iCRLTFlg As Integer, ByVal iCRLT As Integer)

        Dim g As Graphics = PPEV.Graphics
        PBrush = Brushes.Black

        Dim tsize As Object
        Dim x, y, old As Integer
        Dim sno As String
        Dim px, py As Object
        Dim txx As String = ""
        Dim tx1 As String = ""

        ' old holds the ID of the last name added, so repeats are only caught when they are
        ' adjacent among the kept entries. Because it starts at 0, an entry whose chosen ID is 0
        ' is treated as a repeat and never printed.
        old = 0

        sno = ""

        For x = 1 To Sentaku(SS).intCRLTMAX
            ' The same 1 to 4 field mapping is used here; an iCRLTFlg outside that range lets
            ' every entry through.
            If gintSenMeiflg <> 0 Then
                Select Case iCRLTFlg
                    Case 1
                        If iCRLT <> Sentaku(SS).CRLT(x).intT Then Continue For
                    Case 2
                        If iCRLT <> Sentaku(SS).CRLT(x).intL Then Continue For
                    Case 3
                        If iCRLT <> Sentaku(SS).CRLT(x).intC Then Continue For
                    Case 4
                        If iCRLT <> Sentaku(SS).CRLT(x).intR Then Continue For
                End Select
            End If

            ' An entry counts only if jFlg has "○" at position JNKoma. Mid returns an empty string
            ' past the end of jFlg, so short flags drop the entry.
            If Mid(Sentaku(SS).CRLT(x).jFlg, JNKoma, 1) = "○" Then

                Select Case SFlg
                    Case 1
                        ' Teacher IDs 3, 3, 5, 3 in that order give the names for 3, 5 and 3,
                        ' joined by "、". The second 3 is skipped, but the last one is kept because
                        ' 5 came in between.
                        If old <> Sentaku(SS).CRLT(x).intT Then
                            old = Sentaku(SS).CRLT(x).intT
                            If sno <> "" Then sno = sno & "、"
                            ' A gintprnRYAKU other than 0, 1 or 2 still appends the "、" separator
                            ' but adds no name.
                            Select Case gintprnRYAKU
                                Case 0   '省略しない
                                    sno = sno & fstrMoji(Teach(Sentaku(SS).CRLT(x).intT).strName, gintLetters, 1)
                                Case 1   '1音省略
                                    sno = sno & fstrMoji(Teach(Sentaku(SS).CRLT(x).intT).strName1, gintLetters, 1)
                                Case 2   '2音省略
                                    sno = sno & fstrMoji(Teach(Sentaku(SS).CRLT(x).intT).strName2, gintLetters, 1)
                            End Select
                        End If
                    Case 2
                        If old <> Sentaku(SS).CRLT(x).intL Then
                            old = Sentaku(SS).CRLT(x).intL
                            If sno <> "" Then sno = sno & "、"
                            Select Case gintprnRYAKU
                                Case 0   '省略しない
                                    sno = sno & fstrMoji(Lesson(Sentaku(SS).CRLT(x).intL).strName, gintLetters, 1)
                                Case 1   '1音省略
                                    sno = sno & fstrMoji(Lesson(Sentaku(SS).CRLT(x).intL).strName1, gintLetters, 1)
                                Case 2   '2音省略
                                    sno = sno & fstrMoji(Lesson(Sentaku(SS).CRLT(x).intL).strName2, gintLetters, 1)
                            End Select

                        End If
                    Case 3
                        If old <> Sentaku(SS).CRLT(x).intC Then
                            ' With gintSenClsflg 0, class names are listed like teachers and
                            ' lessons. Otherwise they are joined with no separator, and each name
                            ' after the first goes through fstrHead with a shared txx value.
                            If gintSenClsflg = 0 Then
                                old = Sentaku(SS).CRLT(x).intC
                                If sno <> "" Then sno = sno & "、"
                                Select Case gintprnRYAKU
                                    Case 0   '省略しない
                                        sno = sno & fstrMoji(Class_Renamed(Sentaku(SS).CRLT(x).intC).strName, gintLetters, 1)
                                    Case 1   '1音省略
                                        sno = sno & fstrMoji(Class_Renamed(Sentaku(SS).CRLT(x).intC).strName1, gintLetters, 1)
                                    Case 2   '2音省略
                                        sno = sno & fstrMoji(Class_Renamed(Sentaku(SS).CRLT(x).intC).strName2, gintLetters, 1)
                                End Select
                            Else
                                ' txx is set once, when the second distinct class appears, from
                                ' the previous and current class names. It is then reused
                                ' unchanged for every later class in this cell.
                                If txx = "" And old <> 0 Then
                                    Select Case gintprnRYAKU
                                        Case 0   '省略しない
                                            txx = fstrSepa(Class_Renamed(old).strName, Class_Renamed(Sentaku(SS).CRLT(x).intC).strName)
                                        Case 1   '1音省略
                                            txx = fstrSepa(Class_Renamed(old).strName1, Class_Renamed(Sentaku(SS).CRLT(x).intC).strName1)
                                        Case 2   '2音省略
                                            txx = fstrSepa(Class_Renamed(old).strName2, Class_Renamed(Sentaku(SS).CRLT(x).intC).strName2)
                                    End Select
                                End If

                                ' The first class that adds text is printed in full through
                                ' fstrMoji. If that text trims to empty, sno stays empty and the
                                ' next class is treated as the first.
                                If sno = "" Then
                                    Select Case gintprnRYAKU
                                        Case 0   '省略しない
                                            tx1 = fstrMoji(Class_Renamed(Sentaku(SS).CRLT(x).intC).strName, gintLetters, 1)
                                        Case 1   '1音省略
                                            tx1 = fstrMoji(Class_Renamed(Sentaku(SS).CRLT(x).intC).strName1, gintLetters, 1)
                                        Case 2   '2音省略
                                            tx1 = fstrMoji(Class_Renamed(Sentaku(SS).CRLT(x).intC).strName2, gintLetters, 1)
                                    End Select
                                Else
                                    Select Case gintprnRYAKU
                                        Case 0   '省略しない
                                            tx1 = fstrHead(Class_Renamed(Sentaku(SS).CRLT(x).intC).strName, txx)
                                        Case 1   '1音省略
                                            tx1 = fstrHead(Class_Renamed(Sentaku(SS).CRLT(x).intC).strName1, txx)
                                        Case 2   '2音省略
                                            tx1 = fstrHead(Class_Renamed(Sentaku(SS).CRLT(x).intC).strName2, txx)
                                    End Select
                                    ' An earlier entry with the same class drops this name. The
                                    ' field compared here is picked as 1→intT, 2→intL, 3→intC,
                                    ' 4→intR, which is the same mapping as the filter near the
                                    ' top. old is still updated and an empty string is appended.
                                    For y = 1 To x - 1
                                        If Sentaku(SS).CRLT(x).intC = Sentaku(SS).CRLT(y).intC Then
                                            Select Case iCRLTFlg
                                                Case 1
                                                    If iCRLT = Sentaku(SS).CRLT(y).intT Then tx1 = ""
                                                Case 2
                                                    If iCRLT = Sentaku(SS).CRLT(y).intL Then tx1 = ""
                                                Case 3
                                                    If iCRLT = Sentaku(SS).CRLT(y).intC Then tx1 = ""
                                                Case 4
                                                    If iCRLT = Sentaku(SS).CRLT(y).intR Then tx1 = ""
                                            End Select
                                        End If
                                    Next
                                End If
                                ' old moves on even when tx1 was cleared, so a following entry
                                ' with the same class is still skipped as adjacent. Trim removes
                                ' surrounding spaces before the piece is appended.
                                old = Sentaku(SS).CRLT(x).intC
                                sno = sno & Trim(tx1)
                            End If

                        End If
                    Case 4
                        If old <> Sentaku(SS).CRLT(x).intR Then
                            If gintSenClsflg = 0 Then
                                old = Sentaku(SS).CRLT(x).intR
                                If sno <> "" Then sno = sno & "、"
                                Select Case gintprnRYAKU
                                    Case 0   '省略しない
                                        sno = sno & fstrMoji(Room(Sentaku(SS).CRLT(x).intR).strName, gintLetters, 1)
                                    Case 1   '1音省略
                                        sno = sno & fstrMoji(Room(Sentaku(SS).CRLT(x).intR).strName1, gintLetters, 1)
                                    Case 2   '2音省略
                                        sno = sno & fstrMoji(Room(Sentaku(SS).CRLT(x).intR).strName2, gintLetters, 1)
                                End Select
                            Else
                                ' This mirrors the compressed class branch, using Room names and
                                ' intR.
                                If txx = "" And old <> 0 Then
                                    Select Case gintprnRYAKU
                                        Case 0   '省略しない
                                            txx = fstrSepa(Room(old).strName, Room(Sentaku(SS).CRLT(x).intR).strName)
                                        Case 1   '1音省略
                                            txx = fstrSepa(Room(old).strName1, Room(Sentaku(SS).CRLT(x).intR).strName1)
                                        Case 2   '2音省略
                                            txx = fstrSepa(Room(old).strName2, Room(Sentaku(SS).CRLT(x).intR).strName2)
                                    End Select
                                End If
                                If sno = "" Then
                                    Select Case gintprnRYAKU
                                        Case 0   '省略しない
                                            tx1 = fstrMoji(Room(Sentaku(SS).CRLT(x).intR).strName, gintLetters, 1)
                                        Case 1   '1音省略
                                            tx1 = fstrMoji(Room(Sentaku(SS).CRLT(x).intR).strName1, gintLetters, 1)
                                        Case 2   '2音省略
                                            tx1 = fstrMoji(Room(Sentaku(SS).CRLT(x).intR).strName2, gintLetters, 1)
                                    End Select
                                Else
                                    Select Case gintprnRYAKU
                                        Case 0   '省略しない
                                            tx1 = fstrHead(Room(Sentaku(SS).CRLT(x).intR).strName, txx)
                                        Case 1   '1音省略
                                            tx1 = fstrHead(Room(Sentaku(SS).CRLT(x).intR).strName1, txx)
                                        Case 2   '2音省略
                                            tx1 = fstrHead(Room(Sentaku(SS).CRLT(x).intR).strName2, txx)
                                    End Select
                                    ' Same scan as the class branch, but entries are matched on
                                    ' intR instead of intC.
                                    For y = 1 To x - 1
                                        If Sentaku(SS).CRLT(x).intR = Sentaku(SS).CRLT(y).intR Then
                                            Select Case iCRLTFlg
                                                Case 1
                                                    If iCRLT = Sentaku(SS).CRLT(y).intT Then tx1 = ""
                                                Case 2
                                                    If iCRLT = Sentaku(SS).CRLT(y).intL Then tx1 = ""
                                                Case 3
                                                    If iCRLT = Sentaku(SS).CRLT(y).intC Then tx1 = ""
                                                Case 4
                                                    If iCRLT = Sentaku(SS).CRLT(y).intR Then tx1 = ""
                                            End Select
                                        End If
                                    Next
                                End If
                                old = Sentaku(SS).CRLT(x).intR
                                sno = sno & Trim(tx1)
                            End If
                        End If

                End Select

            End If
        Next

        ' Runs after the text is built and before any drawing, using the same Graphics and
        ' selection index.
        prnSColorSet(g, SS)

        ' The font is shrunk only when gintSenflg is 1 and the text is longer than gintLetters.
        ' Len counts the "、" separators too.
        If gintSenflg = 1 And Len(sno) > gintLetters Then
            px = PrintXY.X
            py = PrintXY.Y
            tsize = PFont.Size
            ' The current font is kept so the temporary smaller one can be swapped in and later
            ' disposed.
            Dim baseFont As Font = PFont
            ' The size scales with the overflow. With gintLetters 4, a 6-character text and a
            ' 10-point font, the size is 10 * 4 / 6 ≈ 6.67. At 8 or more characters the size is
            ' simply halved, to 5.
            If gintLetters * 2 > Len(sno) Then
                PFont = New Font(PFont.FontFamily, tsize * gintLetters / Len(sno), PFont.Style)
            Else
                PFont = New Font(PFont.FontFamily, tsize / 2, PFont.Style)
            End If
            ' The first piece is requested from fstrMoji with twice the normal width, matching the
            ' smaller font.
            g.DrawString(fstrMoji(sno, gintLetters * 2, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
            ' Only a second piece is ever drawn, so text needing more than two pieces is not
            ' printed past them.
            If Len(sno) > gintLetters * 2 Then
                PrintXY.X = px
                ' The line step is 1.333 times the reduced font size. PrintXY.Y is not moved back,
                ' so code running after this call sees the lowered position.
                PrintXY.Y = PrintXY.Y + PFont.Size * 1.333F
                g.DrawString(fstrMoji(sno, gintLetters * 2, 2), PFont, PBrush, PrintXY.X, PrintXY.Y)
            End If
            ' The saved font is put back, so later cells print at full size again.
            PFont.Dispose()
            PFont = baseFont
        Else
            ' At normal size, one piece of width gintLetters is drawn at the current position.
            g.DrawString(fstrMoji(sno, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If
    End Sub

 End Module

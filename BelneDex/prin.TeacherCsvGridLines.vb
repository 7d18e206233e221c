' Writes per-teacher timetables to a comma-separated text file and draws the ruled grids of
' printed timetable pages. prnTeaKekaDispF walks each selected teacher, period and day, turning
' every slot into up to four text rows written in the order set by gintTCflg, then writes the
' count of filled slots. The subHuto* routines and SubHutoAll fill the shared array gintHutoSen,
' where a 1 marks a row rule to be drawn thick, either every fifth entry or wherever a grouping
' attribute changes from the previous entry. SenDraw3, SenDraw3T, SenDraw4 and SenDraw4T read
' gintHutoSen to choose thick or thin rules, so the matching subHuto* call for the same page start
' must run before them. All drawing routines share the global pen PPen and change its width per
' line; every one except senDraw2 leaves it at GSngThinL.
Option Strict Off
Option Explicit On

Partial Module prin

    Public Sub prnTeaKekaDispF()

        Dim strFile15 As String

        Dim shoriNAME As String
        Dim iFileNo, TeaCode As Integer
        Dim sFNAME As String
        Dim kDay, GHR, J, Ncnt, tcod As Integer
        Dim GYOU As Integer
        Dim WDL(), WCL(), WDC(), WCC() As String
        Dim GATAI() As String


        ' An empty path from fstrGetPathName ends the routine before any file is opened, so
        ' nothing is written and no message is shown.
        strFile15 = fstrGetPathName(-8, "先生時間割.txt")
        If strFile15 = "" Then Exit Sub

        intLetters = gintLetters
        If gintLetters = 6 Then intLetters = 99      '[intLeter]99で帳票１の名前と曜日を出力するため
        shoriNAME = strFile15
        ' FreeFile gives an unused file number, shared by FileOpen, every Write/WriteLine and the
        ' WriteErr path that closes it.
        iFileNo = FreeFile()
        ' FileOpen goes to ErrHandler. Retry in the handler resumes at FileOpen, and the prompt
        ' repeats for as long as the user picks Retry. Errors raised while writing close the
        ' file and go to the caller.
        On Error GoTo ErrHandler
        FileOpen(iFileNo, shoriNAME, OpenMode.Output)
        On Error GoTo WriteErr

        sFNAME = "＜先生の授業時間割＞"
        ' WriteLine quotes string fields and separates them with commas, so each record becomes
        ' one comma-separated line of quoted values.
        WriteLine(iFileNo, sFNAME)

        ReDim WDL(16)
        ReDim WDC(16)
        ReDim WCL(16)
        ReDim WCC(16)

        GATAI = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}

        ' WKintPrnOptTeach(0).iNum is the number of selected teachers, and entries 1 to that count
        ' hold teacher codes that index Teach and InTeach2020. A count of 0 gives a file holding
        ' only the header line.
        If WKintPrnOptTeach(0).iNum > 0 Then
            For tcod = 1 To WKintPrnOptTeach(0).iNum
                TeaCode = WKintPrnOptTeach(tcod).iNum
                Ncnt = 0
                WriteLine(iFileNo, " ")

                ' sPH is put in front of the trimmed name, as it is in front of the ※ markers
                ' below.
                WriteLine(iFileNo, "先生名", sPH & Trim(Teach(TeaCode).strName))

                ' With gintCSVDATE = 1 the columns are headed by the dates in gstrCSVDATE,
                ' otherwise by the day names in gstrDay. GATAI is not cleared between teachers,
                ' but every teacher refills the same positions 1 to gintDay.
                For kDay = 1 To gintDay
                    If gintCSVDATE = 1 Then
                        GATAI(kDay) = gstrCSVDATE(kDay)
                    Else
                        GATAI(kDay) = gstrDay(kDay)
                    End If
                Next
                ' Only positions 1 to 12 are written, so every record is one label field plus
                ' twelve day fields. Days beyond gintDay keep the empty strings from the initial
                ' literal.
                WriteLine(iFileNo, " ", GATAI(1), GATAI(2), GATAI(3), GATAI(4), GATAI(5), GATAI(6), GATAI(7), GATAI(8), GATAI(9), GATAI(10), GATAI(11), GATAI(12))

                For GHR = 1 To gintHour

                    ' New arrays are built for each period, so days past gintDay are written as
                    ' empty fields.
                    WDL = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    WCL = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    WDC = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}
                    WCC = New String() {"", "", "", "", "", "", "", "", "", "", "", "", "", "", "", "", ""}

                    For kDay = 1 To gintDay
                        GYOU = (kDay - 1) * 8 + GHR
                        ' For example, a teacher with 3 filled periods on the first day and 2 on
                        ' the second ends with 5 on the 合計時間 line, because Ncnt is only reset per
                        ' teacher.
                        If (InTeach2020(TeaCode).DDHH(kDay)(GHR).intNum(0)) >= 1 Then Ncnt = Ncnt + 1  ''１つでも数字が入ればカウント
                        ' An intHOPT(1) value below 29 formats the slot with the fstrJ* helpers. A
                        ' value of 29 or more uses the fstrS* helpers, which also receive the
                        ' teacher code and the constant 4. Each helper fills one of the four text
                        ' rows for this day.
                        If InTeach2020(TeaCode).DDHH(kDay)(GHR).intHOPT(1) < 29 Then
                            WDL(kDay) = fstrJL(InTeach2020(TeaCode).DDHH(kDay)(GHR))
                            WCL(kDay) = fstrJC(InTeach2020(TeaCode).DDHH(kDay)(GHR))
                            WDC(kDay) = fstrJR(InTeach2020(TeaCode).DDHH(kDay)(GHR))
                            WCC(kDay) = fstrJJ(InTeach2020(TeaCode).DDHH(kDay)(GHR))
                        Else
                            WDL(kDay) = fstrSL(InTeach2020(TeaCode).DDHH(kDay)(GHR), TeaCode, 4)
                            WCL(kDay) = fstrSC(InTeach2020(TeaCode).DDHH(kDay)(GHR), TeaCode, 4)
                            WDC(kDay) = fstrSR(InTeach2020(TeaCode).DDHH(kDay)(GHR), TeaCode, 4)
                            WCC(kDay) = fstrSS(InTeach2020(TeaCode).DDHH(kDay)(GHR), TeaCode, 4)
                        End If

                        ' When gintCSVKome is positive, a slot whose iOPT.iNM value is above 89
                        ' has all four rows replaced by ※. This overrides the text formatted
                        ' above, so the check has to stay after the formatting.
                        If gintCSVKome > 0 Then
                            If Teach(TeaCode).iOPT.iNM(kDay, GHR) > 89 Then
                                WDL(kDay) = sPH & "※"
                                WCL(kDay) = sPH & "※"
                                WDC(kDay) = sPH & "※"
                                WCC(kDay) = sPH & "※"
                            End If
                        End If
                    Next
                    ' gintTCflg(n) holds the output position (1 to 4) of row n, and the J loop
                    ' writes rows in position order. The mapping is flag 1 to WDL, 2 to WCL, 3 to
                    ' WCC and 4 to WDC. For example, flags (1)=2, (2)=1, (3)=0, (4)=3 write WCL
                    ' carrying the period label, then WDL and WDC with blank labels, and never
                    ' write WCC.
                    For J = 1 To 4
                        If gintTCflg(1) = J Then
                            If J = 1 Then
                                ' Write emits the label and a separating comma without ending the
                                ' line, so the WriteLine below completes the same record.
                                Write(iFileNo, gstrHour(GHR))
                            Else
                                Write(iFileNo, " ")
                            End If
                            WriteLine(iFileNo, WDL(1), WDL(2), WDL(3), WDL(4), WDL(5), WDL(6), WDL(7), WDL(8), WDL(9), WDL(10), WDL(11), WDL(12))
                        End If

                        If gintTCflg(2) = J Then
                            If J = 1 Then
                                Write(iFileNo, gstrHour(GHR))
                            Else
                                Write(iFileNo, " ")
                            End If
                            WriteLine(iFileNo, WCL(1), WCL(2), WCL(3), WCL(4), WCL(5), WCL(6), WCL(7), WCL(8), WCL(9), WCL(10), WCL(11), WCL(12))
                        End If

                        If gintTCflg(4) = J Then
                            If J = 1 Then
                                Write(iFileNo, gstrHour(GHR))
                            Else
                                Write(iFileNo, " ")
                            End If
                            WriteLine(iFileNo, WDC(1), WDC(2), WDC(3), WDC(4), WDC(5), WDC(6), WDC(7), WDC(8), WDC(9), WDC(10), WDC(11), WDC(12))
                        End If

                        If gintTCflg(3) = J Then
                            If J = 1 Then
                                Write(iFileNo, gstrHour(GHR))
                            Else
                                Write(iFileNo, " ")
                            End If
                            WriteLine(iFileNo, WCC(1), WCC(2), WCC(3), WCC(4), WCC(5), WCC(6), WCC(7), WCC(8), WCC(9), WCC(10), WCC(11), WCC(12))
                        End If
                    Next
                Next

                WriteLine(iFileNo, "合計時間", Ncnt, " 時間")

                Ncnt = 0

            Next
        End If

        FileClose(iFileNo)
        On Error GoTo 0
        ' The completion message appears only when GBolTextFile is set, and only after every
        ' selected teacher has been written and the file closed.
        If GBolTextFile Then
            MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
        End If

        Exit Sub

WriteErr:

        ' Any error raised after the file opened arrives here. The exception is captured before
        ' FileClose so that it is the one rethrown to the caller.
        Dim exWrite As Exception = Err.GetException()
        FileClose(iFileNo)
        Throw exWrite

ErrHandler:

        ' Only errors from FileOpen arrive here. Cancel, or any code without a Retry choice, shows
        ' the message and falls through to End Sub. The routine then returns normally with nothing
        ' written and no error passed to the caller.
        Select Case Err.Number
            Case 53
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
            Case 55
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
            Case 57
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.Exclamation, "エラー")
            Case 61
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")
            Case 70
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    Resume
                End If
            Case 68, 71
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.RetryCancel Or MsgBoxStyle.Exclamation, "エラー") = MsgBoxResult.Retry Then
                    Resume
                End If
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
        End Select

    End Sub

    ''' <summary>
    ''' Marks which row rules of a class page starting at selection position cntCCC are thick. Slot
    ''' k stands for the rule above the k-th row, where i = cntCCC + k - 1. With no grouping,
    ''' absolute positions 1, 6, 11 and so on are marked, so the groups of five continue across
    ''' pages; for example, cntCCC = 9 marks slot 3 (i = 11). With gintPrintKeiN or gintPrintKeiL
    ''' set, a slot is marked when strZoku1 or strZoku2 differs from the previous class on the page.
    ''' </summary>
    Public Sub subHutoCls(ByVal cntCCC As Integer)

        Dim i, j As Integer
        Dim localb As Integer
        ' ReDim without Preserve clears every slot to 0 on each call, giving slots 0 to
        ' gintPageClsSu+1.
        ReDim gintHutoSen(gintPageClsSu + 1)

        For i = cntCCC To cntCCC + gintPageClsSu
            ' j holds the previous class code and is 0 for the page's first row, so that row is
            ' never compared. The drawing routines make rule 1 thick anyway.
            If i = cntCCC Then
                j = 0
            Else
                j = localb
            End If
            ' Stops once i passes gintClass, so the slots after the last class stay 0.
            If i > gintClass Then Exit Sub
            If gintPrintKeiN = 0 And gintPrintKeiL = 0 Then
                If i Mod 5 = 1 Then
                    gintHutoSen(i - cntCCC + 1) = 1
                End If
            Else
                localb = WKintPrnOptClass(i).iNum
                If gintPrintKeiN = 1 And j <> 0 Then
                    If Class_Renamed(localb).strZoku1 <> Class_Renamed(j).strZoku1 Then
                        gintHutoSen(i - cntCCC + 1) = 1
                    End If
                End If
                If gintPrintKeiL = 1 And j <> 0 Then
                    If Class_Renamed(localb).strZoku2 <> Class_Renamed(j).strZoku2 Then
                        gintHutoSen(i - cntCCC + 1) = 1
                    End If
                End If

            End If
        Next
    End Sub


    'WKPrnTalbe(gユーザー配列) 時間割出力
    Public Sub SubHutoAll(ByVal CountSen As Integer)
        Dim sub_CountSen As Integer
        sub_CountSen = 0
        ' Copies each WKPrnTable entry's iNum into a new gintHutoSen, replacing any array built by
        ' the subHuto* routines.
        gintHutoSen = Array.ConvertAll(WKPrnTable, Function(n) As Integer
                                                       Return n.iNum
                                                   End Function)
        ' Moves the entries from index CountSen onward down so that they start at index 1, and
        ' Array.Copy handles the overlap. For example, with 10 entries and CountSen = 3, entries 3
        ' to 9 land in 1 to 7, while entries 0, 8 and 9 keep their values. CountSen must lie
        ' between 1 and the table length. A value of 0 pushes the copy past the end, and a larger
        ' value gives a negative count; Array.Copy throws in both cases.
        System.Array.Copy(gintHutoSen, CountSen, gintHutoSen, 1, gintHutoSen.Length - CountSen)
    End Sub


    ''' <summary>
    ''' Does the same marking as subHutoCls for the room selection WKintPrnOptRoom and Room. It
    ''' stops past gintRoom, and the page size still comes from gintPageClsSu.
    ''' </summary>
    Public Sub subHutoRom(ByVal cntRRR As Integer)
        Dim i, j As Integer
        Dim localb As Integer
        ReDim gintHutoSen(gintPageClsSu + 1)
        For i = cntRRR To cntRRR + gintPageClsSu
            If i = cntRRR Then
                j = 0
            Else
                j = localb
            End If
            If i > gintRoom Then Exit Sub

            If gintPrintKeiN = 0 And gintPrintKeiL = 0 Then
                If i Mod 5 = 1 Then
                    gintHutoSen(i - cntRRR + 1) = 1
                End If
            Else
                localb = WKintPrnOptRoom(i).iNum
                If gintPrintKeiN = 1 And j <> 0 Then
                    If Room(localb).strZoku1 <> Room(j).strZoku1 Then
                        gintHutoSen(i - cntRRR + 1) = 1
                    End If
                End If
                If gintPrintKeiL = 1 And j <> 0 Then
                    If Room(localb).strZoku2 <> Room(j).strZoku2 Then
                        gintHutoSen(i - cntRRR + 1) = 1
                    End If
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Teacher version of the marking, sized and looped by gintPageTeaSu and bounded by gintTeach.
    ''' </summary>
    Public Sub subHutoTea(ByVal cntTTT As Integer)

        Dim i, j As Integer
        Dim localb As Integer
        ReDim gintHutoSen(gintPageTeaSu + 1)

        For i = cntTTT To cntTTT + gintPageTeaSu
            If i = cntTTT Then
                j = 0
            Else
                j = localb
            End If
            If i > gintTeach Then Exit Sub

            If gintPrintKeiN = 0 And gintPrintKeiL = 0 Then
                If i Mod 5 = 1 Then
                    gintHutoSen(i - cntTTT + 1) = 1
                End If
            Else
                localb = WKintPrnOptTeach(i).iNum
                If gintPrintKeiN = 1 And j <> 0 Then
                    If Teach(localb).strZoku1 <> Teach(j).strZoku1 Then
                        gintHutoSen(i - cntTTT + 1) = 1
                    End If
                End If
                If gintPrintKeiL = 1 And j <> 0 Then
                    If Teach(localb).strZoku2 <> Teach(j).strZoku2 Then
                        gintHutoSen(i - cntTTT + 1) = 1
                    End If
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Marks rules for a page of a combined list, in which selection positions 1 to
    ''' WKintPrnOptClass(0).iNum are classes and the positions after them are teachers.
    ''' </summary>
    Public Sub subHutoCT(ByVal cntCT As Integer)

        Dim i, j, jJ As Integer
        Dim localb As Integer '010711
        Dim jb, jjb As Integer
        ReDim gintHutoSen(gintPageClsSu + 1)

        For i = cntCT To cntCT + gintPageClsSu
            ' The first teacher position is always marked, so a thick rule separates the two lists
            ' even when no grouping is set.
            If i = WKintPrnOptClass(0).iNum + 1 Then gintHutoSen(i - cntCT + 1) = 1
            If i = cntCT Then
                j = 0
            Else
                j = localb
            End If
            If i <= WKintPrnOptClass(0).iNum Then
                If i > gintClass Then Exit Sub

                If gintPrintKeiN = 0 And gintPrintKeiL = 0 Then
                    If i Mod 5 = 1 Then
                        gintHutoSen(i - cntCT + 1) = 1
                    End If
                Else
                    localb = WKintPrnOptClass(i).iNum
                    If gintPrintKeiN = 1 And j <> 0 Then
                        If Class_Renamed(localb).strZoku1 <> Class_Renamed(j).strZoku1 Then
                            gintHutoSen(i - cntCT + 1) = 1
                        End If
                    End If
                    If gintPrintKeiL = 1 And j <> 0 Then
                        If Class_Renamed(localb).strZoku2 <> Class_Renamed(j).strZoku2 Then
                            gintHutoSen(i - cntCT + 1) = 1
                        End If
                    End If
                End If
            Else
                ' jJ tracks the previous teacher code separately from j. jjb starts at 0 in each
                ' call, so the first teacher on a page, even one that follows classes, is never
                ' compared.
                If i = cntCT Then
                    jJ = 0
                Else
                    jJ = jjb
                End If
                If i > gintTeach + WKintPrnOptClass(0).iNum Then Exit Sub
                ' jb turns the combined position into a teacher selection position; for example,
                ' with 7 classes, i = 9 reads WKintPrnOptTeach(2).
                jb = i - WKintPrnOptClass(0).iNum

                If gintPrintKeiN = 0 And gintPrintKeiL = 0 Then
                    ' The five-row rhythm uses the combined position, so for teachers it is
                    ' shifted by the class count. With 7 classes the marks fall at i = 11, 16 and
                    ' so on, which are the 4th and 9th teachers.
                    If i Mod 5 = 1 Then
                        gintHutoSen(i - cntCT + 1) = 1
                    End If
                Else
                    jjb = WKintPrnOptTeach(jb).iNum
                    If gintPrintKeiN = 1 And jJ <> 0 Then
                        If Teach(jjb).strZoku1 <> Teach(jJ).strZoku1 Then
                            gintHutoSen(i - cntCT + 1) = 1
                        End If
                    End If
                    If gintPrintKeiL = 1 And jJ <> 0 Then
                        If Teach(jjb).strZoku2 <> Teach(jJ).strZoku2 Then
                            gintHutoSen(i - cntCT + 1) = 1
                        End If
                    End If

                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lesson version of the marking, using WKintPrnOptLesson and Lesson, bounded by gintLesson and
    ''' paged by gintPageClsSu.
    ''' </summary>
    Public Sub subHutoLsn(ByVal cntLLL As Integer)
        Dim i, j As Integer
        Dim localb As Integer
        ReDim gintHutoSen(gintPageClsSu + 1)
        For i = cntLLL To cntLLL + gintPageClsSu
            If i = cntLLL Then
                j = 0
            Else
                j = localb
            End If
            If i > gintLesson Then Exit Sub
            If gintPrintKeiN = 0 And gintPrintKeiL = 0 Then
                If i Mod 5 = 1 Then
                    gintHutoSen(i - cntLLL + 1) = 1
                End If
            Else
                localb = WKintPrnOptLesson(i).iNum
                If gintPrintKeiN = 1 And j <> 0 Then
                    If Lesson(localb).strZoku1 <> Lesson(j).strZoku1 Then
                        gintHutoSen(i - cntLLL + 1) = 1
                    End If
                End If
                If gintPrintKeiL = 1 And j <> 0 Then
                    If Lesson(localb).strZoku2 <> Lesson(j).strZoku2 Then
                        gintHutoSen(i - cntLLL + 1) = 1
                    End If
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' Draws an even grid of X+1 columns by Y+1 rows of difX by difY cells from (startX, startY),
    ''' with every line in one width.
    ''' </summary>
    Public Sub senDraw2(ByRef PPEV As Printing.PrintPageEventArgs, ByRef startX As Single, ByRef startY As Single, ByRef X As Integer, ByRef Y As Integer, ByRef difX As Single, ByRef difY As Single)

        Dim gLINE As Graphics = PPEV.Graphics
        ' The width grows with the font size as 1 + Int(size/20 + 0.5) + AddWidth; for example, a
        ' 10 pt font gives 2 + AddWidth and a 9 pt font gives 1 + AddWidth. This width stays on
        ' the shared PPen afterwards.
        PPen.Width = 1 + Int(PFont.Size / 20 + 0.5F) + AddWidth

        Dim i As Integer
        For i = 0 To X + 1
            gLINE.DrawLine(PPen, startX + difX * i, startY, startX + difX * i, startY + difY * (Y + 1))
        Next
        For i = 0 To Y + 1
            gLINE.DrawLine(PPen, startX, startY + difY * i, startX + difX * (X + 1), startY + difY * i)
        Next

    End Sub

    ''' <summary>
    ''' Rules a grid with one label column plus hour_Renamed*day_Renamed slot columns across, and a
    ''' header row plus tea rows down.
    ''' </summary>
    Public Sub SenDraw3(ByRef PPEV As Printing.PrintPageEventArgs, ByRef startX As Single, ByRef startY As Single, ByRef hour_Renamed As Integer, ByRef difX As Single, ByRef difY As Single, ByRef day_Renamed As Integer, ByRef tea As Integer)


        Dim gLINE As Graphics = PPEV.Graphics

        Dim i As Integer
        For i = 0 To (hour_Renamed * day_Renamed + 1)
            ' Thick verticals fall at the left edge and wherever i Mod gintHour = 1, which is
            ' after the label column and at each day start; with gintHour = 6 that gives 0, 1, 7,
            ' 13 and so on. The period comes from gintHour, not from hour_Renamed.
            If i Mod gintHour = 1 Or i = 0 Then
                PPen.Width = GSngThickL
                gLINE.DrawLine(PPen, startX + difX * i, startY, startX + difX * i, startY + difY * (tea + 1))
            Else
                PPen.Width = GSngThinL
                gLINE.DrawLine(PPen, startX + difX * i, startY, startX + difX * i, startY + difY * (tea + 1))
            End If
        Next

        For i = 0 To tea + 1
            ' The top rule, the rule under the header, the bottom rule and every rule flagged by a
            ' subHuto* routine are drawn thick. VB's Or does not short-circuit, so gintHutoSen(i)
            ' is read for every i and must have at least tea+2 elements.
            If gintHutoSen(i) = 1 Or i = 0 Or i = 1 Or i = tea + 1 Then
                PPen.Width = GSngThickL
                gLINE.DrawLine(PPen, startX, startY + difY * i, startX + difX * (hour_Renamed * day_Renamed + 1), startY + difY * i)
            Else
                PPen.Width = GSngThinL
                gLINE.DrawLine(PPen, startX, startY + difY * i, startX + difX * (hour_Renamed * day_Renamed + 1), startY + difY * i)
            End If
        Next

        ' With both flags set, gstrCMT is printed half of gintzahyoY below the bottom rule, at
        ' kaishiSNG.Width from the left edge.
        If gintCMTFlg = 1 And gintKobetu = 1 Then
            gLINE.DrawString(gstrCMT, PFont, PBrush, kaishiSNG.Width, startY + difY * (tea + 1) + gintzahyoY / 2)
        End If

        ' Leaves the shared pen thin for whatever draws next.
        PPen.Width = GSngThinL

    End Sub

    ''' <summary>
    ''' Same grid as SenDraw3 with one more column at the right, so horizontals run to
    ''' hour_Renamed*day_Renamed+2 cells.
    ''' </summary>
    Public Sub SenDraw3T(ByRef PPEV As Printing.PrintPageEventArgs, ByRef startX As Single, ByRef startY As Single, ByRef hour_Renamed As Integer, ByRef difX As Single, ByRef difY As Single, ByRef day_Renamed As Integer, ByRef tea As Integer)


        Dim gLINE As Graphics = PPEV.Graphics

        Dim i As Integer
        For i = 0 To (hour_Renamed * day_Renamed + 2)
            ' The right edge is thick as well. Thick verticals are lengthened by half the pen
            ' width at each end, so they reach into the corners where thick horizontals meet them.
            If i Mod gintHour = 1 Or i = 0 Or i = (hour_Renamed * day_Renamed + 2) Then
                PPen.Width = GSngThickL
                gLINE.DrawLine(PPen, startX + difX * i, startY - PPen.Width / 2, startX + difX * i, startY + difY * (tea + 1) + PPen.Width / 2)
            Else
                PPen.Width = GSngThinL
                gLINE.DrawLine(PPen, startX + difX * i, startY, startX + difX * i, startY + difY * (tea + 1))
            End If
        Next

        For i = 0 To tea + 1
            If gintHutoSen(i) = 1 Or i = 0 Or i = 1 Or i = tea + 1 Then
                PPen.Width = GSngThickL
                gLINE.DrawLine(PPen, startX, startY + difY * i, startX + difX * (hour_Renamed * day_Renamed + 2), startY + difY * i)
            Else
                PPen.Width = GSngThinL
                gLINE.DrawLine(PPen, startX, startY + difY * i, startX + difX * (hour_Renamed * day_Renamed + 2), startY + difY * i)
            End If
        Next

        If gintCMTFlg = 1 And gintKobetu = 1 Then
            gLINE.DrawString(gstrCMT, PFont, PBrush, kaishiSNG.Width, startY + difY * (tea + 1) + gintzahyoY / 2)
        End If

        PPen.Width = GSngThinL

    End Sub

    ''' <summary>
    ''' Transposed form of SenDraw3T. The slots run down as header plus hour_Renamed*day_Renamed
    ''' plus one extra row, and the entries run across as tea columns. The day rules are therefore
    ''' horizontal and the gintHutoSen rules vertical.
    ''' </summary>
    Public Sub SenDraw4T(ByRef PPEV As Printing.PrintPageEventArgs, ByRef startX As Single, ByRef startY As Single, ByRef hour_Renamed As Integer, ByRef difX As Single, ByRef difY As Single, ByRef day_Renamed As Integer, ByRef tea As Integer)

        Dim gLINE As Graphics = PPEV.Graphics

        Dim i As Integer
        For i = 0 To (hour_Renamed * day_Renamed + 2)
            If i = 0 Or i Mod gintHour = 1 Or i = (hour_Renamed * day_Renamed + 2) Then
                PPen.Width = GSngThickL
                gLINE.DrawLine(PPen, startX, startY + difY * i, startX + difX * (tea + 1), startY + difY * i)
            Else
                PPen.Width = GSngThinL
                gLINE.DrawLine(PPen, startX, startY + difY * i, startX + difX * (tea + 1), startY + difY * i)
            End If
        Next

        For i = 0 To tea + 1
            If gintHutoSen(i) = 1 Or i = 0 Or i = 1 Or i = tea + 1 Then
                PPen.Width = GSngThickL
                gLINE.DrawLine(PPen, startX + difX * i, startY, startX + difX * i, startY + difY * (hour_Renamed * day_Renamed + 2))
            Else
                PPen.Width = GSngThinL
                gLINE.DrawLine(PPen, startX + difX * i, startY, startX + difX * i, startY + difY * (hour_Renamed * day_Renamed + 2))
            End If
        Next

        If gintCMTFlg = 1 And gintKobetu = 1 Then
            ' The comment text is placed below the bottom rule, which sits at the row count
            ' hour_Renamed*day_Renamed+2.
            gLINE.DrawString(gstrCMT, PFont, PBrush, kaishiSNG.Width, startY + difY * (hour_Renamed * day_Renamed + 2) + gintzahyoY / 2)
        End If

        PPen.Width = GSngThinL

    End Sub

    ''' <summary>
    ''' Transposed form of SenDraw3 without the extra row. Its bottom rule at
    ''' hour_Renamed*day_Renamed+1 is always thick, and gintHutoSen chooses among the vertical
    ''' rules.
    ''' </summary>
    Public Sub SenDraw4(ByRef PPEV As Printing.PrintPageEventArgs, ByRef startX As Single, ByRef startY As Single, ByRef hour_Renamed As Integer, ByRef difX As Single, ByRef difY As Single, ByRef day_Renamed As Integer, ByRef tea As Integer)

        Dim gLINE As Graphics = PPEV.Graphics

        Dim i As Integer
        For i = 0 To (hour_Renamed * day_Renamed + 1)
            If i = 0 Or i Mod gintHour = 1 Or i = (hour_Renamed * day_Renamed + 1) Then
                PPen.Width = GSngThickL
                gLINE.DrawLine(PPen, startX, startY + difY * i, startX + difX * (tea + 1), startY + difY * i)
            Else
                PPen.Width = GSngThinL
                gLINE.DrawLine(PPen, startX, startY + difY * i, startX + difX * (tea + 1), startY + difY * i)
            End If
        Next

        For i = 0 To tea + 1
            If gintHutoSen(i) = 1 Or i = 0 Or i = 1 Or i = tea + 1 Then
                PPen.Width = GSngThickL
                gLINE.DrawLine(PPen, startX + difX * i, startY, startX + difX * i, startY + difY * (hour_Renamed * day_Renamed + 1))
            Else
                PPen.Width = GSngThinL
                gLINE.DrawLine(PPen, startX + difX * i, startY, startX + difX * i, startY + difY * (hour_Renamed * day_Renamed + 1))
            End If
        Next

        If gintCMTFlg = 1 And gintKobetu = 1 Then
            gLINE.DrawString(gstrCMT, PFont, PBrush, kaishiSNG.Width, startY + difY * (hour_Renamed * day_Renamed + 1) + gintzahyoY / 2)
        End If

        PPen.Width = GSngThinL

    End Sub
End Module

' Produces the report of each selected teacher's lesson settings, either drawn onto print pages or
' written to a comma-delimited text file. For each teacher listed in WKintPrnOptTeach, both
' outputs walk the selective lessons in Sentaku and then the regular lessons in JUGYO. They emit
' one row per entry assigned to that teacher, showing an hours count and a count of changes in
' intJnum. subTeaJyuPRN counts those rows in advance so prnTeaOpt can try to keep a teacher's
' block on one page, and prnTeaOptNextPage starts each further page and redraws its header. The
' printing code works through module-level state such as PrintXY, PFont, PBrush, gintPrintPage and
' the grid sizes gintzahyoX and gintzahyoY.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Partial Module prin

    '印刷座標

    Public Sub prnTeaOpt(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef ViewPage As Integer)

        Dim ij As Integer, ik As Integer
        Dim i0 As Integer, jx As Integer
        Dim i2 As Integer
        Dim ii As Integer

        Dim Px As Graphics
        Px = PPEV.Graphics

        On Error GoTo Err_Handler

        ' Page numbering starts at 1 for each print run, and the report font size is taken from
        ' gintRFontSize.
        gintPrintPage = 1
        gintIFontSize = gintRFontSize

        '印刷初期設定
        If prnInit(PPEV) Then
            Exit Sub
        End If

        ' The font keeps the current family and style but takes the scaled size gintIFontSize *
        ' PMRacio.
        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ab As Integer
        Dim ae As Integer
        Dim ad As Integer

        Dim y As Integer
        Dim n As Integer

        '見出し
        k = 0

        ' Positions are a grid. Row k is gintzahyoY * k and columns are multiples of gintzahyoX,
        ' then each point is shifted by kaishiSNG (Width onto X, Height onto Y). Row 0 holds the
        ' title and the page number.
        PrintXY.X = gintzahyoX
        PrintXY.Y = gintzahyoY * k
        PrintXY = PrintXY + kaishiSNG

        Px.DrawString("＜先生の授業設定＞", PFont, PBrush, PrintXY.X, PrintXY.Y)


        '見出し
        PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 3 * 2 + PPEV.PageSettings.Margins.Left * 0.254
        ' X was set to two thirds of the page width left after subtracting the left margin scaled
        ' by 0.254, plus that scaled margin again, which puts the page number toward the right.
        PrintXY.Y = gintzahyoY * k
        PrintXY = PrintXY + kaishiSNG

        '印刷時 or それ以外でページ数表示の分岐
        If gintPrinter = True Then
            ' Only a real print shows the running page counter; any other output labels this first
            ' page 1.
            Px.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)

        Else
            Px.DrawString("1" & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If

        Dim ix As Integer
        Dim iy As Integer
        Dim id As Integer
        Dim c As Integer
        Dim ic As Integer
        Dim iz As Integer
        Dim ie As Integer
        Dim iP As Integer
        Dim kk As Integer
        Dim Jd As Integer
        Dim Ji As Integer

        ' Entry 0 holds the number of selected teachers and entries 1 onward hold teacher indexes.
        ' A count of 0 goes straight to the closing total.
        If WKintPrnOptTeach(0).iNum > 0 Then

            For i = 1 To WKintPrnOptTeach(0).iNum

                ' c is the teacher index used to match CRLT entries, and n is how many rows that
                ' teacher will produce.
                c = WKintPrnOptTeach(i).iNum

                '全先生ユニーク教師用繰り返し

                n = subTeaJyuPRN(c)

                ' k is nonzero once anything has been drawn below the title, so this closes the
                ' previous teacher with a total line. The first teacher on the first page gets
                ' none. The value shown is jx, which this method only ever passes to fTJcheck.
                If k <> 0 Then

                    k = k + 1
                    PrintXY.X = gintzahyoX * 23
                    PrintXY.Y = gintzahyoY * k
                    PrintXY = PrintXY + kaishiSNG
                    Px.DrawString("　　合計時間　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PrintXY.X = gintzahyoX * 33
                    PrintXY.Y = gintzahyoY * k
                    PrintXY = PrintXY + kaishiSNG
                    Px.DrawString(jx, PFont, PBrush, PrintXY.X, PrintXY.Y)
                    iP = 0

                End If

                '次行が印刷可能範囲を超えている場合はページ替え
                If gintprnRowALL - k < n + 5 Then


                    ' Keeps a teacher's block together when possible: it needs n data rows plus 5
                    ' more for headings and the total. For example, with gintprnRowALL = 50, k =
                    ' 40 and n = 6, 10 < 11, so a new page is started first.
                    If prnTeaOptNextPage(PPEV, Px) Then
                        Exit Sub
                    End If
                    ' After a break the title sits on row 0, and the +2 below puts the teacher
                    ' heading on row 2, leaving row 1 blank.
                    k = 0


                End If

                '項目見出し
                k = k + 2

                PrintXY.X = gintzahyoX * 0
                PrintXY.Y = gintzahyoY * k
                PrintXY = PrintXY + kaishiSNG
                prnTColorSet(Px, c)
                Px.DrawString("先生名", PFont, PBrush, PrintXY.X, PrintXY.Y)

                ' Y already carries the kaishiSNG offset from the line above, so only X is offset
                ' here, by kaishiSNG.Width.
                PrintXY.X = gintzahyoX * 4 + kaishiSNG.Width
                Px.DrawString(Trim(Teach(c).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                k = k + 1
                PrintXY.X = gintzahyoX * 0
                PrintXY.Y = gintzahyoY * k
                PrintXY = PrintXY + kaishiSNG
                Px.DrawString("授業ID　", PFont, PBrush, PrintXY.X, PrintXY.Y)

                PrintXY.X = gintzahyoX * 9
                PrintXY.Y = gintzahyoY * k
                PrintXY = PrintXY + kaishiSNG
                Px.DrawString("選択授業名　", PFont, PBrush, PrintXY.X, PrintXY.Y)

                PrintXY.X = gintzahyoX * 17
                PrintXY.Y = gintzahyoY * k
                PrintXY = PrintXY + kaishiSNG
                Px.DrawString("科目　", PFont, PBrush, PrintXY.X, PrintXY.Y)

                PrintXY.X = gintzahyoX * 25
                PrintXY.Y = gintzahyoY * k
                PrintXY = PrintXY + kaishiSNG

                Px.DrawString("クラス名　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)


                PrintXY.X = gintzahyoX * 33
                PrintXY.Y = gintzahyoY * k
                PrintXY = PrintXY + kaishiSNG

                Px.DrawString("教室名　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)

                PrintXY.X = gintzahyoX * 41
                PrintXY.Y = gintzahyoY * k
                PrintXY = PrintXY + kaishiSNG

                Px.DrawString("授業時数（回数）", PFont, PBrush, PrintXY.X, PrintXY.Y)


                '選択授業
                For ix = 1 To gintSJyugyo

                    ' Each selective lesson has intCRLTMAX assignment entries indexed from 1. A
                    ' teacher can match several of them, and each match gives one row.
                    iz = Sentaku(ix).intCRLTMAX

                    For iy = 1 To iz

                        If Sentaku(ix).CRLT(iy).intT = c Then
                            k = k + 1
                            ' A block longer than the page still breaks mid-block. When the row
                            ' reaches gintprnRowALL a new page starts and rows continue from row
                            ' 2.
                            If k >= gintprnRowALL Then
                                If prnTeaOptNextPage(PPEV, Px) Then
                                    Exit Sub
                                End If
                                k = 2
                            End If

                            PrintXY.X = gintzahyoX * 0
                            PrintXY.Y = gintzahyoY * k
                            PrintXY = PrintXY + kaishiSNG

                            prnJColorSet(Px, Sentaku(ix).CRLT(iy).intC, Sentaku(ix).CRLT(iy).intR, Sentaku(ix).CRLT(iy).intL, Sentaku(ix).CRLT(iy).intT)
                            Px.DrawString(Trim(Sentaku(ix).JName(iy)), PFont, PBrush, PrintXY.X, PrintXY.Y)


                            PrintXY.X = gintzahyoX * 9
                            PrintXY.Y = gintzahyoY * k



                            PrintXY = PrintXY + kaishiSNG
                            prnSColorSet(Px, ix)

                            Px.DrawString(Trim(Sentaku(ix).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                            PrintXY.X = gintzahyoX * 17
                            PrintXY.Y = gintzahyoY * k

                            PrintXY = PrintXY + kaishiSNG
                            prnLColorSet(Px, Sentaku(ix).CRLT(iy).intL)
                            Px.DrawString(Trim(Lesson(Sentaku(ix).CRLT(iy).intL).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)


                            PrintXY.X = gintzahyoX * 25
                            PrintXY.Y = gintzahyoY * k
                            PrintXY = PrintXY + kaishiSNG

                            prnCColorSet(Px, Sentaku(ix).CRLT(iy).intC)
                            Px.DrawString(Trim(Class_Renamed(Sentaku(ix).CRLT(iy).intC).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                            PrintXY.X = gintzahyoX * 33
                            PrintXY.Y = gintzahyoY * k
                            PrintXY = PrintXY + kaishiSNG

                            prnRColorSet(Px, Sentaku(ix).CRLT(iy).intR)
                            Px.DrawString(Trim(Room(Sentaku(ix).CRLT(iy).intR).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                            PrintXY.X = gintzahyoX * 41
                            PrintXY.Y = gintzahyoY * k
                            PrintXY = PrintXY + kaishiSNG


                            kk = 0
                            '時間数算出
                            Jd = 0
                            Ji = 0
                            ' jFlg is read as a string whose jth character is ○ when slot j is
                            ' used. Ji counts those slots. kk counts how often intJnum changes
                            ' between used slots, starting from 0, so consecutive equal numbers
                            ' count once and a number that returns after another counts again.
                            ' Example: numMAX = 4, jFlg ○○×○ and intJnum 1,1,2,3 give Ji = 3 and
                            ' kk = 2.
                            If Sentaku(ix).numMAX > 0 Then
                                For j = 1 To Sentaku(ix).numMAX

                                    If Mid(CStr(Sentaku(ix).CRLT(iy).jFlg), j, 1) = "○" Then
                                        Ji = Ji + 1
                                        If Sentaku(ix).intJnum(j) <> Jd Then
                                            kk = kk + 1
                                            Jd = Sentaku(ix).intJnum(j)

                                        End If
                                    End If

                                Next j
                            End If

                            ' Each number is padded to two characters, so Ji = 3 and kk = 2 print
                            ' as " 3( 2）".
                            Px.DrawString(Right("  " & Ji, 2) & "(" & Right("  " & kk, 2) & "）", PFont, PBrush, PrintXY.X, PrintXY.Y)

                            iP = iP + Ji

                        End If
                    Next iy

                Next ix

                '授業
                For ie = 1 To gintJyugyo

                    ' A regular lesson carries its single assignment in CRLT(0), and its selective
                    ' lesson name column at gintzahyoX * 9 stays empty.
                    If JUGYO(ie).CRLT(0).intT = c Then
                        k = k + 1
                        If k >= gintprnRowALL Then
                            If prnTeaOptNextPage(PPEV, Px) Then
                                Exit Sub
                            End If
                            k = 2
                        End If

                        PrintXY.X = gintzahyoX * 0
                        PrintXY.Y = gintzahyoY * k
                        PrintXY = PrintXY + kaishiSNG

                        prnJColorSet(Px, JUGYO(ie).CRLT(0).intC, JUGYO(ie).CRLT(0).intR, JUGYO(ie).CRLT(0).intL, JUGYO(ie).CRLT(0).intT)
                        Px.DrawString(Trim(JUGYO(ie).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)


                        PrintXY.X = gintzahyoX * 17
                        PrintXY.Y = gintzahyoY * k

                        PrintXY = PrintXY + kaishiSNG
                        prnLColorSet(Px, JUGYO(ie).CRLT(0).intL)
                        Px.DrawString(Trim(Lesson(JUGYO(ie).CRLT(0).intL).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)


                        PrintXY.X = gintzahyoX * 25
                        PrintXY.Y = gintzahyoY * k
                        PrintXY = PrintXY + kaishiSNG

                        prnCColorSet(Px, JUGYO(ie).CRLT(0).intC)
                        Px.DrawString(Trim(Class_Renamed(JUGYO(ie).CRLT(0).intC).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 33
                        PrintXY.Y = gintzahyoY * k
                        PrintXY = PrintXY + kaishiSNG

                        prnRColorSet(Px, JUGYO(ie).CRLT(0).intR)
                        Px.DrawString(Trim(Room(JUGYO(ie).CRLT(0).intR).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)

                        PrintXY.X = gintzahyoX * 41
                        PrintXY.Y = gintzahyoY * k
                        PrintXY = PrintXY + kaishiSNG

                        kk = 0
                        Jd = 0
                        ' Every slot counts here, so the hours are numMAX, and kk counts intJnum
                        ' changes over all slots in the same way as for selective lessons.
                        If JUGYO(ie).numMAX > 0 Then
                            For j = 1 To JUGYO(ie).numMAX

                                If JUGYO(ie).intJnum(j) <> Jd Then
                                    kk = kk + 1
                                    Jd = JUGYO(ie).intJnum(j)

                                End If

                            Next j
                        End If
                        Px.DrawString(Right("  " & JUGYO(ie).numMAX, 2) & "(" & Right("  " & kk, 2) & "）", PFont, PBrush, PrintXY.X, PrintXY.Y)

                        iP = iP + JUGYO(ie).numMAX
                    End If

                Next ie

                ' Called once per teacher after its rows. Its jx argument is what the next total
                ' line prints.
                ik = fTJcheck(c, ij, i0, jx, i2)

            Next i

        End If

        ' After a completed For loop i is iNum + 1, and with no teachers both are 0, so the
        ' closing total for the last teacher prints in either case.
        If i >= WKintPrnOptTeach(0).iNum Then

            k = k + 1
            PrintXY.X = gintzahyoX * 23
            PrintXY.Y = gintzahyoY * k
            PrintXY = PrintXY + kaishiSNG
            Px.DrawString("　　合計時間　", PFont, PBrush, PrintXY.X, PrintXY.Y)
            PrintXY.X = gintzahyoX * 33
            PrintXY.Y = gintzahyoY * k
            PrintXY = PrintXY + kaishiSNG
            Px.DrawString(jx, PFont, PBrush, PrintXY.X, PrintXY.Y)
            iP = 0
        End If


        ' An optional comment line follows the report, always in black.
        If gintCMTFlg = 1 Then
            k = k + 1
            PrintXY.X = 0
            PrintXY.Y = gintzahyoY * k
            PrintXY = PrintXY + kaishiSNG
            Px.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        End If


        ' Clearing HasMorePages tells the print document that no further PrintPage event is
        ' wanted.
        PPEV.HasMorePages = False

        If gintPrinter Then
            MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        Else

        End If

        Exit Sub

Err_Handler:

        ' Retry resumes at the statement that raised the error. Cancel jumps to CancelPrint, which
        ' ends the method without drawing anything more.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")

            Case MsgBoxResult.Retry
                Resume
            Case MsgBoxResult.Cancel
                GoTo CancelPrint
        End Select
        Exit Sub

CancelPrint:

        If gintPrinter = True Then
        Else

        End If

    End Sub

    Public Sub prnTeaOptF()

        Dim ik As Integer

        Dim i0 As Integer, jx As Integer
        Dim i2 As Integer
        Dim ii As Integer, ji As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ab As Integer
        Dim ae As Integer
        Dim ad As Integer

        Dim ix As Integer
        Dim iy As Integer

        Dim ij As Integer
        Dim ic As Integer
        Dim iP As Integer
        Dim id As Integer
        Dim imax As Integer
        Dim jmax As Integer
        Dim jn As Integer

        Dim strTipe As String
        Dim strPath As String
        Dim strPath12 As String
        Dim iPath As Integer

        ' An empty path from fstrGetPathName ends the export without opening a file.
        strPath = MainAndSub.fstrGetPathName(-8, "先生の授業設定.txt")

        If strPath = "" Then
            Exit Sub
        End If

        strPath12 = strPath
        ' FreeFile supplies an unused file number for the FileOpen, WriteLine and FileClose calls
        ' that follow.
        iPath = FreeFile()

        On Error GoTo FilExistCheckEr

        ' The handler covers only FileOpen. After the next line, write errors close the file and are passed on.
        FileOpen(iPath, strPath12, OpenMode.Output)

        On Error GoTo FilWriteEr

        ' WriteLine writes its arguments as comma-separated fields, quoting strings, and ends the
        ' line.
        WriteLine(iPath, "＜先生毎の授業設定＞")

        If WKintPrnOptTeach(0).iNum > 0 Then

            For ix = 1 To WKintPrnOptTeach(0).iNum

                ik = WKintPrnOptTeach(ix).iNum
                ' ab holds the previous teacher's summed hours, and only when it is nonzero are a
                ' total line and a blank line written before the next teacher. The total written
                ' is iP, which this method only passes to fTJcheck.
                If ab <> 0 Then
                    WriteLine(iPath, "合計時間", iP)
                    WriteLine(iPath, " ")
                    ab = 0
                End If
                WriteLine(iPath, "先生名", " " & Trim(Teach(ik).strName))
                WriteLine(iPath, "授業ID", "選択授業名", "科目", "クラス名", "教室名", "授業時数", "授業回数")

                For i = 1 To gintSJyugyo
                    imax = Sentaku(i).intCRLTMAX
                    For j = 1 To imax
                        If Sentaku(i).CRLT(j).intT = ik Then


                            ii = 0
                            ji = 0
                            k = 0
                            If Sentaku(i).numMAX > 0 Then
                                jmax = Sentaku(i).numMAX

                                For jn = 1 To jmax
                                    ' This is the same count as in the printed report: ji counts ○
                                    ' slots in jFlg, and ii counts intJnum changes among those
                                    ' slots.
                                    If Mid(CStr(Sentaku(i).CRLT(j).jFlg), jn, 1) = "○" Then

                                        ji = ji + 1
                                        If Sentaku(i).intJnum(jn) <> k Then
                                            ii = ii + 1
                                            k = Sentaku(i).intJnum(jn)

                                        End If
                                    End If
                                Next jn
                            End If

                            WriteLine(iPath, Trim(Sentaku(i).JName(j)), Trim(Sentaku(i).strName), Trim(Lesson(Sentaku(i).CRLT(j).intL).strName), Trim(Class_Renamed(Sentaku(i).CRLT(j).intC).strName), Trim(Room(Sentaku(i).CRLT(j).intR).strName), CStr(ji), CStr(ii))
                            ab = ab + ji

                        End If
                    Next j
                Next i


                For i = 1 To gintJyugyo

                    If JUGYO(i).CRLT(0).intT = ik Then

                        ii = 0
                        k = 0

                        If JUGYO(i).numMAX > 0 Then
                            jmax = JUGYO(i).numMAX

                            For jn = 1 To jmax
                                If JUGYO(i).intJnum(jn) <> k Then
                                    ii = ii + 1
                                    k = JUGYO(i).intJnum(jn)

                                End If
                            Next jn
                        End If

                        ' vbTab fills the selective lesson name field, so a regular lesson row
                        ' keeps the header's seven fields.
                        WriteLine(iPath, Trim(JUGYO(i).strName), vbTab, Trim(Lesson(JUGYO(i).CRLT(0).intL).strName), Trim(Class_Renamed(JUGYO(i).CRLT(0).intC).strName), Trim(Room(JUGYO(i).CRLT(0).intR).strName), CStr(JUGYO(i).numMAX), CStr(ii))
                        ab = ab + JUGYO(i).numMAX

                    End If
                Next i

                ' Called once per teacher after its rows; iP is the value the next total line
                ' writes.
                ij = fTJcheck(ik, ic, i0, iP, id)

            Next ix
        End If

        ' The closing total is written unconditionally, even when no teacher was selected.
        WriteLine(iPath, "合計時間", iP)
        ab = 0

        FileClose(iPath)

        If GBolTextFile = True Then
            MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
        Else
        End If

        Exit Sub

' A write error after the file is open closes the file and raises the same error again to the
' caller.
FilWriteEr:
        FileClose(iPath)
        Err.Raise(Err.Number, Err.Source, Err.Description)

FilExistCheckEr:

        ' Codes 70, 71 and 68 offer Retry, which runs FileOpen again through Resume; choosing
        ' Cancel there falls through to End Sub. Every other code shows its message and exits.
        Select Case Err.Number

            Case 53 'ファイルが見つからない
                MsgBox("指定されたファイルが見つかりません。", vbExclamation + MsgBoxStyle.OkOnly, "エラー")
                Exit Sub

            Case 55 'ファイルは既に開かれている
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", vbExclamation + MsgBoxStyle.OkOnly, "エラー")
                Exit Sub

            Case 57 'デバイスI/Oエラー
                MsgBox("デバイス I/O エラーが起きました。", vbExclamation + MsgBoxStyle.OkOnly, "エラー")
                Exit Sub

            Case 61 'ディスクの空き容量不足
                MsgBox("ディスクの空き容量が不足しています。", vbExclamation + MsgBoxStyle.OkOnly, "エラー")
                Exit Sub

            Case 70 'アクセス違反
                If MsgBox("ディスクに書き込みできません。", vbExclamation + vbRetryCancel, "エラー") = MsgBoxResult.Retry Then Resume

            Case 71, 68 'ディスク未準備
                If MsgBox("ディスクの準備ができていません。", vbExclamation + vbRetryCancel, "エラー") = MsgBoxResult.Retry Then Resume

            Case 75, 76 'パス名無効
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", vbExclamation + MsgBoxStyle.OkOnly, "エラー")
                Exit Sub

            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", vbExclamation + MsgBoxStyle.OkOnly, "エラー")
                Exit Sub

        End Select

    End Sub

    Public Function subTeaJyuPRN(ByRef Teanum As Integer) As Integer

        ' Counts one teacher's report rows: regular lessons whose CRLT(0).intT matches, plus every
        ' selective lesson entry whose intT matches. For example, 3 regular and 2 selective
        ' entries give 5. These tests must stay equal to the row tests in prnTeaOpt, because its
        ' page-break check relies on this count.
        subTeaJyuPRN = 0

        Dim i As Integer
        Dim j As Integer
        Dim imax As Integer
        Dim JMAX As Integer

        ' Teacher 0 or no regular lessons skips the first count. The label jump lets the selective
        ' count still run.
        If Teanum = 0 Or gintJyugyo = 0 Then
            GoTo subTeaJyuPRNFin
        End If

        JMAX = gintJyugyo

        For j = 1 To JMAX
            If JUGYO(j).CRLT(0).intT = Teanum Then

                subTeaJyuPRN = subTeaJyuPRN + 1

            End If
        Next j

subTeaJyuPRNFin:

        ' Teacher 0 returns 0, and no selective lessons leaves only the regular count.
        If Teanum = 0 Or gintSJyugyo = 0 Then
            GoTo subTeaJyuPRNFin2
        End If

        JMAX = gintSJyugyo

        For i = 1 To JMAX
            imax = Sentaku(i).intCRLTMAX

            For j = 1 To imax
                If Sentaku(i).CRLT(j).intT = Teanum Then
                    subTeaJyuPRN = subTeaJyuPRN + 1
                End If
            Next j
        Next i


subTeaJyuPRNFin2:

    End Function

    ''' <summary>
    ''' Starts a new page and draws its title line and page number. Returns True when
    ''' printing should end.
    ''' </summary>
    Private Function prnTeaOptNextPage(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef Px As Graphics) As Boolean
        ' NewP keeps NewPage's result for the stop tests below.
        NewP = NewPage(PPEV, Px)
        ' Printing stops when NewPage returns False and either a printer run limited to some pages
        ' has passed gintPrintToPage or output is not going to the printer. A False result during
        ' any other printer run continues.
        If NewP = False And gintPrinter = True And gintPrintRange = PrintRange.SomePages Then
            If gintPrintPage > gintPrintToPage Then
                Return True
            End If
        ElseIf NewP = False And gintPrinter = False Then
            Return True
        End If
        ' The new page is initialised like the first one, and a True result from prnInit stops
        ' printing.
        If prnInit(PPEV) Then
            Return True
        End If
        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
        PrintXY.X = gintzahyoX
        PrintXY.Y = 0
        PrintXY = PrintXY + kaishiSNG
        Px.DrawString("＜先生の授業設定＞", PFont, PBrush, PrintXY.X, PrintXY.Y)
        PrintXY.X = (PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 3 * 2 + PPEV.PageSettings.Margins.Left * 0.254
        PrintXY.Y = 0
        PrintXY = PrintXY + kaishiSNG
        ' Unlike the first page, this header always shows gintPrintPage, whether or not output
        ' goes to the printer.
        Px.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
        Return False
    End Function

End Module

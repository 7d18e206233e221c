' Prints or previews, and writes to a text file, a report of the class settings for each elective
' whose gintPrnOptSentaku flag is 1. Each elective gets a header with its name, its total period
' count and its distinct session count, then one row per CRLT entry with lesson ID, subject,
' teacher, class, room and that row's own counts. prnSenOpt draws during a PrintPage event using
' module-level state (PFont, PBrush, PrintXY, kaishiSNG, gintPrintPage) prepared by prnInit, and
' calls NewPage when the rows left cannot hold the next block. prnSenOptF writes the same data
' through WriteLine, and both routines derive the counts from intJnum and jFlg in the same way.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module prin
	
	'選択授業毎の授業設定の印刷
	Public Sub prnSenOpt(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef ViewPage As Integer)
		
		
		Dim intRtn As Integer
		Dim py As Integer
		Dim PGrafic As Graphics
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim L As Integer
		Dim SenC As Integer
		Dim JyuN As Integer
		
        PGrafic = PPEV.Graphics

        ' Any later error jumps to L_ERR, where Retry resumes at the failing statement.
        On Error GoTo L_ERR
		
		' Each call restarts numbering at page 1 and applies the print font size; a nonzero result
		' from prnInit abandons the page without drawing.
		gintPrintPage = 1
		gintIFontSize = gintRFontSize
		intRtn = prnInit(PPEV)
		If intRtn <> 0 Then
			Exit Sub
		End If
		
		' The font is rebuilt after prnInit, scaled by PMRacio and keeping the current family and
		' style.
		PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
		
		'タイトルの印刷
		py = 0
		PBrush = Brushes.Black
		PrintXY.X = gintzahyoX
		' py is a row index, so y is gintzahyoY times py; adding the kaishiSNG size then shifts
		' the point to the drawing origin.
		PrintXY.Y = gintzahyoY * py
		PrintXY = PrintXY + kaishiSNG
		PGrafic.DrawString("＜選択授業毎の授業設定＞", PFont, PBrush, PrintXY.X, PrintXY.Y)
		
		' The page label sits two thirds across the width left after the scaled left margin, plus
		' that margin. For example, width 827 and margin 100 give 25.4, then (827 - 25.4) / 3 * 2
		' = 534.4, and 534.4 + 25.4 = 559.8.
		PrintXY.X = ((PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 3 * 2) + PPEV.PageSettings.Margins.Left * 0.254
		PrintXY.Y = gintzahyoY * py
		PrintXY = PrintXY + kaishiSNG
		If gintPrinter = True Then
            PGrafic.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
        Else
            PGrafic.DrawString(1 & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If
		
        For SenC = 1 To gintSJyugyo
            If gintPrnOptSentaku(SenC) = 1 Then
                ' Breaks the page when the rows left are fewer than this elective's rows plus 5.
                ' For example, 60 rows with py at 50 and 8 entries gives 10 < 13, so a new page
                ' starts.
                If (gintprnRowALL - py) < (Sentaku(SenC).intCRLTMAX + 5) Then
                    NewP = NewPage(PPEV, PGrafic)
                    ' When NewP is False, a page-range print stops the loop once gintPrintPage
                    ' passes gintPrintToPage, and a preview leaves the routine, which skips the
                    ' trailing comment and sEndDOC.
                    If NewP = False And gintPrinter = True And gintPrintRange = Printing.PrintRange.SomePages Then 'ページ指定の場合
                        If gintPrintPage > gintPrintToPage Then
                            Exit For
                        End If
                    ElseIf NewP = False And gintPrinter = False Then 'プレビューの場合
                        Exit Sub
                    End If
                    
                    ' A new page needs the setup, font, title and page label redrawn, and py
                    ' resets to 0.
                    intRtn = prnInit(PPEV)
                    If intRtn <> 0 Then
                        Exit Sub
                    End If
                    
                    PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                    py = 0
                    '    タイトルの印刷
                    PrintXY.X = gintzahyoX
                    PrintXY.Y = gintzahyoY * py
                    PrintXY = PrintXY + kaishiSNG
                    PGrafic.DrawString("＜選択授業毎の授業設定＞", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    
                    PrintXY.X = ((PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 3 * 2) + PPEV.PageSettings.Margins.Left * 0.254
                    PrintXY.Y = gintzahyoY * py
                    PrintXY = PrintXY + kaishiSNG
                    If gintPrinter = True Then
                        PGrafic.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Else
                        PGrafic.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                End If
                
                ' j ends equal to numMAX, and JyuN counts each change of intJnum from the previous
                ' value, starting from 0. For example, 1,1,2,2,3 gives j = 5 and JyuN = 3, and
                ' 1,2,1 gives JyuN = 3 because a value that returns counts again.
                JyuN = 0 'クリア 選択授業毎の授業回数
                k = 0
                j = 0
                If Sentaku(SenC).numMAX > 0 Then
                    For i = 1 To Sentaku(SenC).numMAX
                        j = j + 1
                        If Sentaku(SenC).intJnum(i) <> k Then
                            JyuN = JyuN + 1
                            k = Sentaku(SenC).intJnum(i) '授業回数
                        End If
                    Next i
                End If
                    
                ' Leaves a blank row between this block and whatever was drawn above it.
                py = py + 2
                '選択授業毎授業設定ヘッダー
                
                PrintXY.X = gintzahyoX * 0
                PrintXY.Y = gintzahyoY * py
                PrintXY = PrintXY + kaishiSNG
                PGrafic.DrawString("選択授業名", PFont, PBrush, PrintXY.X, PrintXY.Y)

                ' prnSColorSet chooses the brush for the elective name, so the brush is set back
                ' to black straight after.
                Call prnSColorSet(PGrafic, SenC)
                PrintXY.X = gintzahyoX * 6 + kaishiSNG.Width
                PGrafic.DrawString(Trim(Sentaku(SenC).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                PBrush = Brushes.Black
                PrintXY.X = gintzahyoX * 12 + kaishiSNG.Width
                PGrafic.DrawString("　　授業時数：" & j & "　　授業回数：" & JyuN, PFont, PBrush, PrintXY.X, PrintXY.Y)
                
                py = py + 1
                PrintXY.X = gintzahyoX * 1
                PrintXY.Y = gintzahyoY * py
                PrintXY = PrintXY + kaishiSNG
                PGrafic.DrawString("授業ID", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 9
                PrintXY.Y = gintzahyoY * py
                PrintXY = PrintXY + kaishiSNG
                PGrafic.DrawString("科目名", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 17
                PrintXY.Y = gintzahyoY * py
                PrintXY = PrintXY + kaishiSNG
                PGrafic.DrawString("先生名", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 25
                PrintXY.Y = gintzahyoY * py
                PrintXY = PrintXY + kaishiSNG
                PGrafic.DrawString("クラス名", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 33
                PrintXY.Y = gintzahyoY * py
                PrintXY = PrintXY + kaishiSNG
                PGrafic.DrawString("教室名", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = gintzahyoX * 40
                PrintXY.Y = gintzahyoY * py
                PrintXY = PrintXY + kaishiSNG
                PGrafic.DrawString("授業時数(回数)", PFont, PBrush, PrintXY.X, PrintXY.Y)
                ' Each CRLT entry gives one row, and its indexes select the names from Lesson,
                ' Teach, Class_Renamed and Room. Each column's brush comes from the matching
                ' prn*ColorSet call.
                For L = 1 To Sentaku(SenC).intCRLTMAX
                    py = py + 1
                    PrintXY.X = gintzahyoX * 1
                    PrintXY.Y = gintzahyoY * py
                    PrintXY = PrintXY + kaishiSNG
                    Call prnJColorSet(PGrafic, Sentaku(SenC).CRLT(L).intC, Sentaku(SenC).CRLT(L).intR, Sentaku(SenC).CRLT(L).intL, Sentaku(SenC).CRLT(L).intT)
                    PGrafic.DrawString(Trim(Sentaku(SenC).JName(L)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PrintXY.X = gintzahyoX * 9
                    PrintXY.Y = gintzahyoY * py
                    PrintXY = PrintXY + kaishiSNG
                    Call prnLColorSet(PGrafic, Sentaku(SenC).CRLT(L).intL)
                    PGrafic.DrawString(Trim(Lesson(Sentaku(SenC).CRLT(L).intL).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PrintXY.X = gintzahyoX * 17
                    PrintXY.Y = gintzahyoY * py
                    PrintXY = PrintXY + kaishiSNG
                    Call prnTColorSet(PGrafic, Sentaku(SenC).CRLT(L).intT)
                    PGrafic.DrawString(Trim(Teach(Sentaku(SenC).CRLT(L).intT).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PrintXY.X = gintzahyoX * 25
                    PrintXY.Y = gintzahyoY * py
                    PrintXY = PrintXY + kaishiSNG
                    Call prnCColorSet(PGrafic, Sentaku(SenC).CRLT(L).intC)
                    PGrafic.DrawString(Trim(Class_Renamed(Sentaku(SenC).CRLT(L).intC).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PrintXY.X = gintzahyoX * 33
                    PrintXY.Y = gintzahyoY * py
                    PrintXY = PrintXY + kaishiSNG
                    Call prnRColorSet(PGrafic, Sentaku(SenC).CRLT(L).intR)
                    PGrafic.DrawString(Trim(Room(Sentaku(SenC).CRLT(L).intR).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PrintXY.X = gintzahyoX * 40
                    PrintXY.Y = gintzahyoY * py
                    PrintXY = PrintXY + kaishiSNG
                    ' The counts column is always drawn in black, whatever colour the room column
                    ' left behind.
                    PBrush = Brushes.Black
                    JyuN = 0 'クリア 授業回数
                    k = 0
                    j = 0 'クリア 授業時数
                    If Sentaku(SenC).numMAX > 0 Then
                        For i = 1 To Sentaku(SenC).numMAX
                            ' Only periods whose character at position i of jFlg is "○" are
                            ' counted, and Mid returns an empty string past the end of jFlg. For
                            ' example, jFlg "○×○○" with intJnum 1,1,2,3 gives j = 3 and JyuN = 3.
                            If Mid(CStr(Sentaku(SenC).CRLT(L).jFlg), i, 1) = "○" Then
                                j = j + 1
                                If Sentaku(SenC).intJnum(i) <> k Then
                                    JyuN = JyuN + 1
                                    k = Sentaku(SenC).intJnum(i) '授業回数
                                End If
                            End If
                        Next i
                    End If
                    ' Right pads each count to two characters, so 5 prints as " 5", while a count
                    ' of three or more digits keeps only its last two.
                    PGrafic.DrawString(VB.Right("  " & j, 2) & "(" & VB.Right("  " & JyuN, 2) & "）", PFont, PBrush, PrintXY.X, PrintXY.Y)
                Next L
            End If
            
            ' Updated on every pass of SenC, including unselected ones, this point lies two rows
            ' below the last drawn y and is where gstrCMT is drawn.
            PrEndXY = New PointF(kaishiSNG.Width, PrintXY.Y + (gintzahyoY * 2))

        Next SenC
        
        ' The trailing comment is drawn only when gintCMTFlg is 1.
        If gintCMTFlg = 1 Then
            PGrafic.DrawString(gstrCMT, PFont, PBrush, PrEndXY.X, PrEndXY.Y)
        End If

        ' Only a real print finishes the document through sEndDOC and shows the completion
        ' message.
        If gintPrinter = True Then
            Call sEndDOC(PPEV)

            MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        End If


        Exit Sub
        
L_ERR: 
        ' Retry re-runs the failing statement; Cancel goes to L_Exit, which draws nothing further.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Retry
                Resume
            Case MsgBoxResult.Cancel
                GoTo L_Exit
        End Select
L_Exit: 
        If gintPrinter = True Then
        End If
    End Sub
    
    '================================
    '選択授業毎の授業設定をテキストファイル出力
    '********************************
    Sub prnSenOptF()
        Dim pstrPN As String
        Dim FN As Integer
        Dim FN2 As Integer
        Dim PN As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim L As Integer
        Dim SenC As Integer
        Dim JyuN As Integer

        ' An empty path from fstrGetPathName means nothing is written and no message is shown.
        pstrPN = fstrGetPathName(-8, "選択授業の授業設定.txt")
        If pstrPN = vbNullString Then
        Else
            ' FreeFile supplies an unused file number for this output.
            PN = FreeFile()

            ' Only FileOpen is covered by this handler. Errors while writing close the file and are passed on.
            On Error GoTo L_ERR
            ' Output mode replaces any existing file at the path.
            FileOpen(PN, pstrPN, OpenMode.Output, OpenAccess.Default, OpenShare.Default, -1)
            On Error GoTo L_WERR

            ' WriteLine quotes each string argument, separates the arguments with commas and ends
            ' the line.
            WriteLine(PN, "＜選択授業毎の授業設定＞")
            For SenC = 1 To gintSJyugyo
                If gintPrnOptSentaku(SenC) = 1 Then
                    JyuN = 0 'クリア 選択授業の授業回数
                    k = 0
                    j = 0 'クリア 選択授業の授業時数
                    ' The header totals use the same change-counting as the printed report, so j
                    ' equals numMAX.
                    If Sentaku(SenC).numMAX > 0 Then
                        For i = 1 To Sentaku(SenC).numMAX
                            j = j + 1
                            If Sentaku(SenC).intJnum(i) <> k Then
                                JyuN = JyuN + 1
                                k = Sentaku(SenC).intJnum(i) '授業回数
                            End If
                        Next i
                    End If
                    WriteLine(PN, "選択授業名", " " & Trim(Sentaku(SenC).strName), "授業時数", CStr(j), "授業回数", CStr(JyuN))
                    WriteLine(PN, "授業ID", "科目名", "先生名", "クラス名", "教室名", "授業時数", "授業回数")
                    ' Row counts are reset for every entry, so each row counts only its own "○"
                    ' periods.
                    For L = 1 To Sentaku(SenC).intCRLTMAX
                        JyuN = 0 'クリア
                        k = 0
                        j = 0 'クリア
                        If Sentaku(SenC).numMAX > 0 Then
                            For i = 1 To Sentaku(SenC).numMAX
                                If Mid(CStr(Sentaku(SenC).CRLT(L).jFlg), i, 1) = "○" Then
                                    j = j + 1
                                    If Sentaku(SenC).intJnum(i) <> k Then
                                        JyuN = JyuN + 1
                                        k = Sentaku(SenC).intJnum(i) '授業回数
                                    End If
                                End If
                            Next i
                        End If
                        WriteLine(PN, Trim(Sentaku(SenC).JName(L)), Trim(Lesson(Sentaku(SenC).CRLT(L).intL).strName), Trim(Teach(Sentaku(SenC).CRLT(L).intT).strName), Trim(Class_Renamed(Sentaku(SenC).CRLT(L).intC).strName), Trim(Room(Sentaku(SenC).CRLT(L).intR).strName), CStr(j), CStr(JyuN))
                    Next L
                    ' A line holding a single space separates consecutive electives.
                    WriteLine(PN, " ")
                End If
            Next SenC
            
            FileClose(PN)
            On Error GoTo 0
            
            ' The completion message depends on GBolTextFile; the file has been written either
            ' way.
            If GBolTextFile = True Then
                MsgBox(printEnd, MsgBoxStyle.OkOnly, "終了")
            End If
        End If

        Exit Sub

L_WERR:
        FileClose(PN)
        Err.Raise(Err.Number, Err.Source, Err.Description)

L_ERR:
        ' The standard runtime error numbers map to messages: 53 file not found, 55 file already
        ' open, 57 device I/O, 61 disk full, 70 permission denied, 68 and 71 device or disk not
        ' ready, and 75 and 76 path errors. Retry for 70, 68 and 71 resumes at FileOpen.
        Select Case Err().Number
            Case 53
                MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
            Case 55
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
            Case 57
                MsgBox("デバイス I/O エラーが起きました。", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
            Case 61
                MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
            Case 70
                FN2 = MsgBox("ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー")
                If FN2 = MsgBoxResult.Retry Then
                    Resume
                End If
                Exit Sub
            Case 68, 71
                FN2 = MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー")
                If FN2 = MsgBoxResult.Retry Then
                    Resume
                End If
                Exit Sub
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
                Exit Sub
        End Select

    End Sub
End Module

' Prints the class timetable overview for one print-page event. For each block of days that fits
' across the page, and for each class in WKPrnTable, it draws the class name, an optional hours
' line, and then the subject, teacher, room and lesson title for every day and period on the rows
' chosen by gintCPflg. Page capacity comes from the page bounds, the margins and the grid units. A
' new page with a fresh header from prnClsKekaRanM starts when the classes overflow a page or a
' new day block begins. PFont is shared module state that SetPFont swaps, disposing the previous
' font.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Printing
Partial Module prin2

	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'機能：各曜日の時間別の科目、教諭、教室の印刷処理（クラス表のみ）
	'返値：なし
	'   ：
	'備考：
	'作成：98/10/07
	'変更：99/06/11
    Public Sub prnClsKekaRanA(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef ViewPage As Integer)
        'UPGRADE_WARNING: オブジェクト g の解決が更新されました。'ヘルプをク リックしてください
        Dim g As Graphics = PPEV.Graphics
        'UPGRADE_WARNING: オブジェクト fsizeC の解決が更新されました。'ヘルプ をクリックしてください
        Dim i, j, kBI, iCls1, fsizeC, iTeaEnd, iRooEnd As Integer
        Dim kaku, strZokusei As String
        Dim CRLT As tblCRLTStar
        Dim sFontSize As Single
        'UPGRADE_WARNING: オブジェクト fsizeD の解決が更新されました。'ヘルプ をクリックしてください
        Dim fsizeD As Integer
        ' Of these, only jj, iROW and iXpagecnt are used below; iROW and iXpagecnt are never
        ' assigned here, so they stay 0 when passed to sItteModosiTZN.
        Dim ii, jj, iXpagecnt, iXpagemax, iYpagecnt, iYpagemax, iROW, ipcnt1 As Integer ' D，Tなどの行調整，文字縮小などで必要なページ数
        Dim qj, sai As Integer
        'UPGRADE_WARNING: オブジェクト pr , K の解決が更新されました。'ヘルプ をクリックしてください
        Dim pr, tr, K As Integer
        Dim ir As Integer 'ＤＡＴＡ用
        Dim Init As Integer
        On Error GoTo printErr
        ' The starting size is saved so the early exit after prnInit can put the font back.
        sFontSize = PFont.Size        ' フォント初期化
        Call sPCLSJCount(WKintPrnOptClass)    '時間数のカウント
        gintPrintPage = 1
        fsizeD = 0
        ' gintCPflg(1..4) each holds the row an item occupies inside a class block, or 0 when that
        ' item is hidden. In VB a True comparison is -1, so subtracting it adds one; for example,
        ' flags 1, 2, 0, 3 give fsizeD = 3 rows per class.
        For i = 1 To 4
            fsizeD = fsizeD - (gintCPflg(i) > 0)
        Next i
        ' 罫線の行数 1:時間割番号 2:時限 3:時間表記 4->行数セット
        fsizeC = WKPrnTable(0).iNum    '学級数セット



        ' When a page or width fit is requested, PrnItiranSize sets the font size from the class
        ' count and row count; otherwise the stored size is used unchanged.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then     ' 必要な場合，文字を縮小する
            Call PrnItiranSize(fsizeC, fsizeD, PPEV)
        Else
            gintIFontSize = gintRFontSize
        End If

        ' A True result from prnInit ends the routine before anything is drawn, restoring the
        ' saved font size first.
        If prnInit(PPEV) Then
            PFont = New Font(PFont.FontFamily, sFontSize, PFont.Style)
            Exit Sub
        End If

        ' The working font is the chosen size scaled by PMRacio.
        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' PageBounds is in hundredths of an inch; dividing by 0.254 turns each millimetre
            ' margin into that unit, counted for both sides. Int truncates to the whole days that
            ' fit; the +0.001 keeps a result just under a whole number from losing a day.
            gintPageYobiSu = Int(((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2 - gintzahyoX * gintLetters)) / (gintzahyoX * gintLetters + 2) / gintHour + 0.001)
        Else
            gintPageYobiSu = Int(((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2 - gintzahyoX * gintLetters)) / (gintzahyoX * gintLetters + 2) / gintHour + 0.001)
        End If
        ' This keeps the Step of the day loop from being zero, which would never advance wDay.
        If gintPageYobiSu = 0 Then gintPageYobiSu = 1
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' Usable height minus three header rows and one unit, divided by one class block
            ' (fsizeD rows plus 2), then less one. For example, 1000 usable, gintzahyoY 20 and
            ' fsizeD 3 give 939 / 62 = 15.1, which CInt rounds to 15, giving 14 classes per page.
            gintPageClsSu = CInt(((PPEV.PageBounds.Height - gintRPriterTateyo / 0.254 * 2) - gintzahyoY * 3 - 1) / (gintzahyoY * fsizeD + 2)) - 1
        Else
            gintPageClsSu = CInt(((PPEV.PageBounds.Height - gintRPriterTateyo / 0.254 * 2) - gintzahyoY * 3 - 1) / (gintzahyoY * fsizeD + 2)) - 1
        End If
        ' With at least one class per page, the overflow test below compares against a positive
        ' count.
        If gintPageClsSu = 0 Then gintPageClsSu = 1

        ' qj marks that a day block has just finished, so the next block must start on a new page.
        ' sai marks that the first page header has already been drawn.
        qj = 0
        sai = 0
        strZokusei = ""
        Dim wDay, hDay As Integer
        For wDay = 1 To gintDay Step gintPageYobiSu

            iCls1 = 0
            ' iCls1 is the 1-based slot of the class on the current page. It sets the vertical
            ' position of every item drawn for that class.
            For jj = 1 To WKPrnTable(0).iNum
                i = WKPrnTable(jj).iNum
                iCls1 = iCls1 + 1
                If sai = 1 Then
                    ' A new page is needed when this class would exceed the page capacity or when
                    ' a new day block starts.
                    If gintPageClsSu < iCls1 Or qj = 1 Then
                        NewP = NewPage(PPEV, g)
                        ' When printing a page range, going past the last requested page jumps to
                        ' OwariKa. In preview, the routine finishes at gintMAXPage and otherwise
                        ' leaves without reaching sEndDOC.
                        If NewP = False And gintPrinter And gintPrintRange = Printing.PrintRange.SomePages Then
                            If gintPrintPage > gintPrintToPage Then GoTo OwariKa
                        ElseIf NewP = False And gintPrinter = False Then
                            If gintPrintPage = gintMAXPage Then
                                GoTo OwariKa
                            Else
                                Exit Sub
                            End If
                        End If
                        Init = prnInit(PPEV)

                        SetPFont(New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style))

                        PrintXY.X = 0
                        PrintXY.Y = 0
                        qj = 0
                        ' After a page break the current class becomes the first slot, and the
                        ' header is drawn for the current day block.
                        iCls1 = 1
                        SubHutoAll(jj)
                        Call prnClsKekaRanM(PPEV, wDay, WKPrnTable(0).iNum)
                    End If
                Else
                    ' The very first class draws the header on the current page without calling
                    ' NewPage, always starting at day 1.
                    sai = 1
                    SubHutoAll(jj)
                    Call prnClsKekaRanM(PPEV, 1, WKPrnTable(0).iNum)
                End If

                'クラス名
                If iCls1 = 1 Or WKPrnTable(jj).iCNT = 1 Then
                    PrintXY.X = 3
                    sFontSize = PFont.Size
                    Select Case gintprnRYAKUM
                        Case 0  ' 正式名称
                            strZokusei = VB.Trim(Class_Renamed(i).strName)
                        Case 1  ' 略称１
                            strZokusei = VB.Trim(Class_Renamed(i).strName1)
                        Case 2  ' 略称２
                            strZokusei = VB.Trim(Class_Renamed(i).strName2)
                    End Select
                    ' Long names shrink the font in proportion to their length. For example, size
                    ' 12, gintLetters 4 and a 6-character name give size 8.
                    If gintLetters < Len(strZokusei) Then
                        SetPFont(New Font(PFont.FontFamily, PFont.Size * gintLetters / Len(strZokusei), PFont.Style))
                    End If
                    ' The size difference moves the text: in the example above, -(8 - 12) = +4, so
                    ' the smaller text sits 4 units lower.
                    PrintXY.Y = (iCls1) * (gintzahyoY * fsizeD + 2) + (gintzahyoY * 2) + 1 - (PFont.Size - sFontSize) * 1
                    PrintXY = PrintXY + kaishiSNG
                g.DrawString(strZokusei, PFont, PBrush, PrintXY.X, PrintXY.Y)
                    SetPFont(New Font(PFont.FontFamily, sFontSize, PFont.Style))

                    '時間数の印刷
                    If fsizeD > 1 Then
                        PrintXY.X = 1
                        ' The hours line goes one row below the name. The font was already
                        ' restored, so the size correction here is zero.
                        PrintXY.Y = (iCls1) * (gintzahyoY * fsizeD + 2) + (gintzahyoY * 3) + 1 - (PFont.Size - sFontSize) * 1
                        PrintXY = PrintXY + kaishiSNG
                        If gintLetters < Len(Trim(Class_Renamed(i).strZoku3)) Then
                            SetPFont(New Font(PFont.FontFamily, sFontSize * gintLetters / Len(Trim(Class_Renamed(i).strZoku3)), PFont.Style))
                        End If
                    g.DrawString(Trim(Class_Renamed(i).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                    SetPFont(New Font(PFont.FontFamily, sFontSize, PFont.Style))
                End If


                pr = 0
                ' pr is the 1-based day column on this page. Exit For stops a final block that is
                ' only partly filled once it passes gintDay.
                For ir = wDay To wDay + gintPageYobiSu - 1

                    K = ir
                    If K > gintDay Then Exit For
                    pr = pr + 1

                    For tr = 1 To gintHour
                        ipcnt1 = (K - 1) * 8 + tr '授業番号
                        ' sPCLSJCRLT fills CRLT with the lesson, teacher, room, title and KakuFLG
                        ' for this class, day and period.
                        Call sPCLSJCRLT(K, tr, WKPrnTable(jj), CRLT)
                        kaku = CRLT.KakuFLG
                        '隔週処理
                        kBI = sItteModosiTZN(iROW + 1, iXpagecnt, 0, K, tr, False, 0)
                        ' FontBI applies a style chosen from kBI. The style is reset from the
                        ' stored bold and italic settings after the rows are drawn.
                        FontBI(kBI)
                        ' j walks the rows of the class block. Each item is drawn only when its
                        ' gintCPflg entry equals j, so items whose flag is 0 never appear.
                        For j = 1 To fsizeD

                            If gintCPflg(1) = j Then      'クラス行の印刷処理
                                ' Cell width is gintzahyoX * gintLetters + 2. Each earlier day
                                ' shifts by gintPrnHmax cells, and period tr sits tr cells in,
                                ' leaving the first cell for the class name. For example, width
                                ' 42, pr 2, gintPrnHmax 6 and tr 3 give 252 + 126 = 378.
                                PrintXY.X = (pr - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * tr
                                PrintXY.Y = (iCls1) * (gintzahyoY * fsizeD + 2) + gintzahyoY + gintzahyoY * j + 1
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(g, kaku)
                                prnLColorSet(g, CRLT.intL)
                                ' gintprnRYAKU picks the full name or one of two short names; any
                                ' other value draws nothing for this item.
                                Select Case gintprnRYAKU
                                Case 0
                                g.DrawString(fstrMoji(Lesson(CRLT.intL).strName, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                Case 1
                                g.DrawString(fstrMoji(Lesson(CRLT.intL).strName1, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                Case 2
                                g.DrawString(fstrMoji(Lesson(CRLT.intL).strName2, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                End Select
                            End If                              '教諭行の印刷処理 
                            If gintCPflg(2) = j Then
                                PrintXY.X = (pr - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * tr
                                PrintXY.Y = (iCls1) * (gintzahyoY * fsizeD + 2) + gintzahyoY + gintzahyoY * j + 1
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(g, kaku)
                                prnTColorSet(g, CRLT.intT)
                                Select Case gintprnRYAKU
                                Case 0
                                g.DrawString(fstrMoji(Teach(CRLT.intT).strName, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                Case 1
                                g.DrawString(fstrMoji(Teach(CRLT.intT).strName1, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                Case 2
                                g.DrawString(fstrMoji(Teach(CRLT.intT).strName2, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                End Select
                            End If
                            If gintCPflg(4) = j Then            '教室
                                PrintXY.X = (pr - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * tr
                                PrintXY.Y = (iCls1) * (gintzahyoY * fsizeD + 2) + gintzahyoY + gintzahyoY * j + 1
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(g, kaku)
                                prnRColorSet(g, CRLT.intR)

                                Select Case gintprnRYAKU
                                Case 0
                                g.DrawString(fstrMoji(Room(CRLT.intR).strName, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                Case 1
                                g.DrawString(fstrMoji(Room(CRLT.intR).strName1, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                Case 2
                                g.DrawString(fstrMoji(Room(CRLT.intR).strName2, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                                End Select
                            End If

                            If gintCPflg(3) = j Then          '授業のタイトル
                                PrintXY.X = (pr - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * tr
                                PrintXY.Y = (iCls1) * (gintzahyoY * fsizeD + 2) + gintzahyoY + gintzahyoY * j + 1
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(g, kaku)
                                prnJColorSet(g, CRLT.intC, CRLT.intR, CRLT.intL, CRLT.intT)
                            g.DrawString(fstrMoji(CRLT.sName, gintLetters, 1), PFont, PBrush, _
                                                PrintXY.X, PrintXY.Y)
                            End If

                        Next j
                        ' The style is rebuilt from the bold (1) and italic (2) bits of the stored
                        ' settings, undoing whatever FontBI applied.
                        SetPFont(New Font(PFont.FontFamily, PFont.SizeInPoints _
                              , CType(Abs(1 And gstrRFontBold) Or Abs(2 And gstrRFontItalic), FontStyle)))
                        If gintPrintNaname = 0 Then
                            ' A diagonal runs from the top-left of this cell to the bottom-left of
                            ' the next cell in the next class slot. It is drawn when the slot's
                            ' iNM value is 0 or above 89.
                            If (Class_Renamed(i).iOPT.iNM(K, tr) = 0 Or Class_Renamed(i).iOPT.iNM(K, tr) > 89) Then
                            g.DrawLine(PPen, (pr - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * tr + kaishiSNG.Width, (iCls1) * (gintzahyoY * fsizeD + 2) + gintzahyoY * 2 + kaishiSNG.Height, (pr - 1) * (gintzahyoX * gintLetters + 2) * gintPrnHmax + (gintzahyoX * gintLetters + 2) * (tr + 1) + kaishiSNG.Width, (iCls1 + 1) * (gintzahyoY * fsizeD + 2) + gintzahyoY * 2 + kaishiSNG.Height)
                            End If
                        End If
                    Next tr
                Next ir
            Next jj

            ' Set after every class of a day block is drawn, so the first class of the next block
            ' forces a page break.
            qj = 1
        Next wDay
OwariKa:
        ' The comment text is printed one row below the last drawing position, at the left margin.
        If gintCMTFlg = 1 And gintKobetu = 0 Then
            'UPGRADE_WARNING: オブジェクト PBrush の解決が更新されました。'ヘルプをクリックしてください
            g.DrawString("", PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
            PrintXY.X = kaishiSNG.Width
            PrintXY.Y = PrintXY.Y + gintzahyoY + 1
            'UPGRADE_WARNING: オブジェクト PBrush の解決が更新されました。'ヘルプをクリックしてください
            g.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        End If
        sEndDOC(PPEV)

        If gintPrinter Then
            MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
        End If
        Exit Sub

printErr:
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Retry
                ' Resume retries the statement that raised the error. Cancel leaves through
                ' exitPrn without calling sEndDOC.
                Resume
            Case MsgBoxResult.Cancel
                GoTo exitPrn
        End Select
        Exit Sub
exitPrn:
        If gintPrinter Then

        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Replaces the shared font and disposes the previous one, unless it is the same object.
    ''' Callers build the new font from PFont before the call, so the old font is still valid while
    ''' its properties are read.
    ''' </summary>
    Private Sub SetPFont(ByVal newFont As Font)
        Dim oldFont As Font = PFont
        PFont = newFont
        If oldFont IsNot Nothing AndAlso oldFont IsNot newFont Then oldFont.Dispose()
    End Sub

End Module

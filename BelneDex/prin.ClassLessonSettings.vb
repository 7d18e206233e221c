' Produces the per-class lesson-setting listing in two forms: prnClsOpt draws it onto pages from a
' PrintPage event, and prnClsOptF writes the same rows to a text file as comma-separated fields.
' Both walk the classes held in WKintPrnOptClass, where element 0 carries the count and elements 1
' to count carry class numbers. For each class they list every selection-lesson member (Sentaku)
' and every ordinary lesson (JUGYO) assigned to it, each with its hour count and the number of
' runs of block numbers. The printed form asks subClsJyuPRN how many rows a class needs before
' deciding on a page break, and prints each class total only when the next class starts or the
' loop ends. The room and subject counters repeat the class counter's scan on other keys, and all
' data comes from module-level arrays and print settings.
Imports System.IO

Partial Module prin

    '----- クラスの授業一覧 -----
    '----- クラスの授業一覧 ----- end

    '----- 印刷 -------------------------'
    '-----　印刷　end -------------------------'

    '-----印刷指示日付
    '-----印刷指示日付 end

    'ver01                                        '<=V0.3A 
    '----- 選択された要素を印刷 クラスの授業 -----
    '----- 選択された要素を印刷 クラスの授業 ----- end

    '----- フォントサイズ -----
    '----- フォントサイズ ----- end

    '----- ページごとのコマ数 -----prnInit
    '----- ページごとのコマ数 ----- end

    '----- 印刷 座標 -------------------------'

    '-----　印刷　end -------------------------'


#Region "クラス毎の授業設定 印刷"
    'Ｈ.30.4.3
    '----------------------------------
    ' クラス毎の授業設定 の印刷
    ' 2017/10/17 各クラスの連続ブロックも５枠以上で改ページにする 処理を入れた
    '----------------------------------
    Public Sub prnClsOpt(ByRef PPEV As Printing.PrintPageEventArgs, ByRef ViewPage As Integer)
        Dim RetuI As Integer
        Dim RowI As Integer
        Dim rev As Integer '印刷自由編集列位置
        Dim revR As Integer '印刷自由編集行位置

        Const MARZin As Integer = 1
        '------------------------ 
        Dim Kensu As Integer
        Dim KU As Integer
        Dim CK As Integer
        Dim JL As Integer
        Dim JT As Integer
        Dim JR As Integer

        Dim Ccnt As Integer
        Dim Acnt As Integer
        Dim Adate As Integer '授業日数 最大時数　FROM である場合
        Dim CCM As Integer '新しいクラス
        Dim SM As Integer
        Dim CHKINT As Integer
        Dim ko As Integer
        Dim JYUMAX As Integer
        Dim CLSMAX As Integer
        Dim PagCNT As Integer
        Dim strwork As String

        Dim SJYUMAX As Integer
        Dim CRLTMAX As Integer
        Dim itemSW As Boolean
        Dim StrTime As String

        '----- 選択クラス印刷用
        Dim Ix As Integer, Jx As Integer
        Dim Ky As Integer, Ly As Integer, My As Integer
        Dim Zycnt As Integer
        Dim Rncnt As Integer
        Dim Jcnt As Integer
        Dim JnumB As Integer
        Dim j As Integer
        '----- 選択クラス印刷用 end

        Dim skey As String
        Dim F2 As File
        Dim F As StreamReader

        Dim Gws As String, ary() As String
        Dim iFlg As Integer

        Dim pg As Graphics
        Dim p1 As Single
        Dim p2 As Single

        ' Any runtime error, including a printer failure, jumps to Err_Renamed, where the user can
        ' retry the failing statement or stop.
        On Error GoTo Err_Renamed

        pg = PPEV.Graphics
        ' The page counter restarts at 1 on every call, so this routine always renders the listing
        ' from its first page.
        gintPrintPage = 1

        gintIFontSize = gintRFontSize       'フォントサイズ

        ' prnInit must succeed before anything is drawn; a nonzero result leaves the page blank
        ' and returns.
        iFlg = prnInit(PPEV)
        If iFlg <> 0 Then
            Exit Sub
        End If
        '-----フォント （MS Pゴシック　10)

        PFont = New Font(PFont.FontFamily, (gintIFontSize * PMRacio), PFont.Style)
        ' RowI is the current grid row. Each Y is gintzahyoY times RowI, and kaishiSNG is then
        ' added as the page origin offset.
        PagCNT = 0
        RowI = 0
        PBrush = Brushes.Black
        PrintXY.X = (gintzahyoX)
        PrintXY.Y = (gintzahyoY * RowI)
        PrintXY = PrintXY + kaishiSNG
        pg.DrawString("＜クラスの授業設定＞", PFont, PBrush, PrintXY.X, PrintXY.Y)
        '----- ページ -----
        PrintXY.X = ((PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 3 * 2) + (PPEV.PageSettings.Margins.Left * 0.254)
        ' The X set just above puts the page number two-thirds of the way across the width left
        ' after the scaled left margin. For example, width 827 and margin 100 give 25.4 + (827 -
        ' 25.4) / 3 * 2 ≈ 559.8.
        PrintXY.Y = (gintzahyoY * RowI)
        PrintXY = PrintXY + kaishiSNG
        ' In window preview the first page is always labelled 1. Later pages use gintPrintPage in
        ' both modes.
        If gintPrinter = True Then
            pg.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
        Else
            pg.DrawString(1 & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
        End If
        '-----ページ end

        '-----ここから データを印刷する
        '-----クラスの授業設定
        If WKintPrnOptClass(0).iNum > 0 Then
            ' Element 0 holds only the number of selected classes, so class numbers are read from
            ' 1 up to Kensu.
            Kensu = WKintPrnOptClass(0).iNum
            For KU = 1 To Kensu
                'クラス番号を取り出す
                CK = WKintPrnOptClass(KU).iNum

                ' Reset to black because the colour setters below leave PBrush tinted for the
                ' previous class or item.
                PBrush = Brushes.Black
                '--- クラスの時数
                Zycnt = subClsJyuPRN(CK)
                ' RowI is nonzero for every class after the first, so the previous class's total
                ' is printed here, before the page-break test. It therefore always lands under
                ' that class, on the old page. JYUMAX still holds the value left by the fCJcheck
                ' call for that class.
                If RowI <> 0 Then
                    RowI = RowI + 1
                    PrintXY.X = (gintzahyoX * 23)
                    PrintXY.Y = (gintzahyoY * RowI)
                    PrintXY = PrintXY + kaishiSNG
                    pg.DrawString("　　合計時間　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    PrintXY.X = (gintzahyoX * 33)
                    PrintXY.Y = (gintzahyoY * RowI)
                    PrintXY = PrintXY + kaishiSNG
                    pg.DrawString(JYUMAX, PFont, PBrush, PrintXY.X, PrintXY.Y)
                    ko = 0
                End If
                ' The class needs Zycnt lesson rows plus about 4 rows for its total, gap, name and
                ' heading. For example, with 60 rows per page, RowI 50 and Zycnt 6, 10 < 11, so a
                ' new page starts rather than splitting the class.
                If gintprnRowALL - RowI < Zycnt + 5 Then
                    '改ページ処理
                    NewP = NewPage(PPEV, pg)
                    ' When NewPage returns False, window preview stops here. Printer output stops
                    ' only if a page range was chosen and the page counter is already past its
                    ' last page.
                    If NewP = False Then
                        If gintPrinter = True Then
                            If gintPrintRange = Printing.PrintRange.SomePages Then
                                If gintPrintPage > gintPrintToPage Then
                                    Exit Sub
                                End If
                            End If
                        Else
                            Exit Sub
                        End If
                    End If
                    ' A new page needs the same setup as the first one: settings, font, the title
                    ' at row 0 and the page number.
                    iFlg = prnInit(PPEV)
                    If iFlg <> 0 Then
                        Exit Sub
                    End If
                    '-----フォント （MS Pゴシック　10)
                    PFont = New Font(PFont.FontFamily, (gintIFontSize * PMRacio), PFont.Style)
                    PagCNT = 0
                    RowI = 0
                    PrintXY.X = (gintzahyoX)
                    PrintXY.Y = (gintzahyoY * RowI)
                    PrintXY = PrintXY + kaishiSNG
                    pg.DrawString("＜クラスの授業設定＞", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    '----- ページ -----
                    PrintXY.X = ((PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 0.254) / 3 * 2) + (PPEV.PageSettings.Margins.Left * 0.254)
                    PrintXY.Y = (gintzahyoY * RowI)
                    PrintXY = PrintXY + kaishiSNG
                    If gintPrinter = True Then
                        pg.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    Else
                        pg.DrawString(gintPrintPage & "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                End If

                ' Two rows down leaves a blank line between classes, or below the title on a fresh
                ' page.
                RowI = RowI + 2
                PrintXY.X = (gintzahyoX * 2)
                PrintXY.Y = (gintzahyoY * RowI)
                PrintXY = PrintXY + kaishiSNG
                ' The class name is drawn with the colour prnCColorSet assigns to this class, and
                ' the brush is set back to black right after.
                prnCColorSet(pg, CK)
                pg.DrawString("クラス名", PFont, PBrush, PrintXY.X, PrintXY.Y)
                ' Only X is reset here. Y still carries the kaishiSNG offset from above, so only
                ' the offset's width is added.
                PrintXY.X = (gintzahyoX * 7) + kaishiSNG.Width
                pg.DrawString(Class_Renamed(CK).strName, PFont, PBrush, PrintXY.X, PrintXY.Y)
                PBrush = Brushes.Black
                'クラス名
                RowI = RowI + 1
                PrintXY.X = (gintzahyoX * 0)
                PrintXY.Y = (gintzahyoY * RowI)
                PrintXY = PrintXY + kaishiSNG
                pg.DrawString("授業ID　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = (gintzahyoX * 9)
                PrintXY.Y = (gintzahyoY * RowI)
                PrintXY = PrintXY + kaishiSNG
                pg.DrawString("選択授業名　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = (gintzahyoX * 17)
                PrintXY.Y = (gintzahyoY * RowI)
                PrintXY = PrintXY + kaishiSNG
                pg.DrawString("科目　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = (gintzahyoX * 25)
                PrintXY.Y = (gintzahyoY * RowI)
                PrintXY = PrintXY + kaishiSNG
                pg.DrawString("先生名　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = (gintzahyoX * 33)
                PrintXY.Y = (gintzahyoY * RowI)
                PrintXY = PrintXY + kaishiSNG
                pg.DrawString("教室名　　　", PFont, PBrush, PrintXY.X, PrintXY.Y)
                PrintXY.X = (gintzahyoX * 41)
                PrintXY.Y = (gintzahyoY * RowI)
                PrintXY = PrintXY + kaishiSNG
                pg.DrawString("授業時数（回数）", PFont, PBrush, PrintXY.X, PrintXY.Y)

                CCM = CK
                '----- 教室ごとの授業一覧 -----
                For Ix = 1 To gintSJyugyo
                    ' Each selection lesson can hold many class/room/subject/teacher sets in
                    ' CRLT(1..intCRLTMAX). Every set whose class matches becomes its own row.
                    CRLTMAX = Sentaku(Ix).intCRLTMAX
                    For Jx = 1 To CRLTMAX

                        '----- 諸元が一致
                        If Sentaku(Ix).CRLT(Jx).intC = CCM Then
                            RowI = RowI + 1
                            PrintXY.X = (gintzahyoX * 0) '授業ID
                            PrintXY.Y = (gintzahyoY * RowI)
                            PrintXY = PrintXY + kaishiSNG
                            ' Each column is drawn with the colour chosen for its own element: the
                            ' whole set, the selection, the subject, the teacher and the room.
                            prnJColorSet(pg, Sentaku(Ix).CRLT(Jx).intC, Sentaku(Ix).CRLT(Jx).intR, Sentaku(Ix).CRLT(Jx).intL, Sentaku(Ix).CRLT(Jx).intT)
                            pg.DrawString(Trim(Sentaku(Ix).JName(Jx)), PFont, PBrush, PrintXY.X, PrintXY.Y)
                            PrintXY.X = (gintzahyoX * 9) '選択授業名
                            PrintXY.Y = (gintzahyoY * RowI)
                            PrintXY = PrintXY + kaishiSNG
                            prnSColorSet(pg, Ix)
                            pg.DrawString(Trim(Sentaku(Ix).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                            PrintXY.X = (gintzahyoX * 17) '科目
                            PrintXY.Y = (gintzahyoY * RowI)
                            PrintXY = PrintXY + kaishiSNG
                            prnLColorSet(pg, Sentaku(Ix).CRLT(Jx).intL)
                            pg.DrawString(Trim(Lesson(Sentaku(Ix).CRLT(Jx).intL).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                            PrintXY.X = (gintzahyoX * 25) '先生名
                            PrintXY.Y = (gintzahyoY * RowI)
                            PrintXY = PrintXY + kaishiSNG
                            prnTColorSet(pg, Sentaku(Ix).CRLT(Jx).intT)
                            pg.DrawString(Trim(Teach(Sentaku(Ix).CRLT(Jx).intT).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                            PrintXY.X = (gintzahyoX * 33) '教室名
                            PrintXY.Y = (gintzahyoY * RowI)
                            PrintXY = PrintXY + kaishiSNG
                            prnRColorSet(pg, Sentaku(Ix).CRLT(Jx).intR)
                            pg.DrawString(Trim(Room(Sentaku(Ix).CRLT(Jx).intR).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                            PrintXY.X = (gintzahyoX * 41) ''授業時間
                            PrintXY.Y = (gintzahyoY * RowI)
                            PrintXY = PrintXY + kaishiSNG
                            PBrush = Brushes.Black
                            ' Jcnt counts the periods marked "○" for this set in jFlg. Acnt counts
                            ' how often the block number in intJnum changes among those marked
                            ' periods. For example, jFlg "○○×○" with intJnum 1,1,2,3 gives Jcnt 3
                            ' and Acnt 2.
                            Acnt = 0
                            Ccnt = 0
                            Jcnt = 0
                            If Sentaku(Ix).numMAX > 0 Then
                                CLSMAX = Sentaku(Ix).numMAX
                                For j = 1 To CLSMAX
                                    ' Mid is 1-based, so character j of jFlg lines up with period
                                    ' j of the selection lesson.
                                    If Mid(Sentaku(Ix).CRLT(Jx).jFlg, j, 1) = "○" Then
                                        Jcnt = Jcnt + 1
                                        If Sentaku(Ix).intJnum(j) <> Ccnt Then
                                            Acnt = Acnt + 1
                                            ' Ccnt starts at 0, so the first marked period always
                                            ' starts a run. Later periods start a new run only
                                            ' when their block number differs from the previous
                                            ' marked one.
                                            Ccnt = Sentaku(Ix).intJnum(j)
                                        End If
                                    End If
                                Next
                            End If
                            ' Both counts are right-aligned to two characters and printed as
                            ' "hours(runs)".
                            pg.DrawString(Right("  " & CStr(Jcnt), 2) & "(" & Right("  " & CStr(Acnt), 2) & "）", PFont, PBrush, PrintXY.X, PrintXY.Y)
                            ko = ko + Jcnt
                        End If
                    Next Jx
                Next Ix
                '-----　選択授業 -----

                For Ix = 1 To gintJyugyo
                    '諸元の一致
                    If JUGYO(Ix).CRLT(0).intC = CCM Then
                        ' An ordinary lesson has a single assignment in CRLT(0). It has no
                        ' selection-name column, so column 9 is left empty.
                        RowI = RowI + 1
                        PrintXY.X = (gintzahyoX * 0) '授業ID
                        PrintXY.Y = (gintzahyoY * RowI)
                        PrintXY = PrintXY + kaishiSNG
                        prnJColorSet(pg, JUGYO(Ix).CRLT(0).intC, JUGYO(Ix).CRLT(0).intR, JUGYO(Ix).CRLT(0).intL, JUGYO(Ix).CRLT(0).intT)
                        pg.DrawString(Trim(JUGYO(Ix).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = (gintzahyoX * 17) '科目
                        PrintXY.Y = (gintzahyoY * RowI)
                        PrintXY = PrintXY + kaishiSNG
                        prnLColorSet(pg, JUGYO(Ix).CRLT(0).intL)
                        pg.DrawString(Trim(Lesson(JUGYO(Ix).CRLT(0).intL).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = (gintzahyoX * 25) '先生名
                        PrintXY.Y = (gintzahyoY * RowI)
                        PrintXY = PrintXY + kaishiSNG
                        prnTColorSet(pg, JUGYO(Ix).CRLT(0).intT)
                        pg.DrawString(Trim(Teach(JUGYO(Ix).CRLT(0).intT).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = (gintzahyoX * 33) '教室名
                        PrintXY.Y = (gintzahyoY * RowI)
                        PrintXY = PrintXY + kaishiSNG
                        prnRColorSet(pg, JUGYO(Ix).CRLT(0).intR)
                        pg.DrawString(Trim(Room(JUGYO(Ix).CRLT(0).intR).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
                        PrintXY.X = (gintzahyoX * 41) ''授業時間
                        PrintXY.Y = (gintzahyoY * RowI)
                        PrintXY = PrintXY + kaishiSNG
                        PBrush = Brushes.Black
                        ' Every period of an ordinary lesson counts as an hour, so the hours equal
                        ' numMAX. Acnt counts changes of block number over all periods, starting
                        ' from 0.
                        Acnt = 0
                        Ccnt = 0
                        If JUGYO(Ix).numMAX > 0 Then
                            CLSMAX = JUGYO(Ix).numMAX
                            For j = 1 To CLSMAX
                                If JUGYO(Ix).intJnum(j) <> Ccnt Then
                                    Acnt = Acnt + 1
                                    Ccnt = JUGYO(Ix).intJnum(j)
                                End If
                            Next
                        End If
                        pg.DrawString(Right("  " & CStr(JUGYO(Ix).numMAX), 2) & "(" & Right("  " & CStr(Acnt), 2) & "）", PFont, PBrush, PrintXY.X, PrintXY.Y)
                        ko = ko + JUGYO(Ix).numMAX
                    End If
                Next Ix
                ' JYUMAX is not assigned anywhere else in this routine. The totals printed take
                ' whatever value is left in it after this call for the class just listed.
                CHKINT = fCJcheck(CK, SM, Adate, JYUMAX, SJYUMAX)

            Next KU

        End If
        '-----クラスの時数

        If KU >= WKintPrnOptClass(0).iNum Then
            ' After the loop KU is one past the count, and when no class is selected KU and the
            ' count are both 0. Either way this block prints the last total.
            RowI = RowI + 1
            PrintXY.X = (gintzahyoX * 23)
            PrintXY.Y = (gintzahyoY * RowI)
            PrintXY = PrintXY + kaishiSNG
            pg.DrawString("　　合計時間　", PFont, PBrush, PrintXY.X, PrintXY.Y)
            PrintXY.X = (gintzahyoX * 33)
            PrintXY.Y = (gintzahyoY * RowI)
            PrintXY = PrintXY + kaishiSNG
            pg.DrawString(JYUMAX, PFont, PBrush, PrintXY.X, PrintXY.Y)
            ko = 0
        End If

        ' The user comment text is added under the listing only when gintCMTFlg is 1.
        If gintCMTFlg = 1 Then
            RowI = RowI + 1
            PrintXY.X = 0
            PrintXY.Y = (gintzahyoY * RowI)
            PrintXY = PrintXY + kaishiSNG
            pg.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        End If

        '----- 最後のページの出力
        'ウィンドウ印刷の場合 頁は印刷しない
        If gintPrinter = True Then
            ' Only real printer output ends the document and reports completion. Preview rendering
            ' just returns.
            sEndDOC(PPEV)
            MsgBox("印刷が終了しました", , "印刷終了")
        End If
        '------                  end
        Exit Sub

Err_Renamed:
        ' Retry resumes at the statement that failed. Cancel leaves through errPrint_Renamed,
        ' which draws nothing more.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Retry
                Resume
            Case MsgBoxResult.Cancel
                '印刷停止ボタンが押された場合の処理
                GoTo errPrint_Renamed
        End Select
        Exit Sub

errPrint_Renamed:
        'ウィンドウ印刷の場合 頁は印刷しない
        If gintPrinter = True Then
            '印刷終了の指示書 最大ページ
        End If
    End Sub
    ''' <summary>
    ''' Writes the same per-class listing to a text file the user chooses, with each hour count and
    ''' run count in separate fields, without paging or colours.
    ''' </summary>
    Public Sub prnClsOptF()
        Dim RetuI As Integer
        Dim RowI As Integer
        Dim rev As Integer '印刷自由編集列位置
        Dim revR As Integer '印刷自由編集行位置

        Const MARZin As Integer = 1
        '------------------------ 
        Dim Kensu As Integer
        Dim KU As Integer
        Dim CK As Integer
        Dim JL As Integer
        Dim JT As Integer
        Dim JR As Integer


        Dim Bcnt As Integer
        Dim Ccnt As Integer
        Dim Acnt As Integer
        Dim CCM As Integer '新しいクラス
        Dim SM As Integer
        Dim CHKINT As Integer
        Dim ko As Integer
        Dim JYUMAX As Integer
        Dim CLSMAX As Integer
        Dim strwork As String

        Dim SJYUMAX As Integer
        Dim CRLTMAX As Integer
        Dim itemSW As Boolean
        Dim StrTime As String

        '----- 選択クラス印刷用
        Dim Ix As Integer, Jx As Integer
        Dim Ky As Integer, Ly As Integer, My As Integer
        Dim Zycnt As Integer
        Dim Rncnt As Integer
        Dim Jcnt As Integer
        Dim JnumB As Integer
        Dim j As Integer
        '----- 選択クラス印刷用 end

        Dim skey As String
        Dim F2 As File
        Dim F As StreamReader

        Dim Gws As String, ary() As String
        Dim iFlg As Integer

        Dim k As Integer
        Dim f1 As String
        Dim p1 As Integer '印刷用ファイル
        Dim StrCnka, StrRcost, StrRnum, DJY, SchC, SchL, SchR
        Dim Dtime As Integer
        Dim strFN As String

        'OpenFileDialog1に初期値を設定する

        f1 = fstrGetPathName(-8, "クラスの授業設定.txt")
        ' An empty path means no file was chosen, so nothing is written.
        If f1 = "" Then
            Exit Sub
        End If

        strFN = f1
        ' FreeFile supplies an unused file number. It must be released by FileClose on every path
        ' once FileOpen has succeeded.
        p1 = FreeFile()
        ' Only FileOpen is covered by err1; a failing write closes the file and raises normally.
        On Error GoTo err1
        FileOpen(p1, strFN, OpenMode.Output)
        On Error GoTo err2

        ' WriteLine writes its arguments as comma-separated fields, with strings in quotes, and
        ' ends the line.
        WriteLine(p1, "＜クラス毎の授業設定＞")

        If WKintPrnOptClass(0).iNum > 0 Then
            'クラス毎
            For KU = 1 To WKintPrnOptClass(0).iNum

                'クラス番号を取り出す
                CK = WKintPrnOptClass(KU).iNum
                '--- クラスの時数

                If ko <> 0 Then
                    ' ko holds the hours summed for the previous class. The first class starts at
                    ' 0, so no total precedes it, and a class with no hours gets no total line
                    ' either.
                    WriteLine(p1, "合計時間", JYUMAX) '全体の授業時数
                    WriteLine(p1, " ")
                    ko = 0
                End If
                WriteLine(p1, "クラス名", " " & Trim(Class_Renamed(CK).strName))

                ' The heading names seven columns. Selection rows fill all seven; ordinary rows
                ' put a tab in the selection-name column.
                WriteLine(p1, "授業ID", "選択授業名", "科目", "先生名", "教室名", "授業時数", "授業回数")
                For Ix = 1 To gintSJyugyo
                    CRLTMAX = Sentaku(Ix).intCRLTMAX
                    For Jx = 1 To CRLTMAX
                        If Sentaku(Ix).CRLT(Jx).intC = CK Then
                            ' The counting is the same as in the printed version: Jcnt counts
                            ' marked periods and Dtime counts changes of block number among them.
                            Dtime = 0
                            JnumB = 0
                            Jcnt = 0
                            If Sentaku(Ix).numMAX > 0 Then
                                CLSMAX = Sentaku(Ix).numMAX
                                For j = 1 To CLSMAX
                                    If Mid(Sentaku(Ix).CRLT(Jx).jFlg, j, 1) = "○" Then
                                        Jcnt = Jcnt + 1
                                        If Sentaku(Ix).intJnum(j) <> JnumB Then
                                            Dtime = Dtime + 1
                                            JnumB = Sentaku(Ix).intJnum(j)
                                        End If
                                    End If
                                Next
                            End If
                            WriteLine(p1 _
                                    , Trim(Sentaku(Ix).JName(Jx)) _
                                    , Trim(Sentaku(Ix).strName) _
                                    , Trim(Lesson(Sentaku(Ix).CRLT(Jx).intL).strName) _
                                    , Trim(Teach(Sentaku(Ix).CRLT(Jx).intT).strName) _
                                    , Trim(Room(Sentaku(Ix).CRLT(Jx).intR).strName) _
                                    , CStr(Jcnt) _
                                    , CStr(Dtime))
                            ko = ko + Jcnt
                        End If
                    Next Jx
                Next Ix

                '授業設定
                For Ix = 1 To gintJyugyo
                    '諸元の一致
                    If JUGYO(Ix).CRLT(0).intC = CK Then
                        Dtime = 0
                        JnumB = 0
                        If JUGYO(Ix).numMAX > 0 Then
                            CLSMAX = JUGYO(Ix).numMAX
                            For j = 1 To CLSMAX
                                If JUGYO(Ix).intJnum(j) <> JnumB Then
                                    Dtime = Dtime + 1
                                    JnumB = JUGYO(Ix).intJnum(j)
                                End If
                            Next
                        End If

                        ' The tab keeps the ordinary-lesson fields aligned under the same headings
                        ' as the selection rows.
                        WriteLine(p1 _
                                , Trim(JUGYO(Ix).strName) _
                                , CStr(vbTab) _
                                , Trim(Lesson(JUGYO(Ix).CRLT(0).intL).strName) _
                                , Trim(Teach(JUGYO(Ix).CRLT(0).intT).strName) _
                                , Trim(Room(JUGYO(Ix).CRLT(0).intR).strName) _
                                , CStr(JUGYO(Ix).numMAX) _
                                , CStr(Dtime))

                        ko = ko + JUGYO(Ix).numMAX

                    End If
                Next Ix
                ' JYUMAX is passed in the fourth position here too. The total written for this
                ' class, and the final one, is whatever value this call leaves in it.
                CHKINT = fCJcheck(CK, SJYUMAX, SM, JYUMAX, Bcnt)

            Next KU
            '-----クラスの時数

        End If
        ' The closing total is written even when no class is selected; JYUMAX is then still 0.
        WriteLine(p1, "合計時間", JYUMAX) '全体の授業時数
        ko = 0
        FileClose(p1)
        ' The completion message appears only when GBolTextFile is set. Otherwise the method ends
        ' silently.
        If GBolTextFile = True Then
            MsgBox(printEnd, , "終了")
        End If
        Exit Sub
' A failure while writing closes the file first, then raises the same error number, source and
' description to the caller.
err2:
        FileClose(p1)
        Err.Raise(Err.Number, Err.Source, Err.Description)
err1:
        ' These are standard Visual Basic file error numbers. Cases 70, 71 and 68 let the user
        ' retry, and Resume repeats FileOpen. Every other case shows a message and ends without
        ' writing, with no file left open.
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
                Select Case MsgBox("ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー")
                    Case MsgBoxResult.Retry
                        Resume
                End Select
            Case 71, 68
                Select Case MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.RetryCancel, "エラー")
                    Case MsgBoxResult.Retry
                        Resume
                End Select
            Case 75, 76
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。", MsgBoxStyle.Exclamation, "エラー")
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、やり直してください。", MsgBoxStyle.Exclamation, "エラー")
        End Select
    End Sub
#End Region



#Region "クラスの時数"
    ''' <summary>
    ''' Counts the rows the class listing will print for class Clsnum: each ordinary lesson whose
    ''' CRLT(0) names the class, plus each selection-lesson set naming it. The result counts rows,
    ''' not hours.
    ''' </summary>
    Public Function subClsJyuPRN(ByRef Clsnum As Integer) As Integer
        Dim RETKENSUU As Integer
        Dim Kensu As Integer
        Dim KI As Integer
        Dim CRLTMAX As Integer
        Dim Ky As Integer
        RETKENSUU = 0
        ' Class 0 or an empty lesson table skips the scan, so the count for class 0 is always 0.
        If Clsnum = 0 Or gintJyugyo = 0 Then
        Else
            For Kensu = 1 To gintJyugyo
                If JUGYO(Kensu).CRLT(0).intC = Clsnum Then
                    RETKENSUU = RETKENSUU + 1
                End If
            Next Kensu
        End If
        If Clsnum = 0 Or gintSJyugyo = 0 Then
        Else
            For KI = 1 To gintSJyugyo
                CRLTMAX = Sentaku(KI).intCRLTMAX
                For Ky = 1 To CRLTMAX
                    If Sentaku(KI).CRLT(Ky).intC = Clsnum Then
                        RETKENSUU = RETKENSUU + 1
                    End If
                Next
            Next KI

        End If
        ' For example, two ordinary lessons and three selection sets for the class give 5, which
        ' prnClsOpt uses as Zycnt in its page-break test.
        subClsJyuPRN = RETKENSUU
    End Function
#End Region

#Region "教室の時数"
    ''' <summary>
    ''' Same scan as subClsJyuPRN, but it matches the room number intR. Despite the parameter name,
    ''' Clsnum holds a room number here.
    ''' </summary>
    Public Function subRomJyuPRN(ByRef Clsnum As Integer) As Integer
        Dim RETKENSUU As Integer
        Dim Kensu As Integer
        Dim KI As Integer
        Dim CRLTMAX As Integer
        Dim Ky As Integer
        RETKENSUU = 0
        If Clsnum = 0 Or gintJyugyo = 0 Then
        Else
            For Kensu = 1 To gintJyugyo
                If JUGYO(Kensu).CRLT(0).intR = Clsnum Then
                    RETKENSUU = RETKENSUU + 1
                End If
            Next Kensu
        End If
        If Clsnum = 0 Or gintSJyugyo = 0 Then
        Else
            For KI = 1 To gintSJyugyo
                CRLTMAX = Sentaku(KI).intCRLTMAX
                For Ky = 1 To CRLTMAX
                    If Sentaku(KI).CRLT(Ky).intR = Clsnum Then
                        RETKENSUU = RETKENSUU + 1
                    End If
                Next
            Next KI

        End If
        subRomJyuPRN = RETKENSUU
    End Function
#End Region
#Region "科目の時数"
    ''' <summary>
    ''' Same scan again, matching the subject number intL. It returns how many ordinary lessons and
    ''' selection sets use subject Clsnum.
    ''' </summary>
    Public Function subLsnJyuPRN(ByRef Clsnum As Integer) As Integer
        Dim RETKENSUU As Integer
        Dim Kensu As Integer
        Dim KI As Integer
        Dim CRLTMAX As Integer
        Dim Ky As Integer
        RETKENSUU = 0
        If Clsnum = 0 Or gintJyugyo = 0 Then
        Else
            For Kensu = 1 To gintJyugyo
                If JUGYO(Kensu).CRLT(0).intL = Clsnum Then
                    RETKENSUU = RETKENSUU + 1
                End If
            Next Kensu
        End If
        If Clsnum = 0 Or gintSJyugyo = 0 Then
        Else
            For KI = 1 To gintSJyugyo
                CRLTMAX = Sentaku(KI).intCRLTMAX
                For Ky = 1 To CRLTMAX
                    If Sentaku(KI).CRLT(Ky).intL = Clsnum Then
                        RETKENSUU = RETKENSUU + 1
                    End If
                Next
            Next KI

        End If
        subLsnJyuPRN = RETKENSUU
    End Function
#End Region

End Module

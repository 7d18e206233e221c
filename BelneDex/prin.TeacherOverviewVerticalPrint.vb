' Draws a vertical overview of teacher timetables onto a print page. Each selected teacher gets
' one column, and each day gets a band of period rows. Each slot in a band shows up to four items
' (subject, class, lesson name, room) on the item lines that gintTPflg assigns. The routine first
' settles a font size, then works out how many days fit down a page and how many teacher columns
' fit across. It loops over day blocks on the outside and teachers on the inside, calling NewPage
' whenever a new day block starts or the columns run out. All positions go through the module's
' shared PrintXY, PFont and PBrush plus the kaishiSNG offset, while slot data comes from
' Define2.InTeach2020 and is resolved through either Sentaku or JUGYO.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing.PrinterSettings
Imports System.Drawing

Partial Module prin

    ''' <summary>
    ''' TeaKekaRanTWarned makes the size warning show only once for the life of the module.
    ''' </summary>
    Dim TeaKekaRanTWarned As Integer
    ''' <summary>
    ''' ItteVFLG holds the value sItteModosiTZN returns for the slot being drawn; it is passed on to
    ''' prin2.FontBI before that slot's items are printed and is overwritten for every slot.
    ''' </summary>
    Dim ItteVFLG As Integer

    ''' <summary>
    ''' Draws the whole overview through the one PrintPageEventArgs it is given. On a printer run it
    ''' finishes with sEndDOC and a completion message, while on a preview run it can return early
    ''' after NewPage and skip both.
    ''' </summary>
    Sub prnTeaKekaRanT(ByRef PPEV As Printing.PrintPageEventArgs, ByRef ViewPage As Integer)
        Dim gr As Graphics
        Dim wstrD As String
        Dim i As Integer, j As Integer, iDP As Integer, KflgX As Integer
        Dim intB As Integer, intD As Integer, intDay As Integer, intToki As Integer, intJugyonum As Integer
        Dim intKoma As Integer, intFlg As Integer, kumi As Integer, strMoji As String, intMyColor As Integer
        Dim kouma As Integer, komaflg As Integer, moveX As Integer
        Dim intFF As Integer
        Dim intTeaSu As Integer
        Dim TB As Integer
        Dim TP As Integer
        Dim DD As Integer
        Dim TOKI As Integer
        ' str is a font size, not text. It first keeps the size on entry so that size can be
        ' restored if prnInit fails, then is reused per teacher as the base size that name
        ' shrinking is measured against.
        Dim wX As Single, str As Single, wstr As Single
        Dim Px As Integer
        Dim zzz As Boolean
        Dim SPrintPage As Integer, EPrintPage As Integer
        Dim intTeach As Integer, intClass As Integer, intRoom As Integer, intLesson As Integer
        Dim intTflg As Integer
        Dim intStartYobi As Integer
        Dim intStartTime As Integer
        Dim chDD As Integer
        Dim chHH As Integer
        Dim intResult As Integer
        Dim intOrg1 As Integer, intOrg2 As Integer
        Dim strStar As String
        Dim intNumX As Integer, intNumY As Integer, intNum As Integer, wJugyonum As Integer, intTCok As Integer
        Dim intSFlg As Integer
        Dim intKnum As Integer
        Dim intDY, intDX As Integer
        Dim intPageEd As Integer, intPageTotal As Integer
        Dim Px1 As Single, Py1 As Single
        Dim strMojiAry() As String
        Dim intHH As Integer
        Dim intDD As Integer
        Dim intDH As Integer
        Dim DDDHH As Integer
        Dim ABC As Integer
        Dim wTeach As String
        Dim intTeachRYAKU As Integer
        Dim kyouka As String
        Dim intPageSu As Integer
        Dim intPage As Integer
        Dim intNinzu As Integer
        gr = PPEV.Graphics
        On Error GoTo ErrorProc
        str = PFont.Size
        ' The page counter restarts at 1 on every call; the range checks after NewPage compare it
        ' with gintPrintToPage and gintMAXPage.
        gintPrintPage = 1
        intTeaSu = 0
        ' Counts how many of the four item kinds are switched on. This count sets the height of
        ' one period row (gintzahyoY per item line plus 2) and picks the header layout; for
        ' example, class and room on with the others at 0 gives 2.
        For TB = 1 To 4
            If gintTPflg(TB) > 0 Then
                intTeaSu = intTeaSu + 1
            End If
        Next TB
        ' Entry 0 of WKintPrnOptTeach holds how many teachers are selected, and entries 1 up to
        ' that count hold their indices into Teach.
        intNinzu = WKintPrnOptTeach(0).iNum

        ' With page or width auto-sizing, PrnItiranSize works out the font size from the teacher
        ' and item counts; otherwise the fixed size gintRFontSize is used as it is.
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            '自動サイズ　ならばここで、文字サイズを計算する
            PrnItiranSize(intNinzu, intTeaSu, PPEV)
        Else
            gintIFontSize = gintRFontSize
        End If

        intResult = prnInit(PPEV)
        ' If prnInit fails, the font is put back to the size it had on entry and nothing is drawn.
        If intResult <> 0 Then
            PFont = New Font(PFont.FontFamily, str, PFont.Style)
            Exit Sub
        End If
        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
        ' CountTjikan runs here, before any Tjikan total is read for the footers below.
        CountTjikan()
        ' Days per page is the usable height divided by the period-row height and then by periods
        ' per day. The usable height is the page height less twice the top margin, three header
        ' lines per item line and two more lines. E.g. height 1169, margin 50, gintzahyoY 12, two
        ' item lines, 6 periods: (1169-100-72-24)/26/6 = 6.2, so 6 days.
        gintPageYobiSu = Int((PPEV.PageBounds.Height - PPEV.PageSettings.Margins.Top * 2 - gintzahyoY * intTeaSu * 3 - gintzahyoY * 2) / (gintzahyoY * intTeaSu + 2) / gintHour)

        ' The value is kept between 1 and gintDay, so the Step of the day loop is never 0 and a
        ' block never spans more days than exist.
        If gintPageYobiSu = 0 Then gintPageYobiSu = 1
        If gintPageYobiSu > gintDay Then gintPageYobiSu = gintDay
        If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
            ' Teacher columns per page are the usable width divided by the column width
            ' (gintzahyoX per letter plus 2), less one, because teacher columns are placed from
            ' intNum 1. Auto-size rounds with CInt, while the fixed size floors with Int. Width
            ' 827, margin 50, gintzahyoX 10 and 4 letters give 696/42 = 16.57, so 16 columns here
            ' but 15 in the Else branch.
            gintPageTeaSu = CInt((PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 2 - gintzahyoX * 3 - 1) / (gintzahyoX * gintLetters + 2)) - 1
        Else
            gintPageTeaSu = Int((PPEV.PageBounds.Width - PPEV.PageSettings.Margins.Left * 2 - gintzahyoX * 3 - 1) / (gintzahyoX * gintLetters + 2)) - 1
        End If
        If gintPageTeaSu = 0 Then gintPageTeaSu = 1
        ' TeaKekaRanTWarned is module level and never reset here, so the warning appears at most once. It appears
        ' only when the width is not auto-sized.
        If TeaKekaRanTWarned = 0 And intNinzu > gintPageTeaSu And (gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1) Then
            ' The flag is set whenever this branch is entered, even when gintWidthSizeFlg is 1 and
            ' no box is shown, so a later call will not warn either.
            TeaKekaRanTWarned = 1
            If gintWidthSizeFlg = 0 Then
                MsgBox("文字サイズが小さくなりすぎるために、１ページに収めることができません。", MsgBoxStyle.Exclamation)
            End If
        End If

        ' iDP marks that one full pass over the teachers for a day block has finished, and KflgX
        ' that the first header has been drawn; both drive the new-page test inside the loop.
        iDP = 0
        KflgX = 0
        '

        For DD = 1 To gintDay Step gintPageYobiSu
            ' Each pass of the enclosing loop covers one block of gintPageYobiSu days starting at
            ' DD, and every teacher column is drawn again for each block.
            gr = PPEV.Graphics
            intNum = 0
            ' Teachers are laid out left to right in selection order, and intNum is the column on
            ' the current page.
            For TB = 1 To WKintPrnOptTeach(0).iNum
                PBrush = Brushes.Black
                intTeach = WKintPrnOptTeach(TB).iNum

                intNum = intNum + 1
                ' A new page starts when the columns overflow or a fresh day block begins. The
                ' very first teacher instead draws the header on the page already open.
                If KflgX = 1 Then
                    If gintPageTeaSu < intNum Or iDP = 1 Then
                        NewP = NewPage(PPEV, gr)
                        ' When NewPage returns False on a printer job limited to a page range,
                        ' printing stops once the counter passes gintPrintToPage. In preview, it
                        ' jumps to the closing steps at gintMAXPage and otherwise returns at once
                        ' without them; in every other case drawing carries on.
                        If NewP = False AndAlso gintPrinter = True AndAlso gintPrintRange = Printing.PrintRange.SomePages Then
                            If gintPrintPage > gintPrintToPage Then
                                GoTo PrnEnd
                            End If
                        ElseIf NewP = False AndAlso gintPrinter = False Then
                            If gintPrintPage = gintMAXPage Then
                                GoTo PrnEnd
                            Else
                                Exit Sub
                            End If

                        End If
                        intResult = prnInit(PPEV)
                        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                        PFont = New Font(PFont.FontFamily, gintIFontSize * PMRacio, PFont.Style)
                        PrintXY.X = 0
                        PrintXY.Y = 0
                        iDP = 0
                        ' After a page break the column count restarts at 1 for this teacher, and
                        ' the header is redrawn starting from day DD rather than day 1.
                        intNum = 1
                        subHutoTea(TB)
                        prnTeaKekaRanTM(PPEV, DD)
                    End If
                Else
                    KflgX = 1
                    subHutoTea(TB)
                    prnTeaKekaRanTM(PPEV, 1)
                End If
                ' Column left edge: with gintzahyoX 10 and 4 letters each column is 42 wide, so
                ' column 3 starts at 42*3+1 = 127 before the kaishiSNG offset.
                PrintXY.X = (gintzahyoX * gintLetters + 2) * intNum + 1
                prnTColorSet(gr, intTeach)

                ' The teacher's base size is taken here so the shrunk name font can be undone
                ' afterwards.
                str = PFont.Size

                ' Only 0, 1 and 2 choose a name; any other setting leaves wTeach as it was for the
                ' previous teacher.
                Select Case gintprnRYAKUM
                    Case 0
                        wTeach = (Trim(Teach(intTeach).strName))
                    Case 1
                        wTeach = (Trim(Teach(intTeach).strName1))
                    Case 2
                        wTeach = (Trim(Teach(intTeach).strName2))
                End Select

                ' A name longer than gintLetters shrinks the font in proportion: 10 pt with 4
                ' letters and a 5-character name gives 8 pt.
                If gintLetters < Len(wTeach) Then
                    PFont = New Font(PFont.FontFamily, str * gintLetters / Len(wTeach), PFont.Style)
                End If

                ' The name sits one line lower when more than two item lines are used.
                If intTeaSu > 2 Then
                    PrintXY.Y = gintzahyoY * 3 + PPen.Width * 2
                Else
                    PrintXY.Y = gintzahyoY * 2 + PPen.Width * 2
                End If
                PrintXY = PrintXY + kaishiSNG
                gr.DrawString(wTeach, PFont, PBrush, PrintXY.X, PrintXY.Y)    '先生名を印刷

                ' The strZoku3 line is shown only with two or more item lines, and it is shrunk
                ' the same way as the name when too long.
                If intTeaSu > 1 Then
                    PFont = New Font(PFont.FontFamily, str, PFont.Style)
                    PrintXY.X = (gintzahyoX * gintLetters + 2) * intNum + 1
                    ' In Visual Basic True is -1, so the multiplier is 4 with more than two item
                    ' lines and 3 otherwise. The font-size term is 0 because PFont was just
                    ' rebuilt at size str.
                    PrintXY.Y = gintzahyoY * (3 - (intTeaSu > 2)) + 2 _
                          - (PFont.Size() - str) * 1
                    If gintLetters < Len(Trim(Teach(intTeach).strZoku3)) Then
                        PFont = New Font(PFont.FontFamily, str * gintLetters / Len(Trim(Teach(intTeach).strZoku3)), PFont.Style)
                    End If
                    PrintXY = PrintXY + kaishiSNG
                    gr.DrawString(Trim(Teach(intTeach).strZoku3), PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
                PFont = New Font(PFont.FontFamily, str, PFont.Style)
                PBrush = Brushes.Black
                ' Footer Y comes from gintPageYobiSu, so a last page with fewer days still puts
                ' the totals at the same height, and (intTeaSu > 2) lifts them by one gintzahyoY.
                ' With several item lines, Tjikan index 1 is printed, plus index 2 under it with a
                ' plus sign when positive; with one item line, index 0 is printed a line lower.
                If intTeaSu > 1 Then
                    PrintXY.X = (gintzahyoX * gintLetters + 2) * intNum + gintzahyoX * (gintLetters - 1) / 2 + 2
                    PrintXY.Y = (gintPageYobiSu * gintHour + 2) * (gintzahyoY * intTeaSu + 2) + gintzahyoY * (intTeaSu > 2) + 2
                    PrintXY = PrintXY + kaishiSNG
                    gr.DrawString(fstrMoji(Tjikan(intTeach, 1), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    If Tjikan(intTeach, 2) > 0 Then
                        PrintXY.X = (gintzahyoX * gintLetters + 2) * intNum + gintzahyoX * (gintLetters - 1) / 2 + 2
                        PrintXY.Y = (gintPageYobiSu * gintHour + 2) * (gintzahyoY * intTeaSu + 2) + gintzahyoY * (intTeaSu > 2) + gintzahyoY + 2
                        PrintXY = PrintXY + kaishiSNG
                        gr.DrawString("+" & fstrMoji(Tjikan(intTeach, 2), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                    End If
                Else
                    PrintXY.X = (gintzahyoX * gintLetters + 2) * intNum + gintzahyoX * (gintLetters - 1) / 2 + 2
                    PrintXY.Y = (gintPageYobiSu * gintHour + 2) * (gintzahyoY * intTeaSu + 2) + gintzahyoY + 2
                    PrintXY = PrintXY + kaishiSNG
                    gr.DrawString(fstrMoji(Tjikan(intTeach, 0), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                End If
                ' intDD counts days within the current block from 1 and fixes the vertical band;
                ' the loop leaves early when the last block is shorter than gintPageYobiSu.
                intDD = 0
                For DDDHH = DD To DD + gintPageYobiSu - 1
                    intDH = DDDHH
                    If intDH > gintDay Then
                        Exit For
                    End If
                    intDD = intDD + 1

                    For TOKI = 1 To gintHour
                        intKoma = (intDH - 1) * 8 + TOKI
                        ' HOPT values above 29 mark a selective lesson whose number indexes
                        ' Sentaku; all other values are read through JUGYO.
                        If Define2.InTeach2020(intTeach).DDHH(intDH)(TOKI).intHOPT(1) > 29 Then
                            intSFlg = 1
                        Else
                            intSFlg = 0
                        End If
                        ' Only entry 1 of intNum, intKnum and intHOPT is read for the slot.
                        intJugyonum = Define2.InTeach2020(intTeach).DDHH(intDH)(TOKI).intNum(1)
                        intKnum = Define2.InTeach2020(intTeach).DDHH(intDH)(TOKI).intKnum(1)
                        wstrD = fstrKakuStar(Define2.InTeach2020(intTeach).DDHH(intDH)(TOKI).intHOPT(1))
                        ' The style applied through FontBI lasts only for this slot; the font is
                        ' rebuilt after the TP loop.
                        ItteVFLG = ItteModosi.sItteModosiTZN(intSFlg + 1, intJugyonum, 0, intDH, TOKI, False, 0)
                        prin2.FontBI(ItteVFLG)
                        ' TP is the item line inside the slot, and each item kind is drawn on the
                        ' line gintTPflg gives it. A kind set to 0 never matches, and two kinds
                        ' given the same line overprint.
                        For TP = 1 To 4

                            If gintTPflg(1) = TP Then
                                PrintXY.X = (gintzahyoX * gintLetters + 2) * intNum + 1
                                PrintXY.Y = (intDD - 1) * (gintzahyoY * intTeaSu + 2) * gintHour + (gintzahyoY * intTeaSu + 2) * TOKI + gintzahyoY + gintzahyoY * TP + 1
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(gr, wstrD)

                                ' With line printing on, a selective slot goes to subSenPRN with
                                ' the value 2 instead of being named here; the class and room
                                ' items pass 3 and 4.
                                If intSFlg = 1 And gintSenflg = 1 Then
                                    'ライン印刷
                                    subSenPRN(PPEV, gintzahyoY + 2, intJugyonum, 2, intKnum, 1, intTeach)
                                ElseIf intSFlg = 1 Then
                                    '選択授業
                                    prnSColorSet(gr, intJugyonum)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            gr.DrawString(fstrMoji(Sentaku(intJugyonum).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            gr.DrawString(fstrMoji(Sentaku(intJugyonum).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            gr.DrawString(fstrMoji(Sentaku(intJugyonum).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select


                                Else
                                    ' A regular lesson takes its subject from the first CRLT
                                    ' entry, index 0.
                                    prnLColorSet(gr, JUGYO(intJugyonum).CRLT(0).intL)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            gr.DrawString(fstrMoji(Lesson(JUGYO(intJugyonum).CRLT(0).intL).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            gr.DrawString(fstrMoji(Lesson(JUGYO(intJugyonum).CRLT(0).intL).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            gr.DrawString(fstrMoji(Lesson(JUGYO(intJugyonum).CRLT(0).intL).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                            End If
                            ' Item kind 2, the class.
                            If gintTPflg(2) = TP Then
                                PrintXY.X = (gintzahyoX * gintLetters + 2) * intNum + 1
                                PrintXY.Y = (intDD - 1) * (gintzahyoY * intTeaSu + 2) * gintHour + (gintzahyoY * intTeaSu + 2) * TOKI + gintzahyoY + gintzahyoY * TP + 1
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(gr, wstrD)  '強制変更などを**で囲んで表示する
                                If intSFlg = 1 And gintSenflg = 1 Then
                                    'ライン印刷
                                    subSenPRN(PPEV, gintzahyoY + 2, intJugyonum, 3, intKnum, 1, intTeach)
                                ElseIf intSFlg = 1 Then
                                    '選択授業
                                    For ABC = 1 To Sentaku(intJugyonum).intCRLTMAX
                                        ' A selective lesson uses the first CRLT entry for this
                                        ' teacher whose jFlg has ○ at position intKnum. If none
                                        ' matches, nothing beyond subPrnStar's output is drawn.
                                        If Sentaku(intJugyonum).CRLT(ABC).intT = intTeach And Mid(Sentaku(intJugyonum).CRLT(ABC).jFlg, intKnum, 1) = "○" Then
                                            prnCColorSet(gr, Sentaku(intJugyonum).CRLT(ABC).intC)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    gr.DrawString(fstrMoji(Class_Renamed(Sentaku(intJugyonum).CRLT(ABC).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    gr.DrawString(fstrMoji(Class_Renamed(Sentaku(intJugyonum).CRLT(ABC).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    gr.DrawString(fstrMoji(Class_Renamed(Sentaku(intJugyonum).CRLT(ABC).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                            Exit For
                                        End If
                                    Next
                                Else
                                    prnCColorSet(gr, JUGYO(intJugyonum).CRLT(0).intC)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            gr.DrawString(fstrMoji(Class_Renamed(JUGYO(intJugyonum).CRLT(0).intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            gr.DrawString(fstrMoji(Class_Renamed(JUGYO(intJugyonum).CRLT(0).intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            gr.DrawString(fstrMoji(Class_Renamed(JUGYO(intJugyonum).CRLT(0).intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)

                                    End Select
                                End If
                            End If
                            ' Item kind 4, the room, found by the same CRLT search as the class.
                            If gintTPflg(4) = TP Then
                                PrintXY.X = (gintzahyoX * gintLetters + 2) * intNum + 1
                                PrintXY.Y = (intDD - 1) * (gintzahyoY * intTeaSu + 2) * gintHour + (gintzahyoY * intTeaSu + 2) * TOKI + gintzahyoY + gintzahyoY * TP + 1
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(gr, wstrD)  '強制変更などを**で囲んで表示する
                                If intSFlg = 1 And gintSenflg = 1 Then
                                    'ライン印刷
                                    subSenPRN(PPEV, gintzahyoY + 2, intJugyonum, 4, intKnum, 1, intTeach)
                                ElseIf intSFlg = 1 Then
                                    For ABC = 1 To Sentaku(intJugyonum).intCRLTMAX
                                        If Sentaku(intJugyonum).CRLT(ABC).intT = intTeach And Mid(Sentaku(intJugyonum).CRLT(ABC).jFlg, intKnum, 1) = "○" Then
                                            prnRColorSet(gr, Sentaku(intJugyonum).CRLT(ABC).intR)
                                            Select Case gintprnRYAKU
                                                Case 0
                                                    gr.DrawString(fstrMoji(Room(Sentaku(intJugyonum).CRLT(ABC).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 1
                                                    gr.DrawString(fstrMoji(Room(Sentaku(intJugyonum).CRLT(ABC).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                                Case 2
                                                    gr.DrawString(fstrMoji(Room(Sentaku(intJugyonum).CRLT(ABC).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            End Select
                                            Exit For
                                        End If
                                    Next
                                Else
                                    prnRColorSet(gr, JUGYO(intJugyonum).CRLT(0).intR)
                                    Select Case gintprnRYAKU
                                        Case 0
                                            gr.DrawString(fstrMoji(Room(JUGYO(intJugyonum).CRLT(0).intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 1
                                            gr.DrawString(fstrMoji(Room(JUGYO(intJugyonum).CRLT(0).intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                        Case 2
                                            gr.DrawString(fstrMoji(Room(JUGYO(intJugyonum).CRLT(0).intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                    End Select
                                End If
                            End If

                            ' The brush goes back to black before item kind 3, the lesson name.
                            PBrush = Brushes.Black
                            If gintTPflg(3) = TP Then
                                PrintXY.X = (gintzahyoX * gintLetters + 2) * intNum + 1
                                PrintXY.Y = (intDD - 1) * (gintzahyoY * intTeaSu + 2) * gintHour + (gintzahyoY * intTeaSu + 2) * TOKI + gintzahyoY + gintzahyoY * TP + 1
                                PrintXY = PrintXY + kaishiSNG
                                subPrnStar(gr, wstrD)  '強制変更などを**で囲んで表示する
                                ' Unlike the other three items, the lesson name has no
                                ' line-printing branch. Selective slots always use the matching
                                ' entry's JName, and regular ones use JUGYO's own name.
                                If intSFlg = 1 Then
                                    For ABC = 1 To Sentaku(intJugyonum).intCRLTMAX
                                        If Sentaku(intJugyonum).CRLT(ABC).intT = intTeach And Mid(Sentaku(intJugyonum).CRLT(ABC).jFlg, intKnum, 1) = "○" Then
                                            prnJColorSet(gr, Sentaku(intJugyonum).CRLT(ABC).intC, Sentaku(intJugyonum).CRLT(ABC).intR, Sentaku(intJugyonum).CRLT(ABC).intL, Sentaku(intJugyonum).CRLT(ABC).intT)
                                            gr.DrawString(fstrMoji(Sentaku(intJugyonum).JName(ABC), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                            Exit For
                                        End If
                                    Next
                                Else
                                    prnJColorSet(gr, JUGYO(intJugyonum).CRLT(0).intC, JUGYO(intJugyonum).CRLT(0).intR, JUGYO(intJugyonum).CRLT(0).intL, JUGYO(intJugyonum).CRLT(0).intT)
                                    gr.DrawString(fstrMoji(JUGYO(intJugyonum).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
                                End If
                            End If
                        Next TP

                        ' The font is rebuilt at the same size with Regular style plus the
                        ' configured bold and italic bits, so any style set for this slot does not
                        ' carry into the next.
                        PFont = New Font(PFont.FontFamily, PFont.SizeInPoints, CType(FontStyle.Regular Or (FontStyle.Bold And gstrRFontBold) Or (FontStyle.Italic And gstrRFontItalic), FontStyle))
                        If gintPrintNaname = 0 Then
                            ' When gintPrintNaname is 0 and the teacher's iNM for this day and
                            ' period is 0 or at least 90, a line is drawn across the slot. It runs
                            ' from the slot's top-left corner (column edge, period top plus two
                            ' gintzahyoY) to the corner one column and one period row further on.
                            If Teach(intTeach).iOPT.iNM(intDH, TOKI) = 0 Or Teach(intTeach).iOPT.iNM(intDH, TOKI) >= 90 Then
                                gr.DrawLine(PPen, (gintzahyoX * gintLetters + 2) * intNum + kaishiSNG.Width, (intDD - 1) * (gintzahyoY * intTeaSu + 2) * gintHour + (gintzahyoY * intTeaSu + 2) * TOKI + gintzahyoY * 2 + kaishiSNG.Height, (gintzahyoX * gintLetters + 2) * (intNum + 1) + kaishiSNG.Width, (intDD - 1) * (gintzahyoY * intTeaSu + 2) * gintHour + (gintzahyoY * intTeaSu + 2) * (TOKI + 1) + gintzahyoY * 2 + kaishiSNG.Height) '時限間の横罫線
                            End If
                        End If
                    Next TOKI
                Next DDDHH
            Next TB
            ' Marks the end of a day block so the first teacher of the next block opens a new
            ' page.
            iDP = 1
        Next DD
PrnEnd:

        ' After a finished period loop TOKI is gintHour+1, so the comment lands two period rows
        ' below the last row's top, plus two gintzahyoY plus 1. With gintzahyoY 12, row 26, 6
        ' periods and intDD 3, that is 312+208+25 = 545. After a jump here, intDD and TOKI hold
        ' the values left by the last slot loop.
        If gintCMTFlg = 1 And gintKobetu = 0 Then
            PrintXY.Y = (intDD - 1) * (gintzahyoY * intTeaSu + 2) * gintHour + (gintzahyoY * intTeaSu + 2) * (TOKI + 1) + gintzahyoY + gintzahyoY + 1
            PrintXY.X = 0
            PrintXY = PrintXY + kaishiSNG
            gr.DrawString(gstrCMT, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        End If
        ' This is reached after the normal end and after any jump to PrnEnd, but not on the early
        ' preview return.
        sEndDOC(PPEV)

        PBrush = Brushes.Black

        ' The completion box appears only for a printer run.
        If gintPrinter = True Then MsgBox("印刷が終了しました", , "印刷終了")
        Exit Sub

ErrorProc:
        ' Retry runs the failing statement again through Resume, and asks again if it fails once
        ' more. Cancel leaves through StopProc, and both of its paths end the procedure without
        ' sEndDOC.
        Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
            Case MsgBoxResult.Cancel
                GoTo StopProc
            Case MsgBoxResult.Retry
                Resume
        End Select

        Exit Sub

StopProc:
        If gintPrinter = True Then
            Exit Sub
        End If

    End Sub


End Module

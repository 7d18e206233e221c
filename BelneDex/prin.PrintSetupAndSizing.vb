' Computes a font size that fits a timetable or list layout on the printable page, turns it into
' the font, pens, margins and line metrics used for drawing, builds the print-order tables, and
' starts preview, printing or file export. The routines share module variables rather than passing
' values: the sizing routines write gintIFontSize (and prnTITIRANSize also rescales AddWidth), and
' prnInit reads both to build PFont, PPen, kaishiSNG, gintprnRowALL and the rule thicknesses.
' CDLinsatu handles a request by setting the grid counts, rule width and title, then choosing
' between the preview form, fixed-layout routines, file export or sINSATU. sINSATU recomputes
' AddWidth at one tenth of CDLinsatu's scale, sets gintPrintPage and the print controller, and
' calls Print.
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Partial Module prin

    '// 改良版(20040116)

    '/==============================*/
    '//    ＣＤＬボックスのセット  //*/
    '/==============================*/

    '/==============================*/
    '//    印刷フォントのセット　  //*/
    '/==============================*/
    '// 改良版(20040116)
    '// 改良版(20090612)
    '//基本罫線もフォントサイズも格子サイズも出力設定タブからの選択値を採用

    Public Sub prnITIRANSize2(ByVal LCNT As Integer, lcnt2 As Integer, ByVal PPEV As System.Drawing.Printing.PrintPageEventArgs)

        '//ヨコの大きさをフォントサイズにする。横の大きさが先に決まる
        gintIFontSize = (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127F - (1 + AddWidth) / 8 * (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127F) / (gintLetters + gintLetters * gintHour * gintDay) / 1.333F * (4 + 3 * gintDay * gintHour - gintDay)) / (gintLetters * 2 + gintLetters * gintHour * gintDay) / 1.333F '//とりうるフォントの大きさを計算することもできる

        ' The width formula above takes the page width less both side margins. The margin divided
        ' by 0.127 is twice what prnInit puts into one margin. It removes a share for rules that
        ' grows with AddWidth and the day×hour grid, then divides the rest among the letters.
        ' Example: 1000 units left, gintLetters 2, gintHour 6, gintDay 5, AddWidth 0 gives a
        ' reserve of 1/8×1000/62/1.333×89 ≈ 134.6, and (1000−134.6)/64/1.333 ≈ 10.1.
        If gintWidthSizeFlg = 0 Then
            Dim Letters As Single
            ' Height limit: page height less top and bottom margins and 3+2×LCNT, over LCNT+1
            ' blocks of gintLetters rows plus 3. With 1090 units, LCNT 4 and gintLetters 2:
            ' (1090−11)/13/1.333 ≈ 62.3, so a width size of 10.1 is kept.
            Letters = ((PPEV.PageBounds.Height - gintRPriterTateyo / 0.127F - 3 - 2 * LCNT) / (3 + (LCNT + 1) * gintLetters)) / 1.333F
            ' A zero or negative limit is ignored, so the width-based size stands.
            If Letters > 0 Then
                If gintIFontSize > Letters Then gintIFontSize = Letters
            End If
        End If
        ' Keeps the size positive; 0.6 is above the 0.01 threshold below which prnInit falls back
        ' to gintRFontSize, so an overfull page prints tiny rather than at the configured size.
        If gintIFontSize <= 0 Then gintIFontSize = 0.6
    End Sub

    ''' <summary>
    ''' Uses the same width calculation as prnITIRANSize2, but the height limit spreads lcnt2 rows
    ''' over each of LCNT+1 blocks and has no positivity guard. The result also rescales AddWidth,
    ''' which is shared state, so calling this again on one page compounds that scaling.
    ''' </summary>
    Public Sub prnTITIRANSize(ByVal LCNT As Integer, lcnt2 As Integer, ByVal PPEV As System.Drawing.Printing.PrintPageEventArgs)

        '//ヨコの大きさをフォントサイズにする。横の大きさが先に決まる
        gintIFontSize = (PPEV.PageBounds.Width - (gintRPriterYokoyo / 0.127F) - (1 + AddWidth) / 8 * (PPEV.PageBounds.Width - (gintRPriterYokoyo / 0.127F)) / (gintLetters + gintLetters * gintHour * gintDay) / 1.333F * (4 + 3 * gintDay * gintHour - gintDay)) / (gintLetters * 2 + gintLetters * gintHour * gintDay) / 1.333F '//とりうるフォントの大きさを計算することもできる
        If gintWidthSizeFlg = 0 Then
            Dim Letters As Single
            ' gintRPriterTateyo*2/0.254 equals the /0.127 deduction used elsewhere. Example: 1090
            ' units after margins, LCNT 4, lcnt2 3 gives (1090−8−3)/18/1.333 ≈ 45.0.
            Letters = ((PPEV.PageBounds.Height - gintRPriterTateyo * 2 / 0.254 - 2 * LCNT - 3) / (LCNT * lcnt2 + lcnt2 + 3)) / 1.333F

            ' A negative limit is applied here too and then trips the floor below.
            If gintIFontSize > Letters Then gintIFontSize = Letters
        End If
        ' Only strictly negative sizes are raised; an exact 0 reaches prnInit, which then uses
        ' gintRFontSize.
        If gintIFontSize < 0 Then gintIFontSize = 0.6
        ' AddWidth becomes proportional to the chosen size: at 8 points an AddWidth of 0.5 becomes
        ' 0.4; prnInit uses it for pen widths and rule thicknesses.
        AddWidth *= gintIFontSize / 10
    End Sub
    ''' <summary>
    ''' Sizes the period layout. Each (gintPrintNPP = n) is a Boolean, and True is −1 in VB
    ''' arithmetic, so subtracting them adds 1 to the divisor when gintPrintNPP is 4, 6 or 8. For
    ''' example, gintDay 5 with NPP 6 divides the margin term by 8 instead of 7.
    ''' </summary>
    Public Sub prnJIKANSize(ByVal lcnt2 As Integer, ByVal PPEV As System.Drawing.Printing.PrintPageEventArgs)
        Dim Letters As Single

        '//ヨコの大きさをフォントサイズにする。横の大きさが先に決まる
        gintIFontSize = ((PPEV.PageBounds.Width - gintRPriterYokoyo * 56.7 / (gintDay + 2 - (gintPrintNPP = 4) - (gintPrintNPP = 6) - (gintPrintNPP = 8)) - 60) / gintLetters - 0.5) / 21 '//とりうるフォントの大きさを計算することもできる
        ' With gintPageSizeFlg 1 and one of those NPP values, the width size drops to 1/2.2, e.g.
        ' 9.9 becomes 4.5.
        If gintPageSizeFlg = 1 And (gintPrintNPP = 4 Or gintPrintNPP = 6 Or gintPrintNPP = 8) Then gintIFontSize = gintIFontSize / 2.2
        ' When the fixed deductions exceed the page height the limit goes negative and the
        ' 0.6 floor below applies.
        Letters = ((PPEV.PageBounds.Height - gintRPriterTateyo * 86.7 - (gintHour + 1) * 37.8 * lcnt2 / (gintHour + 2 - (gintPrintNPP = 4) - (gintPrintNPP = 6) - (gintPrintNPP = 8)) - 2) / lcnt2 - 1) / 21
        ' The height limit above subtracts a margin term and a per-period term scaled by lcnt2,
        ' then divides per line and by 21 like the width term. NPP 6 and 8 reduce it by 3.3 or
        ' 4.5, while NPP 4 keeps it whole.
        If gintPageSizeFlg = 1 And gintPrintNPP = 6 Then Letters = Letters / 3.3
        If gintPageSizeFlg = 1 And gintPrintNPP = 8 Then Letters = Letters / 4.5

        ' The smaller of the width and height sizes is kept.
        If gintIFontSize > Letters Then
            gintIFontSize = Letters
        Else
            Letters = gintIFontSize
        End If
        ' Only negative sizes become 0.6; a small positive result such as 0.2 is kept, unlike
        ' prnJIKANSizeY.
        If gintIFontSize < 0 Then gintIFontSize = 0.6
    End Sub

    ''' <summary>
    ''' The comparisons here are cumulative: NPP &gt;= 4, &gt;= 6 and = 8 each add 1 to the width
    ''' divisor. So NPP 4 or 5 adds 1, 6 or 7 adds 2, and 8 adds 3; with gintDay 5 and NPP 8 the
    ''' margin term is divided by 10.
    ''' </summary>
    Public Sub prnJIKANSizeY(ByVal lcnt2 As Integer, ByVal PPEV As System.Drawing.Printing.PrintPageEventArgs)
        Dim Letters As Single

        '//ヨコの大きさをフォントサイズにする。横の大きさが先に決まる
        gintIFontSize = ((PPEV.PageBounds.Width - gintRPriterYokoyo * 56.7 / (gintDay + 2 - (gintPrintNPP >= 4) - (gintPrintNPP >= 6) - (gintPrintNPP = 8)) - 60) / gintLetters - 0.5) / 21 '//とりうるフォントの大きさを計算することもできる
        gintIFontSize = gintIFontSize
        ' Under gintPageSizeFlg 1, each listed NPP gets its own width reduction (2.2, 3.3, 4.5);
        ' other values keep the full size.
        If gintPageSizeFlg = 1 And gintPrintNPP = 4 Then
            gintIFontSize = gintIFontSize / 2.2
        ElseIf gintPageSizeFlg = 1 And gintPrintNPP = 6 Then
            gintIFontSize = gintIFontSize / 3.3
        ElseIf gintPageSizeFlg = 1 And gintPrintNPP = 8 Then
            gintIFontSize = gintIFontSize / 4.5

        End If
        Letters = ((PPEV.PageBounds.Height - gintRPriterTateyo * 86.7 - (gintHour + 1) * 37.8 * lcnt2 / (gintHour + 2 - (gintPrintNPP = 4) - (gintPrintNPP = 6) - (gintPrintNPP = 8)) - 2) / lcnt2 - 1) / 21
        ' The height limit is halved for any of NPP 4, 6 or 8, whereas prnJIKANSize leaves NPP 4
        ' alone and uses 3.3 or 4.5 for the others.
        If gintPageSizeFlg = 1 And (gintPrintNPP = 4 Or gintPrintNPP = 6 Or gintPrintNPP = 8) Then Letters = Letters / 2
        If gintIFontSize > Letters Then
            gintIFontSize = Letters
        Else
            Letters = gintIFontSize
        End If
        ' Every size below 0.6, positive or not, is raised to 0.6.
        If gintIFontSize < 0.6 Then gintIFontSize = 0.6
    End Sub
    ''' <summary>
    ''' The width divisor is gintLetters + gintLetters×gintHour×gintDay, not the doubled gintLetters
    ''' of prnITIRANSize2, so the size comes out larger. The height limit spreads the page over the
    ''' day×hour slots plus 3, each of lcnt2 lines. There is no floor, so a negative limit is passed
    ''' on as is.
    ''' </summary>
    Public Sub prnITIRANSizeT(ByRef LCNT As Integer, ByRef lcnt2 As Integer, ByVal PPEV As System.Drawing.Printing.PrintPageEventArgs)

        '//ヨコの大きさをフォントサイズにする。横の大きさが先に決まる
        gintIFontSize = (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127F - (1 + AddWidth) / 8 * (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127F) / (gintLetters + gintLetters * gintHour * gintDay) / 1.333F * (4 + 3 * gintDay * gintHour - gintDay)) / (gintLetters + gintLetters * gintHour * gintDay) / 1.333F
        If gintWidthSizeFlg = 0 Then
            Dim Letters As Single
            ' Example: 1090 units after margins, gintDay 5, gintHour 6, lcnt2 2 gives (1090−60)/33
            ' ≈ 31.2, minus 2 is 29.2, then /2 − 1 ≈ 13.6.
            Letters = (((PPEV.PageBounds.Height - gintRPriterTateyo / 0.127F - gintDay * gintHour * lcnt2) / (gintDay * gintHour + 3)) - 2) / lcnt2 - 1

            If gintIFontSize > Letters Then gintIFontSize = Letters
        End If
    End Sub
    ''' <summary>
    ''' Width here is the page width less both side margins and 2, split over LCNT+4 columns of
    ''' gintLetters characters, minus 0.5. Example: 1000 units, LCNT 6 and gintLetters 2 give
    ''' 998/10/2 − 0.5 ≈ 49.4.
    ''' </summary>
    Public Sub prnTITIRANSizeT(ByRef LCNT As Integer, ByRef lcnt2 As Integer, ByVal PPEV As System.Drawing.Printing.PrintPageEventArgs)

        '//ヨコの大きさをフォントサイズにする。横の大きさが先に決まる
        gintIFontSize = (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127F - 2) / (LCNT + 4) / gintLetters - 0.5F
        If gintWidthSizeFlg = 0 Then
            Dim Letters As Single
            ' The height limit reserves a term for each day×hour slot scaled by lcnt2 and divides
            ' by gintDay×gintHour + 4. As in prnITIRANSizeT there is no floor.
            Letters = ((((PPEV.PageBounds.Height - gintRPriterTateyo * 86.7 - 2 - gintDay * gintHour * 37.8 * lcnt2) / (gintDay * gintHour + 4)) - 2) / lcnt2 - 1) / 21
            If gintIFontSize > Letters Then gintIFontSize = Letters
        End If
    End Sub
    ''' <summary>
    ''' Combines the width formula of prnITIRANSizeT with the height limit, positive-only guard and
    ''' 0.6 floor of prnITIRANSize2; LCNT and lcnt2 are ByRef but only read.
    ''' </summary>
    Public Sub PrnItiranSize(ByRef LCNT As Integer, ByRef lcnt2 As Integer, ByVal PPEV As System.Drawing.Printing.PrintPageEventArgs)
        '//ヨコの大きさをフォントサイズにする。横の大きさが先に決まる
        gintIFontSize = (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127F - (1 + AddWidth) / 8 * (PPEV.PageBounds.Width - gintRPriterYokoyo / 0.127F) / (gintLetters + gintLetters * gintHour * gintDay) / 1.333F * (4 + 3 * gintDay * gintHour - gintDay)) / (gintLetters + gintLetters * gintHour * gintDay) / 1.333F '//とりうるフォントの大きさを計算することもできる
        If gintWidthSizeFlg = 0 Then
            Dim Letters As Single
            Letters = ((PPEV.PageBounds.Height - gintRPriterTateyo / 0.127F - 3 - 2 * LCNT) / (3 + (LCNT + 1) * gintLetters)) / 1.333F
            If Letters > 0 Then If gintIFontSize > Letters Then gintIFontSize = Letters
        End If
        If gintIFontSize <= 0 Then gintIFontSize = 0.6
    End Sub

    '//エラーがでるルーチンでは必ず必要 始
    Public Function prnInit(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs) As Integer
        On Error GoTo L0
        On Error GoTo 0
        '// テキストボックスに文の初期印刷位置を設定

        PrintXY.X = 0
        PrintXY.Y = 0
        '// ブラシオブジェクトとペンオブジェクトを初期化

        PBrush = System.Drawing.Brushes.Black

        ' This first pen uses the size of the font held in PFont before this call; it is disposed
        ' and rebuilt below once PFont has the new size.
        PPen = New System.Drawing.Pen(PBrush, 2 + Int(PFont.Size / 33) + AddWidth * 2)

        ' A size at or below 0.01, such as an exact 0 that escaped the sizing floors, falls back
        ' to gintRFontSize.
        If gintIFontSize <= 0.01 Then gintIFontSize = gintRFontSize
        '//        UPGRADE_WARNING: オブジェクト PFont のメンバーはプロパティ設定に含まれる場合があります。 詳細は 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        '        UPGRADE_WARNING: オブジェクト PFont.SizeInPoints の構成を Single から Int に変更する必要があります。 詳細は 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        '//        UPGRADE_WARNING: オブジェクト PFont のメンバーはプロパティ設定に含まれる場合があります。 詳細は 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        '//        UPGRADE_WARNING: オブジェクト PFont の新しいプロパティを追加しています。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' を参照してください。
        '//        UPGRADE_WARNING: オブジェクト PFont のメンバーはプロパティ設定に含まれる場合があります。 詳細は 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        PFont = New System.Drawing.Font(PFont.FontFamily, gintIFontSize, PFont.Style)

        '//        UPGRADE_WARNING: オブジェクト PFont のメンバーはプロパティ設定に含まれる場合があります。 詳細は 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        PFont = New System.Drawing.Font(VB.Trim(gstrRFontName), PFont.SizeInPoints, CType(System.Math.Abs(1 And gstrRFontBold) Or System.Math.Abs(2 And gstrRFontItalic) Or System.Math.Abs(8 And gstrRFontStrike) Or System.Math.Abs(4 And gstrRFontLine), System.Drawing.FontStyle))

        ' The two Font constructions above first apply gintIFontSize to the old family, then swap
        ' in the trimmed gstrRFontName and a style built from four flags. The bits are 1 bold, 2
        ' italic, 4 from gstrRFontLine (Underline) and 8 from gstrRFontStrike (Strikeout),
        ' matching FontStyle. A flag of −1 sets every bit, so bold and line both −1 give style 5.
        PBrush = System.Drawing.Brushes.Black
        '//        UPGRADE_WARNING: オブジェクト PPEV.Margins の構成を Single から Int に変更する必要があります。 詳細は 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        PPEV.PageSettings.Margins.Top = gintRPriterTateyo / 0.254
        '//        UPGRADE_WARNING: オブジェクト PPEV.Margins の構成を Single から Int に変更する必要があります。 詳細は 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        PPEV.PageSettings.Margins.Left = gintRPriterYokoyo / 0.254

        ' The margins above go into Margins, which holds Integer hundredths of an inch, so a value
        ' of 10 becomes about 39. The pen is rebuilt from the new size: 10 points with AddWidth
        ' 0.2 gives 10/33+0.2 ≈ 0.50.
        PPen.Dispose()
        PPen = New Pen(Color.Black, PFont.Size / 33 + AddWidth)
        ' One row and column step is 1.333 times the point size, so 10 points gives 13.33 units.
        gintzahyoY = gintIFontSize * 1.333 '//フォントサイズセット後の１行のサイズ
        gintzahyoX = gintIFontSize * 1.333 '//フォントサイズセット後の１行のサイズ
        ' The starting corner is one margin plus one pen width; with a margin of 10 and a 0.5 pen
        ' this is about 39.9 in each direction.
        kaishiSNG.Width = (gintRPriterYokoyo / 0.254) + PPen.Width '//フォントサイズセット後の１行のサイズ
        kaishiSNG.Height = (gintRPriterTateyo / 0.254) + PPen.Width  '//フォントサイズセット後の１行のサイズ
        ' Rows per page is the height less top and bottom margins over the row step, truncated.
        ' Height 1169, margin 10 and 10 points give (1169−78.7)/13.33 ≈ 81.8, so 81 rows.
        gintprnRowALL = Int((PPEV.PageBounds.Height - (gintRPriterTateyo / 0.127)) / gintzahyoY)

        PrintXY.X = 0
        PrintXY.Y = 0
        ' Thick rules are always twice the thin ones and both scale with the font: at 8 points
        ' with AddWidth 0.2, thick is 2.4 and thin 1.2.
        GSngThickL = ((2) + AddWidth * 2) * (PFont.Size / 8)
        GSngThinL = ((1) + AddWidth) * (PFont.Size / 8)
        Return 0
L0:
        If gintPrinter Then
            '// エラーセット
        End If
        '        UPGRADE_TODO: 'MsgBox' はメッセージを表示して、ユーザーがクリックしたボタン上の値を表す値を返します。 詳細は、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        MsgBox(printErr, MsgBoxStyle.OkOnly, "プリンタエラー")
        Return -1

    End Function
    '(ここでサブルーチン終了)
    '***
    '// 備考：
    '// ・科目決定するたそのつどの印刷順をファイルDEFINE.2020に保管
    '//   が必要か？
    '// Define.Teach[].intPRTJun Define.Class_[].intPRTJun Define.Room[].intPRTJun Define.Lesson[].intPRTJun
    '//（[]はインデックス）に格納し、印刷順２０番目が科目テーブル0番目に移動した場合は、gintPrnTBL[0].iNum = 20)
    '//でもＯＫ！
    '//'/********************************************************************************************/
    '// サブルーチン名：gintPrnTBLが有効かどうかのチェック
    '// 機能：空きテーブルへの設定
    '/********************************************************************************************/
    '// 引数   I/O   型    名称                内容
    '//        <I/O> Struct gintPrnTBL[]       クラス（先生、教室、科目）印刷用テーブル
    '/********************************************************************************************/
    Friend Function FResintCMPInHn(ByVal KindsofType As Integer, ByVal Inum As Integer) As Integer
        ' Kinds 1, 2 and 4 compare the In and Hn entries at index Inum through fintCMPInHn, and
        ' kind 3 always returns 1. Any other kind returns the default 0, which TprnTBLSet treats
        ' as not printable.
        Select Case KindsofType
            Case 1
                FResintCMPInHn = fintCMPInHn(InClass2020(Inum), HnClass2020(Inum))
            Case 2
                FResintCMPInHn = fintCMPInHn(InRoom2020(Inum), HnRoom2020(Inum))
            Case 3
                FResintCMPInHn = 1
            Case 4
                FResintCMPInHn = fintCMPInHn(InTeach2020(Inum), HnTeach2020(Inum))
        End Select

    End Function
    '// 機能：印刷順保存テーブルを印刷しないものはFLG=0とし、印刷順属性intPRTJunを一つずつ繰り上げて設定	20201204

    Public Sub TprnTBLSet(ByRef GintPrnTBL() As tprnTBL, ByRef WKintPrnTBL() As tprnTBL,
                 ByVal GintSize As Integer, ByVal KindsofType As Integer)

        Dim ix As Integer, FLG As Integer

        Dim TJun As Integer
        Dim I As Integer

        ' Both tables are grown to indices 0..GintSize+1, keeping existing entries. Slot 0 of
        ' WKintPrnTBL is a header, with iJUN as a gap latch and iNum as the final count, so orders
        ' start at 1.
        ReDim Preserve GintPrnTBL(1 + GintSize)
        ReDim Preserve WKintPrnTBL(1 + GintSize)
        ' First pass: read each item's stored print order by kind. For a kind outside 1–4, TJun is
        ' not updated, so an item repeats the previous item's order (0 for the first).
        For I = 1 To GintSize
            '//Teacher値を印刷すべきような印刷順値に変換
            Select Case KindsofType
                Case 1
                    TJun = Class_Renamed(I).intPRTJun
                Case 2
                    TJun = Room(I).intPRTJun
                Case 3
                    TJun = Lesson(I).intPRTJun
                Case 4
                    TJun = Teach(I).intPRTJun
            End Select


            GintPrnTBL(I).iJUN = TJun '///①PRNTBLのa=2とし、
            '// 印刷順GUIJun= 2 の時 GUIJUNhenkan(2) = a; // 最初の科目の印刷順を保存！

            If GintPrnTBL(I).iJUN > GintSize Then '//印刷対象でない場合 b=0,FLG = 0(false)
                ' Orders above GintSize are dropped. FLG is only ever cleared in this routine, so
                ' kept items retain whatever FLG the table already held.
                GintPrnTBL(I).iJUN = 0 '//クラス数以遠の印刷順の場合は印刷しない
                GintPrnTBL(I).FLG = 0 '//クラス数印刷順の先生なら印刷するというFLGを０
            ElseIf I > 1 Then 'b>0 印刷順は０より大きい：　印刷順（0でない）をひとつずつ繰り上げることとする。
                '//一番早い印刷順が２であった場合１となるよう、順序を詰める。
                For ix = 1 To I - 1 '//先生数の分繰り返す
                    ' On a duplicate the later item loses: if items 1 and 3 both have order 2,
                    ' item 3 gets 0 and item 1 keeps 2.
                    If GintPrnTBL(I).iJUN = GintPrnTBL(ix).iJUN Then '//同じ印刷順の色帳が既にある
                        GintPrnTBL(I).iJUN = 0
                        GintPrnTBL(I).FLG = 0 '//構造体の最後の変数を0とする。
                    End If
                Next
            End If

            ' Builds the inverse map from order to item index; dropped items all write into slot
            ' 0, whose iNum is overwritten at the end.
            WKintPrnTBL(GintPrnTBL(I).iJUN).iNum = I 'Iは上２行のいずれかによって変更されているはず


        Next I

        ' Second pass: WKintPrnTBL(0).iJUN latches to 1 at the first order with no item, and
        ' gintPrnTjunMax ends at the last order before that gap.
        WKintPrnTBL(0).iJUN = 0
        gintPrnTjunMax = 0

        For I = 1 To GintSize
            If gintPrnBANGO <> 55 Then
                ' Items after the first gap are dropped, not moved up. Example: GintSize 5 with
                ' orders 1, 2, 4, 5 and 9: 9 is already gone and order 3 is empty, so the items at
                ' 4 and 5 are cleared and gintPrnTjunMax is 2.
                If WKintPrnTBL(I).iNum = 0 Then
                    WKintPrnTBL(0).iJUN = 1
                End If
                If WKintPrnTBL(0).iJUN = 1 Then
                    GintPrnTBL(WKintPrnTBL(I).iNum).iJUN = 0
                    GintPrnTBL(WKintPrnTBL(I).iNum).FLG = 0
                Else
                    gintPrnTjunMax = I
                End If
            Else
                ' For gintPrnBANGO 55, each order's item is also checked with FResintCMPInHn, and
                ' a failing item is cleared with its slot emptied. This does not set the gap
                ' latch, so later orders still raise gintPrnTjunMax and the failed order stays an
                ' empty slot inside 1..gintPrnTjunMax.
                FLG = FResintCMPInHn(KindsofType, WKintPrnTBL(I).iNum)
                If FLG = 0 Then
                    GintPrnTBL(WKintPrnTBL(I).iNum).iJUN = 0
                    GintPrnTBL(WKintPrnTBL(I).iNum).FLG = 0
                    WKintPrnTBL(I).iNum = 0
                Else
                    If WKintPrnTBL(I).iNum = 0 Then
                        WKintPrnTBL(0).iJUN = 1
                    End If
                    If WKintPrnTBL(0).iJUN = 1 Then
                        GintPrnTBL(WKintPrnTBL(I).iNum).iJUN = 0
                        GintPrnTBL(WKintPrnTBL(I).iNum).FLG = 0
                    Else
                        gintPrnTjunMax = I
                    End If
                End If
            End If
        Next

        '//印刷順のＭＡＸ+1 <= i <= GintSize( EndSort + 1 <= lp <= GintSize)
        For I = 1 To GintSize
            If I <= gintPrnTjunMax Then
                For ix = 1 To GintSize
                    If GintPrnTBL(ix).iJUN = I Then
                        WKintPrnTBL(I) = GintPrnTBL(ix).Clones()
                        WKintPrnTBL(I).iNum = ix
                        Exit For
                    End If
                Next
            Else
                WKintPrnTBL(I).FLG = 0
                WKintPrnTBL(I).iNum = 0
            End If
        Next
        ' Slot 0's iNum carries the number of orders to print, while its iJUN still holds the gap
        ' latch.
        WKintPrnTBL(0).iNum = gintPrnTjunMax

        '//	レブ内容やこの次にどれが印刷順か見つけやすいか？テーブルの構造体変数（下３つ）を独自に保持して作成するか否かを環境設定
        '//一度見つけていれば、その変数を参照すれば不要なため.

    End Sub

    ''' <summary>
    ''' Handles an output request. The preview path opens the preview form. Outputs 14, 15 and 20
    ''' run their own routines, and everything else goes through the print dialog, then either
    ''' exports files or prints through sINSATU.
    ''' </summary>
    Public Sub CDLinsatu()


        Dim BWKPrinterSet As New PrinterSettings

        gintPrnMojiNum = gintLetters
        gintPrnDmax = gintDay
        '// 印刷する≪日≫の数を決定する

        'UPGRADE_WARNING: オブジェクト gintPrintKei の使用方法を確認してください。 詳細は次をクリックしてください: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm"
        If gintPrnBANGO = 7 Or gintPrnBANGO = 8 Or gintPrnBANGO = 11 Or gintPrnBANGO = 12 Or gintPrnBANGO = 13 Or gintPrnBANGO = 14 Then
            ' For listing outputs 7, 8, 11, 12, 13 and 14, one extra day is counted when
            ' gintPrintKei is 0, since subtracting True (−1) adds 1; 6 days become 7.
            gintPrnDmax = gintPrnDmax - (gintPrintKei = 0)
        End If

        gintPrnHmax = gintHour
        '// 印刷する≪時限≫数を決定する
        AddWidth = 0 + gintPrintKei * gintPrintKeiMulti - (gintPrintKei = 0) * (gintPrintKeiMulti - 1)

        ' AddWidth above is gintPrintKeiMulti − 1 when gintPrintKei is 0 and
        ' gintPrintKei×gintPrintKeiMulti otherwise, so a multiplier of 3 gives 2, or 6 for
        ' gintPrintKei 2. sPH takes gstrFileMoji only when gintFileMoji is positive.
        sPH = ""
        If gintFileMoji > 0 Then sPH = gstrFileMoji
        ' Numbers the active day/period slots consecutively, day by day. With (1,1), (1,2) and
        ' (2,1) marked in gintKihon.iNM they get 1, 2 and 3, all other slots get 0, and gintObiMax
        ' ends at 3.
        System.Array.Clear(gintobiNum, 0, gintobiNum.Length)
        gintObiMax = 0
        Dim i As Integer, J As Integer
        For i = 1 To gintDay
            For J = 1 To gintHour
                If gintKihon.iNM(i, J) > 0 Then
                    gintObiMax = gintObiMax + 1
                    gintobiNum(i, J) = gintObiMax
                End If
            Next
        Next

        gstrTitles = VB.Trim(gstrJName)
        ' The save stamp is added unless gintNNoPage and gintNNoPageN are both non-zero; a value
        ' that is not a date, or the OLE-automation zero date, counts as unsaved.
        If Not (gintNNoPage <> 0 And gintNNoPageN <> 0) Then
            If Not IsDate(gSavedDate) Or gSavedDate = Date.FromOADate(0) Then
                gstrTitles = gstrTitles & "( 未保存 )"
            Else
                gstrTitles = gstrTitles & "(" & String.Format("{0:yyyy/MM/dd}　", gSavedDate) & String.Format("{0:HH:mm:ss}", gSavedTime) & " )"
            End If
        End If
        ' The preview starts at page 1 of 1.
        If Not gintPrinter Then 'プレビュー
            gintViewPage = 1
            gintMAXPage = 1
            frmPreView.Instance.Show()
        Else
            ' The printer path enables Help and collation on the print dialog before it is shown.
            gintViewPage = 0
            mdi2020.Instance.CmnDialogPrint.ShowHelp = True
            mdi2020.Instance.CmnDialogPrint.PrinterSettings.Collate = True '/* ｺﾋﾟｰ部数有効*/

            ' Outputs 15, 14 and 20 skip the print dialog; gintFRAME chooses between the plain and
            ' the Fr routine, then PrnSet2 is shown.
            If gintPrnBANGO = 15 Then
                If gintFRAME = 0 Then
                    prnClsKekaDispH()
                Else
                    prnClsKekaDispHFr()
                End If
                PrnSet2.Instance.Show()
            ElseIf gintPrnBANGO = 14 Then
                If gintFRAME = 0 Then
                    prnTeaKekaDispH()
                Else
                    prnTeaKekaDispHFr()
                End If
                PrnSet2.Instance.Show()
            ElseIf gintPrnBANGO = 20 Then
                If gintFRAME = 0 Then
                    prnRomKekaDispH()
                Else
                    prnRomKekaDispHFr()
                End If
                PrnSet2.Instance.Show()
            Else
                Try
                    ' gintDAME is 1 only while the dialog is open and is reset on both OK and
                    ' Cancel; Cancel ends the request with nothing printed.
                    If gintFileflg = 0 Then '// ファイル出力でない時
                        gintDAME = 1
                        If mdi2020.Instance.CmnDialogPrint.ShowDialog(mdi2020.Instance) = DialogResult.Cancel Then '//印刷設定ダイアログを表示
                            gintDAME = 0
                            Exit Sub
                        End If
                        gintDAME = 0
                    End If
                Catch e As Exception
                    ' If showing the dialog throws, the print or file settings form is shown and
                    ' the request ends; a failure there is also swallowed.
                    Try
                        If gintFileflg = 0 Then
                            PrnSet.Instance.Show()
                        Else
                            PrnSet1.Instance.Show()
                        End If

                        Exit Sub
                    Catch eys As Exception '//'これは、実際問題,致命的なエラーであると考えられ、時間割
                    End Try
                    Exit Sub
                End Try

                ' The line width is recalculated from the horizontal dpi of a fresh
                ' PrinterSettings. Resolutions of 600 and 1200 dpi or more give heavier rules.
                AddWidth = 0 + gintPrintKei * 3 * gintPrintKeiMulti
                ' Here gintPrinter is true, so the resolution tiers replace the starting value;
                ' with GBolPrinterSet false the tier is gintPrintKei×5×gintPrintKeiMulti. Example:
                ' 1200 dpi, gintPrintKei 1, multiplier 2 gives 3+20 = 23.
                If gintPrinter Then
                    If GBolPrinterSet AndAlso BWKPrinterSet.DefaultPageSettings.PrinterResolution.X >= 600 Then
                        If BWKPrinterSet.DefaultPageSettings.PrinterResolution.X >= 1200 Then
                            AddWidth = 3 + gintPrintKei * 10 * gintPrintKeiMulti
                        Else
                            AddWidth = 1 + gintPrintKei * 4 * gintPrintKeiMulti
                        End If
                    Else
                        AddWidth = 0 + gintPrintKei * 5 * gintPrintKeiMulti
                    End If
                End If
                Try
                    ' File export swaps in the CSV-specific abbreviation, letter counts, Sen flags
                    ' and gintTateFlg, and the Finally block restores the saved values even if an
                    ' export throws.
                    If mdi2020.Instance.CmnDialogPrint.PrintToFile Or gintFileflg = 1 Then
                        Dim BWKRYAKU As String
                        BWKRYAKU = gintprnRYAKU
                        Dim BWKLetter, BWKintLetter As Integer
                        BWKLetter = gintLetters
                        BWKintLetter = intLetters
                        Dim BWKSenflg As Object, BWKSenClsflg, BWKSenMeiFlg As Integer
                        BWKSenflg = gintSenflg
                        BWKSenClsflg = gintSenClsflg
                        BWKSenMeiFlg = gintSenMeiflg
                        Dim BWKTateFlg As Integer
                        BWKTateFlg = gintTateFlg
                        gintprnRYAKU = gintCSVRYAKU
                        gintLetters = gintCLetters
                        intLetters = intCLetters
                        gintSenflg = gintCSVSenflg
                        gintSenClsflg = gintCSVSenClsflg
                        gintSenMeiflg = gintCSVSenMeiflg
                        gintTateFlg = gintCSVTateFlg
                        Try
                        ' For listings 7, 8, 11 and 12, gintTateFlg 1 picks the TF routine;
                        ' otherwise gintCSVALLFLG 1 picks FA, and anything else picks F. Outputs
                        ' 9, 13 and unlisted numbers write nothing.
                        Select Case gintPrnBANGO
                            Case 1
                                prnTeaOptF()
                            Case 2
                                prnClsOptF()
                            Case 3
                                prnSenOptF()
                            Case 4
                                prnTeaKekaDispF()
                            Case 5
                                prnClsKekaDispF()
                            Case 10
                                prnRomKekaDispF()
                            Case 6
                                prnNokoriKekaF()
                            Case 7
                                If gintTateFlg = 1 Then
                                    prnTeaKekaRanTF()
                                Else
                                    If gintCSVALLFLG = 1 Then
                                        prnTeaKekaRanFA()
                                    Else
                                        prnTeaKekaRanF()
                                    End If
                                End If
                            Case 8
                                If gintTateFlg = 1 Then
                                    prnClsKekaRanTF()
                                Else
                                    If gintCSVALLFLG = 1 Then
                                        prnClsKekaRanFA()
                                    Else
                                        prnClsKekaRanF()
                                    End If
                                End If
                            Case 11
                                If gintTateFlg = 1 Then
                                    prnRomKekaRanTF()
                                Else
                                    If gintCSVALLFLG = 1 Then
                                        prnRomKekaRanFA()
                                    Else
                                        prnRomKekaRanF()
                                    End If
                                End If
                            Case 12
                                '// 教科書出力制限あり
                                If gintTateFlg = 1 Then
                                    prnLsnKekaRanTF()
                                Else
                                    If gintCSVALLFLG = 1 Then
                                        prnLsnKekaRanFA()
                                    Else
                                        prnLsnKekaRanF()
                                    End If
                                End If
                            Case 13
                                If gintTateFlg = 1 Then
                                    '// CSV出力制限あり
                                Else
                                    '// CSV出力制限あり
                                End If
                            Case 32
                                '// クラスマスタファイル出力
                                fileinout.subClassPut("クラス名出力.txt")
                            Case 33
                                '// 教室マスタファイル出力
                                fileinout.subRoomPut("教室名出力.txt")
                            Case 34
                                '// 科目マスタファイル出力
                                fileinout.subKamPut("科目名出力.txt")
                            Case 35
                                '// 先生マスタファイル出力
                                fileinout.subTeachPut("先生名出力.txt")
                            Case 36
                                JKantan.subJyugyoPut2("授業簡単設定.idx")
                            Case 37
                                '// 授業簡単設定の保存
                                fileinout.subGakujjiniGet()
                                JKantan.subJyugyoPutG(fileinout.gstrGoutFile)
                            Case 9
                                '// 時間割表ファイル出力
                        End Select
                        Finally
                        gintprnRYAKU = CShort(BWKRYAKU)
                        gintLetters = BWKLetter
                        intLetters = BWKintLetter
                        gintSenflg = BWKSenflg
                        gintSenClsflg = BWKSenClsflg
                        gintSenMeiflg = BWKSenMeiFlg
                        gintTateFlg = BWKTateFlg
                        End Try
                    Else
                        ' Printing starts with page 0, which sINSATU stores in gintPrintPage.
                        Dim BWKint As Integer
                        BWKint = 0
                        sINSATU(BWKint)
                    End If
                    ' After export or printing the matching settings form is reopened; an
                    ' exception skips it and is swallowed by the Catch below.
                    If gintFileflg = 0 Then '// ファイル出力でない時
                        PrnSet.Instance.Show()
                    Else
                        PrnSet1.Instance.Show()
                    End If
                Catch e As Exception
                    '		;'例えば、プリンタが機能していない場合、ここにエラー処理の記述　メッセージとか　？？
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepares the shared print state and starts mdi2020's pdPrinter, either on the printer or
    ''' into preview, with prnPage stored as gintPrintPage.
    ''' </summary>
    Public Sub sINSATU(ByRef prnPage As Integer)
        Dim BWKPrinterSet As New PrinterSettings
        gintPrnMojiNum = gintLetters
        gintPrnDmax = gintDay
        '// 印刷する≪日≫の数を決定する
        If gintPrnBANGO = 7 Or gintPrnBANGO = 8 Or gintPrnBANGO = 11 Or gintPrnBANGO = 12 Or gintPrnBANGO = 13 Or gintPrnBANGO = 14 Then
            gintPrnDmax = gintPrnDmax - (gintPrintKei = 0)
        End If

        gintPrnHmax = gintHour

        ' This starting value is replaced on both branches below.
        AddWidth = 0 - (gintPrintKei = 0) * (gintPrintKeiMulti - 1)
        If gintPrinter Then
            'デフォルトのプリンタを取得
            BWKPrinterSet = mdi2020.Instance.pdPrinter.PrinterSettings
            ' The printer's current resolution in dpi is used. Preview uses
            ' the same printer's value so that preview line weights match print.
            If BWKPrinterSet.DefaultPageSettings.PrinterResolution.X >= 600 Then
                If BWKPrinterSet.DefaultPageSettings.PrinterResolution.X >= 1200 Then
                    AddWidth = 3 + gintPrintKei * 10 * gintPrintKeiMulti
                Else
                    AddWidth = 1 + gintPrintKei * 4 * gintPrintKeiMulti
                End If
            Else
                AddWidth = 0 + gintPrintKei * 5 * gintPrintKeiMulti
            End If
            ' gintPrintKei 0 overrides the tiers with gintPrintKeiMulti − 1, and the result is
            ' divided by 10, so AddWidth is ten times smaller than in CDLinsatu. Example: 600 dpi,
            ' gintPrintKei 1, multiplier 2 gives (1+8)/10 = 0.9, and gintPrintKei 0 with
            ' multiplier 3 gives 0.2.
            If gintPrintKei = 0 Then AddWidth = gintPrintKeiMulti - 1
            AddWidth = AddWidth / 10
            '// 印刷する≪時限≫数を決定する

        Else
            BWKPrinterSet = mdi2020.Instance.pdPrinter.PrinterSettings
            If BWKPrinterSet.DefaultPageSettings.PrinterResolution.X >= 600 Then
                If BWKPrinterSet.DefaultPageSettings.PrinterResolution.X >= 1200 Then
                    AddWidth = 3 + gintPrintKei * 10 * gintPrintKeiMulti
                Else
                    AddWidth = 1 + gintPrintKei * 4 * gintPrintKeiMulti
                End If
            Else
                AddWidth = 0 + gintPrintKei * 5 * gintPrintKeiMulti
            End If
            If gintPrintKei = 0 Then AddWidth = gintPrintKeiMulti - 1
            AddWidth = AddWidth / 10
        End If

        ' Rebuilds the same slot numbering as CDLinsatu before printing.
        System.Array.Clear(gintobiNum, 0, gintobiNum.Length)
        gintObiMax = 0
        Dim i As Integer, J As Integer
        For i = 1 To gintDay
            For J = 1 To gintHour
                If gintKihon.iNM(i, J) > 0 Then
                    gintObiMax = gintObiMax + 1
                    gintobiNum(i, J) = gintObiMax
                End If
            Next
        Next

        'UPGRADE_WARNING: オブジェクト gintPrintPage の既定プロパティを解決できませんでした。 詳細は、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
        gintPrintPage = prnPage
        If gintPrinter Then 'プリンター設定
            ' StandardPrintController sends pages to the printer without a progress dialog, while
            ' PreviewPrintController records them for on-screen preview; Print then raises the
            ' page events synchronously.
            mdi2020.Instance.pdPrinter.PrintController = New StandardPrintController
        Else
            mdi2020.Instance.pdPrinter.PrintController = New PreviewPrintController '//プレビュー設定
        End If
        mdi2020.Instance.pdPrinter.Print()
    End Sub
End Module

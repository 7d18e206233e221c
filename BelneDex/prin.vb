' Holds the module-wide print and CSV output settings, plus small helpers that turn one timetable
' cell record into text. The fstrJ* functions follow InNK.intNum(1) into JUGYO, read its first
' CRLT entry, choose a name variant by gintprnRYAKU, shorten it with fstrMoji to intLetters and
' put sPH in front. fstrSC builds the same kind of text through fstrSenCSV. fstrKakuStar decides
' whether a marker precedes a cell, and subPrnStar draws it at PrintXY and moves PrintXY so later
' text starts after it. subPrintInit points the WK* tables at the arrays the gintPrnOpt* variables
' hold when it runs.
Imports System.IO
Imports System.Text
Imports System.Drawing.Printing
Partial Module prin

    Public gintPrnDmax As Integer
    Public gintPrnHmax As Integer


    Public gstrNDestName As String
    Public gstrTitles As String
    Public gintOBIFLG As Integer
    Public gintNIDOBI As Integer
    Public gintFileflg As Integer
    Public gstrFileMoji As String
    Public sPH As String    '★★★ヌルインジケータに使用されている
    Public gintFileMoji As Integer
    Public gintCSVKome As Integer
    Public gintSenflg As Integer
    Public gintCSVSenflg As Integer
    Public gintSenClsflg As Integer
    Public gintCSVSenClsflg As Integer
    Public gintCSVSenUchiflg As Integer
    Public gintSenMeiflg As Integer
    Public gintCSVSenMeiflg As Integer

    Public gintTateFlg As Integer
    Public gintCSVTateFlg As Integer
    Public gintPRNALLFLG As Integer
    Public gintCSVALLFLG As Integer
    Public gintPRNStarFLG As Integer
    Public gintPageSizeFlg As Integer
    Public gintPageSizeFlg2 As Integer
    Public gintWidthSizeFlg As Integer
    Public gintCMTFlg As Integer
    Public gstrCMT As String

    Public gintNNoPage As Integer
    Public gintNNoPageN As Integer
    Public gintNNoPageP As Integer
    Public gintNNoPageT As Integer
    Public gintKobetu As Integer
    Public gintViewPage As Integer
    Public gintMAXPage As Integer
    Public gintPrintPage As Integer

    Public gintPrintEView As Integer
    Public gintPrintEViewZoom As Integer
    Public gDblPrintVZoom As Double

    Public gintPrintNaname As Integer
    Public gintIttePrintFLG As Integer
    Public gintPrintKei As Integer
    Public gintPrintKeiMulti As Integer
    Public gintPrintKeiN As Integer
    Public gintPrintKeiL As Integer
    Public gintPrintDATE As Integer
    Public gintCSVDATE As Integer
    Public gintPCDateFlg As Integer
    ''' <summary>
    ''' Both default to 2 before any setting is loaded.
    ''' </summary>
    Public gintPrintCols As Integer = 2
    Public gintPrintRows As Integer = 2
    Public gintPrintNPP As Integer
    Public gintPrintSNPP As Integer
    Public GBolPrinterSet As Boolean
    Public gintPrintFrPage As Integer
    Public gintPrintToPage As Integer
    Public gintPrintCopies As Short
    Public gintPrintRange As System.Drawing.Printing.PrintRange
    Public gintprnRYAKU As Integer
    Public gintprnRYAKUM As Integer
    Public gintCSVRYAKU As Integer
    Public gintLetters As Integer
    Public gintCLetters As Integer
    Public gintObiMax As Integer

    Public printErr As String
    Public printEnd As String
    Public printErr2 As String
    Public intLetters As Integer
    Public intCLetters As Integer

    Public gintKekaFont As Integer
    Public gstrKekaYOBI As String
    Public gintKekaJIKAN As Integer
    Public gintKekaBANGO As Integer

    Public gintPrinter As Boolean
    Public PrintXY As PointF
    Public PrEndXY As PointF
    Public GSngThickL As Single
    Public GSngThinL As Single
    Public PBrush As Brush
    Public PPen As Pen
    Public PDWid As Single
    Private NewP As Boolean
    Public PMRacio As Single = 0

    ''' <summary>
    ''' Declared bounds are upper bounds, so each of these flag arrays has indices 0 to 4, five
    ''' elements.
    ''' </summary>
    Public gintTPflg(4) As Integer
    Public gintCPflg(4) As Integer
    Public gintRPflg(4) As Integer
    Public gintLPflg(4) As Integer
    Public gintTCflg(4) As Integer
    Public gintCCflg(4) As Integer
    Public gintRCflg(4) As Integer
    Public gintLCflg(4) As Integer

    ''' <summary>
    ''' Indices 0 to 14, fifteen entries each.
    ''' </summary>
    Public gstrPrintDATE(14) As String
    Public gstrCSVDATE(14) As String
    Public kaishiSNG As SizeF = New SizeF

    Public gintPrnTjunMax As Integer
    Public gintPrnCjunMax As Integer
    Public gintPrnBANGO As Integer
    Public gintCSVBANGO As Integer

    '初期項目インデックス
    Public gintPrnOptTeach() As tprnTBL '９教師０生徒
    Public gintPrnOptTeach2() As tprnTBL '選択データ用
    Public WKintPrnOptTeach() As tprnTBL '１生徒も選択
    Public gintPrnOptLesson() As tprnTBL '１教科０生徒
    Public WKintPrnOptLesson() As tprnTBL '１教科
    Public gintPrnOptClass() As tprnTBL  '２クラス１教師
    Public gintPrnOptClass2() As tprnTBL  '選択データ用
    Public WKintPrnOptClass() As tprnTBL  '２クラス１教師
    Public gintPrnOptRoom() As tprnTBL '３教室０クラス
    Public WKintPrnOptRoom() As tprnTBL '３教室０クラス

    Public gintPrnOptSentaku() As Integer '選択項目(選択OPT番号を入れる)
    Public gintPrnOptSen() As tprnTBL
    Public gintPrnOptJyu() As tprnTBL
    Public gintHutoSen() As Integer '附属学科コード　追加

    Public gintPrnChoice As Integer    '（rate50使用）
    Public gstrPrnCapName As String    '印刷出力キャプション名称
    Public gstrComCapName As String    '印刷出力キャプション名称
    Public gstrGoTitle As String


    '履修者数を入れるため
    Public gintSenTeach() As tprnTBL '10
    Public gintSenLesson() As tprnTBL '10
    Public gintSenClass() As tprnTBL  '0
    Public gintSenRoom() As tprnTBL '0

    Public gintSELClass() As tprnTBL 'CSV用
    Public gintSELRoom() As tprnTBL 'CSV用
    Public gintSELLesson() As tprnTBL 'CSV用
    Public gintSELTeach() As tprnTBL 'CSV用

    Public Const constFileItem = 8
    Public Const constEditItem = 4
    Public Const constOptItem = 6
    Public Const constGOItem = 2
    Public Const constDispItem = 2

    Public gstrCSVSettei As String
    Public gstrPrintSettei As String

    Public gstrRDevName

    '32ビット版でワンバイト系がバグるので

    Public GObjTextWriter As TextWriter
    Public GObjTextReader As TextReader


    'CSV用
    Public gintRPaperSize As System.Drawing.Printing.PaperKind
    Public gintROrientation As Boolean
    Public gintRPaperBin As Integer
    Public gstrRFontName As String
    Public gintRFontSize As Single
    Public gintIFontSize As Single
    Public gBakFontSize As Single 'バックアップの文字サイズ設定
    Public gHEADFontSize As Single '2010/04/15 ヘッダーの文字サイズ設定  
    Public gstrRFontBold As Boolean
    Public gstrRFontItalic As Boolean
    Public gstrRFontStrike As Boolean
    Public gstrRFontLine As Boolean
    Public gintRPriterTateyo As Integer
    Public gintRPriterYokoyo As Integer
    Public gintprnRowALL As Integer

    Public gintzahyoX As Single
    Public gintzahyoY As Single

    Public gintPrnMojiNum As Integer

    Public gintPageYobiSu As Integer
    Public gintPageTeaSu As Integer
    Public gintPageClsSu As Integer

    ''' <summary>
    ''' Both dimensions run 0 to 16, giving a 17 by 17 grid.
    ''' </summary>
    Public gintobiNum(16, 16) As Integer

    Public gintUndoFlg As Integer
    Public gstrUndoMemo As String

    'プリンターのフォント設定
    Public PFont As Font = mdi2020.Instance.CmnDialogFont.Font
    Public gintGakujiOpt(22) As tprnTBL

    Public EncodeofSJis As System.Text.Encoding
    Public AddWidth As Single

    Public menuMdi(7, 8) As Integer

    Public TempFileN As String = ""
    Public GBolTextFile As Boolean = True

    ''' <summary>
    ''' Returns the marker text only when gintPRNStarFLG is nonzero and iOPT is one of 20–23 or
    ''' 40–43. Any other option code, or a zero flag, gives an empty string, so callers can pass the
    ''' result straight to subPrnStar.
    ''' </summary>
    Public Function fstrKakuStar(ByRef iOPT As Byte) As String
        Dim strStar As String = ""
        If gintPRNStarFLG = 0 Then
        Else
            If iOPT = 20 Or iOPT = 21 Or iOPT = 22 Or iOPT = 23 Or iOPT = 40 Or iOPT = 41 Or iOPT = 42 Or iOPT = 43 Then
                strStar = "☆"
            End If
        End If
        Return strStar
    End Function

    ''' <summary>
    ''' Draws strStar at PrintXY with a reduced-size copy of PFont, restores the size, and advances
    ''' PrintXY.X only when a marker was actually drawn. An empty strStar is still drawn, but leaves
    ''' the position unchanged.
    ''' </summary>
    Public Sub subPrnStar(ByRef prnOBJ As System.Drawing.Graphics, ByRef strStar As String)
        Dim DoubleFontSize1 = PFont.Size
        ' The marker size is the current size divided by 2.25. For example, a 9-point font gives a
        ' 4-point marker.
        PFont = New System.Drawing.Font(PFont.FontFamily, DoubleFontSize1 / 2.25F, PFont.Style)
        prnOBJ.DrawString(strStar, PFont, Brushes.Black, PrintXY.X, PrintXY.Y)
        ' The original size is restored so that text drawn after the marker uses the normal size.
        ' The style and family carry over from the previous PFont.
        PFont = New System.Drawing.Font(PFont.FontFamily, DoubleFontSize1, PFont.Style)
        If strStar = "☆" Then
            ' The shift equals the marker's font size, applied in the Graphics' coordinate units.
            ' A 9-point font moves X right by 4.
            PrintXY.X = PrintXY.X + DoubleFontSize1 / 2.25F
        End If
        ' strStar is ByRef, so this clears the caller's variable and the same marker cannot be
        ' drawn twice by accident.
        strStar = ""
    End Sub

    Public Structure tblSY01
        Dim intSNO As Integer
        Dim strSY01 As String
    End Structure

    Public Sub subPrintInit()
        ' Array assignment copies only the reference. Each WK* name and its gintPrnOpt* source
        ' therefore share one array, and changes through either are seen by both.
        WKintPrnOptRoom = gintPrnOptRoom '３教室０クラス
        WKintPrnOptClass = gintPrnOptClass  '２クラス１教師
        WKintPrnOptLesson = gintPrnOptLesson '１教科 
        WKintPrnOptTeach = gintPrnOptTeach '１生徒も選択
    End Sub

    'イメージカラーメモリーへ格納　////////////////////////////////////////////   start
    Public Function fstrRGBbColor(ByRef Incolor As Integer) As String
        Dim strLTrim As String
        Dim strBColor As String, strBColor1 As String
        Dim strBColorB As String
        Dim strBColorR As String, strBColorG As String

        ' Builds a quoted "#xxxxxx" colour string. The three byte pairs of the six-digit hex value
        ' are written in reverse order.
        strBColor = """"
        strBColorB = "#"
        ' Pads Hex(Incolor) to at least six digits, then keeps the rightmost six. Shorter values
        ' gain leading zeros; any higher digits are dropped.
        strLTrim = "000000" & Hex(Incolor)
        strLTrim = Right(strLTrim, 6)
        ' Example: Incolor = 255 gives Hex "FF", padded to "0000FF". Chars 5–6 are "FF", chars 3–4
        ' are "00" and chars 1–2 are "00", so the result is "#FF0000" in quotes.
        strBColorG = Mid(strLTrim, 5, 2)
        strBColorR = Mid(strLTrim, 3, 2)
        strBColor1 = Left(strLTrim, 2)

        strBColor = strBColor & strBColorB & strBColorG & strBColorR & strBColor1 & """"
        Return strBColor
    End Function
    'イメージカラーメモリーへ格納　////////////////////////////////////////////   end

    Public Function fintLjikanT(ByRef InNK As Define2.tblINDH2020, ByRef cntT As Integer) As Integer
        ' Returns 0 when InNK.intNum(0) is 0. Otherwise it finds a Lesson index and returns 1 when
        ' that Lesson's intNOCount is 0, or 2 when it is not.
        Dim tmpLNum As Integer
        Dim tmpKNum As Integer
        Dim intLASTno2 As Integer
        Dim intnoLNO As Integer
        Dim tmpsenCNT As Integer
        fintLjikanT = 0
        If InNK.intNum(0) = 0 Then


        Else
            ' Option codes above 29 take the Sentaku path: CRLT entries 1 to intCRLTMAX are
            ' searched for the first one whose intT equals cntT. Lower codes read the single
            ' CRLT(0) entry of JUGYO.
            If InNK.intHOPT(1) > 29 Then
                tmpLNum = InNK.intNum(1)
                tmpKNum = InNK.intKnum(1)
                intLASTno2 = Sentaku(tmpLNum).intCRLTMAX
                ' If no entry matches cntT, intnoLNO keeps its default 0, so Lesson(0) decides the
                ' result.
                For tmpsenCNT = 1 To intLASTno2
                    If Sentaku(tmpLNum).CRLT(tmpsenCNT).intT = cntT Then
                        intnoLNO = Sentaku(tmpLNum).CRLT(tmpsenCNT).intL
                        Exit For
                    End If
                Next
            Else
                tmpLNum = InNK.intNum(1)
                intnoLNO = JUGYO(tmpLNum).CRLT(0).intL
            End If
            If Lesson(intnoLNO).intNOCount = 0 Then
                fintLjikanT = 1 '未記入の場合
            Else
                fintLjikanT = 2 '記入が場合
            End If
        End If
    End Function


    ''' <summary>
    ''' Returns the Class_Renamed name linked to the cell's JUGYO entry. Case 0 uses strName, 1 uses
    ''' strName1 and 2 uses strName2. Any other gintprnRYAKU value, or any exception in the lookup,
    ''' leaves the empty string.
    ''' </summary>
    Public Function fstrJC(ByRef InNK As Define2.tblINDH2020) As String
        Dim strTMP As String
        Try
            fstrJC = ""
            strTMP = ""
            Select Case gintprnRYAKU
                Case 0
                    fstrJC = sPH & fstrMoji(Class_Renamed(JUGYO(InNK.intNum(1)).CRLT(0).intC).strName, intLetters, 1)
                    strTMP = Trim(Class_Renamed(JUGYO(InNK.intNum(1)).CRLT(0).intC).strName)
                Case 1
                    fstrJC = sPH & fstrMoji(Class_Renamed(JUGYO(InNK.intNum(1)).CRLT(0).intC).strName1, intLetters, 1)
                    strTMP = Trim(Class_Renamed(JUGYO(InNK.intNum(1)).CRLT(0).intC).strName1)
                Case 2
                    fstrJC = sPH & fstrMoji(Class_Renamed(JUGYO(InNK.intNum(1)).CRLT(0).intC).strName2, intLetters, 1)
                    strTMP = Trim(Class_Renamed(JUGYO(InNK.intNum(1)).CRLT(0).intC).strName2)
            End Select
            ' Equality with sPH means fstrMoji contributed nothing, so the lone prefix is replaced
            ' by an empty string.
            If fstrJC = sPH Then
                fstrJC = ""
            End If

        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Same pattern as fstrJC, but reads the Room entry indexed by CRLT(0).intR. An exception is
    ''' swallowed and returns the empty string set at the start.
    ''' </summary>
    Public Function fstrJR(ByRef InNK As Define2.tblINDH2020) As String
        Dim strTMP As String
        Try
            fstrJR = ""
            strTMP = ""
            Select Case gintprnRYAKU
                Case 0
                    fstrJR = sPH & fstrMoji(Room(JUGYO(InNK.intNum(1)).CRLT(0).intR).strName, intLetters, 1)
                    strTMP = Trim(Room(JUGYO(InNK.intNum(1)).CRLT(0).intR).strName)
                Case 1
                    fstrJR = sPH & fstrMoji(Room(JUGYO(InNK.intNum(1)).CRLT(0).intR).strName1, intLetters, 1)
                    strTMP = Trim(Room(JUGYO(InNK.intNum(1)).CRLT(0).intR).strName1)
                Case 2
                    fstrJR = sPH & fstrMoji(Room(JUGYO(InNK.intNum(1)).CRLT(0).intR).strName2, intLetters, 1)
                    strTMP = Trim(Room(JUGYO(InNK.intNum(1)).CRLT(0).intR).strName2)

            End Select
            If fstrJR = sPH Then
                fstrJR = ""
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Same pattern, reading the Lesson entry indexed by CRLT(0).intL. Name variants 0, 1 and 2 map
    ''' to strName, strName1 and strName2.
    ''' </summary>
    Public Function fstrJL(ByRef InNK As Define2.tblINDH2020) As String
        Dim strTMP As String
        Try
            fstrJL = ""
            strTMP = ""
            Select Case gintprnRYAKU
                Case 0
                    fstrJL = sPH & fstrMoji(Lesson(JUGYO(InNK.intNum(1)).CRLT(0).intL).strName, intLetters, 1)
                    strTMP = Trim(Lesson(JUGYO(InNK.intNum(1)).CRLT(0).intL).strName)
                Case 1
                    fstrJL = sPH & fstrMoji(Lesson(JUGYO(InNK.intNum(1)).CRLT(0).intL).strName1, intLetters, 1)
                    strTMP = Trim(Lesson(JUGYO(InNK.intNum(1)).CRLT(0).intL).strName1)
                Case 2
                    fstrJL = sPH & fstrMoji(Lesson(JUGYO(InNK.intNum(1)).CRLT(0).intL).strName2, intLetters, 1)
                    strTMP = Trim(Lesson(JUGYO(InNK.intNum(1)).CRLT(0).intL).strName2)
            End Select
            If fstrJL = sPH Then
                fstrJL = ""
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Same pattern, reading the Teach entry indexed by CRLT(0).intT. Other gintprnRYAKU values
    ''' return an empty string.
    ''' </summary>
    Public Function fstrJT(ByRef InNK As Define2.tblINDH2020) As String
        Dim strTMP As String
        Try
            fstrJT = ""
            strTMP = ""
            Select Case gintprnRYAKU
                Case 0
                    fstrJT = sPH & fstrMoji(Teach(JUGYO(InNK.intNum(1)).CRLT(0).intT).strName, intLetters, 1)
                    strTMP = Trim(Teach(JUGYO(InNK.intNum(1)).CRLT(0).intT).strName)
                Case 1
                    fstrJT = sPH & fstrMoji(Teach(JUGYO(InNK.intNum(1)).CRLT(0).intT).strName1, intLetters, 1)
                    strTMP = Trim(Teach(JUGYO(InNK.intNum(1)).CRLT(0).intT).strName1)
                Case 2
                    fstrJT = sPH & fstrMoji(Teach(JUGYO(InNK.intNum(1)).CRLT(0).intT).strName2, intLetters, 1)
                    strTMP = Trim(Teach(JUGYO(InNK.intNum(1)).CRLT(0).intT).strName2)
            End Select
            If fstrJT = sPH Then
                fstrJT = ""
            End If

        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Uses the JUGYO entry's own strName for all three gintprnRYAKU values. Any value outside 0–2
    ''' returns an empty string.
    ''' </summary>
    Public Function fstrJJ(ByRef InNK As Define2.tblINDH2020) As String
        Dim strTMP As String
        Try
            fstrJJ = ""
            strTMP = ""
            Select Case gintprnRYAKU
                Case 0, 1, 2
                    fstrJJ = sPH & fstrMoji(JUGYO(InNK.intNum(1)).strName, intLetters, 1)
                    strTMP = Trim(JUGYO(InNK.intNum(1)).strName)
            End Select
            If fstrJJ = sPH Then
                fstrJJ = ""
            End If

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds the cell text through fstrSenCSV, passing the record's intNum(1) and intKnum(1), a
    ''' fixed 3, and the caller's cntFLG and cntT. Unlike the fstrJ* functions it has no exception
    ''' handler, so lookup errors reach the caller.
    ''' </summary>
    Public Function fstrSC(ByRef InNK As Define2.tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
        Dim strTMP As String
        Dim strTMP2 As String '選択科目２つ目から文字列 　
        Dim tmpLNum As Integer
        Dim tmpKNum As Integer

        tmpLNum = InNK.intNum(1)
        tmpKNum = InNK.intKnum(1)


        Dim strPRIOD As String

        fstrSC = sPH
        strTMP = ""
        strTMP2 = ""
        strPRIOD = ""


        fstrSC = fstrSC & fstrSenCSV(tmpLNum, 3, tmpKNum, cntFLG, cntT)


        ' Only the sPH prefix remains when fstrSenCSV returned nothing, and that case becomes an
        ' empty string.
        If fstrSC = sPH Then
            fstrSC = ""
        End If

    End Function

End Module

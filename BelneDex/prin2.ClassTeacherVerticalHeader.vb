' Prints one page of a weekly class-and-teacher lesson list, and compares two timetable inputs
' slot by slot. prnCTKekaRanTM works out how many lines each slot needs and how many entries fall
' on the current page, and passes these sizes to SenDraw4T. It then draws the title, the page
' number, the total label and the day/period labels, placing each one relative to the shared
' origin kaishiSNG. It shrinks the shared PFont for the header and restores its saved size
' afterwards.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Module prin2
#Region "クラス科目別週間授業"

	Private Sub prnCTKekaRanTM(ByRef PPEV As PrintPageEventArgs, ByRef Youbi As Integer, ByRef iNum As Integer, ByRef jnum As Integer)

        Dim PGR As Graphics = PPEV.Graphics

		Dim i, j As Integer
		Dim k As Integer
		Dim KSS As Integer
		Dim intObi As Integer

		Dim intPageSuu As Integer 'ページ数
		Dim SNum As Integer 'ページあたりの生徒数
		Dim gakKSuu As Integer
		Dim gakKCCCC As Integer

		'１行印刷する科目名の数(クラス）
		gakKSuu = 0
		gakKCCCC = 0
		' CShort(True) is -1, so subtracting it counts the flags above zero among indices 1 to 4.
		' j becomes the larger of the two counts and sets the number of text lines in each slot
		' row.
		For KSS = 1 To 4 Step 1
			gakKSuu -= CShort(gintCPflg(KSS) > 0)
			gakKCCCC -= CShort(gintTPflg(KSS) > 0)
		Next

		j = gakKSuu
		If gakKCCCC > j Then j = gakKCCCC

		'ページ数
		intPageSuu = CInt(Int((iNum + jnum) / gintPageTeaSu) - CShort(((iNum + jnum) Mod gintPageTeaSu) > 0))
		If gintPageTeaSu <= iNum + jnum Then
			' A page number that is a multiple of the page count is treated as the last page and
			' gets only the remainder. For 25 entries on 3 pages, page 3 gets 5. An exact fit
			' falls back to a full page.
			If gintPrintPage Mod intPageSuu = 0 Then

				'最終ページの生徒数
				SNum = (iNum + jnum) Mod gintPageTeaSu
				If SNum = 0 Then SNum = gintPageTeaSu
			Else
				SNum = gintPageTeaSu
			End If
		Else
			SNum = iNum + jnum
		End If


		' Each slot row is gintzahyoY * j + 2 high, which is the same height used below to place
		' the labels.
		SenDraw4T(PPEV, kaishiSNG.Width, kaishiSNG.Height + gintzahyoY * 2, Define.gintHour, gintzahyoX * gintLetters + 2 + 0, gintzahyoY * j + 2 + 0, gintPageYobiSu, SNum)

		'タイトル印字
		PrintXY.X = gintzahyoX * 2
		PrintXY.Y = 0

		PrintXY += kaishiSNG
		gBakFontSize = PFont.Size
        ' Shrinks the font by 20% per pass until the title length plus 12 character widths fits
        ' within 80% of the page width.
        Do While PFont.Size * (Len(gstrTitles) + 12) * 1 > PPEV.PageBounds.Width * 0.8
			PFont = New Font(PFont.FontFamily, PFont.Size * 0.8F, PFont.Style)
		Loop

		gHEADFontSize = PFont.Size
		If gintNNoPage = 0 Then
			PGR.DrawString("＜クラスと先生の授業一覧＞" & "    " & gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
		ElseIf gintNNoPage <> 0 And gintNNoPageN <> 0 Then
			PGR.DrawString(gstrTitles, PFont, PBrush, PrintXY.X, PrintXY.Y)
		End If

		'ページ数印字
		PrintXY.X = ((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2) / 5) * 4 + gintRPriterYokoyo / 0.254 * 2
		PrintXY.Y = 0
		PrintXY += kaishiSNG
		If gintPrinter Then
			If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then PGR.DrawString(CStr(gintPrintPage) + "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
		Else
			If gintNNoPage = 0 Or (gintNNoPage <> 0 And gintNNoPageP <> 0) Then PGR.DrawString(CStr(gintPrintPage) + "ページ", PFont, PBrush, PrintXY.X, PrintXY.Y)
		End If

        PFont = New Font(PFont.FontFamily, gBakFontSize, PFont.Style)

		' CShort(j > 2) is -1, so the offset is gintzahyoY * (j - 1) when j is 3 or more,
		' gintzahyoY * 2 when j is 2, and gintzahyoY * (j + 1) when j is 1 or less.
		If j > 1 Then
			PrintXY.Y = (gintPageYobiSu * Define.gintHour + 1) * (gintzahyoY * j + 2) + gintzahyoY * (j + CShort(j > 2)) + 2 + 1
		Else
			PrintXY.Y = (gintPageYobiSu * Define.gintHour + 1) * (gintzahyoY * j + 2) + gintzahyoY * j + 2 + gintzahyoY + 1
		End If

		PrintXY.X = 2
		'科目別週間授業数

		PrintXY += kaishiSNG
		PGR.DrawString(" 計", PFont, PBrush, PrintXY.X, PrintXY.Y)

		For k = 1 To gintPageYobiSu
			' Stops once the page runs past the last day, so a final page covering fewer days
			' leaves its later rows blank.
			If k + Youbi - 1 > Define.gintDay Then Return
			For i = 1 To Define.gintHour
				' The offset counts every period of the earlier days on this page plus i periods
				' of the current day, each one slot row high, below the header.
				PrintXY.Y = (k - 1) * Define.gintHour * (gintzahyoY * j + 2) + i * (gintzahyoY * j + 2) + gintzahyoY * 2 + 1
				'任意のプリンター時の対応
				If gintOBIFLG > 0 Then

					'帯のプリント
					intObi = gintobiNum(Youbi + k - 1, i)
					If intObi > 0 Then
						PrintXY.X = 1 + PFont.Size * gintLetters * 7
						PrintXY += kaishiSNG
						PGR.DrawString(CStr(intObi), PFont, PBrush, PrintXY.X, PrintXY.Y)
					End If

				Else
					' With several lines per row, the day and the period go on separate lines.
					' With one line they are joined, and the day text gets one letter fewer.
					If j > 1 Then
						PrintXY.X = 1
						PrintXY += kaishiSNG
						PGR.DrawString(fstrMoji(gstrDay(k + Youbi - 1), gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
						PrintXY.X = 1 + PFont.Size * gintLetters
						PrintXY.Y = (k - 1) * Define.gintHour * (gintzahyoY * j + 2) + i * (gintzahyoY * j + 2) + gintzahyoY * 3 + 1
						PrintXY += kaishiSNG
						PGR.DrawString(Trim(gstrHour(i)), PFont, PBrush, PrintXY.X, PrintXY.Y)
					Else
						PrintXY.X = 1
						PrintXY += kaishiSNG
						PGR.DrawString(fstrMoji(gstrDay(k + Youbi - 1), gintLetters - 1, 1) + Trim(gstrHour(i)), PFont, PBrush, PrintXY.X, PrintXY.Y)
					End If
				End If
			Next i
		Next k


    End Sub
    ''' <summary>２つの入力の比較、コマの数が異なる:返り値=1、科目が異なる:返り値=3、オプションが異なる:返り値=4
    ''' </summary>
    ''' <param name="Intbl1">入力データ１</param>
    ''' <param name="Hntbl1">入力データ２</param>
    ''' <returns>同じならば返り値=0</returns>
    Public Function fintCMPInHn(ByRef Intbl1 As TblIN2020, ByRef Hntbl1 As TblIN2020) As Integer
        Dim CMP As Integer = 0
        Dim i, j, k As Integer

        For k = 1 To gintDay
            For i = 1 To gintHour
                ' The counts are held at intNum(0). Checking them first keeps the entry loop,
                ' which is bounded by the first table's count, within both tables.
                If Intbl1.DDHH(k)(i).intNum(0) > Hntbl1.DDHH(k)(i).intNum(0) Then
                    CMP = 1
                    GoTo RETURN1
                End If
                If Intbl1.DDHH(k)(i).intNum(0) < Hntbl1.DDHH(k)(i).intNum(0) Then
                    CMP = 1
                    GoTo RETURN1
                End If
                ' The first difference in day-then-period order decides the result, and a subject
                ' is checked before its option.
                For j = 1 To Intbl1.DDHH(k)(i).intNum(0)
                    If Intbl1.DDHH(k)(i).intNum(j) <> Hntbl1.DDHH(k)(i).intNum(j) Then
                        CMP = 3
                        GoTo RETURN1
                    Else
                        If Intbl1.DDHH(k)(i).intHOPT(j) <> Hntbl1.DDHH(k)(i).intHOPT(j) Then
                            ' Options that differ by exactly 10 count as equal unless both lie in
                            ' 1 to 39. For example, 5 vs 15 returns 4, while 35 vs 45 passes.
                            If Math.Abs(Intbl1.DDHH(k)(i).intHOPT(j) - Hntbl1.DDHH(k)(i).intHOPT(j)) <> 10 Then
                                CMP = 4
                                GoTo RETURN1
                            ElseIf Intbl1.DDHH(k)(i).intHOPT(j) >= 1 And _
                                Intbl1.DDHH(k)(i).intHOPT(j) < 40 And _
                                Hntbl1.DDHH(k)(i).intHOPT(j) >= 1 And _
                                Hntbl1.DDHH(k)(i).intHOPT(j) < 40 Then
                                CMP = 4
                                GoTo RETURN1
                            End If
                        End If
                    End If
                Next j
            Next i
        Next k
RETURN1:
        fintCMPInHn = CMP
    End Function

    ''' <summary>２つの入力のDDHH限目の比較、コマの数が異なる:返り値=1、科目が異なる:返り値=3、オプションが異なる:返り値=4
    ''' </summary>
    ''' <param name="Intbl1">入力データ１</param>
    ''' <param name="Hntbl1">入力データ２</param>
    ''' <param name="DD">曜日</param>
    ''' <param name="HH">時限</param>
    ''' <returns>同じならば返り値=0</returns>
    Public Function fintCMPInHnDDHH(ByRef Intbl1 As TblIN2020, ByRef Hntbl1 As TblIN2020, ByRef DD As Integer, ByRef HH As Integer) As Integer
        Dim CMP As Integer = 0
        Dim j As Integer


        ' Applies the same rules as fintCMPInHn to the single slot DD, HH, which it only reads.
        If Intbl1.DDHH(DD)(HH).intNum(0) > Hntbl1.DDHH(DD)(HH).intNum(0) Then
            CMP = 1
            GoTo RETURN1
        End If
        If Intbl1.DDHH(DD)(HH).intNum(0) < Hntbl1.DDHH(DD)(HH).intNum(0) Then
            CMP = 1
            GoTo RETURN1
        End If
        For j = 1 To Intbl1.DDHH(DD)(HH).intNum(0)
            If Intbl1.DDHH(DD)(HH).intNum(j) <> Hntbl1.DDHH(DD)(HH).intNum(j) Then
                CMP = 3
                GoTo RETURN1
            Else
                If Intbl1.DDHH(DD)(HH).intHOPT(j) <> Hntbl1.DDHH(DD)(HH).intHOPT(j) Then
                    If Math.Abs(Intbl1.DDHH(DD)(HH).intHOPT(j) - Hntbl1.DDHH(DD)(HH).intHOPT(j)) <> 10 Then
                        CMP = 4
                        GoTo RETURN1
                    ElseIf Intbl1.DDHH(DD)(HH).intHOPT(j) >= 1 And _
                        Intbl1.DDHH(DD)(HH).intHOPT(j) < 40 And _
                        Hntbl1.DDHH(DD)(HH).intHOPT(j) >= 1 And _
                        Hntbl1.DDHH(DD)(HH).intHOPT(j) < 40 Then
                        CMP = 4
                        GoTo RETURN1
                    End If
                End If
            End If
        Next j

RETURN1:
        fintCMPInHnDDHH = CMP
    End Function

#End Region

End Module

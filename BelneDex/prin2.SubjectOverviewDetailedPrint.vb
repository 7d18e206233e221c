' Prints a lesson-by-period grid: each row is a lesson entry from WKPrnTable and the columns are
' day blocks, each with gintHour period cells. Days are split into groups that fit the page width,
' and each group is printed across as many pages as the rows need. Each row starts with the lesson
' name and, optionally, its room, both printed by this method. For each cell, sPLSNJCRLT fills
' tblCRLT, and up to four lines (teacher, class, room, name) are drawn in the order set by
' gintLPflg. A failed page start, the end of the page range or a user cancel jumps to prnEnd,
' which prints the optional comment and calls sEndDOC.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module prin2
	
	Public Sub prnLsnKekaRanA(ByRef PPEV As System.Drawing.Printing.PrintPageEventArgs, ByRef ViewPage As Integer)
		Dim pb, ActLessonCnt As Integer
		Dim tmpCLRSTR As String
		Dim str As String
		Dim tblCRLT As tblCRLTStar
		
		Dim prnA As Single
		
		'印刷行数
		Dim intKeka As Integer
		Dim PrnZyu1 As Integer
		Dim I As Integer
		Dim iten, stj As Integer
		Dim oldiw As Integer
		Dim Go As Integer
		Dim Line As Integer
		
		Dim tN As Integer
		Dim bik As Integer
		Dim prnFL As Integer
		Dim iFont As Integer
		Dim PrnRow2 As Integer
		Dim PrnRows As Integer
		Dim sBC As Integer
		Dim intLine As Integer
		Dim intKoma As Integer
		
		On Error GoTo prnLsnKekaRanAerr
		
		Dim prnGAISEN As System.Drawing.Graphics
		prnGAISEN = PPEV.Graphics
		
		sPLSNJCount(WKintPrnOptLesson)
		gintPrintPage = 1
		
		' Line ends up as the count of positive gintLPflg slots, which is the number of text lines
		' in each cell. CShort(True) is -1, so subtracting it adds one; for example, flags 1,2,0,3
		' give Line = 3.
		Line = 0
		For I = 1 To 4
			Line = Line - CShort(gintLPflg(I) > 0)
		Next
		
		' Element 0 of WKPrnTable holds the number of entries, and the entries themselves are at 1
		' to iNum.
		oldiw = basLogging.WKPrnTable(0).iNum
		
		If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
			Call PrnItiranSize(oldiw, Line, PPEV)
		Else
			gintIFontSize = gintRFontSize
		End If
		
		' When prnInit returns nonzero, the font is only rebuilt at its current size and nothing
		' is drawn.
		If prnInit(PPEV) <> 0 Then
			prnA = PFont.Size
			PFont = New System.Drawing.Font(PFont.FontFamily, prnA, PFont.Style)
		Else
			prnA = PFont.Size
			
			If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
				' Usable width is the page width minus both side margins and one label column,
				' divided by the cell width plus 2, then by the periods per day.
				gintPageYobiSu = VB.Int((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2 - (gintzahyoX * gintLetters)) / ((gintzahyoX * gintLetters) + 2) / gintHour + 0.001)
			Else
				' Int floors, as above. For example, 3.51 day blocks gives 3. The 0.001 lifts
				' results that fall just short of a whole number.
				gintPageYobiSu = VB.Int((PPEV.PageBounds.Width - gintRPriterYokoyo / 0.254 * 2 - (gintzahyoX * gintLetters)) / ((gintzahyoX * gintLetters) + 2) / gintHour + 0.001)
			End If
			
			
			If gintPageYobiSu = 0 Then gintPageYobiSu = 1
			
			If gintPageSizeFlg = 1 Or gintWidthSizeFlg = 1 Then
				' Usable height is the page height minus both margins and three header rows,
				' divided by the row height (gintzahyoY * Line + 2), minus 1. In this branch CInt
				' rounds where the other branch floors, so 4.6 gives 4 here but 3 there.
				gintPageClsSu = CInt(((PPEV.PageBounds.Height - gintRPriterTateyo / 0.254 * 2 - (gintzahyoY * 3) - 1) / ((gintzahyoY * Line) + 2))) - 1
			Else
				gintPageClsSu = VB.Int(((PPEV.PageBounds.Height - gintRPriterTateyo / 0.254 * 2 - (gintzahyoY * 3) - 1) / ((gintzahyoY * Line) + 2))) - 1
			End If
			
			' A zero result is raised to 1 so that at least one row prints per page.
			If gintPageClsSu = 0 Then gintPageClsSu = 1
			
			
			PrnZyu1 = 0
			bik = 0
			str = ""
			
			' The outer loop advances one page-width group of days at a time. For example, with
			' gintDay = 5 and 2 days per page, tN takes the values 1, 3 and 5.
			For tN = 1 To gintDay Step gintPageYobiSu
				
				intKeka = 0
				
				For stj = 1 To basLogging.WKPrnTable(0).iNum
					iten = basLogging.WKPrnTable(stj).iNum
					intKeka = intKeka + 1
					
					' bik marks that the first page has started; that page needs no NewPage call,
					' only the header drawn with day 1.
					If bik = 1 Then
						' A new page is needed when the rows overflow the page or when a new day
						' group begins; PrnZyu1 is set to 1 after each group ends.
						If gintPageClsSu < intKeka Or PrnZyu1 = 1 Then
							
							NewP = NewPage(PPEV, prnGAISEN)
							If NewP = False And gintPrinter = True Then
								If gintPrintRange = System.Drawing.Printing.PrintRange.SomePages Then
									If gintPrintPage > gintPrintToPage Then GoTo prnEnd
								End If
							ElseIf NewP = False And gintPrinter = False Then 
								If gintPrintPage = gintMAXPage Then
									GoTo prnEnd
								Else
									Exit Sub
								End If
							End If
							Go = prnInit(PPEV)
							' Rebuilds the font from gintIFontSize scaled by PMRacio, using the
							' same 1.333 divisor that is applied to the pen offset below.
							PFont = New System.Drawing.Font(PFont.FontFamily, gintIFontSize * PMRacio / 1.333F, PFont.Style)
							PrintXY.X = 0
							PrintXY.Y = 0
							PrnZyu1 = 0
							' The row counter restarts at 1 so the first entry on the new page
							' sits directly under the header.
							intKeka = 1
							Call SubHutoAll(stj)
							Call prnLsnKekaRanM(PPEV, tN, basLogging.WKPrnTable(0).iNum)
							
						End If
					Else
						bik = 1
						Call SubHutoAll(stj)
						Call prnLsnKekaRanM(PPEV, 1, basLogging.WKPrnTable(0).iNum)
					End If
					
					
					' The row label is drawn on the first row of a page or when the entry's iCNT
					' is 1.
					If intKeka = 1 Or basLogging.WKPrnTable(stj).iCNT = 1 Then
						
						PrintXY.X = PPen.Width * 1.1F
						prnA = PFont.Size
						
						Select Case gintprnRYAKUM
							
							Case 0
								str = Trim(Lesson(iten).strName)
								
							Case 1
								str = Trim(Lesson(iten).strName1)
								
							Case 2
								str = Trim(Lesson(iten).strName2)
								
						End Select
						' A name longer than gintLetters shrinks the font in proportion; for
						' example, 6 characters with 4 letters at size 9 gives size 6. The size is
						' restored afterwards from prnA.
						If gintLetters < Len(str) Then
							PFont = New System.Drawing.Font(PFont.FontFamily, CSng(PFont.Size * gintLetters / Len(str)), PFont.Style)
						End If
						PrintXY.Y = intKeka * ((gintzahyoY * Line) + 2) + PPen.Width * 1.1F + gintzahyoY * 2
						PrintXY = PrintXY + kaishiSNG
						prnGAISEN.DrawString(str, PFont, PBrush, PrintXY.X, PrintXY.Y)
						PFont = New System.Drawing.Font(PFont.FontFamily, prnA, PFont.Style)
						
						' The room name goes on the second line of the label and is shrunk the
						' same way if it is too long.
						If Line > 1 Then
							PrintXY.X = 1
							PrintXY.Y = intKeka * ((gintzahyoY * Line) + 2) + (gintzahyoY * 3) + 1 - (CSng(PFont.Size) - prnA) * 1 + gintzahyoY * 2
							PrintXY = PrintXY + kaishiSNG
							If gintLetters < Len(Trim(Room(Lesson(iten).intRoom).strName)) Then
								PFont = New System.Drawing.Font(PFont.FontFamily, CSng(prnA * gintLetters / Len(Trim(Room(Lesson(iten).intRoom).strName))), PFont.Style)
							End If
							prnGAISEN.DrawString(Trim(Room(Lesson(iten).intRoom).strName), PFont, PBrush, PrintXY.X, PrintXY.Y)
						End If
						
						PFont = New System.Drawing.Font(PFont.FontFamily, prnA, PFont.Style)
						
					End If
					
					PrnRow2 = 0
					
					For PrnRows = tN To (tN + gintPageYobiSu - 1)
						
						prnFL = PrnRows
						
						' The last group can be partial; with 5 days and 2 per page, the third
						' group stops after day 5.
						If prnFL > gintDay Then Exit For
						PrnRow2 = PrnRow2 + 1
						For sBC = 1 To gintHour
							intKoma = (prnFL - 1) * 8 + sBC
							'tmpCLRSTR（エディット情報）読み込み
							Call sPLSNJCRLT(prnFL, sBC, basLogging.WKPrnTable(stj), tblCRLT)
							tmpCLRSTR = tblCRLT.KakuFLG
							iFont = sItteModosiTZN(ActLessonCnt + 1, pb, 0, prnFL, sBC, False, 0)
							
							
							Call FontBI(CShort(iFont))
							
							For intLine = 1 To Line
								
								If gintLPflg(1) = intLine Then
									
									' X skips PrnRow2 - 1 earlier day blocks, each gintPrnHmax
									' cells wide, then moves sBC cells across; cell 0 is the label
									' column. Y is the row offset plus one gintzahyoY for each
									' earlier text line, plus two header rows.
									PrintXY.X = ((PrnRow2 - 1) * ((gintzahyoX * gintLetters) + 2) * gintPrnHmax) + (((gintzahyoX * gintLetters) + 2) * sBC) + PPen.Width
									PrintXY.Y = intKeka * ((gintzahyoY * Line) + 2) + (gintzahyoY * (intLine - 1)) + (PPen.Width / 1.333F) + (gintzahyoY * 2)
									PrintXY = PrintXY + kaishiSNG
									Call subPrnStar(prnGAISEN, tmpCLRSTR)
									Call prnTColorSet(prnGAISEN, tblCRLT.intT)
									
									Select Case gintprnRYAKU
										
										Case 0
											prnGAISEN.DrawString(fstrMoji(Teach(tblCRLT.intT).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
										Case 1
											prnGAISEN.DrawString(fstrMoji(Teach(tblCRLT.intT).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
										Case 2
											prnGAISEN.DrawString(fstrMoji(Teach(tblCRLT.intT).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
									End Select
								End If
								
								If gintLPflg(2) = intLine Then
									
									PrintXY.X = ((PrnRow2 - 1) * ((gintzahyoX * gintLetters) + 2) * gintPrnHmax) + (((gintzahyoX * gintLetters) + 2) * sBC) + PPen.Width
									PrintXY.Y = intKeka * ((gintzahyoY * Line) + 2) + (gintzahyoY * (intLine - 1)) + (PPen.Width / 1.333F) + (gintzahyoY * 2)
									PrintXY = PrintXY + kaishiSNG
									Call subPrnStar(prnGAISEN, tmpCLRSTR)
									Call prnCColorSet(prnGAISEN, tblCRLT.intC)
									
									Select Case gintprnRYAKU
										
										Case 0
											prnGAISEN.DrawString(fstrMoji(Class_Renamed(tblCRLT.intC).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
										Case 1
											prnGAISEN.DrawString(fstrMoji(Class_Renamed(tblCRLT.intC).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
										Case 2
											prnGAISEN.DrawString(fstrMoji(Class_Renamed(tblCRLT.intC).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
									End Select
								End If
								
								If gintLPflg(4) = intLine Then
									
									PrintXY.X = ((PrnRow2 - 1) * ((gintzahyoX * gintLetters) + 2) * gintPrnHmax) + (((gintzahyoX * gintLetters) + 2) * sBC) + PPen.Width
									PrintXY.Y = intKeka * ((gintzahyoY * Line) + 2) + (gintzahyoY * (intLine - 1)) + (PPen.Width / 1.333F) + (gintzahyoY * 2)
									PrintXY = PrintXY + kaishiSNG
									Call subPrnStar(prnGAISEN, tmpCLRSTR)
									Call prnRColorSet(prnGAISEN, tblCRLT.intR)
									
									Select Case gintprnRYAKU
										
										Case 0
											prnGAISEN.DrawString(fstrMoji(Room(tblCRLT.intR).strName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
										Case 1
											prnGAISEN.DrawString(fstrMoji(Room(tblCRLT.intR).strName1, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
										Case 2
											prnGAISEN.DrawString(fstrMoji(Room(tblCRLT.intR).strName2, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
									End Select
								End If
								
								If gintLPflg(3) = intLine Then
									
									
									PrintXY.X = ((PrnRow2 - 1) * ((gintzahyoX * gintLetters) + 2) * gintPrnHmax) + (((gintzahyoX * gintLetters) + 2) * sBC) + PPen.Width
									PrintXY.Y = intKeka * ((gintzahyoY * Line) + 2) + (gintzahyoY * (intLine - 1)) + (PPen.Width / 1.333F) + (gintzahyoY * 2)
									PrintXY = PrintXY + kaishiSNG
									Call subPrnStar(prnGAISEN, tmpCLRSTR)
									Call prnJColorSet(prnGAISEN, tblCRLT.intC, tblCRLT.intR, tblCRLT.intL, tblCRLT.intT)
									prnGAISEN.DrawString(fstrMoji(tblCRLT.sName, gintLetters, 1), PFont, PBrush, PrintXY.X, PrintXY.Y)
									
								End If
								
							Next 
							' Resets the style from the saved report settings: bit 1 of
							' gstrRFontBold gives bold and bit 2 of gstrRFontItalic gives italic.
							PFont = New System.Drawing.Font(PFont.FontFamily, PFont.SizeInPoints, CType(Math.Abs(1 And CInt(gstrRFontBold)) Or Math.Abs(2 And CInt(gstrRFontItalic)), System.Drawing.FontStyle))
						Next 
					Next 
					
				Next 
				
				PrnZyu1 = 1
			Next 
prnEnd: 
			
			
			If gintCMTFlg = 1 And gintKobetu = 0 Then
				' The comment text is placed relative to the last drawn Y position, so it follows
				' the final row printed.
				PrintXY.Y = PrintXY.Y - gintzahyoY / 2 + 1 + kaishiSNG.Height + (gintzahyoY * 2)
				PrintXY.X = kaishiSNG.Width
				prnGAISEN.DrawString(gstrCMT, PFont, System.Drawing.Brushes.Black, PrintXY.X, PrintXY.Y)
			End If
			
			
			'終了処理
			Call sEndDOC(PPEV)
			
			If gintPrinter = True Then
				MsgBox("印刷が終了しました", MsgBoxStyle.OkOnly, "印刷終了")
			End If
			
			Exit Sub
			
prnLsnKekaRanAerr: 
			
			' Retry runs the failing statement again; Cancel skips to prnEnd, so the comment and
			' sEndDOC still run.
			Select Case MsgBox(printErr, MsgBoxStyle.RetryCancel, "プリンタエラー")
				Case MsgBoxResult.Retry
					Resume 
				Case MsgBoxResult.Cancel
					GoTo prnEnd
			End Select
			
			Exit Sub
			
		End If
		
	End Sub
End Module

' Saves the program's HTML, CSV-output and print settings from module-level globals into per-user
' settings through SaveSetting. It also provides a helper that wraps text by display width and
' returns one chosen line. Both save routines only write, and they read the globals at the moment
' of the call, so the globals must already hold the values to keep. Section names get gstrCSVReg
' or gstrPrtReg appended, so each suffix value keeps its own set of keys. fstrMoji tells wide
' characters from narrow ones by their byte count under EncodeofSJis.
Option Strict Off
Option Explicit On
Partial Module prin
	
	''' <summary>
	''' Stores the HTML size and home values under the application name "belneDexT" and the fixed
	''' section "HTML", so there is one shared copy rather than one per suffix.
	''' </summary>
	Public Sub subSetHTMLReg()
		SaveSetting("belneDexT", "HTML", "Size", gstrHTMLSize)
		SaveSetting("belneDexT", "HTML", "home", gstrHTMLHome)
	End Sub
	
	''' <summary>
	''' Writes two independent groups, the CSV output settings and then the print settings. Numeric
	''' values are turned into text with CStr because SaveSetting stores strings.
	''' </summary>
	Public Sub subSetPrinterReg()
		' The section is "CSVOUT" followed by gstrCSVReg, so different suffix values keep separate
		' CSV configurations. Saved values are found only under these exact application, section
		' and key strings, so renaming a key leaves older values behind under the old name.
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "SetteiName", gstrCSVSettei)
		' Each flag array is saved for indexes 0 through 4 only, as one key per element; any other
		' element is not persisted.
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "TCFlg0", CStr(gintTCflg(0)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "TCFlg1", CStr(gintTCflg(1)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "TCFlg2", CStr(gintTCflg(2)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "TCFlg3", CStr(gintTCflg(3)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "TCFlg4", CStr(gintTCflg(4)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CCFlg0", CStr(gintCCflg(0)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CCFlg1", CStr(gintCCflg(1)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CCFlg2", CStr(gintCCflg(2)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CCFlg3", CStr(gintCCflg(3)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CCFlg4", CStr(gintCCflg(4)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "RCFlg0", CStr(gintRCflg(0)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "RCFlg1", CStr(gintRCflg(1)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "RCFlg2", CStr(gintRCflg(2)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "RCFlg3", CStr(gintRCflg(3)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "RCFlg4", CStr(gintRCflg(4)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "LCFlg0", CStr(gintLCflg(0)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "LCFlg1", CStr(gintLCflg(1)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "LCFlg2", CStr(gintLCflg(2)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "LCFlg3", CStr(gintLCflg(3)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "LCFlg4", CStr(gintLCflg(4)))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "Ryaku", CStr(gintCSVRYAKU))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "Senflg", CStr(gintCSVSenflg))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "SenClsflg", CStr(gintCSVSenClsflg))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "SenUchiflg", CStr(gintCSVSenUchiflg))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "SenMeiflg", CStr(gintCSVSenMeiflg))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "Tateflg", CStr(gintCSVTateFlg))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CSVALL", CStr(gintCSVALLFLG))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "Letters", CStr(gintCLetters))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "CSVKOME", CStr(gintCSVKome))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "FMOJIS", gstrFileMoji)
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "FMOJIFLG", CStr(gintFileMoji))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE", CStr(gintCSVDATE))
		' The date strings are saved for indexes 1 through 14 under the keys DATE01 to DATE14, and
		' index 0 of gstrCSVDATE is not written.
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE01", gstrCSVDATE(1))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE02", gstrCSVDATE(2))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE03", gstrCSVDATE(3))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE04", gstrCSVDATE(4))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE05", gstrCSVDATE(5))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE06", gstrCSVDATE(6))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE07", gstrCSVDATE(7))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE08", gstrCSVDATE(8))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE09", gstrCSVDATE(9))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE10", gstrCSVDATE(10))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE11", gstrCSVDATE(11))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE12", gstrCSVDATE(12))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE13", gstrCSVDATE(13))
		SaveSetting("belneDexT", "CSVOUT" & gstrCSVReg, "DATE14", gstrCSVDATE(14))
		
		' The print group uses the section "Print" followed by gstrPrtReg, separate from the CSV
		' section, so the two suffixes can select their slots independently.
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "SetteiName", gstrPrintSettei)
		' The device name is written only when it is non-empty, so an empty name leaves any
		' previously stored DevName in place.
		If gstrRDevName <> vbNullString AndAlso gstrRDevName <> "" Then
			SaveSetting("belneDexT", "Print" & gstrPrtReg, "DevName", CStr(gstrRDevName))
		End If
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "PaperSize", CStr(gintRPaperSize))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "Orientation", CStr(gintROrientation))
		' The key names here do not match the variable names: DevModeDS holds gintRPaperBin, and
		' YOffset and XOffset below hold gintRPriterTateyo and gintRPriterYokoyo.
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DevModeDS", CStr(gintRPaperBin))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "FontName", gstrRFontName)
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "FontSize", CStr(gintRFontSize))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "FontBold", CStr(gstrRFontBold))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "FontItalic", CStr(gstrRFontItalic))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "FontStrike", CStr(gstrRFontStrike))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "FontLine", CStr(gstrRFontLine))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "YOffset", CStr(gintRPriterTateyo))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "XOffset", CStr(gintRPriterYokoyo))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "TPFlg0", CStr(gintTPflg(0)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "TPFlg1", CStr(gintTPflg(1)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "TPFlg2", CStr(gintTPflg(2)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "TPFlg3", CStr(gintTPflg(3)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "TPFlg4", CStr(gintTPflg(4)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "CPFlg0", CStr(gintCPflg(0)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "CPFlg1", CStr(gintCPflg(1)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "CPFlg2", CStr(gintCPflg(2)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "CPFlg3", CStr(gintCPflg(3)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "CPFlg4", CStr(gintCPflg(4)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "RPFlg0", CStr(gintRPflg(0)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "RPFlg1", CStr(gintRPflg(1)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "RPFlg2", CStr(gintRPflg(2)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "RPFlg3", CStr(gintRPflg(3)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "RPFlg4", CStr(gintRPflg(4)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "LPFlg0", CStr(gintLPflg(0)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "LPFlg1", CStr(gintLPflg(1)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "LPFlg2", CStr(gintLPflg(2)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "LPFlg3", CStr(gintLPflg(3)))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "LPFlg4", CStr(gintLPflg(4)))
		
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "Ryaku", CStr(gintprnRYAKU))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "RyakuM", CStr(gintprnRYAKUM))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "Senflg", CStr(gintSenflg))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "SenClsflg", CStr(gintSenClsflg))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "SenMeiflg", CStr(gintSenMeiflg))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "Tateflg", CStr(gintTateFlg))
		
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "EView", CStr(gintPrintEView))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "EViewZ", CStr(gintPrintEViewZoom))
		' The zoom is a floating value, and CStr formats it using the current culture's decimal
		' separator.
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DBLZoom", CStr(gDblPrintVZoom))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnALL", CStr(gintPRNALLFLG))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "PRNStar", CStr(gintPRNStarFLG))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "Pagesizeflg", CStr(gintPageSizeFlg))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "Pagesizeflg2", CStr(gintPageSizeFlg2))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "NumPerPage", CStr(gintPrintSNPP))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "Widthsizeflg", CStr(gintWidthSizeFlg))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "CMTFlg", CStr(gintCMTFlg))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "CMTTEXT", gstrCMT)
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "KOBETU", CStr(gintKobetu))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "gintNNoPage", CStr(gintNNoPage))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "gintNNoPageN", CStr(gintNNoPageN))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "gintNNoPageP", CStr(gintNNoPageP))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "gintNNoPageT", CStr(gintNNoPageT))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "IttePrint", CStr(gintIttePrintFLG))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "Letters", CStr(gintLetters))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "gintPrintKei", CStr(gintPrintKei))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "gintPrintKeiMulti", CStr(gintPrintKeiMulti))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "gintPrintKeiN", CStr(gintPrintKeiN))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "gintPrintKeiL", CStr(gintPrintKeiL))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "Naname", CStr(gintPrintNaname))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE", CStr(gintPrintDATE))
		' As in the CSV group, the print date strings are saved for indexes 1 through 14 and index
		' 0 is skipped.
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE01", gstrPrintDATE(1))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE02", gstrPrintDATE(2))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE03", gstrPrintDATE(3))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE04", gstrPrintDATE(4))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE05", gstrPrintDATE(5))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE06", gstrPrintDATE(6))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE07", gstrPrintDATE(7))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE08", gstrPrintDATE(8))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE09", gstrPrintDATE(9))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE10", gstrPrintDATE(10))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE11", gstrPrintDATE(11))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE12", gstrPrintDATE(12))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE13", gstrPrintDATE(13))
		SaveSetting("belneDexT", "Print" & gstrPrtReg, "DATE14", gstrPrintDATE(14))
	End Sub
	
	Function fstrMoji(ByRef strSr As String, ByRef intLetters As Integer, Optional ByRef intLines As Integer = 1) As String
		Dim strsr2 As String
		Dim SRSTR As String
		Dim strMoji As String
		Dim i As Integer
		Dim dblCount As Single
		Dim intPage As Integer
		
		' The input is trimmed first, so leading and trailing spaces take no width.
		strsr2 = Trim(strSr)
		SRSTR = ""
		
		' An empty or all-space input returns an empty string at once.
		If strsr2 = "" Then Return SRSTR
		
		' dblCount is the width used so far on the current line, and intPage is the number of the
		' current line, starting at 1.
		dblCount = 0 : intPage = 1
		' A character is wide when its byte count under EncodeofSJis is twice its length; a wide
		' character always counts as 1 unit.
		For i = 1 To Len(strsr2)
			'１字切り出し
			strMoji = Mid(strsr2, i, 1)
			
			'-------------------------------
			'長さデータ作成
			'-------------------------------
			If EncodeofSJis.GetByteCount(strMoji) / 2 = strMoji.Length Then
				'全角
				If dblCount + 1 > intLetters Then
					' When a wide character would overflow the line, the loop stops without it if
					' this is the wanted line. Otherwise a new line begins, and this character is
					' then counted as its first unit.
					If intPage = intLines Then
						Exit For
					Else
						intPage = intPage + 1
						dblCount = 0
						SRSTR = ""
					End If
				End If
				dblCount = dblCount + 1
			Else
				'半角
				If Len(strsr2) > i Then
					' A narrow character counts 0.8 when the next character is also narrow and 1
					' when the next is wide. The final character always counts 1, so a line never
					' ends in a fractional remainder.
					If EncodeofSJis.GetByteCount(Mid(strsr2, i + 1, 1)) <> Mid(strsr2, i + 1, 1).Length * 2 Then
						dblCount = dblCount + 0.8
					Else
						dblCount = dblCount + 1
					End If
				Else
					dblCount = dblCount + 1
				End If
			End If
			
			' The character that reaches or passes the limit ends the line. On the wanted line it
			' is kept and the loop stops; on an earlier line it belongs to that line, so the new
			' line starts empty without it.
			If dblCount >= intLetters Then
				If intPage = intLines Then
					SRSTR = SRSTR & strMoji
					Exit For
				Else
					intPage = intPage + 1
					dblCount = 0
					SRSTR = ""
				End If
			Else
				SRSTR = SRSTR & strMoji
			End If
		Next 
		' If the text ran out before the wanted line was reached, the result is empty. This also
		' happens whenever intLines is below 1, because intPage starts at 1 and only grows.
		If intPage <> intLines Then SRSTR = ""
		fstrMoji = SRSTR
	End Function
End Module

' Builds one string of room names for a single elective entry and column, ready for HTML output,
' reading the shared Sentaku and Room tables and the global print settings. The entry index and
' column come from InNK, and each CRLT row whose mark string has "○" at that column adds its
' room's name, taken from strName, strName1 or strName2 according to gintprnRYAKU. In selection
' mode (gintSenflg = 1) cntT and cntFLG are ignored and gintSenClsflg can switch on a condensed
' list; otherwise a row must also carry cntT in the key picked by cntFLG. Names can be wrapped in
' font tags coloured from the room's lngColor.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Module prin

	'**---
	'**pgm-ID : Function fstrSRH
	'**
	'***処理概要***
	'**  指定された時限の選択構成を印刷
	'**把握データの使用hed,sen,　作成データの使用なし
	'**渡し：InNK
	'**    cntT:時限
	'**    cntFLG:1:講座選択　2:教室選択　3:教科選択　4:用途　　　　　　　　　　　　　　
	'**---
	Public Function fstrSRH(ByRef InNK As Define2.tblINDH2020, ByRef cntT As Integer, ByRef cntFLG As Integer) As String
		
		Dim cntR As Integer
		Dim strRN As String
		Dim k As Integer
		Dim strRSV As String
		Dim strRS As String
		Dim strSEP As String
		
		Dim cntC As Integer
		Dim cntM As Integer
        Dim intBKSort As Integer

		' k selects the Sentaku entry and cntC the character position inside each row's jFlg; only
		' the first element of each InNK array is read, and nothing is written back to the ByRef
		' parameters.
		k = InNK.intNum(1)
		cntC = InNK.intKnum(1)
		' strRSV accumulates the output, strRS holds the trimmed name last handled so that a
		' repeat of it on the next matching row is skipped, and strSEP holds the separator found
		' once for the condensed list.
		strRSV = ""
		strRS = ""
		strSEP = ""
		strRN = ""
		
		If gintSenflg = 1 Then
			
			'**選択式の場合
			Select Case gintprnRYAKU
				Case 0 '**省略せず印刷
					
					If gintSenClsflg = 0 Then '**絞込みしない
						
						' Rows are scanned in CRLT order and only adjacent repeats are dropped, so
						' rooms A, A, B, A give " A B A"; each name gets a leading space and is
						' cut by fstrMoji with intLetters.
						For cntR = 1 To Sentaku(k).intCRLTMAX
							' Example: jFlg "○×○" with cntC = 3 gives Mid = "○", so the row
							' counts; a jFlg shorter than cntC yields "" and the row is skipped.
							If Mid(Sentaku(k).CRLT(cntR).jFlg, cntC, 1) = "○" Then
								If strRS <> Trim(Room(Sentaku(k).CRLT(cntR).intR).strName) Then
									
									If gintRColorFlg = 1 Then
										strRSV = strRSV & " <font color=" & fstrRGBbColor(Room(Sentaku(k).CRLT(cntR).intR).lngColor) & ">" & Trim(fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName, intLetters, 1)) & "</font>"
									Else
										strRSV = strRSV & " " & Trim(fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName, intLetters, 1))
									End If
									' The comparison uses the full trimmed name, not the fstrMoji
									' result, so two different rooms whose shortened forms
									' coincide are both printed.
									strRS = Trim(Room(Sentaku(k).CRLT(cntR).intR).strName)
								End If
							End If
						Next 
					Else '**絞込みする
						' strRSV is seeded with a single space, which later serves as the marker
						' for "nothing added yet", so this branch returns at least " " even when
						' no row matches.
						strRSV = " "
						For cntR = 1 To Sentaku(k).intCRLTMAX
							If Mid(Sentaku(k).CRLT(cntR).jFlg, cntC, 1) = "○" And strRS <> Trim(Room(Sentaku(k).CRLT(cntR).intR).strName) Then
								' The separator is worked out only once, from the first pair of
								' differing names; if fstrSepa returns "" it is tried again on the
								' next name.
								If strSEP = "" And strRS <> "" Then strSEP = fstrSepa(strRS, Room(Sentaku(k).CRLT(cntR).intR).strName) '**分割文字 1:、 2: ・
								' The first name is printed in full, cut by fstrMoji with
								' gintLetters; later names contribute only what fstrHead returns
								' for the separator.
								If strRSV = " " Then
									strRN = fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName, gintLetters, 1)
								Else
									'**一致しているか確認
									strRN = fstrHead(Room(Sentaku(k).CRLT(cntR).intR).strName, strSEP)
									' A room index already present in any earlier CRLT row, marked
									' or not, is suppressed by blanking strRN.
									For cntM = 1 To cntR - 1
										If Sentaku(k).CRLT(cntR).intR = Sentaku(k).CRLT(cntM).intR Then
											strRN = ""
											Exit For
										End If
									Next 
								End If
								' Updated even when strRN was blanked, so the next row is compared
								' against this room's name.
								strRS = Trim(Room(Sentaku(k).CRLT(cntR).intR).strName)
								If gintRColorFlg = 1 Then
									' When the fragment starts with "、", that mark stays outside
									' the font tag and only the rest is coloured; a blank strRN
									' still appends an empty font tag.
									If VB.Left(strRN, 1) = "、" Then
										strRSV = strRSV & "、" & " <font color=" & fstrRGBbColor(Room(Sentaku(k).CRLT(cntR).intR).lngColor) & ">" & Trim(Mid(strRN, 2)) & "</font>"
									Else
										strRSV = strRSV & " <font color=" & fstrRGBbColor(Room(Sentaku(k).CRLT(cntR).intR).lngColor) & ">" & Trim(strRN) & "</font>"
									End If
								Else
									' Without colour, fragments are joined with no space; if the
									' first fragment trims to "", strRSV stays " " and the next
									' name is again handled as the first.
									strRSV = strRSV & Trim(strRN)
								End If
							End If
						Next 
					End If
				' Same two paths as case 0, using strName1 for both printing and comparison.
				Case 1 '**教室名の第１部分のみを印刷する
					If gintSenClsflg = 0 Then '**絞込みしない
						
						For cntR = 1 To Sentaku(k).intCRLTMAX
							If Mid(Sentaku(k).CRLT(cntR).jFlg, cntC, 1) = "○" Then
								If strRS <> Trim(Room(Sentaku(k).CRLT(cntR).intR).strName1) Then
									If gintRColorFlg = 1 Then
										strRSV = strRSV & " <font color=" & fstrRGBbColor(Room(Sentaku(k).CRLT(cntR).intR).lngColor) & ">" & Trim(fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName1, intLetters, 1)) & "</font>"
									Else
										strRSV = strRSV & " " & Trim(fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName1, intLetters, 1))
									End If
									strRS = Trim(Room(Sentaku(k).CRLT(cntR).intR).strName1)
								End If
							End If
						Next 
					Else '**絞込みする
						strRSV = " "
						For cntR = 1 To Sentaku(k).intCRLTMAX
							If Mid(Sentaku(k).CRLT(cntR).jFlg, cntC, 1) = "○" And strRS <> Trim(Room(Sentaku(k).CRLT(cntR).intR).strName1) Then
								If strSEP = "" And strRS <> "" Then strSEP = fstrSepa(strRS, Room(Sentaku(k).CRLT(cntR).intR).strName1) '**分割文字 1:、 2: ・
								If strRSV = " " Then
									strRN = fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName1, gintLetters, 1)
								Else
									'**一致しているか確認
									strRN = fstrHead(Room(Sentaku(k).CRLT(cntR).intR).strName1, strSEP)
									For cntM = 1 To cntR - 1
										If Sentaku(k).CRLT(cntR).intR = Sentaku(k).CRLT(cntM).intR Then
											strRN = ""
											Exit For
										End If
									Next 
								End If
								strRS = Trim(Room(Sentaku(k).CRLT(cntR).intR).strName1)
								'**色付き対応
								If gintRColorFlg = 1 Then
									If VB.Left(strRN, 1) = "、" Then
										strRSV = strRSV & "、" & " <font color=" & fstrRGBbColor(Room(Sentaku(k).CRLT(cntR).intR).lngColor) & ">" & Trim(Mid(strRN, 2)) & "</font>"
									Else
										strRSV = strRSV & " <font color=" & fstrRGBbColor(Room(Sentaku(k).CRLT(cntR).intR).lngColor) & ">" & Trim(strRN) & "</font>"
									End If
								Else
									strRSV = strRSV & Trim(strRN)
								End If
							End If
						Next 
					End If
				' Same two paths as case 0, using strName2.
				Case 2 '**教室名の第２部分のみを印刷する
					If gintSenClsflg = 0 Then '**絞込みしない
						
						For cntR = 1 To Sentaku(k).intCRLTMAX
							If Mid(Sentaku(k).CRLT(cntR).jFlg, cntC, 1) = "○" Then
								If strRS <> Trim(Room(Sentaku(k).CRLT(cntR).intR).strName2) Then
									If gintRColorFlg = 1 Then
										strRSV = strRSV & " <font color=" & fstrRGBbColor(Room(Sentaku(k).CRLT(cntR).intR).lngColor) & ">" & Trim(fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName2, intLetters, 1)) & "</font>"
									Else
										strRSV = strRSV & " " & Trim(fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName2, intLetters, 1))
									End If
									strRS = Trim(Room(Sentaku(k).CRLT(cntR).intR).strName2)
								End If
							End If
						Next 
					Else '**絞込みする
						strRSV = " "
						For cntR = 1 To Sentaku(k).intCRLTMAX
							If Mid(Sentaku(k).CRLT(cntR).jFlg, cntC, 1) = "○" And strRS <> Trim(Room(Sentaku(k).CRLT(cntR).intR).strName2) Then
								If strSEP = "" And strRS <> "" Then strSEP = fstrSepa(strRS, Room(Sentaku(k).CRLT(cntR).intR).strName2) '**分割文字 1:、 2: ・
								If strRSV = " " Then
									strRN = fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName2, gintLetters, 1)
								Else
									'**一致しているか確認
									strRN = fstrHead(Room(Sentaku(k).CRLT(cntR).intR).strName2, strSEP)
									For cntM = 1 To cntR - 1
										If Sentaku(k).CRLT(cntR).intR = Sentaku(k).CRLT(cntM).intR Then
											strRN = ""
											Exit For
										End If
									Next 
								End If
								strRS = Trim(Room(Sentaku(k).CRLT(cntR).intR).strName2)
								'**色付き使用
								If gintRColorFlg = 1 Then
									If VB.Left(strRN, 1) = "、" Then
										strRSV = strRSV & "、" & " <font color=" & fstrRGBbColor(Room(Sentaku(k).CRLT(cntR).intR).lngColor) & ">" & Trim(Mid(strRN, 2)) & "</font>"
									Else
										strRSV = strRSV & " <font color=" & fstrRGBbColor(Room(Sentaku(k).CRLT(cntR).intR).lngColor) & ">" & Trim(strRN) & "</font>"
									End If
								Else
									strRSV = strRSV & Trim(strRN)
								End If
							End If
						Next 
					End If
			End Select
		Else
			
			'**選択式でない場合
			For cntR = 1 To Sentaku(k).intCRLTMAX
				
				' The row's key is chosen by cntFLG: 1 course (intC), 2 room (intR), 3 subject
				' (intL), 4 use (intT); any other cntFLG leaves -1, which matches only when cntT
				' is -1.
				intBKSort = -1
				Select Case cntFLG
					Case Is = 1 '**講座選択時
						intBKSort = Sentaku(k).CRLT(cntR).intC
					Case Is = 2 '**教室選択時
						intBKSort = Sentaku(k).CRLT(cntR).intR
					Case 3 '**教科時
						intBKSort = Sentaku(k).CRLT(cntR).intL
					Case 4 '**用途時
						intBKSort = Sentaku(k).CRLT(cntR).intT
				End Select
				
				'3つ目のソートキーが時限数が指定の値なら
				Select Case gintprnRYAKU
					Case 0 '**省略せず印刷
						' A row is printed only when its key equals cntT and it carries "○" at
						' column cntC; this mode has no condensed variant, and adjacent duplicate
						' names are still skipped through strRS.
						If intBKSort = cntT And Mid(Sentaku(k).CRLT(cntR).jFlg, cntC, 1) = "○" Then
							If strRS <> Trim(Room(Sentaku(k).CRLT(cntR).intR).strName) Then
								If gintRColorFlg = 1 Then
									strRSV = strRSV & " <font color=" & fstrRGBbColor(Room(Sentaku(k).CRLT(cntR).intR).lngColor) & ">" & Trim(fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName, intLetters, 1)) & "</font>"
								Else
									strRSV = strRSV & " " & Trim(fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName, intLetters, 1))
								End If
								strRS = Trim(Room(Sentaku(k).CRLT(cntR).intR).strName)
							End If
						End If
					Case 1 '**教室名の第１部分のみを印刷する
						If intBKSort = cntT And Mid(Sentaku(k).CRLT(cntR).jFlg, cntC, 1) = "○" Then
							If strRS <> Trim(Room(Sentaku(k).CRLT(cntR).intR).strName1) Then
								If gintRColorFlg = 1 Then
									strRSV = strRSV & " <font color=" & fstrRGBbColor(Room(Sentaku(k).CRLT(cntR).intR).lngColor) & ">" & Trim(fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName1, intLetters, 1)) & "</font>"
								Else
									strRSV = strRSV & " " & Trim(fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName1, intLetters, 1))
								End If
								strRS = Trim(Room(Sentaku(k).CRLT(cntR).intR).strName1)
							End If
						End If
					' This case prints and compares strName2 only, the same field used by case 2
					' in selection mode.
					Case 2 '**教室名の第１部分と第２部分を印刷する
						If intBKSort = cntT And Mid(Sentaku(k).CRLT(cntR).jFlg, cntC, 1) = "○" Then
							If strRS <> Trim(Room(Sentaku(k).CRLT(cntR).intR).strName2) Then
								If gintRColorFlg = 1 Then
									strRSV = strRSV & " <font color=" & fstrRGBbColor(Room(Sentaku(k).CRLT(cntR).intR).lngColor) & ">" & Trim(fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName2, intLetters, 1)) & "</font>"
								Else
									strRSV = strRSV & " " & Trim(fstrMoji(Room(Sentaku(k).CRLT(cntR).intR).strName2, intLetters, 1))
								End If
								strRS = Trim(Room(Sentaku(k).CRLT(cntR).intR).strName2)
							End If
						End If
				End Select
				
			Next 
		End If
		' The result is "" when nothing matched on the plain paths or when gintprnRYAKU is outside
		' 0 to 2; otherwise it begins with a space.
		fstrSRH = strRSV
		
	End Function
End Module

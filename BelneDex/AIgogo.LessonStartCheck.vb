' Decides whether the lesson block described by TenaTEIAN may start at day iD, hour iH, and
' returns 0 or a numeric code for the conflict it found. It first makes quick exits for a count
' mismatch, the teacher, class and lesson masks and the always-on mask. It then checks the block's
' intLEN hours against the module tables InTeach2020, InClass2020 and InRoom2020, and runs
' whole-day rules for adjacency, balance, consecutive runs and free periods. Some codes jump
' straight to errChk. Others, such as 20, 21, 22, 24, 25, 27, 62 and 63, stay in e so later rules
' can replace them. The function only assigns locals, but Rnd makes some outcomes random.
Option Strict Off
Option Explicit On
Partial Module AIgogo
	
	''' <summary>
	''' iD is a day index and iH is the first hour of the block; the result is whatever is in e when
	''' control reaches errChk.
	''' </summary>
	Function fChkTJ(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef iD As Integer, ByRef iH As Integer) As Integer
		
		Dim sbool As Boolean = True
		
		Dim y, e, i, j, X, o, ii, k, yy, Pb, S As Integer
		Dim intJnum, intLEN, iGday, iDay, iHH, iDD As Integer
		Dim intNum, intKnum, intC, intR, intL, intT As Integer
		Dim intN, intLx, intMax, intCnt, intAM As Integer
		Dim bolAND As Integer
		Dim intAct(100), intAdd(100) As Integer
		
		
		Array.Clear(intAct, 0, intAct.Length)
		Array.Clear(intAdd, 0, intAdd.Length)
		
		intNum = TenaTEIAN.intNum
		intJnum = TenaTEIAN.intJnum
		intKnum = TenaTEIAN.intKnum
		intLEN = TenaTEIAN.intLEN
		' All four indexes come from the first CRLT entry of the JUGYO row: intC indexes
		' Class_Renamed and InClass2020, intR Room, intL Lesson, and intT Teach and InTeach2020.
		intC = JUGYO(intNum).CRLT(0).intC
		intR = JUGYO(intNum).CRLT(0).intR
		intL = JUGYO(intNum).CRLT(0).intL
		intT = JUGYO(intNum).CRLT(0).intT
		' Because this exits with 98 whenever the two counts differ, the later slot expression iH
		' + intLEN + intJnum - intKnum always reduces to iH + intLEN, the hour just after the
		' block.
		If intJnum <> intKnum Then
			Return 98
		End If
		'MASK
		If gintTeachMASK > 0 Then
			' The masks are tested in the order teacher, class, lesson, each only when its global
			' switch is positive, so 52 takes precedence over 53 and 54.
			If Teach(intT).optMASK > 0 Then
				Return 52
			End If
		End If
		If gintClassMASK > 0 Then
			If Class_Renamed(intC).optMASK > 0 Then
				Return 53
			End If
		End If
		If gintLessonMASK > 0 Then
			If Lesson(intL).optMASK > 0 Then
				Return 54
			End If
		End If
		'常時MASK
		e = 0
		' Cell (0, 0) of gintMASK acts as an on-switch for the whole grid. A masked start slot
		' gives 51 only when both iD and iH are above 0.
		If gintMASK.iNM(0, 0) > 0 Then
			If gintMASK.iNM(iD, iH) > 0 Then
				If iD > 0 AndAlso iH > 0 Then
					Return 51
				End If
			End If
		End If
		'障害チェック
		If gintOBIFLG > 0 Then
			' A positive result from fChkTObi is returned unchanged, and every other rule below is
			' skipped.
			e = fChkTObi(TenaTEIAN, iD, iH)
		End If
		If e > 0 Then
			'障害のため
		Else
			'学習回避授業の検索
			If gintABC = 1 Then
				' Pb is a fresh local and is 0 on each call, so this scan runs whenever intL is
				' not 0.
				If Pb <> intL Then
					yy = 0
					Pb = intL
					' Each column i of gintOPTKam holds up to three lessons in rows 1–3. When intL
					' appears in one row, the other two entries become one intAct/intAdd pair,
					' with 0 for a missing partner. For example, if column i holds (5, 8, 0) and
					' intL = 8, the pair added is (5, 0).
					For i = 1 To gintOPTKamMAX
						If gintOPTKam(1, i) > 0 Then
							If gintOPTKam(1, i) = intL Then
								If gintOPTKam(2, i) > 0 Then
									yy = yy + 1
									intAct(yy) = gintOPTKam(2, i)
									If gintOPTKam(3, i) > 0 Then
										intAdd(yy) = gintOPTKam(3, i)
									Else
										intAdd(yy) = 0
									End If
								ElseIf gintOPTKam(3, i) > 0 Then 
									yy = yy + 1
									intAct(yy) = gintOPTKam(3, i)
									intAdd(yy) = 0
								End If
							ElseIf gintOPTKam(2, i) = intL Then 
								If gintOPTKam(1, i) > 0 Then
									yy = yy + 1
									intAct(yy) = gintOPTKam(1, i)
									If gintOPTKam(3, i) > 0 Then
										intAdd(yy) = gintOPTKam(3, i)
									Else
										intAdd(yy) = 0
									End If
								ElseIf gintOPTKam(2, i) > 0 Then 
									yy = yy + 1
									intAct(yy) = gintOPTKam(2, i)
									intAdd(yy) = 0
								End If
							ElseIf gintOPTKam(3, i) = intL Then 
								If gintOPTKam(1, i) > 0 Then
									yy = yy + 1
									intAct(yy) = gintOPTKam(1, i)
									If gintOPTKam(2, i) > 0 Then
										intAdd(yy) = gintOPTKam(2, i)
									Else
										intAdd(yy) = 0
									End If
								ElseIf gintOPTKam(2, i) > 0 Then 
									yy = yy + 1
									intAct(yy) = gintOPTKam(2, i)
									intAdd(yy) = 0
								End If
							End If
							If yy = 100 Then Exit For
						End If
					Next 
				End If
			End If
			
			' Checks each hour of the block in turn; iGday is the absolute hour, so iH = 3 with
			' intLEN = 2 visits hours 3 and 4.
			For j = 1 To intLEN
				iGday = iH + j - 1
				If gintMASK.iNM(0, 0) = 1 Then
					If gintMASK.iNM(iD, iGday) = 1 Then
						e = 51
						Exit For
					End If
				End If
				If iGday > gintHour Then e = 99 : GoTo errChk
				' Slots whose base grid value is 0, 17 or 57, or that the class has switched off,
				' end the check with 99.
				If gintKihon.iNM(iD, iGday) = 0 Or gintKihon.iNM(iD, iGday) = 17 Or gintKihon.iNM(iD, iGday) = 57 Or Class_Renamed(intC).iOPT.iNM(iD, iGday) = 0 Then
					e = 99 : GoTo errChk
				End If
				If iGday > gintHour Then e = 99 : GoTo errChk
				'講座回避
				If Lesson(intL).iOPT.iNM(iD, iGday) > 89 Then
					e = 11 : GoTo errChk
				End If
				If Teach(intT).iOPT.iNM(iD, iGday) > 89 Then
					e = 10 : GoTo errChk
				End If
				' With this option on, the teacher's hour just before the block and the hour just
				' after it are checked. If either holds a lesson for the same class, the result is
				' 38. For iH = 3 and intLEN = 2, hours 2 and 5 are checked. A neighbour on the
				' other side of the break after gintHiruyasumi is ignored.
				If gintTCLSRen > 0 Then
					If iH > 1 Then
						If iH - 1 <> gintHiruyasumi Then
							If InTeach2020(intT).DDHH(iD)(iH - 1).intNum(0) > 0 Then
								Select Case InTeach2020(intT).DDHH(iD)(iH - 1).intHOPT(1)
									Case 10, 11, 12, 13, 20, 21, 22, 23
										If JUGYO(InTeach2020(intT).DDHH(iD)(iH - 1).intNum(1)).CRLT(0).intC = intC Then
											e = 38 : GoTo errChk
										End If
									Case 30, 31, 32, 33, 40, 41, 42, 43
										S = InTeach2020(intT).DDHH(iD)(iH - 1).intNum(1)
										For y = 1 To Sentaku(S).intCRLTMAX
											If Sentaku(S).CRLT(y).intT = intT Then
												If Sentaku(S).CRLT(y).intC = intC Then
													e = 38 : GoTo errChk
												End If
											End If
										Next 
								End Select
							End If
						End If
					End If
					' The hour after the block is read only when the block ends before gintHour,
					' so a block that fills the last hour has no following neighbour.
					If iH + intLEN - 1 < gintHour Then
						If Not (iH + intLEN + intJnum - intKnum = gintHiruyasumi + 1) Then
							If InTeach2020(intT).DDHH(iD)(iH + intLEN + intJnum - intKnum).intNum(0) > 0 Then
								Select Case InTeach2020(intT).DDHH(iD)(iH + intLEN + intJnum - intKnum).intHOPT(1)
									Case 10, 11, 12, 13, 20, 21, 22, 23
										'2020_7
										If JUGYO(InTeach2020(intT).DDHH(iD)(iH + intLEN + intJnum - intKnum).intNum(1)).CRLT(0).intC = intC Then
											e = 38 : GoTo errChk
										End If
									Case 30, 31, 32, 33, 40, 41, 42, 43
										S = InTeach2020(intT).DDHH(iD)(iH + intLEN + intJnum - intKnum).intNum(1)
										For y = 1 To Sentaku(S).intCRLTMAX
											If Sentaku(S).CRLT(y).intT = intT Then
												If Sentaku(S).CRLT(y).intC = intC Then
													e = 38 : GoTo errChk
												End If
											End If
										Next 
								End Select
							End If
						End If
					End If
				End If
				' When the lesson has a non-blank strZoku2, the class's hours just before and
				' after the block must not hold a lesson with the same strZoku2. A match gives 42.
				' A neighbour that is this same lesson and part in the teacher's grid is not
				' counted.
				If gintNoTndm > 0 Then
					If Trim(Lesson(intL).strZoku2) <> "" Then
						If iH > 1 Then
							If iH - 1 <> gintHiruyasumi Then
								' HOPT values 10–13 and 20–23 mean that intNum(1) indexes JUGYO.
								' Values 30–33 and 40–43 mean that it indexes Sentaku, whose CRLT
								' rows 1..intCRLTMAX are searched.
								If InClass2020(intC).DDHH(iD)(iH - 1).intNum(0) > 0 AndAlso Not (InTeach2020(intT).DDHH(iD)(iH - 1).INumFind(intNum) AndAlso InTeach2020(intT).DDHH(iD)(iH - 1).JnumFind(intJnum)) Then
									Select Case InClass2020(intC).DDHH(iD)(iH - 1).intHOPT(1)
										Case 10, 11, 12, 13, 20, 21, 22, 23
											If Lesson(JUGYO(InClass2020(intC).DDHH(iD)(iH - 1).intNum(1)).CRLT(0).intL).strZoku2 = Lesson(intL).strZoku2 Then
												e = 42 : GoTo errChk
											End If
										Case 30, 31, 32, 33, 40, 41, 42, 43
											S = InClass2020(intC).DDHH(iD)(iH - 1).intNum(1)
											For y = 1 To Sentaku(S).intCRLTMAX
												If Sentaku(S).CRLT(y).intC = intC Then
													If Lesson(Sentaku(S).CRLT(y).intL).strZoku2 = Lesson(intL).strZoku2 Then
														e = 42 : GoTo errChk
													End If
												End If
											Next 
									End Select
								End If
							End If
						End If
						If iH + intLEN - 1 < gintHour Then
							If Not (iH + intLEN + intJnum - intKnum = gintHiruyasumi + 1) Then
								If InClass2020(intC).DDHH(iD)(iH + intLEN + intJnum - intKnum).intNum(0) > 0 AndAlso Not (InTeach2020(intT).DDHH(iD)(iH + intLEN + intJnum - intKnum).INumFind(intNum) AndAlso InTeach2020(intT).DDHH(iD)(iH + intLEN + intJnum - intKnum).JnumFind(intJnum)) Then
									Select Case InClass2020(intC).DDHH(iD)(iH + intLEN + intJnum - intKnum).intHOPT(1)
										Case 10, 11, 12, 13, 20, 21, 22, 23
											If Lesson(JUGYO(InClass2020(intC).DDHH(iD)(iH + intLEN + intJnum - intKnum).intNum(1)).CRLT(0).intL).strZoku2 = Lesson(intL).strZoku2 Then
												e = 42 : GoTo errChk
											End If
										Case 30, 31, 32, 33, 40, 41, 42, 43
											S = InClass2020(intC).DDHH(iD)(iH + intLEN + intJnum - intKnum).intNum(1)
											For y = 1 To Sentaku(S).intCRLTMAX
												If Sentaku(S).CRLT(y).intC = intC Then
													If Lesson(Sentaku(S).CRLT(y).intL).strZoku2 = Lesson(intL).strZoku2 Then
														e = 42 : GoTo errChk
													End If
												End If
											Next 
									End Select
								End If
							End If
						End If
					End If
				End If
				' Teacher occupancy: another lesson with HOPT 20–23 or 40–43 stops with 25, while
				' HOPT 30–33 only records 27 and checking goes on. If this same lesson already
				' fills the slot with HOPT below 29, the result is 63.
				Select Case e
					Case 0, 20, 22, 27, 62, 63
						If InTeach2020(intT).DDHH(iD)(iGday).intNum(0) >= 1 Then
							If Not InTeach2020(intT).DDHH(iD)(iGday).INumFind(intNum) Then
								Select Case InTeach2020(intT).DDHH(iD)(iGday).intHOPT(1)
									Case 20, 21, 22, 23, 40, 41, 42, 43
										e = 25 : GoTo errChk
									Case 30, 31, 32, 33
										e = 27
								End Select
							Else
								If InTeach2020(intT).DDHH(iD)(iGday).intHOPT(1) < 29 AndAlso e <> 62 Then
									e = 63 : GoTo errChk
								End If
								If InTeach2020(intT).DDHH(iD)(iGday).intHOPT(1) < 29 Then
									e = 62
								End If
							End If
						End If
				End Select
				' Single-hour blocks only. The code counts the days on which the teacher is busy
				' at this hour. With gintDay = 5, four busy days gives 28 with probability 0.9,
				' and three busy days gives 28 with probability 0.8, unless gintGOGOflg is set.
				If intLEN = 1 Then
					'連続八日目
					bolAND = 0
					Select Case e
						Case 0, 20, 22, 27
							For iDay = 1 To gintDay
								If InTeach2020(intT).DDHH(iDay)(iGday).intNum(0) >= 1 Then bolAND = bolAND + 1
							Next 
							If bolAND = gintDay - 1 Then
								If Rnd() > 0.1 Then
									If gintGOGOflg = 0 Then
										e = 28 : GoTo errChk
									End If
								End If
							End If
							If bolAND = gintDay - 2 Then
								If Rnd() > 0.2 Then
									If gintGOGOflg = 0 Then
										e = 28 : GoTo errChk
									End If
								End If
							End If
					End Select
				End If
				'学年チェック
				Select Case e
					' Class occupancy uses the same HOPT split as the teacher check: 25 stops at
					' once and 27 is kept. Code 24, set by the room rule on an earlier hour, still
					' lets this check run.
					Case 0, 20, 22, 24, 27, 62, 63
						If InClass2020(intC).DDHH(iD)(iGday).intNum(0) >= 1 Then
							Select Case InClass2020(intC).DDHH(iD)(iGday).intHOPT(1)
								Case 20, 21, 22, 23, 40, 41, 42, 43
									e = 25 : GoTo errChk
								Case 30, 31, 32, 33
									e = 27
							End Select
						End If
				End Select
				If intLEN = 1 Then
					' With 11 days, a single-hour block with an even intJnum skips the repeat-day
					' penalty and goes straight to the room gate.
					If gintDay = 11 Then
						If intJnum Mod 2 = 0 Then GoTo errChkCla8
					End If
					'連続八日目
					bolAND = 0
					Select Case e
						Case 0, 20, 22, 27
							For iDay = 1 To gintDay
								If InTeach2020(intT).DDHH(iDay)(iGday).INumFind(intNum) Then bolAND = bolAND + 1
							Next 
							' Here the count is the number of days on which this same lesson is
							' already at this hour for the teacher: one earlier day gives 29 with
							' probability 0.8, and two earlier days give 29 with probability 0.9.
							If bolAND = 1 Then
								If Rnd() > 0.2 Then
									If gintGOGOflg = 0 Then
										e = 29 : GoTo errChk
									End If
								End If
							End If
							If bolAND = 2 Then
								If Rnd() > 0.1 Then
									If gintGOGOflg = 0 Then
										e = 29 : GoTo errChk
									End If
								End If
							End If
					End Select
				End If
errChkCla8: 
				' Only the codes listed reach the room check. Any other code skips to the next
				' hour while keeping its value.
				Select Case e
					Case 0, 20, 22, 27, 62, 63
						GoTo errChkClaR
					Case Else
						GoTo errChkE
				End Select
errChkClaR: 
				'教室の空き状況
				If Not (InRoom2020(intR).DDHH(iD)(iGday).INumFind(InClass2020(intC).DDHH(iD)(iGday).intNum(1)) AndAlso InRoom2020(intR).DDHH(iD)(iGday).HOPTFind(InClass2020(intC).DDHH(iD)(iGday).intHOPT(1))) AndAlso InRoom2020(intR).DDHH(iD)(iGday).intNum(0) <> 0 Then
					If InRoom2020(intR).DDHH(iD)(iGday).intNum(0) >= Room(intR).intLEN Then
						e = 21
					End If
				End If
				If e = 21 Then
					If gintOSIDASIRoom = 1 Then
						Select Case InRoom2020(intR).DDHH(iD)(iGday).HOPTsafe()
							Case False
								e = 25
							Case sbool
								e = 24
						End Select
					End If
				End If
				' A room switched off for this slot sets 21 even after a 24 or 25, so this test
				' has the last word for the hour.
				If Room(intR).iOPT.iNM(iD, iGday) = 0 Then
					e = 21
				End If
errChkE: 
			Next 
			' Lessons whose numMAX is 2 are checked by fLLDaysRun, and starts after gintHiruyasumi
			' by fLL2NoAfterNoonJ. Each helper returns 0 or its own stop code, 37 or 40.
			If JUGYO(intNum).numMAX = 2 Then
				Select Case fLLDaysRun(intL, intC, iD, intJnum, TenaTEIAN.intNum, TenaTEIAN.intSJ)
					Case 0
					Case 37
						e = 37 : GoTo errChk
				End Select
			End If
			If iH > gintHiruyasumi Then
				Select Case fLL2NoAfterNoonJ(intNum, intL, intJnum)
					Case 0
					Case 40
						e = 40 : GoTo errChk
				End Select
			End If
			'同時開始
			If gintONAJI > 0 Then
				' With this option on, the same lesson must not appear elsewhere in the class's
				' day. A JUGYO entry for intL that is not this intNum/intJnum gives 30. A Sentaku
				' entry gives 30 only when gintONAJIJS is 0 and the character of jFlg at position
				' intJnum is "○".
				Select Case e
					Case 0, 20, 21, 22, 24, 25, 27, 63
						For j = 1 To gintHour
							If InClass2020(intC).DDHH(iD)(j).intNum(0) > 0 Then
								For o = 1 To InClass2020(intC).DDHH(iD)(j).intNum(0)
									If InClass2020(intC).DDHH(iD)(j).intHOPT(o) < 29 Then
										If JUGYO(InClass2020(intC).DDHH(iD)(j).intNum(o)).CRLT(0).intL = intL Then
											If Not (InClass2020(intC).DDHH(iD)(j).intNum(o) = intNum AndAlso InClass2020(intC).DDHH(iD)(j).intJnum(o) = intJnum) Then
												e = 30 : GoTo errChk
											End If
										End If
									Else
										If gintONAJIJS = 0 Then
											'二時間以上の授業
											For ii = 1 To Sentaku(InClass2020(intC).DDHH(iD)(j).intNum(o)).intCRLTMAX
												If Sentaku(InClass2020(intC).DDHH(iD)(j).intNum(o)).CRLT(ii).intL = intL Then
													If Mid(CStr(Sentaku(InClass2020(intC).DDHH(iD)(j).intNum(o)).CRLT(ii).jFlg), InClass2020(intC).DDHH(iD)(j).intJnum(o), 1) = "○" Then
														e = 30 : GoTo errChk
													End If
												End If
											Next 
										End If
									End If
								Next 
							End If
						Next 
				End Select
			End If
			' Every lesson in the class's day, in JUGYO entries (HOPT 10–13) and Sentaku entries
			' (30–33), is compared with each collected pair. A match with either member gives 31.
			If gintABC = 1 Then
				Select Case e
					Case 0, 20, 21, 22, 24, 27
						If yy > 0 Then
							For j = 1 To gintHour
								For i = 1 To yy
									If InClass2020(intC).DDHH(iD)(j).intNum(0) > 0 Then
										For o = 1 To InClass2020(intC).DDHH(iD)(j).intNum(0)
											intN = InClass2020(intC).DDHH(iD)(j).intNum(o)
											Select Case InClass2020(intC).DDHH(iD)(j).intHOPT(o)
												Case 10, 11, 12, 13    'セロハン
													intLx = JUGYO(intN).CRLT(0).intL
													If intLx = intAct(i) Or intLx = intAdd(i) Then
														e = 31 : GoTo errChk
													End If
												Case 30, 31, 32, 33    '選択
													For k = 1 To Sentaku(intN).intCRLTMAX
														intLx = Sentaku(intN).CRLT(k).intL
														If intLx = intAct(i) Or intLx = intAdd(i) Then
															e = 31 : GoTo errChk
														End If
													Next 
											End Select
										Next 
									End If
								Next 
							Next 
						End If
				End Select
			End If
			'先生の授業の偏り
			intMax = Teach(intT).optMAX
			' A teacher limit of 0 or less falls back to gintOPTMAX, and teachers whose strZoku5
			' equals the literal shown are exempt.
			If intMax <= 0 Then intMax = gintOPTMAX
			' Counts the teacher's other lessons that day outside the block, skipping lessons
			' whose intNOCount is not 0. With intMax = 4, three such hours and intLEN = 2, 3 + 2 >
			' 4 gives 32.
			If Teach(intT).strZoku5 <> "非常勤" Then
				If intMax > 0 Then
					intCnt = 0
					For j = 1 To gintHour
						If InTeach2020(intT).DDHH(iD)(j).intNum(0) > 0 Then
							If j < iH OrElse j > iH + intLEN - 1 Then
								If InTeach2020(intT).DDHH(iD)(j).intHOPT(1) < 29 Then
									X = JUGYO(InTeach2020(intT).DDHH(iD)(j).intNum(1)).CRLT(0).intL
								Else
									'選択教室
									S = InTeach2020(intT).DDHH(iD)(j).intNum(1)
									For y = 1 To Sentaku(S).intCRLTMAX
										If Sentaku(S).CRLT(y).intT = intT Then
											X = Sentaku(S).CRLT(y).intL
											Exit For
										End If
									Next 
								End If
								If Lesson(X).intNOCount = 0 Then
									intCnt = intCnt + 1
								End If
							End If
						End If
					Next 
					If intCnt + intLEN > intMax Then
						Select Case e
							Case 0, 20, 22, 24, 27, 62, 63
								e = 32 : GoTo errChk
						End Select
					End If
				End If
			End If
			'生徒の連続
			If e = 0 Then
				'連続数チェック
				For j = 1 To intLEN
					iGday = iH + j - 1
					If iGday > gintHour Then Exit For
					' Capacity per hour is tested in the order teacher (22), class (20), room
					' (21). Because e is not reset between hours, the last hour that reaches a
					' limit decides the code. In a full room, an entry with HOPT 10–13 or 30–33
					' turns 21 into 24 when displacement is on.
					If InTeach2020(intT).DDHH(iD)(iGday).intNum(0) >= Teach(intT).intLEN Then
						e = 22
					ElseIf InClass2020(intC).DDHH(iD)(iGday).intNum(0) >= Class_Renamed(intC).intLEN Then 
						e = 20
					ElseIf InRoom2020(intR).DDHH(iD)(iGday).intNum(0) >= Room(intR).intLEN Then 
						e = 21
						If e = 21 Then
							If gintOSIDASIRoom = 1 Then
								For o = 1 To InRoom2020(intR).DDHH(iD)(iGday).intNum(0)
									Select Case InRoom2020(intR).DDHH(iD)(iGday).intHOPT(o)
										Case 10, 11, 12, 13, 30, 31, 32, 33
											e = 24
											Exit For
									End Select
								Next 
							End If
						End If
					End If
				Next 
			End If
			'先生の連続授業
			If Teach(intT).optRENZOK = 0 AndAlso gintOPTREN > 0 Then
				' Outside band mode, the code walks back from iH and forward from the block end
				' within the day, adding counted lessons next to each other. The block itself adds
				' intLEN. The walk stops at an empty hour, an uncounted lesson, this same lesson,
				' or the break hour unless gintOPTRENBRK is set. A run longer than gintOPTREN
				' gives 33.
				If gintOBIFLG <= 0 Then
					intCnt = 0
					iHH = iH
					iDD = iH + intLEN - 1
					If iH > 0 Then
						For j = iH To 1 Step -1
							If InTeach2020(intT).DDHH(iD)(j).intNum(0) > 0 Or j = iH Then
								If InTeach2020(intT).DDHH(iD)(j).intHOPT(1) < 29 Then
									X = JUGYO(InTeach2020(intT).DDHH(iD)(j).intNum(1)).CRLT(0).intL
								Else
									S = InTeach2020(intT).DDHH(iD)(j).intNum(1)
									For y = 1 To Sentaku(S).intCRLTMAX
										If Sentaku(S).CRLT(y).intT = intT Then
											X = Sentaku(S).CRLT(y).intL
											Exit For
										End If
									Next 
								End If
								If Lesson(X).intNOCount = 0 AndAlso Not (InTeach2020(intT).DDHH(iD)(j).INumFind(intNum) AndAlso InTeach2020(intT).DDHH(iD)(j).JnumFind(intJnum)) Then
									If j = iH Then
										intCnt = intCnt + intLEN
									Else
										intCnt = intCnt + 1
									End If
								Else
									Exit For
								End If
							Else
								Exit For
							End If
							iHH = j
							' iHH and iDD record how far the run reached, but the result depends
							' only on intCnt.
							If j <> iH AndAlso j = gintHiruyasumi AndAlso gintOPTRENBRK = 0 Then Exit For
						Next 
					End If
					If iH + intLEN <= gintHour Then
						For j = iH + intLEN To gintHour
							If InTeach2020(intT).DDHH(iD)(j).intNum(0) > 0 Then
								If InTeach2020(intT).DDHH(iD)(j).intHOPT(1) < 29 Then
									X = JUGYO(InTeach2020(intT).DDHH(iD)(j).intNum(1)).CRLT(0).intL
								Else
									S = InTeach2020(intT).DDHH(iD)(j).intNum(1)
									For y = 1 To Sentaku(S).intCRLTMAX
										If Sentaku(S).CRLT(y).intT = intT Then
											X = Sentaku(S).CRLT(y).intL
											Exit For
										End If
									Next 
								End If
								If Lesson(X).intNOCount = 0 AndAlso Not (InTeach2020(intT).DDHH(iD)(j).INumFind(intNum) AndAlso InTeach2020(intT).DDHH(iD)(j).JnumFind(intJnum)) Then
									intCnt = intCnt + 1
								Else
									Exit For
								End If
							Else
								Exit For
							End If
							iDD = j
							If j <> iH + intLEN AndAlso j = gintHiruyasumi + intLEN AndAlso gintOPTRENBRK = 0 Then Exit For
						Next 
					End If
					If intCnt > gintOPTREN AndAlso gintOPTREN > 0 Then e = 33
				Else
					' In band mode the walk crosses days: the hour wraps to 1 on the next day and
					' the day wraps to 1 after gintDay, in both directions. Slots with base value
					' 0, 17 or 57 are skipped. Each direction takes at most gintOPTREN - intLEN +
					' 1 steps, added to a starting count of intLEN.
					intCnt = intLEN
					iHH = iH + intLEN - 1
					iDD = iD
					For j = 1 To gintOPTREN - intLEN + 1
						iHH = iHH + 1
						If iHH > gintHour Then
							iHH = 1
							iDD = iDD + 1
							If iDD > gintDay Then iDD = 1
						End If
						' This skip loop has no step limit, so it relies on at least one slot in
						' the base grid being usable.
						Do While gintKihon.iNM(iDD, iHH) = 0 Or gintKihon.iNM(iDD, iHH) = 17 Or gintKihon.iNM(iDD, iHH) = 57
							iHH = iHH + 1
							If iHH > gintHour Then
								iHH = 1
								iDD = iDD + 1
								If iDD > gintDay Then iDD = 1
							End If
						Loop
						If InTeach2020(intT).DDHH(iDD)(iHH).intNum(0) > 0 Or (iHH = iH AndAlso iDD = iD) Then
							If InTeach2020(intT).DDHH(iDD)(iHH).intHOPT(1) < 29 Then
								X = JUGYO(InTeach2020(intT).DDHH(iDD)(iHH).intNum(1)).CRLT(0).intL
							Else
								S = InTeach2020(intT).DDHH(iDD)(iHH).intNum(1)
								For y = 1 To Sentaku(S).intCRLTMAX
									If Sentaku(S).CRLT(y).intT = intT Then
										X = Sentaku(S).CRLT(y).intL
										Exit For
									End If
								Next 
							End If
							If Lesson(X).intNOCount = 0 Then
								' When e is 62 and TenaLEVEL is 1 or lower, a neighbour whose
								' intKnum(1) equals intKnum ends the walk instead of adding to the
								' run.
								If e = 62 Then
									If TENAOSI.TenaLEVEL > 1 Then
										intCnt = intCnt + 1
									ElseIf InTeach2020(intT).DDHH(iDD)(iHH).intKnum(1) <> intKnum Then
										intCnt = intCnt + 1
									Else
										Exit For
									End If
								ElseIf iHH = iH AndAlso iDD = iD Then
									intCnt = intCnt + intLEN
								Else
									intCnt = intCnt + 1
								End If
							Else
								Exit For
							End If
						Else
							Exit For
						End If
					Next 
					iHH = iH
					iDD = iD
					For j = 1 To gintOPTREN - intLEN + 1
						iHH = iHH - 1
						If iHH < 1 Then
							iHH = gintHour
							iDD = iDD - 1
							If iDD < 1 Then iDD = gintDay
						End If
						Do While gintKihon.iNM(iDD, iHH) = 0 Or gintKihon.iNM(iDD, iHH) = 17 Or gintKihon.iNM(iDD, iHH) = 57
							iHH = iHH - 1
							If iHH < 1 Then
								iHH = gintHour
								iDD = iDD - 1
								If iDD < 1 Then iDD = gintDay
							End If
						Loop
						If InTeach2020(intT).DDHH(iDD)(iHH).intNum(0) > 0 Or (iHH = iH AndAlso iDD = iD) Then
							If InTeach2020(intT).DDHH(iDD)(iHH).intHOPT(1) < 29 Then
								X = JUGYO(InTeach2020(intT).DDHH(iDD)(iHH).intNum(1)).CRLT(0).intL
							Else
								S = InTeach2020(intT).DDHH(iDD)(iHH).intNum(1)
								For y = 1 To Sentaku(S).intCRLTMAX
									If Sentaku(S).CRLT(y).intT = intT Then
										X = Sentaku(S).CRLT(y).intL
										Exit For
									End If
								Next 
							End If
							If Lesson(X).intNOCount = 0 Then
								If e = 62 Then
									If TENAOSI.TenaLEVEL > 1 Then
										intCnt = intCnt + 1
									ElseIf InTeach2020(intT).DDHH(iDD)(iHH).intKnum(1) <> intKnum Then
										intCnt = intCnt + 1
									Else
										Exit For
									End If
								ElseIf iHH = iH AndAlso iDD = iD Then
									intCnt = intCnt + intLEN
								Else
									intCnt = intCnt + 1
								End If
							Else
								Exit For
							End If
						Else
							Exit For
						End If
					Next 
					' 33 replaces any code still held in e, including soft codes such as 21, 25 or
					' 27.
					If intCnt > gintOPTREN AndAlso gintOPTREN > 0 Then e = 33
				End If
			End If
			'同じクラスの授業
			If Teach(intT).optONAJ = 1 AndAlso Lesson(intL).intNOCount = 0 Then
				For j = 1 To gintHour
					' For a teacher with optONAJ set, any other hour that day in which the teacher
					' teaches the same class a lesson with intNOCount other than 1 gives 39. This
					' code does not jump, so later rules may replace it.
					If j <> iH AndAlso InTeach2020(intT).DDHH(iD)(j).intNum(0) > 0 AndAlso (e <> 62 Or TENAOSI.TenaLEVEL > 1) Then
						If InTeach2020(intT).DDHH(iD)(j).intHOPT(1) < 29 Then
							If intC = JUGYO(InTeach2020(intT).DDHH(iD)(j).intNum(1)).CRLT(0).intC AndAlso Lesson(JUGYO(InTeach2020(intT).DDHH(iD)(j).intNum(1)).CRLT(0).intL).intNOCount <> 1 Then
								e = 39
							End If
						Else
							S = InTeach2020(intT).DDHH(iD)(j).intNum(1)
							For y = 1 To Sentaku(S).intCRLTMAX
								If Sentaku(S).CRLT(y).intT = intT Then
									If intC = Sentaku(S).CRLT(y).intC AndAlso Lesson(Sentaku(S).CRLT(y).intL).intNOCount <> 1 Then
										e = 39
										Exit For
									End If
								End If
							Next 
						End If
					End If
				Next 
			End If
			'先生の空き時間
			If (gintOPT1JKN > 0 AndAlso Teach(intT).opt1JKN = 0) Or Teach(intT).optNJKN > 0 Then
				intCnt = 0
				intAM = 0
				For j = 1 To gintHour
					' The block's own hours are excluded for lengths up to 3. Free hours are empty
					' hours the teacher has not switched off, and hours holding an uncounted
					' lesson (intNOCount = 1) also count. intAM counts those up to gintHiruyasumi,
					' or up to hour 4 when no break hour is set.
					If j = iH Or (j = iH + 1 AndAlso intLEN = 2) Or (j = iH + 1 AndAlso intLEN = 3) Or (j = iH + 2 AndAlso intLEN = 3) Then
						Continue For
					End If
					If InTeach2020(intT).DDHH(iD)(j).intNum(0) = 0 AndAlso Teach(intT).iOPT.iNM(iD, j) > 0 Then
						' An option value of 89 or more counts as free only when gintOPT1JKI or
						' the teacher's opt1JKin is 1.
						If Teach(intT).iOPT.iNM(iD, j) < 89 Or gintOPT1JKI = 1 OrElse Teach(intT).opt1JKin = 1 Then
							intCnt = intCnt + 1
							If j <= gintHiruyasumi Or (j <= 4 AndAlso gintHiruyasumi <= 0) Then intAM = intAM + 1
						End If
					Else
						If InTeach2020(intT).DDHH(iD)(j).intHOPT(1) < 29 Then
							X = JUGYO(InTeach2020(intT).DDHH(iD)(j).intNum(1)).CRLT(0).intL
						Else
							S = InTeach2020(intT).DDHH(iD)(j).intNum(1)
							For y = 1 To Sentaku(S).intCRLTMAX
								If Sentaku(S).CRLT(y).intT = intT Then
									X = Sentaku(S).CRLT(y).intL
									Exit For
								End If
							Next 
						End If
						If Lesson(X).intNOCount = 1 Then
							intCnt = intCnt + 1
							If j <= gintHiruyasumi Or (j <= 4 AndAlso gintHiruyasumi <= 0) Then intAM = intAM + 1
						End If
					End If
				Next 
				If gintOPT1JKN > 0 AndAlso Teach(intT).opt1JKN = 0 AndAlso Teach(intT).optNJKN <= 0 Then
					' The check needs at least gintOPT1JKN free hours, or optNJKN when the teacher
					' sets one. Any code other than those listed is left as it is. For example,
					' gintOPT1JKN = 1 gives 35 when no free hour is found.
					If intCnt <= gintOPT1JKN - 1 AndAlso (e = 0 Or e = 20 Or e = 21 Or e = 22 Or e = 25 Or e = 27 Or e = 33) Then e = 35
				ElseIf Teach(intT).optNJKN > 0 Then
					If intCnt <= Teach(intT).optNJKN - 1 AndAlso (e = 0 Or e = 20 Or e = 21 Or e = 22 Or e = 25 Or e = 27 Or e = 33) Then e = 35
				End If
				' The morning rule sets 35 whatever e holds at this point, when no free hour falls
				' before the break.
				If gintOPTGOZEN > 0 OrElse Teach(intT).optGOZEN > 0 Then
					If intAM = 0 AndAlso gintOPT1JKN > 0 AndAlso Teach(intT).opt1JKN <= 0 Then e = 35
				End If
			End If
		End If
		
errChk: 
		' Hard stops reach this label by GoTo with their code. Otherwise the last value written to
		' e is returned, and 0 means that no rule objected.
		fChkTJ = e
	End Function
End Module

' Builds print rows for a timetable and resolves which lesson fills a given row at a given day and
' hour. sPTEAJCount expands each input entry into as many rows as the most lessons that entry's
' intT ever has in one day/hour cell, writing the rows into basLogging.WKPrnTable and WKPrnTableT.
' The four lookup subs take one such row (iNum as the key, iCNT as a 1-based ordinal) plus a day
' and hour, and fill CRLTS with the iCNT-th matching lesson. Fixed lessons (Define.JUGYO) are
' always enumerated before selective-course groups (Define.Sentaku), and the count and the lookups
' walk lessons in the same order, so the ordinals line up.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module prin2
	'時間割表の科目数を数える
	Public Sub sPTEAJCount(ByRef wkPTable() As prin.tprnTBL)
		Dim wKD As Integer
		Dim wKH As Integer
		Dim iJ As Integer
		Dim by As Integer
		Dim kk As Integer
		Dim wC As Integer
		Dim k As Integer
		Dim i As Integer
		Dim j As Integer
		Dim intKibo As Integer


        '統合用　時間割3326↓************************************************************
        ReDim basLogging.WKPrnTable(1)
        ReDim basLogging.WKPrnTableT(1)
        basLogging.WKPrnTable(0).iNum = 0
        basLogging.WKPrnTableT(0).iNum = 0
        Dim intOLD As Integer
		intOLD = 0

		' wkPTable(0).iNum is the number of entries; the entries themselves sit at indexes 1 to
		' iNum.
		If wkPTable(0).iNum <= 0 Then Exit Sub

        Dim C As Integer
        Dim intHUM As Integer
		For kk = 1 To wkPTable(0).iNum
			iJ = wkPTable(kk).iNum
			C = 0

			'入っているコマ数を求める
			by = 0
			' Every day/hour cell is scanned, and C counts the lessons of intT iJ in that cell;
			' only the largest per-cell count, kept in by, decides how many rows the entry gets.
			For wKD = 1 To Define.gintDay
				For wKH = 1 To Define.gintHour
					For wC = 1 To Define.gintJyugyo


                        ' A fixed lesson belongs to iJ through CRLT(0).intT, and each of its
                        ' placements k that lands on this cell adds one, so two placements in the
                        ' same cell count as two.
                        If Define.JUGYO(wC).CRLT(0).intT = iJ Then
                            '存在している場合

                            intHUM = Define.JUGYO(wC).numMAX

                            For k = 1 To intHUM
                                '希望仮の時間割配置
                                If wKD = Define.JUGYO(wC).intDnum(k) And wKH = Define.JUGYO(wC).intHnum(k) Then
                                    C = C + 1
                                End If
                            Next k

                        End If


                    Next wC


					'選択コースの場合
                    For i = 1 To Define.gintSJyugyo
                        '希望に時間割が無い場合
                        intKibo = 0
                        ' Looks for the first period index in this selective group at which any
                        ' lesson of iJ is flagged in this cell; once found, the remaining lessons
                        ' are skipped.
                        For j = 1 To Define.Sentaku(i).intCRLTMAX
                            If Define.Sentaku(i).CRLT(j).intT = iJ Then
                                '何時間目に走っているか
                                For k = 1 To Define.Sentaku(i).numMAX
                                    ' jFlg holds one character per period index k, and "○" marks
                                    ' that the lesson runs at that period; Mid returns an empty
                                    ' string past the end, so a short flag string never matches.
                                    If wKD = Define.Sentaku(i).intDnum(k) And wKH = Define.Sentaku(i).intHnum(k) And Mid(Define.Sentaku(i).CRLT(j).jFlg, k, 1) = "○" Then
                                        intKibo = k
                                        Exit For
                                    End If
                                Next k
                            End If
                            If intKibo > 0 Then Exit For
                        Next j
                        If intKibo > 0 Then
                            ' Once iJ is busy at period intKibo, every lesson in the group flagged
                            ' at that period is counted, not only iJ's, because the lookup subs
                            ' enumerate the group the same way. Example: four lessons, three
                            ' flagged at period 2, one of them iJ's, adds 3 to C.
                            For j = 1 To Define.Sentaku(i).intCRLTMAX
                                If Mid(Define.Sentaku(i).CRLT(j).jFlg, intKibo, 1) = "○" Then
                                    C = C + 1
                                End If
                            Next j
                        End If
                    Next i

                    ' Example: Monday 1st period gives C = 2 and Tuesday 3rd gives C = 4, so by
                    ' ends at 4 whatever the other cells hold.
                    If C > by Then by = C
					C = 0
                Next wKH
			Next wKD
			' The two tables are kept identical row for row; each row pairs the key iNum with an
			' ordinal iCNT that a lookup sub resolves to one lesson.
			If by > 0 Then
                ' ReDim Preserve keeps earlier rows and leaves one spare slot above the new last
                ' row. Example: intOLD = 3 and by = 4 give upper bound 8, and rows 4 to 7 receive
                ' iCNT 1 to 4.
                ReDim Preserve basLogging.WKPrnTable(intOLD + by + 1)
                ReDim Preserve basLogging.WKPrnTableT(intOLD + by + 1)
                For C = 1 To by
					intOLD = intOLD + 1
                    basLogging.WKPrnTable(intOLD).iNum = iJ
                    basLogging.WKPrnTableT(intOLD).iNum = iJ
                    basLogging.WKPrnTable(intOLD).iCNT = C
                    basLogging.WKPrnTableT(intOLD).iCNT = C
                Next C
			Else
				' An entry with no lessons at all still gets one row with iCNT 1, so every input
				' entry shows up in the output.
				intOLD = intOLD + 1
                ReDim Preserve basLogging.WKPrnTable(intOLD + 1)
                ReDim Preserve basLogging.WKPrnTableT(intOLD + 1)
                basLogging.WKPrnTable(intOLD).iNum = iJ
                basLogging.WKPrnTableT(intOLD).iNum = iJ
                basLogging.WKPrnTable(intOLD).iCNT = 1
                basLogging.WKPrnTableT(intOLD).iCNT = 1
            End If
			by = 0
		Next kk
        ' The final row count goes back into index 0 for whoever reads the tables next.
        basLogging.WKPrnTable(0).iNum = intOLD
        basLogging.WKPrnTableT(0).iNum = intOLD
    End Sub

	'クラス名から講座を得る
	Public Sub sPCLSJCRLT(ByVal iD As Integer, ByVal iH As Integer, ByRef wkPTable As prin.tprnTBL, ByRef CRLTS As tblCRLTStar)

        Dim k As Integer
		Dim wCRLT As Integer
		Dim wC As Integer
		Dim i As Integer
		Dim intKibo As Integer
		Dim intCNT As Integer
		Dim iClsNum As Integer
		Dim intOLD As Integer
		intOLD = 0

		'指定クラスを表示しているか？
		If wkPTable.iNum <= 0 Then Exit Sub

		'指定クラスは知っている
		iClsNum = wkPTable.iNum
		' Resolves the wkPTable.iCNT-th lesson at day iD, hour iH whose intC equals wkPTable.iNum;
		' intCNT numbers the candidates in the same order sPTEAJCount uses to count them.
		intCNT = 0
		' CRLTS is cleared only after the iNum check, so for iNum <= 0 the caller's CRLTS is left
		' as it was; if no lesson reaches the ordinal, CRLTS comes back cleared.
		CRLTS.intC = 0
		CRLTS.intR = 0
        CRLTS.intL = 0
        CRLTS.intT = 0
        CRLTS.KakuFLG = ""
		CRLTS.sName = ""

        '固定時間割がＯＫか？
        Dim intHUM As Integer
        For wC = 1 To Define.gintJyugyo
			'存在している場合
			If Define.JUGYO(wC).CRLT(0).intC = iClsNum Then
                ' Every placement of this fixed lesson is checked against the requested cell, and
                ' each one that matches takes its own ordinal.
                intHUM = Define.JUGYO(wC).numMAX
				For k = 1 To intHUM
					'希望仮の時間割配置
                    If iD = Define.JUGYO(wC).intDnum(k) And iH = Define.JUGYO(wC).intHnum(k) Then
                        intCNT = intCNT + 1
                        ' Fixed lessons come first in wC, then k order. Example: with two fixed
                        ' lessons in the cell, iCNT 1 and 2 name them and iCNT 3 names the first
                        ' flagged lesson of a selective group.
                        If intCNT = wkPTable.iCNT Then
                            'セットするクラス情報の設定
                            CRLTS.intC = Define.JUGYO(wC).CRLT(0).intC
                            CRLTS.intR = Define.JUGYO(wC).CRLT(0).intR
                            CRLTS.intL = Define.JUGYO(wC).CRLT(0).intL
                            CRLTS.intT = Define.JUGYO(wC).CRLT(0).intT
                            ' The star is set only when the global print flag is 1 and this
                            ' placement's intHOPT is in 20 to 23; otherwise KakuFLG stays empty.
                            If gintPRNStarFLG = 1 Then
                                Select Case Define.JUGYO(wC).intHOPT(k)
                                    Case 20 To 23
                                        CRLTS.KakuFLG = "☆"
                                End Select
                            End If
                            '講座名をセットする
                            CRLTS.sName = Trim(Define.JUGYO(wC).strName)
                            ' Leaving at the first match keeps later lessons from overwriting
                            ' CRLTS.
                            Exit Sub
                        End If
                    End If
                Next k
            End If
        Next wC

        '選択コースの場合
        For i = 1 To Define.gintSJyugyo
			'該当する単元の時限を求める
            intKibo = 0
            ' Finds the period index at which a lesson of this intC runs in the requested cell;
            ' the first lesson that matches decides intKibo.
            For wCRLT = 1 To Define.Sentaku(i).intCRLTMAX
                If Define.Sentaku(i).CRLT(wCRLT).intC = iClsNum Then
                    '何時間目に走っているか
                    For k = 1 To Define.Sentaku(i).numMAX
                        If iD = Define.Sentaku(i).intDnum(k) And iH = Define.Sentaku(i).intHnum(k) And Mid(Define.Sentaku(i).CRLT(wCRLT).jFlg, k, 1) = "○" Then
                            intKibo = k
                            Exit For
                        End If
                    Next k
                End If
                If intKibo > 0 Then Exit For
            Next wCRLT

            If intKibo > 0 Then
                '該当時限に単元
                For wCRLT = 1 To Define.Sentaku(i).intCRLTMAX
                    ' All lessons flagged at period intKibo are counted, whatever their intC, so a
                    ' returned selective lesson can carry an intC other than the key.
                    If Mid(Define.Sentaku(i).CRLT(wCRLT).jFlg, intKibo, 1) = "○" Then
                        intCNT = intCNT + 1
                        If intCNT = wkPTable.iCNT Then
                            'セットするクラス情報の設定
                            CRLTS.intC = Define.Sentaku(i).CRLT(wCRLT).intC
                            CRLTS.intR = Define.Sentaku(i).CRLT(wCRLT).intR
                            CRLTS.intL = Define.Sentaku(i).CRLT(wCRLT).intL
                            CRLTS.intT = Define.Sentaku(i).CRLT(wCRLT).intT
                            If gintPRNStarFLG = 1 Then
                                ' k still equals intKibo here because the search loop was left
                                ' through Exit For right after setting it; selective stars use 40
                                ' to 43, not the fixed range.
                                Select Case Define.Sentaku(i).intHOPT(k)
                                    Case 40 To 43
                                        CRLTS.KakuFLG = "☆"
                                End Select
                            End If

                            '講座名をセットする
                            CRLTS.sName = Trim(Define.Sentaku(i).JName(wCRLT))
                            ' Only reached for the exact ordinal, so CRLTS holds either this
                            ' lesson or the cleared values.
                            Exit Sub
                        End If
                    End If
                Next wCRLT
            End If
        Next i


    End Sub


    '時間講座名を校舎を特定して得る
    Public Sub sPLSNJCRLT(ByVal iD As Integer, ByVal iH As Integer, ByRef wkPTable As prin.tprnTBL, ByRef CRLTS As tblCRLTStar)

        Dim k As Integer
		Dim wCRLT As Integer
		Dim wC As Integer
		Dim i As Integer
		Dim intKibo As Integer
		Dim intCNT As Integer
		Dim iClsNum As Integer
		Dim intOLD As Integer
		intOLD = 0

		'指定教室を表示しているか？
		If wkPTable.iNum <= 0 Then Exit Sub

		'指定クラスは知っている
        iClsNum = wkPTable.iNum
		' Same enumeration as sPCLSJCRLT, but fixed and selective lessons are selected by intL
		' instead of intC.
		intCNT = 0
		CRLTS.intC = 0
		CRLTS.intR = 0
        CRLTS.intL = 0
        CRLTS.intT = 0
        CRLTS.KakuFLG = ""
		' With iNum <= 0 the sub has already returned, so these cleared values appear only when
		' the key is positive.
		CRLTS.sName = ""


        '固定時間割がＯＫか？
        Dim intHUM As Integer
        For wC = 1 To Define.gintJyugyo
			'存在している場合
			If Define.JUGYO(wC).CRLT(0).intL = iClsNum Then
                intHUM = Define.JUGYO(wC).numMAX
				For k = 1 To intHUM
					'希望仮の時間割配置
                    If iD = Define.JUGYO(wC).intDnum(k) And iH = Define.JUGYO(wC).intHnum(k) Then
                        intCNT = intCNT + 1
                        ' The ordinal spans both passes, so a fixed match at this cell always
                        ' takes a lower iCNT than any selective match.
                        If intCNT = wkPTable.iCNT Then
                            'セットするクラス情報の設定
                            CRLTS.intC = Define.JUGYO(wC).CRLT(0).intC
                            CRLTS.intR = Define.JUGYO(wC).CRLT(0).intR
                            CRLTS.intL = Define.JUGYO(wC).CRLT(0).intL
                            CRLTS.intT = Define.JUGYO(wC).CRLT(0).intT
                            If gintPRNStarFLG = 1 Then
                                Select Case Define.JUGYO(wC).intHOPT(k)
                                    Case 20 To 23
                                        CRLTS.KakuFLG = "☆"
                                End Select
                            End If
                            '講座名をセットする
                            CRLTS.sName = Trim(Define.JUGYO(wC).strName)
                            Exit Sub
                        End If
                    End If
                Next k
            End If

		Next wC

        '選択コースの場合
        For i = 1 To Define.gintSJyugyo
			'該当する単元の時限を求める
            intKibo = 0
            For wCRLT = 1 To Define.Sentaku(i).intCRLTMAX
                ' The selective search keys on each lesson's intL to find the period, then counts
                ' every lesson flagged at that period.
                If Define.Sentaku(i).CRLT(wCRLT).intL = iClsNum Then
                    '何時間目に走っているか
                    For k = 1 To Define.Sentaku(i).numMAX
                        If iD = Define.Sentaku(i).intDnum(k) And iH = Define.Sentaku(i).intHnum(k) And Mid(Define.Sentaku(i).CRLT(wCRLT).jFlg, k, 1) = "○" Then
                            intKibo = k
                            Exit For
                        End If
                    Next k
                End If
                If intKibo > 0 Then Exit For
            Next wCRLT
            If intKibo > 0 Then
                '該当時限に単元
                For wCRLT = 1 To Define.Sentaku(i).intCRLTMAX
                    If Mid(Define.Sentaku(i).CRLT(wCRLT).jFlg, intKibo, 1) = "○" Then
                        intCNT = intCNT + 1
                        If intCNT = wkPTable.iCNT Then
                            'セットするクラス情報の設定
                            CRLTS.intC = Define.Sentaku(i).CRLT(wCRLT).intC
                            CRLTS.intR = Define.Sentaku(i).CRLT(wCRLT).intR
                            CRLTS.intL = Define.Sentaku(i).CRLT(wCRLT).intL
                            CRLTS.intT = Define.Sentaku(i).CRLT(wCRLT).intT
                            If gintPRNStarFLG = 1 Then
                                ' intHOPT is indexed by k, which the earlier Exit For left equal
                                ' to intKibo.
                                Select Case Define.Sentaku(i).intHOPT(k)
                                    Case 40 To 43
                                        CRLTS.KakuFLG = "☆"
                                End Select
                            End If

                            '講座名をセットする
                            CRLTS.sName = Trim(Define.Sentaku(i).JName(wCRLT))
                            ' Returning here leaves any later groups unexamined; a group listed
                            ' earlier in Sentaku always takes the lower ordinals.
                            Exit Sub
                        End If
                    End If
                Next wCRLT
            End If

		Next i

    End Sub


    '教室名を特定して得る
    Public Sub sPROMJCRLT(ByVal iD As Integer, ByVal iH As Integer, ByRef wkPTable As prin.tprnTBL, ByRef CRLTS As tblCRLTStar)

        Dim k As Integer
		Dim wCRLT As Integer
		Dim wC As Integer
		Dim i As Integer
		Dim intKibo As Integer
		Dim intCNT As Integer
		Dim iRmNum As Integer
		Dim intOLD As Integer
		intOLD = 0

		'指定教室を表示しているか？
		If wkPTable.iNum <= 0 Then Exit Sub

		'指定クラスは知っている
		iRmNum = wkPTable.iNum
		' Same enumeration again, selecting by intR, so each row's iCNT picks among the lessons
		' that share a room number in this cell.
		intCNT = 0
		CRLTS.intC = 0
		CRLTS.intR = 0
        CRLTS.intL = 0
        CRLTS.intT = 0
        CRLTS.KakuFLG = ""
		CRLTS.sName = ""

        Dim intHUM As Integer
        '固定時間割がＯＫか？
        For wC = 1 To Define.gintJyugyo
			'存在している場合
			If Define.JUGYO(wC).CRLT(0).intR = iRmNum Then
                intHUM = Define.JUGYO(wC).numMAX
				For k = 1 To intHUM
					'希望仮の時間割配置
                    If iD = Define.JUGYO(wC).intDnum(k) And iH = Define.JUGYO(wC).intHnum(k) Then
                        intCNT = intCNT + 1
                        If intCNT = wkPTable.iCNT Then
                            'セットするクラス情報の設定
                            CRLTS.intC = Define.JUGYO(wC).CRLT(0).intC
                            CRLTS.intR = Define.JUGYO(wC).CRLT(0).intR
                            CRLTS.intL = Define.JUGYO(wC).CRLT(0).intL
                            CRLTS.intT = Define.JUGYO(wC).CRLT(0).intT
                            If gintPRNStarFLG = 1 Then
                                Select Case Define.JUGYO(wC).intHOPT(k)
                                    Case 20 To 23
                                        CRLTS.KakuFLG = "☆"
                                End Select
                            End If
                            '講座名をセットする
                            CRLTS.sName = Trim(Define.JUGYO(wC).strName)
                            Exit Sub
                        End If
                    End If
                Next k
            End If

		Next wC

        '選択コースの場合
        For i = 1 To Define.gintSJyugyo
			'該当する単元の時限を求める
            intKibo = 0
            For wCRLT = 1 To Define.Sentaku(i).intCRLTMAX
                ' Only lessons whose intR matches can fix the period, but the counting pass below
                ' includes every flagged lesson in the group.
                If Define.Sentaku(i).CRLT(wCRLT).intR = iRmNum Then
                    '何時間目に走っているか
                    For k = 1 To Define.Sentaku(i).numMAX
                        If iD = Define.Sentaku(i).intDnum(k) And iH = Define.Sentaku(i).intHnum(k) And Mid(Define.Sentaku(i).CRLT(wCRLT).jFlg, k, 1) = "○" Then
                            intKibo = k
                            Exit For
                        End If
                    Next k
                End If
                If intKibo > 0 Then Exit For
            Next wCRLT
            If intKibo > 0 Then
                '該当時限に単元
                For wCRLT = 1 To Define.Sentaku(i).intCRLTMAX
                    ' A group with no flag at intKibo for any lesson adds nothing; intCNT
                    ' continues into the next group.
                    If Mid(Define.Sentaku(i).CRLT(wCRLT).jFlg, intKibo, 1) = "○" Then
                        intCNT = intCNT + 1
                        If intCNT = wkPTable.iCNT Then
                            'セットするクラス情報の設定
                            CRLTS.intC = Define.Sentaku(i).CRLT(wCRLT).intC
                            CRLTS.intR = Define.Sentaku(i).CRLT(wCRLT).intR
                            CRLTS.intL = Define.Sentaku(i).CRLT(wCRLT).intL
                            CRLTS.intT = Define.Sentaku(i).CRLT(wCRLT).intT
                            If gintPRNStarFLG = 1 Then
                                Select Case Define.Sentaku(i).intHOPT(k)
                                    Case 40 To 43
                                        CRLTS.KakuFLG = "☆"
                                End Select
                            End If

                            '講座名をセットする
                            CRLTS.sName = Trim(Define.Sentaku(i).JName(wCRLT))
                            ' No match past the last group leaves CRLTS cleared, which callers see
                            ' as an empty slot.
                            Exit Sub
                        End If
                    End If
                Next wCRLT
            End If

        Next i


    End Sub

	'先生名を特定して科目名を得る
	Public Sub sPTEAJCRLT(ByVal iD As Integer, ByVal iH As Integer, ByRef wkPTable As prin.tprnTBL, ByRef CRLTS As tblCRLTStar)

		Dim k As Integer
		Dim wCRLT As Integer
		Dim wC As Integer
		Dim i As Integer
		Dim intKibo As Integer
		Dim intCNT As Integer
		Dim iECNum As Integer
		Dim intOLD As Integer
		intOLD = 0

		'指定クラスを表示しているか？
		If wkPTable.iNum <= 0 Then Exit Sub

		'指定クラスは知っている
		iECNum = wkPTable.iNum
		' Selects by intT, the same key and lesson order sPTEAJCount uses, so iCNT 1 to by for an
		' entry resolves one by one in its busiest cell. Example: by = 3 and a cell holding one
		' lesson: iCNT 1 finds it, while iCNT 2 and 3 return CRLTS cleared.
		intCNT = 0
		CRLTS.intC = 0
		CRLTS.intR = 0
        CRLTS.intL = 0
        CRLTS.intT = 0
        CRLTS.KakuFLG = ""
		CRLTS.sName = ""

        '固定時間割がＯＫか？
        Dim intHUM As Integer
        For wC = 1 To Define.gintJyugyo
			'存在している場合
			If Define.JUGYO(wC).CRLT(0).intT = iECNum Then
                intHUM = Define.JUGYO(wC).numMAX
				For k = 1 To intHUM
					'希望仮の時間割配置
                    If iD = Define.JUGYO(wC).intDnum(k) And iH = Define.JUGYO(wC).intHnum(k) Then
                        intCNT = intCNT + 1
                        If intCNT = wkPTable.iCNT Then
                            'セットするクラス情報の設定
                            CRLTS.intC = Define.JUGYO(wC).CRLT(0).intC
                            CRLTS.intR = Define.JUGYO(wC).CRLT(0).intR
                            CRLTS.intL = Define.JUGYO(wC).CRLT(0).intL
                            CRLTS.intT = Define.JUGYO(wC).CRLT(0).intT
                            If gintPRNStarFLG = 1 Then
                                Select Case Define.JUGYO(wC).intHOPT(k)
                                    Case 20 To 23
                                        CRLTS.KakuFLG = "☆"
                                End Select
                            End If
                            '講座名をセットする
                            CRLTS.sName = Trim(Define.JUGYO(wC).strName)
                            Exit Sub
                        End If
                    End If
                Next k
            End If
        Next wC

        '選択コースの場合
        For i = 1 To Define.gintSJyugyo
			'該当する単元の時限を求める
            intKibo = 0
            For wCRLT = 1 To Define.Sentaku(i).intCRLTMAX
                ' A selective group is reached only if one of its lessons has this intT and is
                ' flagged in this cell.
                If Define.Sentaku(i).CRLT(wCRLT).intT = iECNum Then
                    '何時間目に走っているか
                    For k = 1 To Define.Sentaku(i).numMAX
                        If iD = Define.Sentaku(i).intDnum(k) And iH = Define.Sentaku(i).intHnum(k) And Mid(Define.Sentaku(i).CRLT(wCRLT).jFlg, k, 1) = "○" Then
                            intKibo = k
                            Exit For
                        End If
                    Next k
                End If
                If intKibo > 0 Then Exit For
            Next wCRLT

            If intKibo > 0 Then
                '該当時限に単元
                For wCRLT = 1 To Define.Sentaku(i).intCRLTMAX
                    ' As in the count, every lesson flagged at this period is numbered, so the
                    ' ordinal sequence here mirrors C in sPTEAJCount.
                    If Mid(Define.Sentaku(i).CRLT(wCRLT).jFlg, intKibo, 1) = "○" Then
                        intCNT = intCNT + 1
                        If intCNT = wkPTable.iCNT Then
                            'セットするクラス情報の設定
                            CRLTS.intC = Define.Sentaku(i).CRLT(wCRLT).intC
                            CRLTS.intR = Define.Sentaku(i).CRLT(wCRLT).intR
                            CRLTS.intL = Define.Sentaku(i).CRLT(wCRLT).intL
                            CRLTS.intT = Define.Sentaku(i).CRLT(wCRLT).intT
                            If gintPRNStarFLG = 1 Then
                                Select Case Define.Sentaku(i).intHOPT(k)
                                    Case 40 To 43
                                        CRLTS.KakuFLG = "☆"
                                End Select
                            End If

                            '講座名をセットする
                            CRLTS.sName = Trim(Define.Sentaku(i).JName(wCRLT))
                            ' Stopping here returns the single lesson whose ordinal equals
                            ' wkPTable.iCNT.
                            Exit Sub
                        End If
                    End If
                Next wCRLT
            End If
        Next i


    End Sub

End Module

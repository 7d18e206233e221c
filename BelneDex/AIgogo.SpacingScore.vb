' Scores a proposed move by checking whether another placed period of the same lesson sits within
' a window of usable slots just before or after the destination slot. The window width is
' prin.gintOBIFLG, and slots whose gintKihon.iNM is 0, 17 or 57 are skipped. Hours wrap into the
' next day, and days wrap back to the first. A match sets Hyouka.iOBIFLG and adds status 7 through
' fHyoukaADD; teacher moves read JUGYO, other moves read Sentaku.
Option Strict Off
Option Explicit On
Partial Module AIgogo

	Function fWatchObi(ByRef TenaTEIAN As TENAOSI.tblTEIAN, ByRef Hyouka As tblHYOUKA) As Integer
		'**********************************************************************************
		'   関数名  : Function fWatchObi
		'   機能    : 転地直後連続コマ評価関数
		'   Return  : 評価ステータス
		'
		'   Argment : TenaTEIAN  - (INP)  移動後情報
		'           : Hyouka    - (I/O) 個別評価テーブル
		'
		'   機能説明: 教師の移動時に前後のコマも同じクラスの場合は評価する。
		'   注意事項:
		'
		'**********************************************************************************
		On Error Resume Next

		Dim tDDD, tDHH, cDDD, cDHH As Integer
		Dim iNUM, jNUM, kNUM, iLEN As Integer

		Dim ikoma As Integer
		Dim ic As Integer

		Dim iOBIFLG As Integer
		' Stays 0 when gintOBIFLG is not above 0 or when no neighbouring period matches.
		fWatchObi = 0
		'連続時間チェック

		If prin.gintOBIFLG > 0 Then
			' intSJ = 1 takes the JUGYO branch; any other value runs the same search over Sentaku.
			If TenaTEIAN.intSJ = 1 Then
				'１．教師の移動の場合
				iNUM = TenaTEIAN.intNum
				jNUM = TenaTEIAN.intJnum
				kNUM = TenaTEIAN.intKnum
				iLEN = TenaTEIAN.intLEN
				'２．移動先での一日２コマの場合
				'   分割授業の片方で移動（２－１．分割授業の残りが順次移動）
				If Lesson(JUGYO(iNUM).CRLT(0).intL).int2PerDay = 1 Then
					iOBIFLG = prin.gintOBIFLG
					iOBIFLG = (iOBIFLG + 1) / 2
				End If
				'３．移動先での探す候補コマの内前後１コマ単独
				If JUGYO(iNUM).numMAX >= 1 Then
					tDDD = TenaTEIAN.intDDD
					cDDD = tDDD
					tDHH = TenaTEIAN.intDHH
					cDHH = tDHH
					'探索
					For ikoma = 1 To prin.gintOBIFLG
						tDHH = tDHH + 1
						' Example: with gintHour = 6 and gintDay = 5, stepping forward from day 5
						' hour 6 gives hour 7, which wraps to day 1 hour 1.
						If tDHH > gintHour Then
							tDHH = 1
							tDDD = tDDD + 1
							If tDDD > gintDay Then
								tDDD = 1
							End If
						End If
						' Slots marked 0, 17 or 57 do not count toward the distance; the cursor
						' keeps moving past them.
						Do While gintKihon.iNM(tDDD, tDHH) = 0 Or gintKihon.iNM(tDDD, tDHH) = 17 Or gintKihon.iNM(tDDD, tDHH) = 57
							tDHH = tDHH + 1
							If tDHH > gintHour Then
								tDHH = 1
								tDDD = tDDD + 1
								If tDDD > gintDay Then
									tDDD = 1
								End If
							End If
						Loop
						cDHH = cDHH - 1
						' Mirrors the forward wrap: from day 1 hour 1 the cursor goes to day
						' gintDay, hour gintHour.
						If cDHH < 1 Then
							cDHH = gintHour
							cDDD = cDDD - 1
							If cDDD < 1 Then
								cDDD = gintDay
							End If
						End If
						Do While gintKihon.iNM(cDDD, cDHH) = 0 Or gintKihon.iNM(cDDD, cDHH) = 17 Or gintKihon.iNM(cDDD, cDHH) = 57
							cDHH = cDHH - 1
							If cDHH < 1 Then
								cDHH = gintHour
								cDDD = cDDD - 1
								If cDDD < 1 Then
									cDDD = gintDay
								End If
							End If
						Loop

						For ic = 1 To JUGYO(iNUM).numMAX
							' Periods with the moved period's own intJnum are skipped, so it is
							' never matched against itself.
							If JUGYO(iNUM).intJnum(ic) <> jNUM Then
								' And binds tighter than Or, so this holds when the period sits on
								' either the forward slot or the backward slot.
								If tDDD = JUGYO(iNUM).intDnum(ic) And tDHH = JUGYO(iNUM).intHnum(ic) Or cDDD = JUGYO(iNUM).intDnum(ic) And cDHH = JUGYO(iNUM).intHnum(ic) Then
									Hyouka.iOBIFLG = 1 '連続マイナス
									' The first match exits, so status 7 is added at most once per
									' call, to both the table and the result.
									Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
									fWatchObi = fHyoukaADD(fWatchObi, 7)
									Exit Function
								End If
							End If
						Next 
					Next ikoma
				End If
			Else
				'１．移動の場合
				iNUM = TenaTEIAN.intNum
				jNUM = TenaTEIAN.intJnum
				kNUM = TenaTEIAN.intKnum
				iLEN = TenaTEIAN.intLEN
				'２．移動先での一日２コマの場合
				'   分割授業の片方で移動（２－１．分割授業の残りが順次移動）
				iOBIFLG = prin.gintOBIFLG
				iOBIFLG = (iOBIFLG + 1) / 2
				For ic = 1 To Sentaku(iNUM).intCRLTMAX
					If Lesson(Sentaku(iNUM).CRLT(ic).intL).int2PerDay = 0 Then
						iOBIFLG = 0
						Exit For
					End If
				Next 
				'３．移動先での探す候補コマの内前後１コマ単独
				If Sentaku(iNUM).numMAX >= 1 Then
					tDDD = TenaTEIAN.intDDD
					cDDD = tDDD
					tDHH = TenaTEIAN.intDHH
					cDHH = tDHH
					'探索
					For ikoma = 1 To prin.gintOBIFLG
						tDHH = tDHH + 1
						If tDHH > gintHour Then
							tDHH = 1
							tDDD = tDDD + 1
							If tDDD > gintDay Then
								tDDD = 1
							End If
						End If
						Do While gintKihon.iNM(tDDD, tDHH) = 0 Or gintKihon.iNM(tDDD, tDHH) = 17 Or gintKihon.iNM(tDDD, tDHH) = 57
							tDHH = tDHH + 1
							If tDHH > gintHour Then
								tDHH = 1
								tDDD = tDDD + 1
								If tDDD > gintDay Then
									tDDD = 1
								End If
							End If
						Loop
						cDHH = cDHH - 1
						If cDHH < 1 Then
							cDHH = gintHour
							cDDD = cDDD - 1
							If cDDD < 1 Then
								cDDD = gintDay
							End If
						End If
						Do While gintKihon.iNM(cDDD, cDHH) = 0 Or gintKihon.iNM(cDDD, cDHH) = 17 Or gintKihon.iNM(cDDD, cDHH) = 57
							cDHH = cDHH - 1
							If cDHH < 1 Then
								cDHH = gintHour
								cDDD = cDDD - 1
								If cDDD < 1 Then
									cDDD = gintDay
								End If
							End If
						Loop

						For ic = 1 To Sentaku(iNUM).numMAX
							If Sentaku(iNUM).intJnum(ic) <> jNUM Then
								If tDDD = Sentaku(iNUM).intDnum(ic) And tDHH = Sentaku(iNUM).intHnum(ic) Or cDDD = Sentaku(iNUM).intDnum(ic) And cDHH = Sentaku(iNUM).intHnum(ic) Then
									Hyouka.iOBIFLG = 1 '連続マイナス
									Hyouka.StatFLG = fHyoukaADD(Hyouka.StatFLG, 7)
									fWatchObi = fHyoukaADD(fWatchObi, 7)
									Exit Function
								End If
							End If
						Next 
					Next ikoma
				End If
			End If
		End If
	End Function
End Module

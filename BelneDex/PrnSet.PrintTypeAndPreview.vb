' Sends a chosen print category to its selection form and draws the preview page for that
' category. comSenakuPrn stores the category number in gintPrnBANGO, sets the caption globals,
' saves the number under the "belneDexT" settings, shows the matching selection form and closes
' this form. pdPreview_PrintPage later reads gintPrnBANGO and gintViewPage to pick a drawing
' routine. For the list categories, gintTateFlg and gintPRNALLFLG choose the variant. The scroll
' handlers move the preview only when a scroll ends.
Option Strict Off
Option Explicit On
Partial Public Class PrnSet
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Set for the length of one pdPreview_PrintPage drawing pass and cleared once the category
	''' routine returns.
	''' </summary>
	Private PrintPageBusy As Boolean

	''' <summary>
	''' Resets gintFileflg to 0 on every call. Selection forms are shared: PrnFrm1 serves 1, 4, 7
	''' and 54; PrnFrm2 serves 2, 5, 8 and 55; PrnFrm5 serves 10, 11 and 56. An Index that matches
	''' no case only closes the form.
	''' </summary>
	Private Sub comSenakuPrn(ByRef Index As Integer)
		gintFileflg = 0
		Select Case Index
			'先生
			Case 1
				gintPrnBANGO = 1 '先生データの設定
				gstrPrnCapName = "先生授業設定印刷　＆ プレビュー（対象を選択）"
				' The settings key includes gstrPrtReg, so the number is stored separately for
				' each gstrPrtReg value. The globals are assigned before Show, so they are already
				' set when the form appears.
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm1.Instance.Show()
				'クラス
			Case 2
				gintPrnBANGO = 2
				gstrPrnCapName = "クラス授業設定印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm2.Instance.Show()
				'選択
			Case 3
				gintPrnBANGO = 3
				gstrPrnCapName = "選択授業設定印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm3.Instance.Show()
				'先生時間割
			Case 4
				gintPrnBANGO = 4 '先生時間割の設定
				gstrPrnCapName = "先生時間割印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm1.Instance.Show()
				'クラス時間割
			Case 5
				gintPrnBANGO = 5
				gstrPrnCapName = "クラス時間割印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm2.Instance.Show()
			Case 10
				gintPrnBANGO = 10 '教室時間割の設定
				gstrPrnCapName = "教室時間割印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm5.Instance.Show()
				'残り駒
			Case 6
				gintPrnBANGO = 6 '残り駒の設定
				' Unlike the other categories, remaining pieces uses a print-order caption and
				' sets the button text to print rather than OK.
				gstrPrnCapName = "残り駒　印刷順指定"
				gstrComCapName = "印刷"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				PrnFrm4.Instance.Show()
			Case 99
				Close()
			Case 7
				gintPrnBANGO = 7
				gstrPrnCapName = "先生一覧印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm1.Instance.Show()
			Case 8
				gintPrnBANGO = 8
				gstrPrnCapName = "クラス一覧印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm2.Instance.Show()
			Case 11
				gintPrnBANGO = 11
				gstrPrnCapName = "教室一覧印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm5.Instance.Show()
			Case 12 '科目一覧
				gintPrnBANGO = 12 '科目一覧
				gstrPrnCapName = "科目一覧印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm6.Instance.Show()
			Case 9
				Close()
				' Shows the shared PrnSet instance after closing this one; Me.Close below still
				' runs afterwards.
				PrnSet.Instance.Show()

			Case 13
				gintPrnBANGO = 13 'クラス先生授業設定印刷の設定
				gstrPrnCapName = "クラス先生授業設定印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm12.Instance.Show()

			Case 54 '振替
				' Grows HnTeach2020 to upper bound gintTeach+1 and fills only slots intHnTeach+1
				' through gintTeach. For example, with intHnTeach 10 and gintTeach 12 the bound
				' becomes 13, slots 11 and 12 get new TblIN2020(True) and slot 13 is left empty.
				' intHnTeach is not changed here.
				If gintTeach > intHnTeach Then
					ReDim Preserve HnTeach2020(gintTeach + 1)
					Dim Cnt As Integer
					For Cnt = intHnTeach + 1 To gintTeach
						HnTeach2020(Cnt) = New TblIN2020(True)
					Next
				End If
				gintPrnBANGO = 54 '振替分の先生データの設定
				gstrPrnCapName = "授業振替分(先生)の印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm1.Instance.Show()
			Case 55 '振替
				' Same growth rule as the teacher case, applied to HnClass2020 using gintClass and
				' intHnClass.
				If gintClass > intHnClass Then
					ReDim Preserve HnClass2020(gintClass + 1)
					Dim Cnt As Integer
					For Cnt = intHnClass + 1 To gintClass
						HnClass2020(Cnt) = New TblIN2020(True)
					Next
				End If
				gintPrnBANGO = 55 '振替分のクラスデータの設定
				gstrPrnCapName = "授業振替分(クラス)の印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm2.Instance.Show()
			Case 56 '振替
				' Same growth rule applied to HnRoom2020 using gintRoom and intHnRoom.
				If gintRoom > intHnRoom Then
					ReDim Preserve HnRoom2020(gintRoom + 1)
					Dim Cnt As Integer
					For Cnt = intHnRoom + 1 To gintRoom
						HnRoom2020(Cnt) = New TblIN2020(True)
					Next
				End If
				gintPrnBANGO = 56 '振替分の教室データの設定
				gstrPrnCapName = "授業振替分(教室)の印刷　＆ プレビュー（対象を選択）"
				Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))
				gstrComCapName = "Ｏ Ｋ"
				PrnFrm5.Instance.Show()
		End Select

		' Runs after every case, including 9 and 99, which have already called Close.
		Me.Close()
	End Sub

	Private Sub Vbar_Change(ByVal newScrollValue As Integer)
		' Top equals -(value × 2) / 15; a scroll value of 30 gives Top -4, so larger values move
		' the picture further up.
		PicPreview.Top = 0.06666666666666667 * -(newScrollValue * 2.0)
	End Sub

	''' <summary>
	''' Acts only on EndScroll, so the preview stays still during a drag and moves once the thumb is
	''' released.
	''' </summary>
	Private Sub Hbar_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs)
		Select Case eventArgs.Type
			Case System.Windows.Forms.ScrollEventType.EndScroll
				Call Hbar_Change(eventArgs.NewValue)
		End Select
	End Sub

	Private Sub Vbar_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs)
		Select Case eventArgs.Type
			Case System.Windows.Forms.ScrollEventType.EndScroll
				Call Vbar_Change(eventArgs.NewValue)
		End Select
	End Sub

	'印刷（プレビュー画面）
	Private Sub pdPreview_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles pdPreview.PrintPage
		' PrintPageBusy guards against a nested PrintPage. While one page is being drawn, another call
		' returns without drawing.
		If PrintPageBusy = True Then Exit Sub
		PrintPageBusy = True

		Dim pagecnt As Integer

		' One event draws one page, which gintViewPage selects, not a counter kept across events.
		pagecnt = gintViewPage

		'印刷用紙を選択
		'現在プレビュー画面に表示している印刷用紙のサイズ
		e.PageSettings.PaperSize = mdi2020.Instance.CmnDialogPrint.PrinterSettings.DefaultPageSettings.PaperSize

		'余白内の高さと印刷用紙の高さの比率をとる
		PMRacio = CSng(e.MarginBounds.Height / e.PageBounds.Height)

		' For 7, 8, 11, 12 and 13, gintTateFlg = 1 takes priority over gintPRNALLFLG = 1, and the
		' plain routine is the fallback. Category 9 and any unlisted number draw nothing.
		Select Case gintPrnBANGO

			'先生
			Case 1
				prnTeaOpt(e, pagecnt)

				'クラス
			Case 2
				prnClsOpt(e, pagecnt)

				'選択
			Case 3
				prnSenOpt(e, pagecnt)

				'先生　時間割 
			Case 4
				prnTeaKekaDisp(e, pagecnt)

				'クラス　時間割
			Case 5
				prnClsKekaDisp(e, pagecnt)
			Case 10
				prnRomKekaDisp(e, pagecnt)

			Case 54 '振替
				prnTeaKekaDispC(e, pagecnt)
			Case 55 '振替
				prnClsKekaDispC(e, pagecnt)
			Case 56 '振替
				prnRomKekaDispC(e, pagecnt)

				'残り駒
			Case 6
				prnNokoriKeka(e, pagecnt)

				'状況一覧
			Case 7
				If gintTateFlg = 1 Then '縦
					prnTeaKekaRanT(e, pagecnt)
				ElseIf gintPRNALLFLG = 1 Then
					prnTeaKekaRanA(e, pagecnt)
				Else
					prnTeaKekaRan(e, pagecnt)
				End If

			Case 8
				If gintTateFlg = 1 Then '縦
					prnClsKekaRanT(e, pagecnt)
				ElseIf gintPRNALLFLG = 1 Then
					prnClsKekaRanA(e, pagecnt)
				Else
					prnClsKekaRan(e, pagecnt)
				End If

			Case 11
				If gintTateFlg = 1 Then '縦
					prnRomKekaRanT(e, pagecnt)
				ElseIf gintPRNALLFLG = 1 Then
					prnRomKekaRanA(e, pagecnt)
				Else
					prnRomKekaRan(e, pagecnt)
				End If

			Case 12 '科目一覧
				If gintTateFlg = 1 Then '縦
					prnLsnKekaRanT(e, pagecnt)
				ElseIf gintPRNALLFLG = 1 Then
					prnLsnKekaRanA(e, pagecnt)
				Else
					prnLsnKekaRan(e, pagecnt)
				End If

			Case 13 'クラス先生設定
				If gintTateFlg = 1 Then '縦
					prnCTKekaRanT(e, pagecnt)
				ElseIf gintPRNALLFLG = 1 Then
					prnCTKekaRanA(e, pagecnt)
				Else
					prnCTKekaRan(e, pagecnt)
				End If


			Case 9

		End Select

		PrintPageBusy = False

		' Always False, so each print run ends after the single page chosen above.
		e.HasMorePages = False

	End Sub

	Private Sub PicPreview_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicPreview.MouseWheel
		' Ctrl plus the wheel only checks CheckZoom; a plain wheel does nothing here, and this
		' handler never unchecks it.
		If (Control.ModifierKeys And System.Windows.Forms.Keys.Control) = System.Windows.Forms.Keys.Control Then
			CheckZoom.CheckState = System.Windows.Forms.CheckState.Checked
		End If
	End Sub

End Class

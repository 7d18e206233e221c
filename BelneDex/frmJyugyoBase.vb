' Shows a dialog of check boxes, one per lesson in the shared JUGYO table, laid out in columns of
' LowPer rows and split into pages of PagePer boxes, with OK, Cancel, next-page and font-size
' controls. Loading, run from the Load event, orders gintPrnOptJyu by grade, sizes the form, and
' places and labels each box. ConsiderSize works out how many columns fit the host window and the
' page count, and frmJyugyoBase_Paint redoes the layout after a font-ratio change. PagePer,
' PageMax and PageNow are shared by the layout code and the next-page button, so they must stay
' consistent. Closing goes ahead only when Closes returns True.
Option Strict Off
Option Explicit On
Public Class frmJyugyoBase
	Inherits System.Windows.Forms.Form
	Private strTitle As String = ""
	Public Property TitleText() As String
		Get
			TitleText = strTitle
		End Get
		Set(ByVal Value As String)
			strTitle = Value
			Me.Text = Value
		End Set
	End Property
	Public chkSenPrn3() As CheckBox '総合通常クラス

	''' <summary>
	''' Set to 1 by OK and 2 by Cancel; starts at 2, so a close by any other route reads as Cancel.
	''' </summary>
	Public Overridable Property closetype As Integer = 2
	Public Overridable Property WidthMax As Integer
	Public Overridable Property PagePer As Integer
	Public Overridable Property PageMax As Integer
	Public Overridable Property PageLow As Integer
	Public Overridable Property PageNow As Integer
	Public Overridable Property LowPer As Integer
	''' <summary>
	''' Box 0 is the designer template and boxes 1 to gintJyugyo are the lessons.
	''' </summary>
	Public Overridable Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
	End Sub

	Private Sub comSenPrn3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn3_4.Click, _comSenPrn3_1.Click, _comSenPrn3_0.Click
		' Each button's Tag selects the action: 0 is OK, 1 is Cancel, 4 shows the next page.
		Select Case CInt(eventSender.Tag)
			Case 0
				closetype = 1
				Me.DialogResult = System.Windows.Forms.DialogResult.OK
				Me.Close()
			Case 1
				closetype = 2
				Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
				Me.Close()
			Case 4

				Dim J As Integer
				' Hides the boxes on the current page. With PagePer 20 and PageNow 2 that is boxes
				' 21 to 40, stopping early at the last lesson.
				For J = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If J > gintJyugyo Then Exit For
					chkSenPrn3(J).Visible = False
				Next J
				PageNow = PageNow + 1
				' Paging wraps, so after the last page the button returns to page 1.
				If PageMax < PageNow Then
					PageNow = 1
				End If
				For J = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
					If J > gintJyugyo Then Exit For
					chkSenPrn3(J).Visible = True
				Next J
		End Select
	End Sub
	Public Overridable Sub Loading()
		' ReDim Preserve keeps existing entries and allows one slot past the last lesson.
		ReDim Preserve gintPrnOptJyu(gintJyugyo + 1)
		CheckBoxARM(chkSenPrn3, gintJyugyo)
		' Slot 0 holds the designer check box, whose font and size are the base that every lesson
		' box is scaled from.
		chkSenPrn3(0) = _chkSenPrn3_0
		'フォーム内のコントロールを移動しやすいように初期化　必要時に使用
		Me.SuspendLayout()      '外観が大幅に異なる場合に使用
		'変数定義
		Dim i As Integer, j As Integer, ii As Integer, ss As Integer
		Dim grec(20) As Integer
		Try
			'コントロール使用禁止
			Me.Enabled = False
			gintFontRatioJ = GetSetting("belneDexT", "SIZE", "FontRatioJ", 10)
			' Rows per column shrink as the font grows: ratio 7 gives 26, 10 gives 20, 13 gives
			' 14.
			LowPer = 20 + 2 * (10 - gintFontRatioJ)
			Me.Width = (mdi2020.Instance.Width - 20 / GSngSysFntHRatio)
			WidthMax = 15 * Me.Width
			gintPrnTjunMax = gintJyugyo
			For i = 0 To gintJyugyo
				gintPrnOptJyu(i).iJUN = i
				gintPrnOptJyu(i).iCNT = 0
				gintPrnOptJyu(i).iNum = 0
			Next

			For i = 0 To gintJyugyo
				'CLASS
				Array.Clear(grec, 0, grec.Length)
				' A lesson gets grade index ii when its first class's trimmed strZoku1 equals
				' gstrNEN(ii). Only the first match is marked, so iCNT ends as ii * 100, or 0 when
				' nothing matches.
				If JUGYO(i).CRLT(0).intC > 0 And JUGYO(i).CRLT(0).intC <= gintClass Then
					For ii = 1 To 19
						If Trim(Class_Renamed(JUGYO(i).CRLT(0).intC).strZoku1) = gstrNEN(ii) Then
							grec(ii) = 1
							Exit For
						End If
					Next ii
				End If
				For ii = 1 To 19
					If grec(ii) = 1 Then
						If gintPrnOptJyu(i).iCNT = 0 Then
							gintPrnOptJyu(i).iCNT = ii * 100
						Else
							gintPrnOptJyu(i).iCNT = gintPrnOptJyu(i).iCNT + 1
						End If
					End If
				Next ii
			Next i

			ss = 0
			' Numbers lessons grade by grade, in index order within each grade. Grades 2, 1, 2 for
			' lessons 1 to 3 give iCNT 200, 100, 200 and iNum 2, 1, 3. Lessons with iCNT 0 or
			' above 1615 keep iNum 0.
			For ii = 100 To 1600 Step 100
				For j = 0 To 15
					For i = 1 To gintJyugyo
						If gintPrnOptJyu(i).iCNT = ii + j Then
							ss = ss + 1
							gintPrnOptJyu(i).iNum = ss    '順番を設定
						End If
					Next i
				Next j
			Next ii

			'フォントサイズ
			Select Case gintFontRatioJ
				Case 7
					_Option4_7.Checked = True
				Case 10
					_Option4_10.Checked = True
				Case 13
					_Option4_13.Checked = True
			End Select
			'
			If (gintJyugyo > 20) Then
				' With more than 20 lessons, the width grows with the column count Int(gintJyugyo
				' / LowPer) + 1. Dividing by 15 turns the twip-scale constants into the form's
				' units, matching the 15 * Me.Width used for WidthMax.
				Me.Width = (Int(gintJyugyo / LowPer) + 1) * 1700 / LowPer * 20 / 15 + 1668 / 15 / GSngSysFntHRatio
				Me.Height = 533.3333333333334 / GSngSysFntHRatio
			Else
				Me.Width = 553.3333333333334 / GSngSysFntHRatio
				Me.Height = 553.3333333333334 / GSngSysFntHRatio
			End If
			If (15 * Me.Width >= WidthMax) Then
				Me.Width = Int((WidthMax - 1700) / 1700) * 1700 / LowPer * 20 / 15 + 1668 / 15 / GSngSysFntHRatio
				PageMax = Int(gintJyugyo / PagePer) + 1
				Me.Top = 0
				Me.Left = 0
			Else
				PageMax = 1
			End If
			' Keeps the form from being narrower than the standard size.
			If 15 * Me.Width < 8300 / GSngSysFntHRatio Then                  '最小でも標準より狭くには出来ないようにする
				Me.Width = 553.3333333333334 / GSngSysFntHRatio
			End If
			WidthMax = 15 * Me.Width
			'１行に表示出来るセルの数の決定
			PageLow = Int((WidthMax - 1700) * GSngSysFntHRatio / 1700 * 10 / gintFontRatioJ)
			PagePer = PageLow * LowPer
			Call ConsiderSize()
			PageMax = Int(gintJyugyo / PagePer) + 1
			' Drops the empty page when the count fills pages exactly. With 40 lessons and PagePer
			' 20, PageMax is 3 - 1 = 2.
			If gintJyugyo > 0 AndAlso gintJyugyo Mod PagePer = 0 Then
				PageMax = PageMax - 1
			End If
			'
			PageNow = 1
			If (PageMax > 1) Then
				_comSenPrn3_4.Visible = True
				_comSenPrn3_4.Enabled = True
				_comSenPrn3_4.Left = 0.06666666666666667 * (WidthMax - 200 - 15 * _comSenPrn3_4.Width)
			Else
				_comSenPrn3_4.Visible = False
				_comSenPrn3_4.Enabled = False
			End If
			For i = 1 To gintJyugyo
				Call prnJColorSet(chkSenPrn3(i), i)
				' The row is the box's position on its page mod LowPer, and the column is that
				' position divided by LowPer. Under Option Strict Off, True counts as -1, so with
				' ratio 7 the column spacing divides by LowPer - 1.
				chkSenPrn3(i).Top = 0.06666666666666667 * ((((i - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + 1400) / GSngSysFntHRatio
				chkSenPrn3(i).Left = 0.06666666666666667 * (Int(((i - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (gintFontRatioJ = 7)) * 20 + 700) / GSngSysFntHRatio
				' Names are cut or padded to four characters, with "..." added when longer, so
				' "ABCDEF" shows as "ABCD... : " plus the class name.
				If Len(Trim(JUGYO(i).strName)) > 4 Then
					chkSenPrn3(i).Text = Trim(JUGYO(i).strName).PadRight(4).Substring(0, 4) & "... : " & Class_Renamed(JUGYO(i).CRLT(0).intC).strName
				Else
					chkSenPrn3(i).Text = Trim(JUGYO(i).strName).PadRight(4).Substring(0, 4) & " : " & Class_Renamed(JUGYO(i).CRLT(0).intC).strName
				End If
				ToolTip1.SetToolTip(chkSenPrn3(i), Trim(JUGYO(i).strName & "," & Class_Renamed(JUGYO(i).CRLT(0).intC).strName & "," & Room(JUGYO(i).CRLT(0).intR).strName & "," & Lesson(JUGYO(i).CRLT(0).intL).strName & "," & Teach(JUGYO(i).CRLT(0).intT).strName))
				' Only the boxes on page PageNow are shown. Box 21 with PagePer 20 belongs to page
				' 2.
				chkSenPrn3(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
				chkSenPrn3(i).TabIndex = i
				chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Unchecked '初期化目的
				' Removing the handler before adding it keeps a repeat call of Loading from
				' attaching it twice.
				RemoveHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
				AddHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
				chkSenPrn3(i).Height = 15 * gintFontRatioJ / 10 / GSngSysFntHRatio '20140407
				chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(0).Font.SizeInPoints * gintFontRatioJ / 10)
				chkSenPrn3(i).Height = chkSenPrn3(0).Height * gintFontRatioJ / 10
				' Because True is -1, this adds 50 when the ratio is not 10, and adds a further
				' 300 / GSngSysFntHRatio when it is 13.
				chkSenPrn3(i).Width = chkSenPrn3(0).Width * gintFontRatioJ / 10 - (gintFontRatioJ <> 10) * 50 - (gintFontRatioJ = 13) * 15 / GSngSysFntHRatio * 20
				gintPrnOptJyu(i).FLG = 1
			Next i
			'
			'フレーム文字列　処理
			Call ReduceTextLength(chkSenPrn3, 16)
			Me.Controls.AddRange(chkSenPrn3)
			'終了処理
			Me.Enabled = True
			Me.ResumeLayout(False) '外観が大幅に異なる場合に使用
		Catch ex As Exception
			' On any error the form is re-enabled and layout resumed before the message is shown,
			' so the dialog stays usable.
			Me.Enabled = True
			Me.ResumeLayout(False)
			MessageBox.Show(ex.Message)
		End Try
	End Sub

	Private Sub frmJyugyoBase_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Call Loading()
	End Sub
	Public Overridable Sub ConsiderSize()
		Dim No As Integer
		' No is one column's width. At ratio 10 the Boolean factor is 0, leaving 1800 /
		' GSngSysFntHRatio. At ratio 13 it becomes 2340 / GSngSysFntHRatio + 280.
		No = 1800 / GSngSysFntHRatio / 10 * gintFontRatioJ - ((LowPer + (gintFontRatioJ = 7) * 15) * 20 * (gintFontRatioJ <> 10))
		' On a host narrower than 554, a fixed width budget is used and the form is set to 601
		' wide.
		If mdi2020.Instance.Width < 554 Then
			WidthMax = 8310 - 350 * 2 / GSngSysFntHRatio
			PageLow = Int(gintJyugyo / LowPer) + 1
			' Starts from enough columns for every lesson and removes columns until they fit
			' within WidthMax, keeping at least one.
			Do While PageLow * No > WidthMax AndAlso PageLow > 0
				PageLow = PageLow - 1
			Loop
			If PageLow <= 0 Then PageLow = 1
			Me.Width = 40 * 15 + 1
		Else
			WidthMax = mdi2020.Instance.Width * 15 - 350 * 2 / GSngSysFntHRatio
			PageLow = Int(gintJyugyo / LowPer) + 1
			Do While PageLow * No > WidthMax AndAlso PageLow > 0
				PageLow = PageLow - 1
			Loop
			If PageLow <= 0 Then PageLow = 1
			Me.Width = (PageLow * No + No + 350 * 2) / 15
		End If
		WidthMax = Me.Width * 15
		PagePer = PageLow * LowPer
		PageMax = Int(gintJyugyo / PagePer) + 1
		If gintJyugyo > 0 AndAlso gintJyugyo Mod PagePer = 0 Then PageMax = PageMax - 1
	End Sub
	''' <summary>
	''' Not hooked to the Paint event; it is called from Option4_CheckedChanged to repeat the layout
	''' for a new font ratio.
	''' </summary>
	Public Overridable Sub frmJyugyoBase_Paint(ByVal eventSender As Object)
		Dim i As Integer
		If Me.Enabled = False Then
		Else
			Me.SuspendLayout()
			Call ConsiderSize()
			' Pulls PageNow back to 1 if the new page count no longer contains it.
			If PageNow > PageMax Or PageNow <= 0 Then PageNow = 1
			If (PageMax > 1) Then
				_comSenPrn3_4.Visible = True
				_comSenPrn3_4.Enabled = True
				_comSenPrn3_4.Left = 0.06666666666666667 * (WidthMax - 200 - 15 * _comSenPrn3_4.Width)
			Else
				_comSenPrn3_4.Visible = False
				_comSenPrn3_4.Enabled = False
			End If

			' The next-page button is still updated for a hidden form, but the boxes are left as
			' they are.
			If Me.Visible = False Then
				Exit Sub
			End If
			For i = 1 To gintJyugyo
				Call prnJColorSet(chkSenPrn3(i), JUGYO(i).intNum)
				chkSenPrn3(i).Top = 0.06666666666666667 * ((((i - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + 1400) / GSngSysFntHRatio
				chkSenPrn3(i).Left = 0.06666666666666667 * (Int(((i - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (gintFontRatioJ = 7)) * 20 + 700) / GSngSysFntHRatio
				If Len(Trim(JUGYO(i).strName)) > 4 Then
					chkSenPrn3(i).Text = Trim(JUGYO(i).strName).PadRight(4).Substring(0, 4) & "... : " & Class_Renamed(JUGYO(i).CRLT(0).intC).strName
				Else
					chkSenPrn3(i).Text = Trim(JUGYO(i).strName).PadRight(4).Substring(0, 4) & " : " & Class_Renamed(JUGYO(i).CRLT(0).intC).strName
				End If

				chkSenPrn3(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
				chkSenPrn3(i).TabIndex = i
				chkSenPrn3(i).Height = 15 * gintFontRatioJ / 10 / GSngSysFntHRatio
				chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(0).Font.SizeInPoints * gintFontRatioJ / 10)
				chkSenPrn3(i).Height = 15 * gintFontRatioJ / 10 / GSngSysFntHRatio
				chkSenPrn3(i).Width = chkSenPrn3(0).Width * gintFontRatioJ / 10 - (gintFontRatioJ <> 10) * 50 - (gintFontRatioJ = 13) * 15 / GSngSysFntHRatio * 20
				gintPrnOptJyu(i).FLG = 1
			Next i
			'
			'フレーム文字列　処理
			Call ReduceTextLength(chkSenPrn3, 16)
			Me.ResumeLayout (True)
		End If
	End Sub
	Public Overridable Function Closes() As Boolean
	End Function
	Private Sub frmJyugyoBase_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		If Me.Closes = True Then
		Else
			eventArgs.Cancel = True
		End If
	End Sub

	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_13.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged
		If eventSender.Checked Then
			' The option button's Tag holds the font ratio, which is 7, 10 or 13.
			Dim Index As Integer = CInt(eventSender.Tag)
			gintFontRatioJ = Index
			SaveSetting("belneDexT", "SIZE", "FontRatioJ", CStr(gintFontRatioJ))
			LowPer = 20 + 2 * (10 - gintFontRatioJ)
			PageLow = Int((LowPer - 10) * GSngSysFntHRatio / 2 + 10 * GSngSysFntHRatio)
			PagePer = PageLow * LowPer
			PageMax = Int(gintJyugyo / PagePer) + 1
			' When the form is enabled, ConsiderSize inside this call overwrites the PageLow,
			' PagePer and PageMax set just above.
			frmJyugyoBase_Paint(Me)
			Exit Sub
		End If
	End Sub

	Private Sub frmJyugyoBase_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
		' Disposes every box in the array, including the designer template in slot 0.
		Array.ForEach(chkSenPrn3, Sub(cBX As CheckBox)
									  cBX.Dispose()
								  End Sub)
	End Sub
End Class

' Event handlers for the per-teacher settings window, all working on the record Teach(tNO) chosen
' by tNO and lblTeach. Checkboxes, text boxes and combo boxes edit that record's options. Picture
' strips toggle single periods or days, the remaining-lesson grid is refilled from tNOKORI, and
' the navigation buttons move between teachers. Most handlers return early until sFin is True.
' Before most edits they add 1 to TesuCNT and ItteCount and call sItteT(tNO), and they repaint
' afterwards through sfrmPaintALL or sfrmPaintALLnMe.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Diagnostics
Partial Public Class frmTeachS
	Inherits System.Windows.Forms.Form
	'===============================================================================================================================
	'   　　　　基本情報入力　サブルーチン群
	'===============================================================================================================================
	
	'===============================================================================================================================
	'   　　　　残り授業情報セット        残り授業情報を入ったデータの配列を入れて下さい
	'===============================================================================================================================
	
	'UPGRADE_NOTE: データ型 Integer のグローバル変数を Lockflg に移動しました。
	''' <summary>
	''' This is True only while grdNOKORISET is filling the grid.
	''' </summary>
	Dim NokoriSetBusy As Boolean

	''' <summary>
	''' Refills grdNokori from tNOKORI, where element 0 holds the entry count in intNum and elements
	''' 1 to count describe one remaining lesson each. Row 0 is left for headings, so grid row T1
	''' shows tNOKORI(T1).
	''' </summary>
	Private Sub grdNOKORISET()

		If NokoriSetBusy Then Exit Sub

		' tNOKORISET runs first so that tNOKORI is current. The value passed to FenteRio.DGVRowH
		' scales the font's point size by 1.333 and then by 1.5; a 9-point font gives 9 × 1.333 ×
		' 1.5 ≈ 18.
		tNOKORISET()

		'UPGRADE_WARNING: オブジェクト grdNokori.Font の下限を解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください
		FenteRio.DGVRowH(grdNokori, CInt(grdNokori.Font.SizeInPoints * 1.333F * 1.5F))

		Dim T1 As Integer, i As Integer, j As Integer
		' With no entries the grid keeps only the heading row, and the cells and column widths
		' below are not touched.
		If tNOKORI(0).intNum = 0 Then
			grdNokori.RowCount = 0 + 1
			Exit Sub
		End If

		' NokoriSetBusy guards against re-entry while the grid is being filled. It is set only after the
		' empty case has returned, so that case never leaves it stuck.
		NokoriSetBusy = True

		' Three entries give RowCount 4: the heading row plus rows 1 to 3.
		grdNokori.RowCount = 1 + tNOKORI(0).intNum

		'UPGRADE_WARNING: OverFlow ソース・データ型の最大値 を超えてデータを変換すると、例外が発生することがあります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="5A8BF0EC-C464-45ED-A695-82D342C0FCB0"' をクリックしてください
		i = grdNokori.FirstDisplayedScrollingRowIndex
		'UPGRADE_WARNING: OverFlow ソース・データ型の最大値 を超えてデータを変換すると、例外が発生することがあります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="5A8BF0EC-C464-45ED-A695-82D342C0FCB0"' をクリックしてください
		j = CInt(grdNokori.FirstDisplayedScrollingRowIndex + 0.666F - 1)
		If j >= grdNokori.RowCount Then j = grdNokori.RowCount - 1

		' Column 0 holds the row's position number as text.
		For T1 = 1 To grdNokori.RowCount - 1 Step 1
			grdNokori(0, T1).Value = CStr(T1)

			' A Ktype of 0 takes the name from JUGYO. Any other value takes it from Sentaku, and
			' column 2 then shows "選択".
			If tNOKORI(T1).Ktype = 0 Then
				grdNokori(1, T1).Value = Trim(JUGYO(tNOKORI(T1).intNum).strName)
			Else
				grdNokori(1, T1).Value = Trim(Sentaku(tNOKORI(T1).intNum).strName)
			End If
			If tNOKORI(T1).Ktype = 0 Then
				grdNokori(2, T1).Value = ""
			Else
				grdNokori(2, T1).Value = "選択"
			End If
			' Lengths above 1 are shown as full-width digits followed by "連", so an intLEN of 2
			' becomes "２連". A length of 1 or less leaves the cell blank.
			If tNOKORI(T1).intLEN > 1 Then
				grdNokori(3, T1).Value = StrConv(CStr(tNOKORI(T1).intLEN), VbStrConv.Wide) & "連"
			Else
				grdNokori(3, T1).Value = ""
			End If
			' intC, intR, intL and intT are used directly as indexes into Class_Renamed, Room,
			' Lesson and Teach.
			grdNokori(4, T1).Value = Trim(Class_Renamed(tNOKORI(T1).intC).strName)
			grdNokori(5, T1).Value = Trim(Room(tNOKORI(T1).intR).strName)
			grdNokori(6, T1).Value = Trim(Lesson(tNOKORI(T1).intL).strName)
			grdNokori(7, T1).Value = Trim(Teach(tNOKORI(T1).intT).strName)
		Next T1

		' Widths are stored under "belneDexT"/"TSSIZE" in twips and divided by 15 to give pixels.
		' The default 820 gives 54.67, which CInt makes 55. Column 7 keeps whatever width it
		' already has.
		grdNokori.Columns(1).Width = CInt(CDbl(GetSetting("belneDexT", "TSSIZE", "COLW01", "820")) / 15)
		grdNokori.Columns(2).Width = CInt(CDbl(GetSetting("belneDexT", "TSSIZE", "COLW02", "380")) / 15)
		grdNokori.Columns(3).Width = CInt(CDbl(GetSetting("belneDexT", "TSSIZE", "COLW03", "380")) / 15)
		grdNokori.Columns(4).Width = CInt(CDbl(GetSetting("belneDexT", "TSSIZE", "COLW04", "780")) / 15)
		grdNokori.Columns(5).Width = CInt(CDbl(GetSetting("belneDexT", "TSSIZE", "COLW05", "660")) / 15)
		grdNokori.Columns(6).Width = CInt(CDbl(GetSetting("belneDexT", "TSSIZE", "COLW06", "780")) / 15)

		' The flag is cleared only on this path, after the last width has been set.
		NokoriSetBusy = False
	End Sub
	
	''' <summary>
	''' Shared handler for the _Check1_n boxes, with the box number read from the sender's Tag. It
	''' has no Handles clause, so it must be attached elsewhere.
	''' </summary>
	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		If sFin = False Then Exit Sub
		Dim index As Integer = CInt(eventSender.Tag)
		Debug.Print("Check1_Click_Form:" & index)
		' The counters and sItteT run only while _Check1_0 is enabled, and this test applies
		' whichever box fired.
		If _Check1_0.Enabled = True Then
			TesuCNT = TesuCNT + 1
			ItteCount = ItteCount + 1
			sItteT(tNO)
		End If

		Select Case index
			Case 0
                ' Part-time status is stored as the text "非常勤" in strZoku5. It cannot be combined
                ' with the daily limit, so CheckJIKAN is cleared, and that clearing runs
                ' CheckJIKAN's own handler, which negates optMAX.
                If _Check1_0.CheckState = System.Windows.Forms.CheckState.Checked Then
                    Teach(tNO).strZoku5 = "非常勤"
                    CheckJIKAN.CheckState = System.Windows.Forms.CheckState.Unchecked
                Else
                    Teach(tNO).strZoku5 = ""
                End If
            ' optRENZOK and CheckREN exclude each other in the same way.
            Case 1
                If _Check1_1.CheckState = System.Windows.Forms.CheckState.Checked Then
                    Teach(tNO).optRENZOK = 1
                    CheckREN.CheckState = System.Windows.Forms.CheckState.Unchecked
                Else
                    Teach(tNO).optRENZOK = 0
                End If
            ' opt1JKN and the CheckNJKN rule exclude each other.
            Case 2
                If _Check1_2.CheckState = System.Windows.Forms.CheckState.Checked Then
                    Teach(tNO).opt1JKN = 1
                    CheckNJKN.CheckState = System.Windows.Forms.CheckState.Unchecked
                    ' Options switched off keep their value but store it as a negative. An optNJKN
                    ' of 3 becomes -3 here, and CheckNJKN later restores it to 3 with Abs.
                    Teach(tNO).optNJKN = -System.Math.Abs(Teach(tNO).optNJKN)
                Else
                    Teach(tNO).opt1JKN = 0
                End If
		End Select
		' Repaints unconditionally, unlike the single checkbox handlers below, which repaint only
		' while the form is visible.
		sfrmPaintALL()
		
		Me.BringToFront()
	End Sub
	
	''' <summary>
	''' Switches the maximum-periods-per-day limit in optMAX on or off by its sign, and enables
	''' TextDAY to match.
	''' </summary>
	Private Sub CheckJIKAN_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckJIKAN.CheckStateChanged
        Debug.Print("CheckJIKAN_Click_Form:")
        If sFin = False Then Exit Sub
        If CheckJIKAN.Enabled = False Then Exit Sub
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        sItteT(tNO)
        If CheckJIKAN.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            ' Making the value negative keeps the number, so turning the limit back on restores
            ' it.
            Teach(tNO).optMAX = -System.Math.Abs(Teach(tNO).optMAX)
            TextDAY.Enabled = False
        Else
            ' A limit that was never set is seeded from the absolute value of gintOPTMAX.
            If Teach(tNO).optMAX = 0 Then Teach(tNO).optMAX = System.Math.Abs(gintOPTMAX)
            Teach(tNO).optMAX = System.Math.Abs(Teach(tNO).optMAX)
            TextDAY.Enabled = True
            ' Turning the limit on clears the part-time box, which runs Check1_CheckStateChanged
            ' and empties strZoku5.
            _Check1_0.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
		If Me.Visible Then
			sfrmPaintALL()
			Me.BringToFront()
		End If
	End Sub
	
	''' <summary>
	''' Same sign scheme as CheckJIKAN, applied to optNJKN and Text1JKN.
	''' </summary>
	Private Sub CheckNJKN_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckNJKN.CheckStateChanged
		If sFin = False Then Exit Sub
		If CheckNJKN.Enabled = False Then Exit Sub
		TesuCNT = TesuCNT + 1
		ItteCount = ItteCount + 1
		sItteT(tNO)
        If CheckNJKN.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            Teach(tNO).optNJKN = -System.Math.Abs(Teach(tNO).optNJKN)
            Text1JKN.Enabled = False
        Else
            ' Turning this rule on resets opt1JKN, and clearing _Check1_2 afterwards runs its
            ' handler, which sets opt1JKN to 0 again.
            Teach(tNO).opt1JKN = 0
            ' A zero value defaults to 1.
            If Teach(tNO).optNJKN = 0 Then Teach(tNO).optNJKN = 1
            Teach(tNO).optNJKN = System.Math.Abs(Teach(tNO).optNJKN)
            Text1JKN.Enabled = True
            _Check1_2.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
		If Me.Visible Then
			sfrmPaintALL()
			Me.BringToFront()
		End If
	End Sub
	
	''' <summary>
	''' Full-width digits are converted to half-width before they are checked, so "３" is accepted as
	''' 3.
	''' </summary>
	Private Sub CheckNJKN_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckNJKN.Leave
		'UPGRADE_WARNING: オブジェクト Text1JKN.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
		Text1JKN.Text = StrConv(Text1JKN.Text, VbStrConv.Narrow)
		' Input is checked only while the rule is on (positive). Here 1 through gintHour - 1 is
		' accepted, so with 6 periods the range is 1 to 5.
		If Teach(tNO).optNJKN > 0 Then
			'UPGRADE_WARNING: オブジェクト Text1JKN.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
			If IsNumeric(Text1JKN.Text) = True Then
                'UPGRADE_WARNING: オブジェクト Text1JKN.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                If Val(Text1JKN.Text) > 0 And Val(Text1JKN.Text) < gintHour Then
                    'UPGRADE_WARNING: オブジェクト Text1JKN.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    Teach(tNO).optNJKN = CInt(Val(Text1JKN.Text))
                Else
                    ' On an error the text is selected again and no repaint follows, so optNJKN
                    ' keeps its previous value.
                    MsgBox("時限数は１日の時限数より少ない範囲で指定してください", 0, "入力エラー")
                    Text_Sel(Text1JKN)
                    Exit Sub
                End If
            Else
                MsgBox("半角数字で入力してください", 0, "入力エラー")
                Text_Sel(Text1JKN)
                Exit Sub
            End If
		End If
		If Me.Visible Then sfrmPaintALLnMe(Me)
	End Sub
	
	Private Sub CheckONAJ_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckONAJ.CheckStateChanged
		If sFin = False Then Exit Sub
		If CheckONAJ.Enabled = False Then Exit Sub
		TesuCNT = TesuCNT + 1
		ItteCount = ItteCount + 1
		sItteT(tNO)
        If CheckONAJ.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            Teach(tNO).optONAJ = 0
        Else
            Teach(tNO).optONAJ = 1
        End If
		If Me.Visible Then
			sfrmPaintALL()
			Me.BringToFront()
		End If
	End Sub
	
	'UPGRADE_WARNING: イベント Command10.Click には新しい動作があります。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
    Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click

		' Restores the default column widths. 54.67, 25.33, 52 and 44 are the registry defaults
		' 820, 380, 780 and 660 divided by 15, scaled by GSngSysFntHRatio. The font size is reset
		' to 6 and saved.
		grdNokori.Columns(1).Width = 54.666666666666664 / GSngSysFntHRatio
		grdNokori.Columns(2).Width = 25.333333333333332 / GSngSysFntHRatio
		grdNokori.Columns(3).Width = 25.333333333333332 / GSngSysFntHRatio
		grdNokori.Columns(4).Width = 52 / GSngSysFntHRatio
		grdNokori.Columns(5).Width = 44 / GSngSysFntHRatio
		grdNokori.Columns(6).Width = 52 / GSngSysFntHRatio
		ViewNFont = 6
		grdNokori.Font = NFontSize(grdNokori.Font, 6)
		SaveSetting("belneDexT", "SIZE", "ViewNFont", CStr(ViewNFont))

		sSaveRegS()
		grdNOKORISET()
	End Sub
	''' <summary>
	''' Tag 0 shrinks the grid font and Tag 1 enlarges it. The size is clamped to 3 to 15 and saved
	''' under "SIZE"/"ViewNFont".
	''' </summary>
	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Dim Index As Integer = CInt(eventSender.Tag)
        Debug.Print("Command9_Click_Form:" & Index)
        ' The old size is kept so the column widths can be scaled by the ratio of new to old.
        Dim DifViewNFont As Integer = ViewNFont
		Select Case Index
			Case 0
				If ViewNFont > 3 Then
					ViewNFont = ViewNFont - 1
				Else
					ViewNFont = 3
				End If
			Case 1
				If ViewNFont < 15 Then
					ViewNFont = ViewNFont + 1
				Else
					ViewNFont = 15
				End If
		End Select
		SaveSetting("belneDexT", "SIZE", "ViewNFont", CStr(ViewNFont))

		grdNokori.Font = NFontSize(grdNokori.Font, ViewNFont)

		' Going from 9 to 10, a width of 55 becomes 55 × 10 / 9 = 61.1, stored as 61.
		grdNokori.Columns(1).Width = (grdNokori.Columns(1).Width * ViewNFont) / DifViewNFont
		grdNokori.Columns(2).Width = (grdNokori.Columns(2).Width * ViewNFont) / DifViewNFont
		grdNokori.Columns(3).Width = (grdNokori.Columns(3).Width * ViewNFont) / DifViewNFont
		grdNokori.Columns(4).Width = (grdNokori.Columns(4).Width * ViewNFont) / DifViewNFont
		grdNokori.Columns(5).Width = (grdNokori.Columns(5).Width * ViewNFont) / DifViewNFont
		grdNokori.Columns(6).Width = (grdNokori.Columns(6).Width * ViewNFont) / DifViewNFont
        'UPGRADE_WARNING: オブジェクト grdNokori.Font の下限を解決するには、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください
        FenteRio.DGVRowH(grdNokori, ViewNFont)

        ' grdNOKORISET then calls FenteRio.DGVRowH again with a value taken from the font's point
        ' size.
        sSaveRegS()
		grdNOKORISET()
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Settings are saved through sSaveRegS whenever the window closes.
	''' </summary>
	Private Sub frmTeachS_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Debug.Print("frmTeachS_FormClosing_Form:")
        sSaveRegS()
		
	End Sub
	
	''' <summary>
	''' There is no Handles clause, so this runs only when it is attached elsewhere.
	''' </summary>
	Private Sub grdNokori_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		sSaveRegS()
	End Sub
	
	Private Sub PicJ_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicJ.MouseDown
		' Dividing MouseButtons by &H100000 turns Left into 1, Right into 2 and Middle into 4.
		Dim Button As Integer = eventArgs.Button \ &H100000
		Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y

		' A press inside the strip's height arms iMBDown. The release handler acts only when it is
		' armed.
		If Y >= 0 And Y <= PicJ.Height Then
			iMBDown = 1
		End If

	End Sub
	
	Private Sub PicJ_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicJ.MouseUp
		Dim Button As Integer = eventArgs.Button \ &H100000
		Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		' A right-button release returns before iMBDown is reset and before anything is repainted.
		If Button = 2 Then Exit Sub
		If Button = 1 Then
			Dim T1, TSIDE As Integer
			TSIDE = 0
			If Y >= 0 And Y <= PicJ.Height And iMBDown = 1 Then
				TesuCNT = TesuCNT + 1
				ItteCount = ItteCount + 1
				sItteT(tNO)
				' The strip is split into gintHour equal bands. With a height of 120 and 6 periods
				' each band is 20 pixels, so Y from 1 to 20 gives period 1 and Y = 45 gives Int(44
				' / 20) + 1 = 3.
				T1 = Int((Y - 1) / (PicJ.Height / gintHour)) + 1
				sKinseiCHGH(tNO, T1)
			End If
		End If
		' The armed flag is cleared on every left or middle release, so a press on one strip
		' cannot complete on the other.
		iMBDown = 0
		sfrmPaintALL()
		Me.BringToFront()
	End Sub
	
	''' <summary>
	''' Same as PicJ_MouseDown, testing X against the width.
	''' </summary>
	Private Sub PicY_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicY.MouseDown
		Dim Button As Integer = eventArgs.Button \ &H100000
		Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		If X >= 0 And X <= PicY.Width Then
			iMBDown = 1
		End If

	End Sub
	
	''' <summary>
	''' Same flow as PicJ_MouseUp, across the width and days.
	''' </summary>
	Private Sub PicY_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicY.MouseUp
		Dim Button As Integer = eventArgs.Button \ &H100000
		Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
		Dim X As Single = eventArgs.X
		Dim Y As Single = eventArgs.Y
		If Button = 2 Then Exit Sub
		If Button = 1 Then
			Dim T1, TSIDE As Integer
			TSIDE = 0
			If X >= 0 And X <= PicY.Width And iMBDown = 1 Then
				TesuCNT = TesuCNT + 1
				ItteCount = ItteCount + 1
				sItteT(tNO)
				' With a width of 250 and 5 days each band is 50 pixels, so X = 120 gives Int(119
				' / 50) + 1 = 3. The day number is passed to sKinseiCHGY.
				T1 = Int((X - 1) / (PicY.Width / gintDay)) + 1
				sKinseiCHGY(tNO, T1)
			End If
		End If
		iMBDown = 0
		sfrmPaintALL()
		Me.BringToFront()
	End Sub
	
	''' <summary>
	''' Enter runs the same validation as editing the text. Any key that is turned into 0 here is
	''' marked Handled and never reaches the box.
	''' </summary>
	Private Sub Text1JKN_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1JKN.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Text1JKN_Leave(Text1JKN, New System.EventArgs())
			KeyAscii = 0
		ElseIf KeyAscii = 27 Then 
			'UPGRADE_WARNING: オブジェクト Text1JKN.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
			Text1JKN.Text = CStr(System.Math.Abs(Teach(tNO).optNJKN))
			' Escape puts back the stored value without its sign and moves focus to CheckNJKN.
			KeyAscii = 0
			CheckNJKN.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Despite its name, this handler runs on TextChanged, so the text is checked after every edit.
	''' An empty or non-numeric box shows the message at once. Unlike CheckNJKN_Leave, it does not
	''' first test whether optNJKN is positive.
	''' </summary>
	Private Sub Text1JKN_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1JKN.TextChanged
		If sFin = False Then Exit Sub
		'UPGRADE_WARNING: オブジェクト Text1JKN.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
		Text1JKN.Text = StrConv(Text1JKN.Text, VbStrConv.Narrow)
		'UPGRADE_WARNING: オブジェクト Text1JKN.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
		If IsNumeric(Text1JKN.Text) = True Then
            'UPGRADE_WARNING: オブジェクト Text1JKN.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            If Val(Text1JKN.Text) > 0 And Val(Text1JKN.Text) < gintHour Then
                'UPGRADE_WARNING: オブジェクト Text1JKN.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                Teach(tNO).optNJKN = CInt(Val(Text1JKN.Text))
            Else
                MsgBox("時限数は１日の時限数より少ない範囲で指定してください", 0, "入力エラー")
                Text_Sel(Text1JKN)
                Exit Sub
            End If
        Else
            MsgBox("半角数字で入力してください", 0, "入力エラー")
            Text_Sel(Text1JKN)
            Exit Sub
        End If
		If Me.Visible Then sfrmPaintALLnMe(Me)
	End Sub
	
	''' <summary>
	''' Enter and Escape behave as in Text1JKN_KeyPress, here for TextDAY, optMAX and CheckJIKAN.
	''' </summary>
	Private Sub TextDAY_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextDAY.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			TextDAY_Leave(TextDAY, New System.EventArgs())
			KeyAscii = 0
		ElseIf KeyAscii = 27 Then 
			'UPGRADE_WARNING: オブジェクト TextDAY.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
			TextDAY.Text = CStr(System.Math.Abs(Teach(tNO).optMAX))
			KeyAscii = 0
			CheckJIKAN.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' The upper bound here includes gintHour itself, so with 6 periods any value from 1 to 6 is
	''' accepted.
	''' </summary>
	Private Sub TextDAY_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextDAY.Leave
		If TextDAY.Enabled = False Then Exit Sub
		'UPGRADE_WARNING: オブジェクト TextDAY.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
		TextDAY.Text = StrConv(TextDAY.Text, VbStrConv.Narrow)
		'UPGRADE_WARNING: オブジェクト TextDAY.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
		If IsNumeric(TextDAY.Text) = True Then
            'UPGRADE_WARNING: オブジェクト TextDAY.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
            If Val(TextDAY.Text) > 0 And Val(TextDAY.Text) <= gintHour Then
                'UPGRADE_WARNING: オブジェクト TextDAY.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                If Teach(tNO).optMAX <> Val(TextDAY.Text) Then
                    ' The undo counters and sItteT run only when the number actually differs from
                    ' optMAX.
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1
                    sItteT(tNO)
                    'UPGRADE_WARNING: オブジェクト TextDAY.Text の既定プロパティを解決できませんでした。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
                    Teach(tNO).optMAX = CInt(Val(TextDAY.Text))
                Else
                    ' Re-entering the same value leaves without a repaint.
                    Exit Sub
                End If
            Else
                MsgBox("時限数は１～一日の時限数までの範囲で指定してください", 0, "入力エラー")
                Text_Sel(TextDAY)
                Exit Sub
            End If
        Else
            MsgBox("数字で入力してください", 0, "入力エラー")
            Text_Sel(TextDAY)
            Exit Sub
        End If
        If Me.Visible Then
            sfrmPaintALL()
            Me.BringToFront()
        End If
	End Sub
	
	''' <summary>
	''' Assigns the class whose index is selected in Combo1 as this teacher's class in intRoom, and
	''' offers to rewrite the affected lessons.
	''' </summary>
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        Debug.Print("Combo1_SelectedIndexChanged_Form:" & Combo1.SelectedIndex)
        Dim tKARI As Short
				
		If sFin = False Then Exit Sub
		If tNO = 0 Then Exit Sub
		' Reselecting the class the teacher already has does nothing.
		If Teach(tNO).intRoom <> Combo1.SelectedIndex Then
			TesuCNT = TesuCNT + 1
			ItteCount = ItteCount + 1
			sItteT(tNO)
			' sItteC runs for both the new class and the old class, so both appear in the step
			' recorded for this change.
			sItteC(Combo1.SelectedIndex)
			
            ' tKARI keeps the previous class only when it is a valid index from 1 to gintClass.
            ' Otherwise it stays 0 and is passed as 0 below.
            If Teach(tNO).intRoom > 0 And Teach(tNO).intRoom <= gintClass Then
                sItteC(Teach(tNO).intRoom)
                tKARI = Teach(tNO).intRoom
            End If

            Teach(tNO).intRoom = Combo1.SelectedIndex
            ' strZoku3 holds the class name as text next to the index.
            Teach(tNO).strZoku3 = Trim(Class_Renamed(Teach(tNO).intRoom).strName)
            sItteC(Teach(tNO).intRoom)
            ' sTanninSet runs for the old class and then for the new one.
            sTanninSet(tKARI)
            sTanninSet(Teach(tNO).intRoom)

            Dim RetCode As MsgBoxResult
            RetCode = MsgBox("LHRや道徳などの担任の授業設定を変更しますか？" & Chr(13) & "ＬＨＲ、学活、道徳、総合、総合的学習、課題研究が変更対象です。" & Chr(13) & "元担任クラスの授業の先生欄が「未設定」になる場合があるので、担任の変更がすべて終わったら「未設定チェック」を行ってください", MsgBoxStyle.YesNo, "登録済み授業の自動変更")
            ' Only on Yes are the old teacher, old class and new class passed to sSJTanninCHG,
            ' after which sJSSETALL(False) runs.
            If RetCode = MsgBoxResult.Yes Then
                sSJTanninCHG(tNO, tKARI, CShort(Teach(tNO).intRoom))
                sJSSETALL(False)
            End If
            If Me.Visible Then sfrmPaintALL()

        End If
	End Sub
	
	''' <summary>
	''' Copies the selected text into strZoku1, and records the step only when the value changes.
	''' </summary>
	Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
		If sFin = False Then Exit Sub
		If tNO = 0 Then Exit Sub
		If Teach(tNO).strZoku1 <> Combo2.Text Then
			TesuCNT = TesuCNT + 1
			ItteCount = ItteCount + 1
			sItteT(tNO)
			Teach(tNO).strZoku1 = Combo2.Text
		End If
	End Sub
	
	''' <summary>
	''' Enter moves focus to _Text1_2 instead of being typed into the combo box.
	''' </summary>
	Private Sub Combo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo2.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			KeyAscii = 0
			_Text1_2.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Debug.Print("Command1_Click_Form:")
        ' Any exception raised while closing is swallowed.
        Try
            Me.Close()
        Catch ex As Exception
        End Try
	End Sub
	
	'UPGRADE_WARNING: イベント Command2.Click には新しい動作があります。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' JyuFLG switches between the settings view (Frame2, TabKihon) and the adjustment view
        ' (Frame3, TabNokori), and the button text names the view it will switch to.
        Debug.Print("Command2_Click_Form:")
		If JyuFLG = 0 Then
			Command2.Text = "設定へ"
			JyuFLG = 1
			' iLock packs both flags as Lockflg × 10 + JyuFLG, so Lockflg 1 and JyuFLG 1 are
			' stored as 11.
			Teach(tNO).iLock = Lockflg * 10 + JyuFLG
			Frame2.Visible = False
			Frame3.Visible = True
            ' The remaining-lesson grid is refilled only while Lockflg is 0.
            If Lockflg = 0 Then
                grdNOKORISET()
            End If
			Picture1_Paint(Picture1)
			TabControl1.SelectedTab = TabNokori
		Else
			Command2.Text = "手直しへ"
			JyuFLG = 0
			Teach(tNO).iLock = Lockflg * 10 + JyuFLG
			If Lockflg = 1 Then
				Frame2.Visible = True
			Else
				Frame2.Visible = True
			End If
			Frame3.Visible = False
			Picture1_Paint(Picture1)
			TabControl1.SelectedTab = TabKihon
		End If
	End Sub

	''' <summary>
	''' Moves the window to the next teacher. The Paint routine redraws everything for the new tNO.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		tNO = tNO + 1
		WindowState = System.Windows.Forms.FormWindowState.Normal
		' Stepping past the last teacher wraps to 1.
		If tNO > gintTeach Then tNO = 1
		' frm is typed Object, so Name and lblTeach are resolved at run time, which Option Strict
		' Off allows.
		Dim frm As Object
		' Only one window per teacher is kept. If another window already shows the target teacher,
		' it is brought forward and this window closes.
		For Each frm In mdi2020.Instance.MdiChildren
			If "frmTeachS" = frm.Name AndAlso frm IsNot Me Then
				If Val(frm.lblTeach.Text) = tNO Then
					frm.Show()
					' A WindowState of 0 is FormWindowState.Normal.
					frm.WindowState = 0
					frm.BringToFront()
					Close()
					Exit Sub
				End If
			End If
		Next frm
		lblTeach.Text = CStr(tNO)
		frmTeachS_Paint(Me)
	End Sub

	''' <summary>
	''' Moves to the previous teacher, with the same one-window-per-teacher check as Command4.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		tNO = tNO - 1
		WindowState = System.Windows.Forms.FormWindowState.Normal
		' Stepping below 1 wraps to the last teacher.
		If tNO <= 0 Then tNO = gintTeach
		Dim frm As Object
		For Each frm In mdi2020.Instance.MdiChildren
			If "frmTeachS" = frm.Name AndAlso frm IsNot Me Then
				If Val(frm.lblTeach.Text) = tNO Then
					frm.Show()
					frm.WindowState = 0
					frm.BringToFront()
					Close()
					Exit Sub
				End If
			End If
		Next frm
		lblTeach.Text = CStr(tNO)
		frmTeachS_Paint(Me)
	End Sub

	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		' The static flag blocks a second click while one undo step runs. Nothing runs while
		' gintDAME > 0. sItteModosi repaints every window itself.
		Static geOnFlg As Boolean
		If geOnFlg = True Then Exit Sub
		If gintDAME > 0 Then Exit Sub
		geOnFlg = True
		sItteModosi()
		geOnFlg = False
	End Sub

	''' <summary>
	''' The step is recorded before the dialog opens, so it is recorded even when the dialog is
	''' cancelled.
	''' </summary>
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		TesuCNT = TesuCNT + 1
		ItteCount = ItteCount + 1
		sItteT(tNO)
		' A cancelled dialog leaves lngColor as it was.
		comColorSetl(Teach(tNO).lngColor)
		sfrmPaintALL()
	End Sub

	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		' The same guard applies as on Command6.
		Static geOnFlg As Boolean
		If geOnFlg = True Then Exit Sub
		If gintDAME > 0 Then Exit Sub
		geOnFlg = True
		sItteModosiUndo()
		geOnFlg = False
	End Sub

	Private Sub comMODE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comMODE.Click
		' Lockflg is the tens digit of iLock, so JyuFLG is kept. frmTeachS_Paint sets the button
		' text and shows or hides TabControl1 from it.
		If Lockflg = 0 Then
			Lockflg = 1
		Else
			Lockflg = 0
		End If
		Teach(tNO).iLock = Lockflg * 10 + JyuFLG
		frmTeachS_Paint(Me)
	End Sub
	
	'UPGRADE_WARNING: イベント Command3.Click には新しい動作があります。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'UPGRADE_WARNING: Dim KK へのオブジェクトの割り当てによって、既定のメンバーが使用されました。 ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="763BF9F1-5BE0-4102-B1F8-125DDC3A6E88"' をクリックしてください。
		Dim KK As Integer = eventSender.Tag
        ' The Tag picks the action: 0 copies this teacher's grid, 1 pastes it, 2 fills every cell
        ' with 90, and 3 resets the grid to the default gintKihon.
        Debug.Print("Command3_Click_Form:" & KK)
        Dim j As Integer
		Dim i As Integer
		Dim o As Integer
		Select Case KK
			Case 0
				' Clone gives the copy its own array, so later edits to this teacher leave the
				' copy unchanged until it is pasted.
				popupDEF1.pT1416FLG = 1
				popupDEF1.pT1416.iNM = CType(Teach(tNO).iOPT.iNM.Clone(), Integer(,))
			Case 1
				' Without a prior copy a message is shown and nothing changes. Exit Select still
				' reaches BringToFront.
				If popupDEF1.pT1416FLG <> 1 Then
					MsgBox("複写元の先生で［複写］ボタンをクリックしてから貼付を行ってください",  MsgBoxStyle.Information, "複写が行われていません")
					Exit Select
				End If
				TesuCNT = TesuCNT + 1
				ItteCount = ItteCount + 1
				sItteT(tNO)
				' The paste is cloned again, so one copy can be pasted into several teachers
				' independently.
				Teach(tNO).iOPT.iNM = CType(popupDEF1.pT1416.iNM.Clone(), Integer(,))
                Picture1_Paint(Picture1)
                j = tNO
                If gTeachAFLG = 1 Then frmTeachA.Instance.frmTeachA_Paint(frmTeachA.Instance)
            Case 2
				TesuCNT = TesuCNT + 1
				ItteCount = ItteCount + 1
				sItteT(tNO)
				' Loops run from 1 to gintDay and 1 to gintHour. Index 0 of iNM is not written.
				For i = 1 To gintDay
					For o = 1 To gintHour
                        ' Every cell becomes 90. Cells where InTeach2020 already has a lesson
                        ' (intNum(0) > 0) are also passed to AIgogo.TsjOut with mode 2.
                        If InTeach2020(tNO).DDHH(i)(o).intNum(0) > 0 Then
                            Teach(tNO).iOPT.iNM(i, o) = 90
                            AIgogo.TsjOut(tNO, i, o, 2)
						Else
							Teach(tNO).iOPT.iNM(i, o) = 90
						End If
					Next 
				Next 
                Picture1_Paint(Picture1)
                j = tNO
                If gTeachAFLG = 1 Then frmTeachA.Instance.frmTeachA_Paint(frmTeachA.Instance)
            Case 3
				TesuCNT = TesuCNT + 1
				ItteCount = ItteCount + 1
				sItteT(tNO)
				For i = 1 To gintDay
					For o = 1 To gintHour
						' Each cell is copied from gintKihon.iNM.
						Teach(tNO).iOPT.iNM(i, o) = gintKihon.iNM(i, o)
					Next 
				Next 
                Picture1_Paint(Picture1)
                j = tNO
                If gTeachAFLG = 1 Then frmTeachA.Instance.frmTeachA_Paint(frmTeachA.Instance)
        End Select
		' Each Tag value ends here, including a rejected paste.
		Me.BringToFront()

	End Sub
End Class

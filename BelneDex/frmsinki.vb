' Edits the basic timetable frame: how many days (1–12) and periods (1–16) there are, their
' labels, a state value for every day/period cell, the school-type checkboxes, the lunch-break
' position, the CheckObi option and the LHR subject name. Load fills the working copies pstrDay,
' pstrHour and pintKihon either from saved settings (sinkiMODE 0) or from the current globals
' (other modes). Text2_Leave then validates the two count boxes and redraws every preview through
' the Pic*_Paint routines, while Picture1_MouseUp cycles single cells. Command1_Click sets modeFLG
' before calling Close, so FormClosing knows whether to prompt, apply or discard. Applying copies
' the working data into the globals, saves parts of it, and rebuilds the per-class, room, lesson,
' teacher and placement tables against the new frame.
Option Strict Off
Option Explicit On

Partial Public Class frmsinki
	Inherits System.Windows.Forms.Form


	'新規時間割画面　　2008-10-11


	Dim modeFLG As Integer '=1   自モード
	''' <summary>
	''' Row of GridYoubi or GridJigen that the overlay editors Text3 and Text4 read from and write
	''' back to; every editor handler indexes the grid with it.
	''' </summary>
	Dim ActivRow As Integer

	''' <summary>
	''' Working day labels. Slot 0 holds the day count as text and slots 1–12 hold labels; the array
	''' runs 0..14. They reach gstrDay only when the form closes with apply.
	''' </summary>
	Dim pstrDay() As String = New String(14) {}
	''' <summary>
	''' Working period labels. Slot 0 holds the period count as text and slots 1–16 hold labels;
	''' they are copied to gstrHour on apply.
	''' </summary>
	Dim pstrHour() As String = New String(16) {}
	''' <summary>
	''' Working cell grid, indexed iNM(day, period). Row 0 and column 0 act as "already filled"
	''' flags: Text2_Leave fills a day's or period's cells only while its flag is 0, then sets the
	''' flag to 1.
	''' </summary>
	Dim pintKihon As New tbl1416(True)
	''' <summary>
	''' Value of gintItteFLG taken at load; apply restores it after sItteCLEAR has run with the flag
	''' forced to 0.
	''' </summary>
	Dim itteBAK As Integer
    ''' <summary>
    ''' Gate for the Text3/Text4 Enter and Leave handlers, which do nothing while it is False.
    ''' </summary>
    Dim sFin As Boolean = False
	''' <summary>
	''' Last day and period counts that Text2_Leave accepted. Picture1_MouseUp bounds clicks by
	''' these rather than by the raw text, so a rejected entry cannot open cells outside the grid.
	''' </summary>
	Dim intworkDay As Integer
	Dim intworkHour As Integer

	''' <summary>
	''' Selects all of the box's text and gives it focus, so a rejected count can be retyped at
	''' once. Any exception is swallowed.
	''' </summary>
	Private Sub Text2_Sel(ByVal sender As REMOVEcrlfTextBox)
		'txt1416リーブ用
		Try
			If sender.Text <> "" Then
				sender.SelectionStart = 0
				sender.SelectionLength = Len(sender.Text)
				sender.Focus()
			End If
		Catch ex As Exception
		End Try
		'フォームのロードなど文字数全選択
	End Sub

	''' <summary>
	''' The handler enables CheckObi only when _Check1_1 is checked and the other four are not. Any
	''' other combination clears and disables it, and clearing it raises CheckObi_CheckStateChanged,
	''' which flips the option flags.
	''' </summary>
	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Check1_4.CheckStateChanged, _Check1_3.CheckStateChanged, _Check1_2.CheckStateChanged, _Check1_1.CheckStateChanged, _Check1_0.CheckStateChanged

		Dim Index As Integer = eventSender.Tag
		If _Check1_1.CheckState = System.Windows.Forms.CheckState.Checked And _Check1_0.CheckState = System.Windows.Forms.CheckState.Unchecked And _Check1_2.CheckState = System.Windows.Forms.CheckState.Unchecked And _Check1_3.CheckState = System.Windows.Forms.CheckState.Unchecked And _Check1_4.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			CheckObi.Enabled = True
		Else
			CheckObi.CheckState = System.Windows.Forms.CheckState.Unchecked
			CheckObi.Enabled = False
		End If

	End Sub

    ''' <summary>
    ''' The sign of gintOBIFLG, gintONAJI and gintOPTMAX is used as an on/off switch while their
    ''' magnitude is kept. Unchecking turns 5 into -5; checking again turns it back to 5, and the
    ''' other two move the opposite way. Checking also clears and disables the lunch options and
    ''' zeroes gintHiruyasumi.
    ''' </summary>
    Private Sub CheckObi_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckObi.CheckStateChanged
        If CheckObi.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            gintOBIFLG = -1 * Math.Abs(gintOBIFLG)
            gintONAJI = Math.Abs(gintONAJI)
            gintOPTMAX = Math.Abs(gintOPTMAX)
            Frame1.Enabled = True
            _Option1_3.Enabled = True
            _Option1_4.Enabled = True
            _Option1_5.Enabled = True
            _Option1_8.Enabled = True
        Else
            gintOBIFLG = Math.Abs(gintOBIFLG)
            gintONAJI = -1 * Math.Abs(gintONAJI)
            gintOPTMAX = -1 * Math.Abs(gintOPTMAX)
            _Option1_3.Checked = False
            _Option1_4.Checked = False
            _Option1_5.Checked = False
            _Option1_8.Checked = False
            Frame1.Enabled = False
            gintHiruyasumi = 0
        End If
        ' Only positive values are capped. With gintHour 6 a gintOBIFLG of 8 becomes 5; with
        ' gintHour 0 or 1 the cap is 5. A negative (switched-off) value passes unchanged.
        If gintHour > 1 Then
            If gintOBIFLG > gintHour - 1 Then gintOBIFLG = gintHour - 1
        Else
            If gintOBIFLG > 5 Then gintOBIFLG = 5
        End If
        ' These three flags are saved at once, not on close, so they persist even when the dialog
        ' is later discarded.
        SaveSetting("belneDexT", "OPTION", "OBIFLG", gintOBIFLG)
        SaveSetting("belneDexT", "OPTION", "OPTMAX", gintOPTMAX)
        SaveSetting("belneDexT", "OPTION", "ONAJI", gintONAJI)
        ' The period labels and cell numbering depend on the sign of gintOBIFLG, so the previews
        ' are redrawn here.
        PicY_Paint(PicY)
        PicJ_Paint(PicJ)
        Picture1_Paint(Picture1)
    End Sub

	''' <summary>
	''' Buttons are told apart by Tag: 0 closes and applies, 1 opens help, 2 closes and discards.
	''' gintUpdateFlg is set for all three, help included.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_1.Click, _Command1_2.Click, _Command1_0.Click
		Dim Index As Integer = eventSender.Tag
		gintUpdateFlg = 1

        Select Case Index
            Case 0
                ' modeFLG 0 makes FormClosing skip its prompt and go straight to the apply branch.
                modeFLG = 0
                Me.Close()
                ' Runs after Close returns, that is after FormClosing has finished.
                sfrmEnableALLnMe(Me, True)
            Case 1
                subHELPOpen("html/050276wg.htm")
                Application.DoEvents()
            Case 2
                ' modeFLG 2 is the same value a Cancel answer yields, so FormClosing takes its
                ' discard branch without prompting.
                modeFLG = 2
                Me.Close()
        End Select
	End Sub
	''' <summary>
	''' Tag 0 opens the label editor panel Picture3 filled from pstrDay/pstrHour. Tag 1 copies the
	''' grid values back into those arrays and hides the panel. Tag 2 hides it and keeps the old
	''' labels.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_0.Click, _Command2_1.Click, _Command2_2.Click
		Dim Index As Integer = eventSender.Tag
		Dim e, i, j As Integer
		Select Case Index
			Case 0

				Me.Height = 410
				Me.Width = 384

				' The grid has one more row than there are days, because row 0 carries the
				' heading. For example, 5 days gives 6 rows, with labels in rows 1–5.
				GridYoubi.RowCount = Val(_Text2_0.Text) + 1
				GridYoubi.Columns(0).Width = 121
				GridYoubi.Item(0, 0).Value = "曜日の設定"
				GridYoubi.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
				e = Val(_Text2_0.Text)
				For i = 1 To e
					GridYoubi.Item(0, i).Value = pstrDay(i)
				Next i

				GridJigen.RowCount = Val(_Text2_1.Text) + 1
				GridJigen.Columns(0).Width = 121
				GridJigen.Item(0, 0).Value = "時限の設定"
				GridJigen.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
				j = Val(_Text2_1.Text)
				For i = 1 To j
					GridJigen.Item(0, i).Value = pstrHour(i)
				Next i

				Picture3.Visible = True
				Picture3.Top = 0
				Picture3.Left = 0
			Case 1
				Dim k As Integer
				k = Val(_Text2_0.Text)
				For i = 1 To k
					' Each cell value goes back into the same index, so row i edits label i.
					' Text3/Text4 must already have written their text into the grid through their
					' Leave handlers.
					pstrDay(i) = GridYoubi.Item(0, i).Value
				Next i
				Dim o As Integer
				o = Val(_Text2_1.Text)
				For i = 1 To o
					pstrHour(i) = GridJigen.Item(0, i).Value
				Next i
				Picture3.Visible = False
			Case 2
				Picture3.Visible = False

		End Select

        ' Every branch ends here, so the headers and all four label previews are redrawn even when
        ' the panel was only opened or cancelled.
        DGVHead(GridJigen)
        DGVHead(GridYoubi)

		PicYoubi_Paint(PicYoubi)
		PicJigen_Paint(PicJigen)
		PicY_Paint(PicY)
		PicJ_Paint(PicJ)

		Me.Height = 410
		Me.Width = 384

	End Sub




    ''' <summary>
    ''' gintModeFLG is saved into gintModeBAK so a discarded dialog can restore it. sinkiMODE
    ''' chooses the title and data source: 0 is a new timetable, 2 is an exam timetable, and any
    ''' other value changes the current basics.
    ''' </summary>
    Private Sub frmsinki_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        sFin = True
        gintModeBAK = gintModeFLG
        If sinkiMODE = 0 Then
            gintModeFLG = 1
            subMenuSET()
            Me.Text = "新規時間割"
        ElseIf sinkiMODE = 2 Then
            Me.Text = "試験時間割の作成"
            Frame3.Text = "試験時間の設定"
            _Label2_0.Text = "試験の日数"
        Else
            Me.Text = "基本設定の変更"
        End If

        ' Zero counts fall back to 5 days and 6 periods before they are copied into
        ' intworkDay/intworkHour below.
        If gintDay = 0 Then gintDay = 5
        If gintHour = 0 Then gintHour = 6

        Me.Height = 410
        Me.Width = 384
        ' Moves the form back to the origin when the tested edge lies outside the main window.
        If 15 * mdi2020.Instance.Width < 15 * Me.Left - 400 Then Me.Left = 0
        If 15 * mdi2020.Instance.Height < 15 * Me.Top - 400 Then Me.Top = 0

        CheckObi.CheckState = System.Windows.Forms.CheckState.Unchecked
        CheckObi.Enabled = False

        ' The checkbox mirrors the sign of gintOBIFLG set by CheckObi_CheckStateChanged: checked
        ' and enabled when positive, unchecked otherwise.
        If gintOBIFLG > 0 Then
            CheckObi.CheckState = System.Windows.Forms.CheckState.Checked
            CheckObi.Enabled = True
        Else
            CheckObi.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If

        ' Kept at 1 while the dialog is open; it is cleared again on discard and after a sinkiMODE
        ' 1 apply.
        gintDAME = 1
        intworkDay = gintDay
        intworkHour = gintHour
        Dim i, j As Integer

        If sinkiMODE = 0 Then
            _Text1_0.Text = GetSetting("belneDexT", "USER", "CNAME", "")
            _Text1_1.Text = GetSetting("belneDexT", "USER", "JNAME", "")
            ' Stored check states are read back as numbers and cast to CheckState.
            _Check1_0.CheckState = CShort(GetSetting("belneDexT", "USER", "SYOU", 0))
            _Check1_1.CheckState = CShort(GetSetting("belneDexT", "USER", "TYUU", 0))
            _Check1_2.CheckState = CShort(GetSetting("belneDexT", "USER", "KOUK", 0))
            _Check1_3.CheckState = CShort(GetSetting("belneDexT", "USER", "TANK", 0))
            _Check1_4.CheckState = CShort(GetSetting("belneDexT", "USER", "DAIG", 0))

            pstrDay(0) = GetSetting("belneDexT", "USER", "NISSUU", "5")
            ' A saved day count outside 1–12 falls back to "5". A non-numeric saved value would
            ' make CShort throw.
            If CShort(pstrDay(0)) <= 0 Or CShort(pstrDay(0)) > 12 Then pstrDay(0) = "5"
            ' Days 1–5 default to gstrYOUBI entries and later days to empty. Text2_Leave fills
            ' empty labels from gstrYOUBI(i Mod 7).
            pstrDay(1) = GetSetting("belneDexT", "USER", "YOUBI01", gstrYOUBI(1))
            pstrDay(2) = GetSetting("belneDexT", "USER", "YOUBI02", gstrYOUBI(2))
            pstrDay(3) = GetSetting("belneDexT", "USER", "YOUBI03", gstrYOUBI(3))
            pstrDay(4) = GetSetting("belneDexT", "USER", "YOUBI04", gstrYOUBI(4))
            pstrDay(5) = GetSetting("belneDexT", "USER", "YOUBI05", gstrYOUBI(5))
            pstrDay(6) = GetSetting("belneDexT", "USER", "YOUBI06", "")
            pstrDay(7) = GetSetting("belneDexT", "USER", "YOUBI07", "")
            pstrDay(8) = GetSetting("belneDexT", "USER", "YOUBI08", "")
            pstrDay(9) = GetSetting("belneDexT", "USER", "YOUBI09", "")
            pstrDay(10) = GetSetting("belneDexT", "USER", "YOUBI10", "")
            pstrDay(11) = GetSetting("belneDexT", "USER", "YOUBI11", "")
            pstrDay(12) = GetSetting("belneDexT", "USER", "YOUBI12", "")
            pstrDay(13) = ""
            pstrDay(14) = ""

            _Text2_0.Text = GetSetting("belneDexT", "USER", "NISSUU", "5")
            ' Calling the Leave handler directly runs the same validation, grid filling and redraw
            ' as when the user leaves the box.
            Text2_Leave(_Text2_0, New System.EventArgs())

            pstrHour(0) = GetSetting("belneDexT", "USER", "JIGENSUU", "6")
            If CShort(pstrHour(0)) <= 0 Or CShort(pstrHour(0)) > 16 Then pstrHour(0) = "6"
            ' Default period labels are full-width digits; Text2_Leave gives the same form to any
            ' label that is still empty.
            pstrHour(1) = GetSetting("belneDexT", "USER", "JIGEN01", "１")
            pstrHour(2) = GetSetting("belneDexT", "USER", "JIGEN02", "２")
            pstrHour(3) = GetSetting("belneDexT", "USER", "JIGEN03", "３")
            pstrHour(4) = GetSetting("belneDexT", "USER", "JIGEN04", "４")
            pstrHour(5) = GetSetting("belneDexT", "USER", "JIGEN05", "５")
            pstrHour(6) = GetSetting("belneDexT", "USER", "JIGEN06", "６")
            pstrHour(7) = GetSetting("belneDexT", "USER", "JIGEN07", "")
            pstrHour(8) = GetSetting("belneDexT", "USER", "JIGEN08", "")
            pstrHour(9) = GetSetting("belneDexT", "USER", "JIGEN09", "")
            pstrHour(10) = GetSetting("belneDexT", "USER", "JIGEN10", "")
            pstrHour(11) = GetSetting("belneDexT", "USER", "JIGEN11", "")
            pstrHour(12) = GetSetting("belneDexT", "USER", "JIGEN12", "")
            pstrHour(13) = GetSetting("belneDexT", "USER", "JIGEN13", "")
            pstrHour(14) = GetSetting("belneDexT", "USER", "JIGEN14", "")
            pstrHour(15) = GetSetting("belneDexT", "USER", "JIGEN15", "")
            pstrHour(16) = GetSetting("belneDexT", "USER", "JIGEN16", "")


            _Text2_1.Text = GetSetting("belneDexT", "USER", "JIGENSUU", "6")
            ' Lunch option n is enabled only when there are more than n periods. For example, 5
            ' periods enables options 3 and 4, and 9 or more enables all four.
            Select Case Val(_Text2_1.Text)
                Case 1 To 3
                    _Option1_3.Enabled = False
                    _Option1_4.Enabled = False
                    _Option1_5.Enabled = False
                    _Option1_8.Enabled = False
                Case 4
                    _Option1_3.Enabled = True
                    _Option1_4.Enabled = False
                    _Option1_5.Enabled = False
                    _Option1_8.Enabled = False
                Case 5
                    _Option1_3.Enabled = True
                    _Option1_4.Enabled = True
                    _Option1_5.Enabled = False
                    _Option1_8.Enabled = False
                Case 6 To 8
                    _Option1_3.Enabled = True
                    _Option1_4.Enabled = True
                    _Option1_5.Enabled = True
                    _Option1_8.Enabled = False
                Case 9 To 16
                    _Option1_3.Enabled = True
                    _Option1_4.Enabled = True
                    _Option1_5.Enabled = True
                    _Option1_8.Enabled = True
            End Select

            ' Marks days 1–5 × periods 1–6, together with their row and column flags, as 1 before
            ' the period box is validated.
            For i = 1 To 5
                pintKihon.iNM(i, 0) = 1
                For j = 1 To 6
                    pintKihon.iNM(i, j) = 1
                    pintKihon.iNM(0, j) = 1
                Next j
            Next i

            Text2_Leave(_Text2_1, New System.EventArgs())

            ' A lunch position that is not below the period count is dropped. For example,
            ' gintHiruyasumi 8 with 6 periods becomes 0, so no option is checked.
            If Not gintHiruyasumi < gintHour Then gintHiruyasumi = 0
            If gintHiruyasumi = 3 Then
                _Option1_3.Checked = True
            ElseIf gintHiruyasumi = 4 Then
                _Option1_4.Checked = True
            ElseIf gintHiruyasumi = 5 Then
                _Option1_5.Checked = True
            ElseIf gintHiruyasumi = 8 Then
                _Option1_8.Checked = True
            End If

            ' The guide text is set only the first time the form opens; MESfrmsinki then stays 1.
            If MESfrmsinki = 0 Then
                If sinkiMODE = 0 Then
                    gstrGuideMES(1) = "時間割を新しく登録するための時間割の枠の設定を行います。" & vbCr & vbCr & _
                    "最大の日数と時限数を入力し、下の時間割枠をクリックして授業のありなしを設定します。" & vbCr & vbCr & _
                "「帯（スライド・テープ）時間割を設定する」の項目は一部の中学校で利用される特殊な運用形式専用ですので高校などではチェックを付けないで下さい。" & vbCr & vbCr & _
                "昼休みの指定は省略出来ます"
                ElseIf sinkiMODE = 2 Then
                    gstrGuideMES(1) = "試験時間割の時間割の枠の設定を行います。" & vbCr & vbCr & _
                    "試験の日数と時限数を入力し、下の時間割枠をクリックして授業のありなしを設定します。" & vbCr & vbCr & _
                "「帯（スライド・テープ）時間割を設定する」の項目はチェックをはずして下さい。" & vbCr & vbCr & _
                "昼休みの指定は省略出来ます"
                Else
                    gstrGuideMES(1) = "時間割枠の変更設定を行います。" & vbCr & vbCr & _
                    "最大の日数と時限数を入力し、下の時間割枠をクリックして授業のありなしを設定します。" & vbCr & vbCr & _
                "「帯（スライド・テープ）時間割を設定する」の項目は一部の中学校で利用される特殊な運用形式専用ですので高校などではチェックを付けないで下さい。" & vbCr & vbCr & _
                "昼休みの指定は省略出来ます"
                End If
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True
                gintGuideNum = 0
                MESfrmsinki = 1
            End If
        Else

            ' Other modes start from the current globals. The school name falls back to the saved
            ' setting when gstrGName is empty.
            If gstrGName = "" Then
                _Text1_0.Text = GetSetting("belneDexT", "USER", "CNAME", "")
            Else
                _Text1_0.Text = gstrGName
            End If
            _Text1_1.Text = gstrJName
            _Check1_0.CheckState = gintGakko(1)
            _Check1_1.CheckState = gintGakko(2)
            _Check1_2.CheckState = gintGakko(3)
            _Check1_3.CheckState = gintGakko(4)
            _Check1_4.CheckState = gintGakko(5)

            pstrDay(0) = gintDay
            ' The arrays are replaced by clones of the globals, so label edits do not touch
            ' gstrDay/gstrHour until apply.
            pstrDay = gstrDay.Clone()
            _Text2_0.Text = gintDay
            Text2_Leave(_Text2_0, New System.EventArgs())
            pstrHour(0) = gintHour
            pstrHour = gstrHour.Clone()
            _Text2_1.Text = gintHour
            ' Copies the whole 13 × 17 grid, row and column flags included.
            For i = 0 To 12
                For j = 0 To 16
                    pintKihon.iNM(i, j) = gintKihon.iNM(i, j)
                Next j
            Next i
            Text2_Leave(_Text2_1, New System.EventArgs())
            If Not gintHiruyasumi < gintHour Then gintHiruyasumi = 0
            If gintHiruyasumi = 3 Then
                _Option1_3.Checked = True
            ElseIf gintHiruyasumi = 4 Then
                _Option1_4.Checked = True
            ElseIf gintHiruyasumi = 5 Then
                _Option1_5.Checked = True
            ElseIf gintHiruyasumi = 8 Then
                _Option1_8.Checked = True
            End If

            If MESfrmsinki = 0 Then
                If sinkiMODE = 0 Then
                    gstrGuideMES(1) = "時間割を新しく登録するための時間割の枠の設定を行います。" & vbCr & vbCr & _
                    "最大の日数と時限数を入力し、下の時間割枠をクリックして授業のありなしを設定します。" & vbCr & vbCr & _
                "「帯（スライド・テープ）時間割を設定する」の項目は一部の中学校で利用される特殊な運用形式専用ですので高校などではチェックを付けないで下さい。" & vbCr & vbCr & _
                "昼休みの指定は省略出来ます"
                ElseIf sinkiMODE = 2 Then
                    gstrGuideMES(1) = "試験時間割の時間割の枠の設定を行います。" & vbCr & vbCr & _
                    "試験の日数と時限数を入力し、下の時間割枠をクリックして授業のありなしを設定します。" & vbCr & vbCr & _
                "「帯（スライド・テープ）時間割を設定する」の項目はチェックをはずして下さい。" & vbCr & vbCr & _
                "昼休みの指定は省略出来ます"
                Else
                    gstrGuideMES(1) = "時間割枠の変更設定を行います。" & vbCr & vbCr & _
                    "最大の日数と時限数を入力し、下の時間割枠をクリックして授業のありなしを設定します。" & vbCr & vbCr & _
                "「帯（スライド・テープ）時間割を設定する」の項目は一部の中学校で利用される特殊な運用形式専用ですので高校などではチェックを付けないで下さい。" & vbCr & vbCr & _
                "昼休みの指定は省略出来ます"
                End If
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True
                gintGuideNum = 0
                MESfrmsinki = 1
            End If
        End If

        ' Runs after either branch above. sinkiMODE 0 sets every cell of the full 12 × 16 grid to
        ' 1. Mode 2 turns cells holding 9, 17 or 57 into 1. Other modes copy the global grid
        ' again.
        If sinkiMODE = 0 Then
            For i = 1 To 12
                pintKihon.iNM(i, 0) = 1
                For j = 1 To 16
                    pintKihon.iNM(i, j) = 1
                    pintKihon.iNM(0, j) = 1
                Next j
            Next i
            Text2_Leave(_Text2_1, New System.EventArgs())
        ElseIf sinkiMODE = 2 Then
            ' In exam mode only values 0 and 1 survive. For example, a cell at 17 starts as 1,
            ' while a cell at 0 stays 0.
            For i = 1 To 12
                For j = 1 To 16
                    If pintKihon.iNM(i, j) = 57 Or pintKihon.iNM(i, j) = 17 Or pintKihon.iNM(i, j) = 9 Then
                        pintKihon.iNM(i, j) = 1
                    End If
                Next j
            Next i
            Text2_Leave(_Text2_1, New System.EventArgs())
        Else
            ' The notice appears unless gintGuideMSG is nonzero; its text depends on whether
            ' sinkiMODE is 1.
            If gintGuideMSG = 0 Then
                If sinkiMODE = 1 Then
                    MsgBox("基本設定を変更しても、クラス、教室、科目、先生など個別に設定した禁制時間などはクリアされまません。", MsgBoxStyle.OkOnly, "基本設定変更の注意")
                Else
                    MsgBox("試験日程の日数や時限数を設定して下さい。", MsgBoxStyle.OkOnly, "試験時間割の作成")
                End If
            End If

            For i = 0 To 12
                For j = 0 To 16
                    pintKihon.iNM(i, j) = gintKihon.iNM(i, j)
                Next j
            Next i
            Text2_Leave(_Text2_1, New System.EventArgs())
            If Not gintHiruyasumi < gintHour Then gintHiruyasumi = 0
            If gintHiruyasumi = 3 Then
                _Option1_3.Checked = True
            ElseIf gintHiruyasumi = 4 Then
                _Option1_4.Checked = True
            ElseIf gintHiruyasumi = 5 Then
                _Option1_5.Checked = True
            End If
        End If

        ' The LHR name comes from settings when the global is empty. Names over 4 characters show
        ' their first 4 plus an ellipsis, with the full name in the tooltip: a 6-character name
        ' shows as 4 characters and "…".
        If GSTRLHRname = "" Then GSTRLHRname = GetSetting("belneDexT", "USER", "LHRNAME", "ＬＨＲ")
        Dim pstr As String = GSTRLHRname
        If GSTRLHRname.Length > 4 Then
            pstr = pstr.Substring(0, 4)
            pstr = pstr & "…"
            ToolTip1.SetToolTip(_Label2_9, GSTRLHRname)
        Else
            ToolTip1.SetToolTip(_Label2_9, "")
        End If
        _Label2_9.Text = pstr

        ' Each Picture2 swatch's Tag is one of the cell values 0, 1, 9, 17 or 57 and is drawn with
        ' that value's style, so the swatches match the grid cells.
        Picture1_Paint(Picture1)
        Picture2_Paint(_Picture2_0)
        Picture2_Paint(_Picture2_1)
        Picture2_Paint(_Picture2_9)
        Picture2_Paint(_Picture2_17)
        Picture2_Paint(_Picture2_57)

        ' modeFLG 1 tells FormClosing that the user closed the window directly and must be asked.
        itteBAK = gintItteFLG
        modeFLG = 1
        Me.BringToFront() : Application.DoEvents()

        If gintGuideMSG = 0 Then subGuideMES()
        sFin = True

    End Sub

    ''' <summary>
    ''' modeFLG decides the branch. 1 prompts. The prompt's answers come back as MsgBox results Yes
    ''' = 6, No = 7 and Cancel = 2. 0 and 6 apply, while 2 and 7 discard.
    ''' </summary>
    Private Sub frmsinki_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try

            Dim i, j, k As Integer


            If modeFLG = 1 Then
                If sinkiMODE = 0 Then
                    modeFLG = MsgBox("新規時間割の設定を有効にして終了しますか", MsgBoxStyle.YesNoCancel, "新規時間割の終了")
                ElseIf sinkiMODE = 1 Then
                    modeFLG = MsgBox("基本設定の変更を有効にして終了しますか", MsgBoxStyle.YesNoCancel, "設定変更の終了")
                Else
                    modeFLG = MsgBox("試験時間割の基本設定を有効にして終了しますか", MsgBoxStyle.YesNoCancel, "試験時間割基本設定の終了")
                End If
                ' Cancel keeps the form open and resets modeFLG to 1, so the next close prompts
                ' again.
                If modeFLG = 2 Then
                    eventArgs.Cancel = True
                    modeFLG = 1
                    Exit Sub
                End If
            End If
            ' This runs before the branch is chosen, so the class table is resized (keeping its
            ' contents) and reinitialised on discard as well as on apply.
            ReDim Preserve Class_Renamed(gintClass + 1)
            InitTbClass(Class_Renamed)
            Select Case modeFLG
                ' Discard restores the saved menu mode and re-enables the report window; no
                ' working data is copied.
                Case 2, 7
                    gintModeFLG = gintModeBAK
                    subMenuSET()
                    gintDAME = 0
                    frmAutoReport.Instance.Enabled = True
                    frmAutoReport.Instance.Show()
                    frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
                Case 0, 6
                    ' A new timetable runs sItteCLEAR with gintItteFLG forced to 0 and then
                    ' restored, re-creates the tables and zeroes every count and the file name.
                    If sinkiMODE = 0 Then
                        gintItteFLG = 0
                        sItteCLEAR()  'クリア直前指定 20141215
                        gintItteFLG = itteBAK
                        subInitTBL()
                        mdi2020.Instance.Text = "イデアのＡＩ時間割 2021 Pro 体験版　(新規)"
                        gintClass = 0
                        gintRoom = 0
                        gintLesson = 0
                        gintTeach = 0
                        gintJyugyo = 0
                        gintSJyugyo = 0
                        gintOPTKamMAX = 0
                        gstrDataFileName = ""
                        gstrDataPathName = ""
                        gSavedDate = System.DateTime.FromOADate(0)
                        gintKOMA = 0
                        gintNOKORI = 0
                    ElseIf sinkiMODE = 1 Then
                        ' For a basics change the counters are raised and the sItte routines are
                        ' called before any global table below is changed, so they see the old
                        ' state.
                        TesuCNT += 1
                        ItteCount += 1
                        gintUpdateFlg = 1
                        sItteK()
                        sItteO()
                        sItteS(0)
                        sItteJ(0)
                        sItteC(0)
                        sItteR(0)
                        sItteL(0)
                        sItteT(0)
                    ElseIf sinkiMODE = 2 Then
                        ' An exam timetable also clears with gintItteFLG at 0, then calls
                        ' sJSoutAllZ and gets a fixed file name.
                        gintItteFLG = 0
                        sItteCLEAR()  'クリア直前指定 20141215
                        gintItteFLG = itteBAK
                        mdi2020.Instance.Text = "イデアのＡＩ時間割 2021 Pro 体験版　(試験時間割)"
                        sJSoutAllZ()
                        gstrDataFileName = "試験時間割.idex"
                        gSavedDate = System.DateTime.FromOADate(0)
                        gintKOMA = 0
                        gintNOKORI = 0

                    End If
                    gintUpdateFlg = 1
                    gintModeFLG = 2
                    subMenuSET()
                    ' From here on the global grid is a clone of the working one; every table
                    ' below is rebuilt from gintKihon.
                    gintKihon.iNM = pintKihon.iNM.Clone()

                    ' The names are saved only when non-empty, but the globals take the text even
                    ' when it is empty.
                    If _Text1_0.Text <> "" Then SaveSetting("belneDexT", "USER", "CNAME", _Text1_0.Text)
                    gstrGName = _Text1_0.Text
                    If _Text1_1.Text <> "" Then SaveSetting("belneDexT", "USER", "JNAME", _Text1_1.Text)
                    gstrJName = _Text1_1.Text
                    If sinkiMODE = 0 Then
                        gstrDataFileName = ""
                        mdi2020.Instance.Text = "イデアのＡＩ時間割 2021 Pro 体験版　(新規)"
                    End If

                    gstrGakkoFLG = "      "
                    SaveSetting("belneDexT", "USER", "SYOU", _Check1_0.CheckState)
                    gintGakko(1) = _Check1_0.CheckState
                    SaveSetting("belneDexT", "USER", "TYUU", _Check1_1.CheckState)
                    gintGakko(2) = _Check1_1.CheckState
                    SaveSetting("belneDexT", "USER", "KOUK", _Check1_2.CheckState)
                    gintGakko(3) = _Check1_2.CheckState
                    SaveSetting("belneDexT", "USER", "TANK", _Check1_3.CheckState)
                    gintGakko(4) = _Check1_3.CheckState
                    SaveSetting("belneDexT", "USER", "DAIG", _Check1_4.CheckState)
                    gintGakko(5) = _Check1_4.CheckState
                    ' Rebuilt as six full-width spaces, and each checked type writes its character
                    ' at a fixed position. With boxes 2 and 3 checked the result is two spaces,
                    ' then 中高, then three spaces. "高専" fills positions 4–5, and box 5 then
                    ' overwrites position 5.
                    gstrGakkoFLG = "　　　　　　"
                    If gintGakko(1) = 1 Then Mid(gstrGakkoFLG, 1, 1) = "小"
                    If gintGakko(2) = 1 Then Mid(gstrGakkoFLG, 2, 1) = "中"
                    If gintGakko(3) = 1 Then Mid(gstrGakkoFLG, 3, 1) = "高"
                    If gintGakko(4) = 1 Then Mid(gstrGakkoFLG, 4, 2) = "高専"
                    If gintGakko(5) = 1 Then Mid(gstrGakkoFLG, 5, 1) = "大"


                    ' Modes 0 and 1 clamp, save and apply the counts. Mode 2 only updates the
                    ' globals and then calls Set_tNen.
                    If sinkiMODE = 0 Or sinkiMODE = 1 Then
                        If CShort(_Text2_0.Text) <= 0 OrElse CShort(_Text2_0.Text) > 12 Then _Text2_0.Text = "5"
                        SaveSetting("belneDexT", "USER", "NISSUU", Val(_Text2_0.Text))
                        ' Keys get two-digit suffixes, so day 7 is saved under "YOUBI07".
                        For i = 1 To Val(_Text2_0.Text)
                            SaveSetting("belneDexT", "USER", "YOUBI" & String.Format("{0:00}", i), pstrDay(i))
                        Next i
                        gintDay = Val(_Text2_0.Text)
                        gstrDay = pstrDay.Clone()
                        If CShort(_Text2_1.Text) <= 0 OrElse CShort(_Text2_1.Text) > 16 Then _Text2_1.Text = "6"
                        For j = 1 To Val(_Text2_1.Text)
                            SaveSetting("belneDexT", "USER", "JIGEN" & String.Format("{0:00}", j), pstrHour(j))
                        Next j
                        SaveSetting("belneDexT", "USER", "JIGENSUU", Val(_Text2_1.Text))
                        gintHour = Val(_Text2_1.Text)
                        gstrHour = pstrHour.Clone()
                        ' The first checked option whose period is below gintHour wins. For
                        ' example, with 5 periods option 5 fails the test (5 > 5 is false), and
                        ' gintHiruyasumi keeps its value after the reset above.
                        If Not gintHiruyasumi < gintHour Then gintHiruyasumi = 0
                        If _Option1_3.Checked And gintHour > 3 Then
                            SaveSetting("belneDexT", "USER", "HIRUYASUMI", 3)
                            gintHiruyasumi = 3
                        ElseIf _Option1_4.Checked And gintHour > 4 Then
                            SaveSetting("belneDexT", "USER", "HIRUYASUMI", 4)
                            gintHiruyasumi = 4
                        ElseIf _Option1_5.Checked And gintHour > 5 Then
                            SaveSetting("belneDexT", "USER", "HIRUYASUMI", 5)
                            gintHiruyasumi = 5
                        ElseIf _Option1_8.Checked And gintHour > 8 Then
                            SaveSetting("belneDexT", "USER", "HIRUYASUMI", 8)
                            gintHiruyasumi = 8
                        End If
                    Else
                        gintDay = Val(_Text2_0.Text)
                        gstrDay = pstrDay.Clone()
                        gintHour = Val(_Text2_1.Text)
                        gstrHour = pstrHour.Clone()
                        If Not gintHiruyasumi < gintHour Then gintHiruyasumi = 0
                        If _Option1_3.Checked And gintHour > 3 Then
                            gintHiruyasumi = 3
                        ElseIf _Option1_4.Checked And gintHour > 4 Then
                            gintHiruyasumi = 4
                        ElseIf _Option1_5.Checked And gintHour > 5 Then
                            gintHiruyasumi = 5
                        ElseIf _Option1_8.Checked And gintHour > 8 Then
                            gintHiruyasumi = 8
                        End If
                        Call Set_tNen()
                    End If
                    ' When CheckObi is checked and the flag is still 0, it becomes the period
                    ' count minus 1: with 6 periods, 5.
                    If CheckObi.CheckState = System.Windows.Forms.CheckState.Checked Then
                        If (gintOBIFLG = 0) Then
                            If gintHour > 0 Then
                                gintOBIFLG = gintHour - 1
                                SaveSetting("belneDexT", "OPTION", "OBIFLG", gintOBIFLG)
                            End If
                        End If
                    End If
                    ' Called after gintDay/gintHour hold their new values and before the tables
                    ' below are rebuilt with them.
                    InitDayAndHour()

                    ' Each class gets the school flag string if its own is blank. In sinkiMODE 1
                    ' its existing grid is merged: cells below 90 take the new base value where
                    ' that value is not negative, and cells at 90 or above keep their own value.
                    ' Other modes replace the whole grid with a clone.
                    For i = 0 To gintClass
                        If Trim(Class_Renamed(i).strsCHOOL) = "" Then Class_Renamed(i).strsCHOOL = gstrGakkoFLG
                        Class_Renamed(i).iOPT.Initialize()
                        If sinkiMODE = 1 Then
                            For k = 1 To gintHour
                                For j = 1 To gintDay
                                    If Class_Renamed(i).iOPT.iNM(j, k) < 90 And gintKihon.iNM(j, k) >= 0 Then
                                        Class_Renamed(i).iOPT.iNM(j, k) = gintKihon.iNM(j, k)
                                    End If
                                Next j
                            Next k
                        Else
                            Class_Renamed(i).iOPT.iNM = gintKihon.iNM.Clone()
                        End If
                    Next i
                    ' Rooms are merged the same way as classes.
                    For i = 0 To gintRoom
                        If Trim(Room(i).strsCHOOL) = "" Then Room(i).strsCHOOL = gstrGakkoFLG
                        Room(i).iOPT.Initialize()
                        If sinkiMODE = 1 Then
                            For k = 1 To gintHour
                                For j = 1 To gintDay
                                    If Room(i).iOPT.iNM(j, k) < 90 And gintKihon.iNM(j, k) >= 0 Then
                                        Room(i).iOPT.iNM(j, k) = gintKihon.iNM(j, k)
                                    End If
                                Next j
                            Next k
                        Else
                            Room(i).iOPT.iNM = gintKihon.iNM.Clone()
                        End If
                    Next i
                    ' Lessons are merged the same way as classes.
                    For i = 0 To gintLesson
                        If Trim(Lesson(i).strsCHOOL) = "" Then Lesson(i).strsCHOOL = gstrGakkoFLG
                        Lesson(i).iOPT.Initialize()
                        If sinkiMODE = 1 Then
                            For k = 1 To gintHour
                                For j = 1 To gintDay
                                    If Lesson(i).iOPT.iNM(j, k) < 90 And gintKihon.iNM(j, k) >= 0 Then
                                        Lesson(i).iOPT.iNM(j, k) = gintKihon.iNM(j, k)
                                    End If
                                Next j
                            Next k
                        Else
                            Lesson(i).iOPT.iNM = gintKihon.iNM.Clone()
                        End If
                    Next i
                    Dim bfail As Integer
                    ' Teachers are merged the same way, and fTJcheck is called for each one after
                    ' its grid is set.
                    For i = 0 To gintTeach
                        If Trim(Teach(i).strsCHOOL) = "" Then Teach(i).strsCHOOL = gstrGakkoFLG
                        Teach(i).iOPT.Initialize()
                        If sinkiMODE = 1 Then
                            For k = 1 To gintHour
                                For j = 1 To gintDay
                                    If Teach(i).iOPT.iNM(j, k) < 90 And gintKihon.iNM(j, k) >= 0 Then
                                        Teach(i).iOPT.iNM(j, k) = gintKihon.iNM(j, k)
                                    End If
                                Next j
                            Next k
                        Else
                            Teach(i).iOPT.iNM = gintKihon.iNM.Clone()
                        End If

                        bfail = fTJcheck(i, 0, 0, 0, 0)

                    Next

                    ' Every placement table restarts from the new base grid. Each placed entry is
                    ' then checked against the new counts and the cell value at its position.
                    For i = 0 To gintJyugyo
                        JUGYO(i).iOPT = gintKihon.iNM.Clone()
                        If JUGYO(i).numMAX > 0 Then
                            '20150219
                            For j = 1 To JUGYO(i).numMAX '授業の配置初期化
                                ' k counts the entries from index intJnum(j) to numMAX that share
                                ' j's intJnum, which is the length of the run j belongs to. For
                                ' example, intJnum 1, 1, 3 gives k = 2 for j = 1.
                                k = 0
                                For m As Integer = JUGYO(i).intJnum(j) To JUGYO(i).numMAX
                                    If JUGYO(i).intJnum(j) = JUGYO(i).intJnum(m) Then
                                        k += 1
                                    End If
                                Next

                                ' The entry is unplaced when its day exceeds gintDay or its run
                                ' would end past the last period. For example, a run starting at
                                ' period 5 with k = 2 and gintHour 5 ends at 6, so every entry
                                ' from intJnum(j) to j is cleared.
                                If JUGYO(i).intDnum(j) > gintDay OrElse _
                                     JUGYO(i).intHnum(JUGYO(i).intJnum(j)) + k - 1 > gintHour Then
                                    JUGYO(i).iOPT(JUGYO(i).intDnum(j), JUGYO(i).intHnum(j)) = 0
                                    For k = JUGYO(i).intJnum(j) To j
                                        JUGYO(i).iOPT(JUGYO(i).intDnum(k), JUGYO(i).intHnum(k)) = 0
                                        JUGYO(i).intDnum(k) = 0
                                        JUGYO(i).intHnum(k) = 0
                                        ' Values 10–13 are kept, 20–23 drop by 10 (22 becomes 12),
                                        ' and anything else becomes 10.
                                        Select Case JUGYO(i).intHOPT(k)
                                            Case 10 To 13
                                            Case 20 To 23
                                                JUGYO(i).intHOPT(k) -= 10
                                            Case Else
                                                JUGYO(i).intHOPT(k) = 10
                                        End Select
                                    Next k
                                End If
                                ' Cells whose base value is 0, 17 or 57 also unplace entry j,
                                ' while 1 and 9 keep it. An entry already cleared above has day
                                ' and period 0 and is looked up at (0, 0).
                                Select Case gintKihon.iNM(JUGYO(i).intDnum(j), JUGYO(i).intHnum(j))
                                    Case 0, 17, 57
                                        '休み時間なら配置をはずす。
                                        JUGYO(i).iOPT(JUGYO(i).intDnum(j), JUGYO(i).intHnum(j)) = 0
                                        JUGYO(i).intDnum(j) = 0
                                        JUGYO(i).intHnum(j) = 0
                                        Select Case JUGYO(i).intHOPT(j)
                                            Case 10 To 13
                                            Case 20 To 23
                                                JUGYO(i).intHOPT(j) -= 10
                                            Case Else
                                                JUGYO(i).intHOPT(j) = 10
                                        End Select

                                    Case 1
                                    Case 9
                                End Select
                            Next j
                        End If
                    Next
                    ' Same rebuild for the Sentaku tables, with 30–33 kept, 40–43 reduced by 10
                    ' (41 becomes 31) and anything else set to 30.
                    For i = 0 To gintSJyugyo
                        Sentaku(i).iOPT = gintKihon.iNM.Clone()
                        If Sentaku(i).numMAX > 0 Then
                            '20150219
                            For j = 1 To Sentaku(i).numMAX '授業の配置初期化
                                k = 0
                                For m As Integer = Sentaku(i).intJnum(j) To Sentaku(i).numMAX
                                    If Sentaku(i).intJnum(j) = Sentaku(i).intJnum(m) Then
                                        k += 1
                                    End If
                                Next

                                If Sentaku(i).intDnum(j) > gintDay OrElse _
                                      Sentaku(i).intHnum(Sentaku(i).intJnum(j)) + k - 1 > gintHour Then
                                    Sentaku(i).iOPT(Sentaku(i).intDnum(j), Sentaku(i).intHnum(j)) = 0
                                    For k = Sentaku(i).intJnum(j) To j
                                        Sentaku(i).iOPT(Sentaku(i).intDnum(k), Sentaku(i).intHnum(k)) = 0
                                        Sentaku(i).intDnum(k) = 0
                                        Sentaku(i).intHnum(k) = 0
                                        Select Case Sentaku(i).intHOPT(k)
                                            Case 30 To 33
                                            Case 40 To 43
                                                Sentaku(i).intHOPT(k) -= 10
                                            Case Else
                                                Sentaku(i).intHOPT(k) = 30
                                        End Select
                                    Next k
                                End If

                                Select Case gintKihon.iNM(Sentaku(i).intDnum(j), Sentaku(i).intHnum(j))
                                    Case 0, 17, 57
                                        '休み時間なら配置をはずす。
                                        Sentaku(i).iOPT(Sentaku(i).intDnum(j), Sentaku(i).intHnum(j)) = 0
                                        Sentaku(i).intDnum(j) = 0
                                        Sentaku(i).intHnum(j) = 0
                                        Select Case Sentaku(i).intHOPT(j)
                                            Case 30 To 33
                                            Case 40 To 43
                                                Sentaku(i).intHOPT(j) -= 10
                                            Case Else
                                                Sentaku(i).intHOPT(j) = 30
                                        End Select
                                    Case 1
                                    Case 9
                                End Select

                            Next j
                        End If
                    Next

                    ' Runs once all placement tables have been rebuilt, before the next window
                    ' opens.
                    Call sJSSETALL(False)

                    ' Mode 0 continues to frmSetteiWZ, mode 1 returns to the report window and
                    ' mode 2 opens frmTestV.
                    If sinkiMODE = 0 Then
                        frmSetteiWZ.Instance.Show()
                        Application.DoEvents()
                    ElseIf sinkiMODE = 1 Then
                        gintDAME = 0
                        frmAutoReport.Instance.Show()
                        frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
                    Else
                        sJSswapp(True) '変更後教諭禁止反映(RdayGr用)
                        frmTestV.Instance.Show()
                    End If
            End Select

        Catch ex As Exception
            ' A failed apply is shown, and the form stays open and asks again on the next close.
            MsgBox(ex.Message, MsgBoxStyle.Critical, Me.Text)
            eventArgs.Cancel = True
            modeFLG = 1
        End Try
    End Sub


	''' <summary>
	''' Lays Text4 exactly over cell ActivRow of GridJigen and disables the grid until Text4_Leave
	''' writes the text back.
	''' </summary>
	Private Sub GridJigen_Dblclick()
		'グリッドダブルクリックイベント

		Text4.Text = GridJigen.Item(0, ActivRow).Value
		Text4.Location = GridJigen.GetCellDisplayRectangle(0, ActivRow, False).Location
		Text4.Size = GridJigen.GetCellDisplayRectangle(0, ActivRow, False).Size

		'テキスト表示
		Text4.Visible = True
		Text4.Focus()
		GridJigen.Enabled = False
	End Sub
	''' <summary>
	''' Same overlay editor for GridYoubi using Text3; Text3_Leave writes the text back.
	''' </summary>
	Private Sub GridYoubi_DblClick()
		'グリッドダブルクリックイベント

		Text3.Text = GridYoubi.Item(0, ActivRow).Value
		Text3.Location = GridYoubi.GetCellDisplayRectangle(0, ActivRow, False).Location
		Text3.Size = GridYoubi.GetCellDisplayRectangle(0, ActivRow, False).Size

		'テキスト表示
		Text3.Visible = True
		Text3.Focus()
		GridYoubi.Enabled = False
		Application.DoEvents()

	End Sub


	''' <summary>
	''' Draws the period labels down PicJ. Each row is v = height / count tall, and the font is
	''' capped at half the box width. For example, a height of 300 with 6 periods gives v = 50; a
	''' width of 40 caps y at 20, so the font is 16. With gintOBIFLG positive the period number is
	''' drawn instead of the label.
	''' </summary>
	Private Sub PicJ_Paint(ByVal eventSender As System.Object)
		Dim i As Integer
		Dim x, y, v As Single
		Dim w1 As Single

        Dim g As System.Drawing.Graphics

        If (Val(_Text2_1.Text) > 0) And (Val(_Text2_1.Text) < 17) Then

            '20090605
            ClsP(PicJ)
            g = System.Drawing.Graphics.FromImage(PicJ.Image)

            y = PicJ.Height / Val(_Text2_1.Text)
            v = y
            If y > PicJ.Width * 0.5 Then y = PicJ.Width * 0.5
            PicJ.Font = CFontSize(PicJ.Font, y * 0.8)
            For i = 1 To Val(_Text2_1.Text)

                ' The label's top sits inside its row, offset by 0.3 of the leftover height.
                w1 = v * (i - 1) + (v - y) * 0.3

                If Len(pstrHour(i)) > 1 And x > 10 Then
                    ' In VB, True is -1, so periods 1–9 get x = 0.3 × width and periods 10–16 get
                    ' x = 0. This shifts one-digit rows right.
                    x = -PicJ.Width * 0.3 * (i < 10)

                    If gintOBIFLG <= 0 Then
                        PSTRMaker(x, w1, PicJ.Font, PicJ.ForeColor, g, Trim(pstrHour(i)))
                    Else
                        PSTRMaker(x, w1, PicJ.Font, PicJ.ForeColor, g, CStr(i))
                    End If
                Else
                    x = -PicJ.Width * 0.3 * (i < 10)

                    If gintOBIFLG <= 0 Then
                        PSTRMaker(x, w1, PicJ.Font, PicJ.ForeColor, g, Trim(pstrHour(i)))
                    Else
                        PSTRMaker(x, w1, PicJ.Font, PicJ.ForeColor, g, CStr(i))
                    End If
                End If

            Next i
        End If
	End Sub
    ''' <summary>
    ''' Double-clicking the preview opens the label editor through Command2's Tag 0 path.
    ''' </summary>
    Private Sub PicJigen_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicJigen.DoubleClick
        Call Command2_Click(_Command2_0, New System.EventArgs())
    End Sub
    ''' <summary>
    ''' Shows all period labels joined by commas, for example "１,２,３", whenever the count is 1–16.
    ''' </summary>
    Private Sub PicJigen_Paint(ByVal eventSender As System.Object)
		Dim i As Integer
		Dim yoka As String

        Dim g As System.Drawing.Graphics
        yoka = ""
        ClsP(PicJigen)
        g = System.Drawing.Graphics.FromImage(PicJigen.Image)

        If Val(_Text2_1.Text) <= 16 And Val(_Text2_1.Text) > 0 Then
            For i = 1 To Val(_Text2_1.Text)
                yoka = yoka & Trim(pstrHour(i))

                If i < Val(_Text2_1.Text) Then yoka = yoka & ","
            Next i
            PSTRMaker(0, 0, PicJigen.Font, PicJigen.ForeColor, g, yoka)
        End If
	End Sub
    ''' <summary>
    ''' Maps a click to a cell. w2 = width / days; for example, a width of 300 with 5 days gives w2
    ''' = 60, and X = 130 gives x1 = 3. w1 = width / (days + 1) is the drawn cell size, and w3
    ''' centres it; here w1 = 50 and w3 = 5.
    ''' </summary>
    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        Dim Button As Integer = eventArgs.Button
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        ' Any runtime error in this handler is ignored and execution continues with the next line.
        On Error Resume Next

        Dim x1, y1 As Integer
        Dim w1 As Single
        Dim h1 As Single
        Dim w0 As Single
        Dim w2 As Single
        Dim w3 As Single
        Dim h0 As Single
        Dim h2 As Single
        Dim h3 As Single
        Dim g As System.Drawing.Graphics

        w1 = Picture1.ClientRectangle.Width / (Val(_Text2_0.Text) + 1)
        w2 = Picture1.ClientRectangle.Width / Val(_Text2_0.Text)
        w3 = (w2 - w1) / 2

        h1 = Picture1.ClientRectangle.Height / (Val(_Text2_1.Text) + 1)
        h2 = Picture1.ClientRectangle.Height / Val(_Text2_1.Text)
        h3 = (h2 - h1) / 2

        x1 = Int(X / w2) + 1
        y1 = Int(Y / h2) + 1

        ' Clicks are bounded by the last accepted counts, so the margin past the final cell is
        ' ignored.
        If x1 <= intworkDay AndAlso y1 <= intworkHour AndAlso x1 > 0 AndAlso y1 > 0 Then


            ' A left click steps 0 → 1 → 9 → 17 → 57 → 0 and a right click steps the same cycle
            ' backwards. A cell holding any other value is left unchanged.
            Select Case pintKihon.iNM(x1, y1)
                Case 0
                    Select Case Button
                        Case System.Windows.Forms.MouseButtons.Right
                            pintKihon.iNM(x1, y1) = 57
                        Case System.Windows.Forms.MouseButtons.Left
                            pintKihon.iNM(x1, y1) = 1
                    End Select
                Case 1
                    Select Case Button
                        Case System.Windows.Forms.MouseButtons.Right
                            pintKihon.iNM(x1, y1) = 0
                        Case System.Windows.Forms.MouseButtons.Left
                            pintKihon.iNM(x1, y1) = 9
                    End Select
                Case 9
                    Select Case Button
                        Case System.Windows.Forms.MouseButtons.Right
                            pintKihon.iNM(x1, y1) = 1
                        Case System.Windows.Forms.MouseButtons.Left
                            pintKihon.iNM(x1, y1) = 17
                    End Select
                Case 17
                    Select Case Button
                        Case System.Windows.Forms.MouseButtons.Right
                            pintKihon.iNM(x1, y1) = 9
                        Case System.Windows.Forms.MouseButtons.Left
                            pintKihon.iNM(x1, y1) = 57
                    End Select
                Case 57
                    Select Case Button
                        Case System.Windows.Forms.MouseButtons.Right
                            pintKihon.iNM(x1, y1) = 17
                        Case System.Windows.Forms.MouseButtons.Left
                            pintKihon.iNM(x1, y1) = 0
                    End Select
            End Select

            g = System.Drawing.Graphics.FromImage(Picture1.Image)
            ' The clicked cell is drawn at once and the whole grid is then repainted, which also
            ' renumbers cells when CheckObi numbering is on.
            Call PRcaMaker(ClsO(pintKihon.iNM(x1, y1)), g, w2 * (x1 - 1&) + w3, h2 * (y1 - 1&) + h3, w1, h1)

            Call Picture1_Paint(Picture1)
            Application.DoEvents()
        End If
    End Sub
    'スケルトンマーク開始 20150219
	Private Sub Picture1_Paint(ByVal eventSender As System.Object)
		Try
			Dim i, j As Integer
			Dim w0 As Single
			Dim w1 As Single
			Dim h1 As Single
			Dim w2 As Single
			Dim w3 As Single
			Dim h0 As Single
			Dim h2 As Single
			Dim h3 As Single
			Dim g As System.Drawing.Graphics

			If gintOBIFLG > 0 Then
				Array.Clear(gintobiNum, 0, gintobiNum.Length)
				gintObiMax = 0
				For i = 1 To CShort(_Text2_0.Text)
					For j = 1 To CShort(_Text2_1.Text)
						If pintKihon.iNM(i, j) > 0 Then
							gintObiMax += 1
							gintobiNum(i, j) = gintObiMax
						End If
					Next j
				Next i
			End If
			w1 = Picture1.ClientRectangle.Width / (Val(_Text2_0.Text) + 1)
			w2 = Picture1.ClientRectangle.Width / Val(_Text2_0.Text)
			w3 = (w2 - w1) / 2

			h1 = Picture1.ClientRectangle.Height / (Val(_Text2_1.Text) + 1)
			h2 = Picture1.ClientRectangle.Height / Val(_Text2_1.Text)
			h3 = (h2 - h1) / 2

			ClsP(Picture1)
			g = System.Drawing.Graphics.FromImage(Picture1.Image)
			Picture1.Font = CFontSize(Picture1.Font, PicY.Font.SizeInPoints - 0.2)
			If Picture1.Font.SizeInPoints > PicJ.Font.SizeInPoints Then
				Picture1.Font = CFontSize(Picture1.Font, PicJ.Font.SizeInPoints)
			End If

			For i = 1 To Val(_Text2_0.Text)
				For j = 1 To Val(_Text2_1.Text)
					Call PRcaMaker(ClsO(pintKihon.iNM(i, j)), g, w2 * (i - 1&) + w3, h2 * (j - 1&) + h3, w1, h1)
					If gintOBIFLG > 0 Then

						w0 = w2 * (i - 1&) + w3 + 1
						h0 = h2 * (j - 1&) + h3
						If gintobiNum(i, j) > 0 Then PSTRMaker(w0, h0, Picture1.Font, Picture1.ForeColor, g, CStr(gintobiNum(i, j)))

					End If
				Next j
			Next i
			Application.DoEvents()
		Catch ex As Exception
		End Try
    End Sub
    ''' <summary>
    ''' Paints a swatch in the style of the cell value held in its Tag.
    ''' </summary>
    Private Sub Picture2_Paint(ByVal eventSender As System.Object)
		'ClsPを利用
		Dim Index As Integer = eventSender.Tag
		Dim g As System.Drawing.Graphics
		Call ClsP(eventSender)
		g = System.Drawing.Graphics.FromImage(eventSender.Image)
		Call PRcaMaker(ClsO(Index), g, 0, 0, eventSender.ClientRectangle.Width, eventSender.ClientRectangle.Height)

	End Sub
    ''' <summary>
    ''' Draws the day headers across PicY when the day count is 1–12. A label starting with one of
    ''' the seven weekday characters shows only that character, and any other label shows its first
    ''' three characters from the cell's left edge. Headers are drawn only while gintOBIFLG is not
    ''' positive.
    ''' </summary>
    Private Sub PicY_Paint(ByVal eventSender As System.Object)
        Call ClsP(PicY)
        Dim i As Integer
        Dim y, v, w1 As Single
        Dim g As System.Drawing.Graphics
        g = System.Drawing.Graphics.FromImage(PicY.Image)

        If Val(_Text2_0.Text) <= 12 And Val(_Text2_0.Text) > 0 Then

            y = PicY.Width / Val(_Text2_0.Text)
            v = y
            If y > PicY.Height * 0.75 Then y = PicY.Height * 0.75
            PicY.Font = CFontSize(PicY.Font, y * 0.8)
            Dim h As Single

            h = 0
            If gintOBIFLG > 0 Then
                ' With numbering on and more than 99 cells, the font shrinks. For example, 12 days
                ' × 9 periods = 108 cells.
                If CShort(_Text2_0.Text) * CShort(_Text2_1.Text) > 99 Then
                    PicY.Font = CFontSize(PicY.Font, y * 0.6)
                    h = 0
                End If
            End If

            For i = 1 To CShort(_Text2_0.Text)
                w1 = v * (i - 1) + (v - y) * 0.33
                If gintOBIFLG <= 0 Then
                    Select Case Microsoft.VisualBasic.Left(pstrDay(i), 1)
                        Case "月", "火", "水", "木", "金", "土", "日"
                            'ダミーなし
                            PSTRMaker(w1, h, PicY.Font, PicY.ForeColor, g, Microsoft.VisualBasic.Left(pstrDay(i), 1)) '20150219 見にくくて適わないので、曜日を短縮し、１文字で表示に戻す
                        Case Else
                            w1 = v * (i - 1) + 1
                            PSTRMaker(w1, h, PicY.Font, PicY.ForeColor, g, Microsoft.VisualBasic.Left(pstrDay(i), 3))
                    End Select
                End If
            Next i
        End If
    End Sub

    Private Sub PicYoubi_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PicYoubi.DoubleClick
        Command2_Click(_Command2_0, New System.EventArgs())

    End Sub
    ''' <summary>
    ''' Shows the first character of each day label joined by commas.
    ''' </summary>
    Private Sub PicYoubi_Paint(ByVal eventSender As System.Object)
        Dim i As Integer
        Dim yoka As String

        Dim g As System.Drawing.Graphics
        yoka = ""
        ClsP(PicYoubi)
        g = System.Drawing.Graphics.FromImage(PicYoubi.Image)

        If Val(_Text2_0.Text) > 0 Then
            For i = 1 To Val(_Text2_0.Text)
                yoka = yoka & Microsoft.VisualBasic.Left(pstrDay(i), 1)
                If i < Val(_Text2_0.Text) Then yoka = yoka & ","
            Next i
            PSTRMaker(0, 0, PicYoubi.Font, PicYoubi.ForeColor, g, yoka)
        End If

    End Sub
    ''' <summary>
    ''' Enter moves focus from the first name box to the second and then to the first checkbox, and
    ''' is swallowed. A double quote is replaced by an apostrophe.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Text1_0.KeyPress, _Text1_1.KeyPress
        'Textbox用
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag
        If KeyAscii = 13 Then
            KeyAscii = 0
            Select Case Index
                Case 0
                    _Text1_1.Focus()
                Case 1
                    _Check1_0.Focus()
            End Select
        ElseIf KeyAscii = 34 Then
            KeyAscii = 39
        ElseIf KeyAscii = -32408 Then
            KeyAscii = -32410
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Enter runs the Leave validation first. Focus moves on only when nothing is selected; after a
    ''' rejected count, Text2_Sel has selected the text, so focus stays in the box.
    ''' </summary>
    Private Sub Text2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Text2_0.KeyPress, _Text2_1.KeyPress
        'Textbox用
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag
        If KeyAscii = 13 Then
            Call Text2_Leave(eventSender, New System.EventArgs())
            KeyAscii = 0
            If eventSender.SelectionLength = 0 Then
                Select Case Index
                    Case 0
                        _Text2_1.Focus()
                    Case 1
                        _Command2_0.Focus()
                End Select
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    'スケルトンマーク終了
    Private Sub Text2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Text2_0.Leave, _Text2_1.Leave
        ' Validates whichever count box Tag names, re-initialises both the working and the global
        ' grids at the new size, fills days or periods not yet flagged, and gives empty labels
        ' defaults. A rejected value restores the global count, selects it and returns without
        ' redrawing.
        Dim Index As Integer = eventSender.Tag
        Dim i As Integer
        Dim j As Integer
        Dim w0 As Single
        Dim w2 As Single
        Dim x As Single
        Dim y As Single
        Dim gY As System.Drawing.Graphics
        Dim gYoubi As System.Drawing.Graphics
        Dim gJ As System.Drawing.Graphics
        Dim gJigen As System.Drawing.Graphics

        ' Graphics.FromImage needs an image, so any preview without one is cleared first to create
        ' it.
        If PicY.Image Is Nothing Then ClsP(PicY)
        If PicYoubi.Image Is Nothing Then ClsP(PicYoubi)
        If PicJ.Image Is Nothing Then ClsP(PicJ)
        If PicJigen.Image Is Nothing Then ClsP(PicJigen)

        gY = System.Drawing.Graphics.FromImage(PicY.Image)
        gYoubi = System.Drawing.Graphics.FromImage(PicYoubi.Image)
        gJ = System.Drawing.Graphics.FromImage(PicJ.Image)
        gJigen = System.Drawing.Graphics.FromImage(PicJigen.Image)

        ' Full-width digits become half-width, so "１２" passes IsNumeric and Val as 12.
        eventSender.Text = StrConv(eventSender.Text, VbStrConv.Narrow, 0)

        Select Case Index
            Case 0

                '20140514
                If IsNumeric(_Text2_0.Text) Then
                    If Val(_Text2_0.Text) > 0 And Val(_Text2_0.Text) < 13 Then
                        'スケルトンマーク開始 20150219
                        pintKihon.Initialize(Val(_Text2_0.Text), Val(_Text2_1.Text))
                        gintKihon.Initialize(Val(_Text2_0.Text), Val(_Text2_1.Text))
                        If Val(_Text2_0.Text) > 12 Then
                            Array.Resize(pstrDay, Val(_Text2_0.Text) + 1)
                        End If
                        Call ClsP(PicYoubi)
                        Call ClsP(PicY)

                        w2 = PicY.Width / Val(_Text2_0.Text)
                        w0 = w2
                        If w2 > PicY.Height * 0.6 Then w2 = 15 * PicY.Height / 20
                        PicY.Font = CFontSize(PicY.Font, w2)
                        y = 15 * PicY.Height - 20 * w2

                        For i = 1 To Val(_Text2_0.Text)
                            ' A day whose flag is 0 gets all its periods set: to 1 in sinkiMODE 0,
                            ' or copied from gintKihon otherwise. The flag is then set so later
                            ' calls leave it alone.
                            If pintKihon.iNM(i, 0) = 0 Then
                                For j = 1 To Val(_Text2_1.Text)
                                    If sinkiMODE = 0 Then
                                        pintKihon.iNM(i, j) = 1
                                    Else
                                        pintKihon.iNM(i, j) = gintKihon.iNM(i, j)
                                    End If
                                Next j
                                pintKihon.iNM(i, 0) = 1
                            End If
                            ' Empty labels repeat the weekday list: day 8 takes gstrYOUBI(1) and
                            ' day 7 takes gstrYOUBI(0).
                            If pstrDay(i) = "" Then pstrDay(i) = gstrYOUBI(i Mod 7)
                        Next i


                        ' The stored count and intworkDay change only after the value is accepted.
                        pstrDay(0) = _Text2_0.Text
                        Integer.TryParse(_Text2_0.Text, intworkDay)
                    Else
                        MsgBox("日数は１～１２の範囲で指定してください")
                        _Text2_0.Text = gintDay
                        Text2_Sel(_Text2_0)
                        'スケルトンマーク終了 20150219
                        Exit Sub
                    End If
                Else
                    MsgBox("日数は数字で入力してください")
                    _Text2_0.Text = gintDay
                    Text2_Sel(_Text2_0)
                    Exit Sub
                End If
            Case 1
                '20140514
                If IsNumeric(_Text2_1.Text) Then
                    If Val(_Text2_1.Text) > 0 And Val(_Text2_1.Text) < 17 Then
                        'スケルトンマーク開始 20150219
                        pintKihon.Initialize(Val(_Text2_0.Text), Val(_Text2_1.Text))
                        gintKihon.Initialize(Val(_Text2_0.Text), Val(_Text2_1.Text))
                        Call ClsP(PicJigen)
                        Call ClsP(PicJ)
                        ' ClsP disposed the images the earlier Graphics draw on: take them anew.
                        gJ = System.Drawing.Graphics.FromImage(PicJ.Image)
                        gJigen = System.Drawing.Graphics.FromImage(PicJigen.Image)

                        w2 = 15 * PicJ.Height / Val(_Text2_1.Text) / 20
                        w0 = w2
                        If w2 > 15 * PicJ.Width / 20 Then w2 = 15 * PicJ.Width / 20
                        PicJ.Font = CFontSize(PicJ.Font, w2)
                        For i = 1 To Val(_Text2_1.Text)
                            ' Same filling per period, using row 0 as the flag and walking the
                            ' days.
                            If pintKihon.iNM(0, i) = 0 Then
                                For j = 1 To Val(_Text2_0.Text)
                                    If sinkiMODE = 0 Then
                                        pintKihon.iNM(j, i) = 1
                                    Else
                                        pintKihon.iNM(j, i) = gintKihon.iNM(j, i)
                                    End If
                                Next j
                                pintKihon.iNM(0, i) = 1
                            End If
                            ' Empty period labels become the full-width form of their number:
                            ' period 10 becomes "１０".
                            If pstrHour(i) = "" Then pstrHour(i) = StrConv(CStr(i), VbStrConv.Wide, 0)

                            y = w0 * 20 * (i - 1) + (w0 - w2) * 10
                            If Len(pstrHour(i)) > 1 And x > 10 Then
                                x = 15 * PicJ.Width - 32 * w2
                                PSTRMaker(x, y, PicJ.Font, PicJ.ForeColor, gJ, Microsoft.VisualBasic.Left(pstrHour(i), 1))
                                x = 15 * PicJ.Width - 19 * w2
                                PSTRMaker(x, y, PicJ.Font, PicJ.ForeColor, gJ, Mid(pstrHour(i), 2, 1))
                            Else
                                x = 15 * PicJ.Width - 20 * w2
                                PSTRMaker(x, y, PicJ.Font, PicJ.ForeColor, gJ, Microsoft.VisualBasic.Left(pstrHour(i), 1))
                            End If

                            PSTRMaker(x, y, PicJigen.Font, PicJigen.ForeColor, gJ, Trim(pstrHour(i)))
                            If i < Val(_Text2_1.Text) Then
                                PSTRMaker(x, y, PicJigen.Font, PicJigen.ForeColor, gJigen, ",")
                            End If
                        Next i


                        pstrHour(0) = _Text2_1.Text
                        Integer.TryParse(_Text2_1.Text, intworkHour)
                        'スケルトンマーク終了 20150219
                        Select Case Val(_Text2_1.Text)
                            Case 1 To 3
                                _Option1_3.Enabled = False
                                _Option1_4.Enabled = False
                                _Option1_5.Enabled = False
                                _Option1_8.Enabled = False
                                _Option1_3.Checked = False
                                _Option1_4.Checked = False
                                _Option1_5.Checked = False
                                _Option1_8.Checked = False
                            Case 4
                                _Option1_3.Enabled = True
                                _Option1_4.Enabled = False
                                _Option1_5.Enabled = False
                                _Option1_8.Enabled = False
                                _Option1_4.Checked = False
                                _Option1_5.Checked = False
                                _Option1_8.Checked = False
                            Case 5
                                _Option1_3.Enabled = True
                                _Option1_4.Enabled = True
                                _Option1_5.Enabled = False
                                _Option1_8.Enabled = False
                                _Option1_5.Checked = False
                                _Option1_8.Checked = False
                            Case 6 To 8
                                _Option1_3.Enabled = True
                                _Option1_4.Enabled = True
                                _Option1_5.Enabled = True
                                _Option1_8.Enabled = False
                                _Option1_8.Checked = False
                            Case 9 To 16
                                _Option1_3.Enabled = True
                                _Option1_4.Enabled = True
                                _Option1_5.Enabled = True
                                _Option1_8.Enabled = True
                        End Select
                    Else
                        MsgBox("時限数は１～１６の範囲で指定してください")
                        _Text2_1.Text = gintHour
                        Text2_Sel(_Text2_1)
                        Exit Sub
                    End If
                Else
                    MsgBox("時限数は数字で入力してください")
                    _Text2_1.Text = gintHour
                    Text2_Sel(_Text2_1)
                    Exit Sub
                End If

        End Select

        ' PicY and PicJ are painted before Picture1 because Picture1_Paint sizes its font from
        ' theirs.
        Call PicY_Paint(PicY)
        Call PicJ_Paint(PicJ)
        Call PicYoubi_Paint(PicYoubi)
        Call PicJigen_Paint(PicJigen)

        y = 15 * PicY.Height - 20 * w2
        Call Picture1_Paint(Picture1)

        Application.DoEvents()

    End Sub
	''' <summary>
	''' Selects the whole text on entry so typing replaces it.
	''' </summary>
	Private Sub Text3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text3.Enter

		If sFin = False Then Exit Sub
		If Text3.Text <> "" Then
			Text3.SelectionStart = 0
			Text3.SelectionLength = Len(Text3.Text)
		End If
	End Sub
	''' <summary>
	''' Enter returns focus to the grid, and Text3_Leave then writes the text back. Esc first
	''' reloads the cell's old text, so the same write-back stores the unchanged value.
	''' </summary>
	Private Sub Text3_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Text3.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		Select Case KeyCode


			Case 13 'Enter
				GridYoubi.Enabled = True
				GridYoubi.Focus()

			' Writes the text into row ActivRow, then reloads Text3 from ActivRow and moves it
			' over that cell. Focus returns to the grid only when ActivRow is the last row.
			Case 11 'Ctrl K
				GridYoubi.Item(0, ActivRow).Value = Text3.Text
				'下の行へ移動なうえに、一番下の行ならば移動するな
				If ActivRow + 1 = GridYoubi.RowCount Then
					GridYoubi.Enabled = True
					GridYoubi.Focus()
				End If


				Text3.Text = GridYoubi.Item(0, ActivRow).Value

				Text3.Location = GridYoubi.GetCellDisplayRectangle(0, ActivRow, False).Location
				Text3.Size = GridYoubi.GetCellDisplayRectangle(0, ActivRow, False).Size

			Case 27 ' ESC
				Text3.Text = GridYoubi.Item(0, ActivRow).Value
				GridYoubi.Enabled = True
				GridYoubi.Focus()
		End Select
		Application.DoEvents()

	End Sub
	''' <summary>
	''' Commits the edit for every exit path (Enter, Esc or a focus change), then hides the editor
	''' and re-enables the grid.
	''' </summary>
	Private Sub Text3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text3.Leave
		If sFin = False Then Exit Sub
		'テキスト消去
		GridYoubi.Item(0, ActivRow).Value = Text3.Text
		Text3.Visible = False
		GridYoubi.Enabled = True
		Application.DoEvents()
	End Sub
	''' <summary>
	''' Selects the whole text on entry so typing replaces it.
	''' </summary>
	Private Sub Text4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text4.Enter

		If sFin = False Then Exit Sub
		If Text4.Text <> "" Then
			Text4.SelectionStart = 0
			Text4.SelectionLength = Len(Text4.Text)
		End If
	End Sub
	''' <summary>
	''' Period-grid counterpart of Text3_KeyDown: Enter commits through Text4_Leave, Esc reloads the
	''' old value first, and key code 11 writes and repositions.
	''' </summary>
	Private Sub Text4_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Text4.KeyDown
		Dim KeyCode As Integer = eventArgs.KeyCode
		Dim Shift As Integer = eventArgs.KeyData \ &H10000
		Select Case KeyCode


			Case 13 'Enter
				GridJigen.Enabled = True
				GridJigen.Focus()

			Case 11 'Ctrl K
				GridJigen.Item(0, ActivRow).Value = Text4.Text
				'下の行へ移動なうえに、一番下の行ならば移動するな
				If ActivRow + 1 = GridJigen.RowCount Then
					GridJigen.Enabled = True
					GridJigen.Focus()
				End If


				Text4.Text = GridJigen.Item(0, ActivRow).Value

				Text4.Location = GridJigen.GetCellDisplayRectangle(0, ActivRow, False).Location
				Text4.Size = GridJigen.GetCellDisplayRectangle(0, ActivRow, False).Size

			Case 27 ' ESC
				Text4.Text = GridJigen.Item(0, ActivRow).Value
				GridJigen.Enabled = True
				GridJigen.Focus()
		End Select
		Application.DoEvents()

	End Sub

	''' <summary>
	''' Asks for a new LHR subject name. Blank or whitespace-only input only shows a message. The
	''' label is updated at once, but in sinkiMODE 0 and 2 the method returns before GSTRLHRname is
	''' changed or saved.
	''' </summary>
	Private Sub BtnLHR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLHR.Click
		'ＬＨＲ変更ボタンクリック
		Dim pstr As String = ""
		Dim pstr1 As String = ""
		Dim pstrB As String = GSTRLHRname
		Dim pstrS As String = ""

		Try

			pstr1 = InhInputBox("ＬＨＲとして定義する科目名を入力してください。", "", "", -1, -1)
			pstr = pstr1
			If pstr <> "" Then pstr = pstr.Trim()

			If pstr <> "" Then
				If pstr.Length > 4 Then
					pstr = pstr.Substring(0, 4)
					pstr = pstr & "…"
					ToolTip1.SetToolTip(_Label2_9, pstr1)
				Else
					ToolTip1.SetToolTip(_Label2_9, pstr1)
				End If
				_Label2_9.Text = pstr
				' When an old name exists and differs, it is added to the list of names offered
				' for replacement.
				If Trim(pstrB) <> "" Then
					If pstr <> pstrB Then
						pstrS = "," & Trim(pstrB)
					End If

				End If
				If sinkiMODE = 0 Or sinkiMODE = 2 Then
					Exit Sub
				End If
				' Yes renames matching lessons and saves the name, No saves the name only, and
				' Cancel restores the old name and label.
				Select Case MsgBox("既にLHRとして登録されている科目があるかどうか検索し、その名称をすべて「" & pstr1 & "」で置き換えますか？" & vbCrLf & "対象となる名称：ＬＨＲ, LHR, 学活, 学級活動, がっかつ, どうとく" & pstrS, MsgBoxStyle.YesNoCancel, "イデアのＡＩ時間割 2021 Pro 体験版　")
					Case MsgBoxResult.Yes
						'すべて置き換える
						TesuCNT += 1
						ItteCount += 1
						gintUpdateFlg = 1
						sItteK()

						GSTRLHRname = pstr1
						SaveSetting("belneDexT", "USER", "LHRNAME", GSTRLHRname)

						' Each lesson named like one of the listed names or the old name is
						' renamed, and sItteL is called for it first, before its name changes.
						For i As Integer = 1 To gintLesson
							Select Case Lesson(i).strName
								Case "ＬＨＲ", "LHR", "学活", "学級活動", "がっかつ", "どうとく", pstrB
									sItteL(i)
									Lesson(i).strName = GSTRLHRname
								Case pstrB
									If Trim(pstrB) <> "" Then
										sItteL(i)
										Lesson(i).strName = GSTRLHRname
									End If

							End Select

						Next
						' Every open view is repainted after the rename so the new lesson names
						' appear.
						sfrmPaintALL()

					Case MsgBoxResult.No
						'指定だけ置き換える
						TesuCNT += 1
						ItteCount += 1
						gintUpdateFlg = 1
						sItteK()

						GSTRLHRname = pstr1
						SaveSetting("belneDexT", "USER", "LHRNAME", GSTRLHRname)

					Case MsgBoxResult.Cancel
						'キャンセル
						'旧名称を復活
						GSTRLHRname = pstrB
						SaveSetting("belneDexT", "USER", "LHRNAME", GSTRLHRname)
						pstr = pstrB
						If GSTRLHRname.Length > 4 Then
							pstr = pstr.Substring(0, 4)
							pstr = pstr & "…"
							ToolTip1.SetToolTip(_Label2_9, GSTRLHRname)
						Else
							ToolTip1.SetToolTip(_Label2_9, GSTRLHRname)
						End If
						_Label2_9.Text = pstr

						MsgBox(pstrB & "から" & pstr1 & "への変更をキャンセルしました。", MsgBoxStyle.OkOnly, "イデアのＡＩ時間割 2021 Pro 体験版　")
				End Select
			Else
				MsgBox("ＬＨＲの名称が入力されなかったか、変更できる文字列が入力されませんでした。", MsgBoxStyle.OkOnly, "イデアのＡＩ時間割 2021 Pro 体験版　")
			End If

		Catch ex As Exception
		End Try

	End Sub

	''' <summary>
	''' Commits Text4's text to row ActivRow of GridJigen, hides the editor and re-enables the grid.
	''' </summary>
	Private Sub Text4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text4.Leave
		If sFin = False Then Exit Sub
		'テキスト消去
		GridJigen.Item(0, ActivRow).Value = Text4.Text
		Text4.Visible = False
		GridJigen.Enabled = True
		Application.DoEvents()
	End Sub


    ''' <summary>
    ''' Single shared instance; once the form is closed and disposed, Instance builds a new one, so
    ''' Load runs again with fresh working arrays.
    ''' </summary>
    Private Shared _instance As frmsinki
    Public Shared ReadOnly Property Instance() As frmsinki
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmsinki
            End If
            Return _instance
        End Get
    End Property
End Class

' Loads the saved print settings into the form's controls, keeps the global print variables in
' step as the user changes options, and redraws the print preview after each change.
' fmdcPrnSettei_Paint fills the controls while forbidprint is True, because PicPreView_Paint
' returns early while that flag is set, and it repaints once at the end. The change handlers exit
' while sfin is False. Otherwise each one writes the clicked button's Tag into a global, then
' calls PicPreView_Paint and PicPreview.InvalidatePreview. Option2 buttons 0 to 5 pick a saved
' settings slot kept under the registry section "Print" & slot. Double-clicking one renames it,
' and closing the form writes the settings back.
Option Strict Off
Option Explicit On

Partial Public Class PrnSet
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Has no Handles clause, so it runs only when called, and it does nothing while LoadFLG is 0.
	''' It is called again by Option2_CheckedChanged after a slot switch, so it must rebuild every
	''' control from the globals.
	''' </summary>
	Private Sub fmdcPrnSettei_Paint(ByVal eventSender As System.Object)
		
		
		Dim buf2 As String
		Dim ps As Printing.PaperSize
		Dim I As Integer
		
		If LoadFLG = 0 Then Exit Sub
		forbidprint = True
		
		PicPreview.Enabled = False
		
		' Reads the six slot captions from sections "Print0" to "Print5". A slot with an empty
		' stored name keeps its current caption.
		For I = 0 To 5
			buf2 = GetSetting("belneDexT", "Print" & I, "SetteiName", "")
			If buf2 <> "" Then
				Option2(I).Text = Trim(buf2)
				' CShort(True) is -1, so the size is 9 for names of up to six characters, 8 for
				' seven characters and 7 for eight or more. The term for more than eight
				' characters is multiplied by 0 and adds nothing.
				Option2(I).Font = NFontSize(Option2(I).Font, 9 + CShort(Len(Trim(buf2)) > 6) + CShort(Len(Trim(buf2)) > 7) + (CShort(Len(Trim(buf2)) > 8) * 0))
			End If
		Next 
		
		' Runs before any global is copied into a control below. Option2_CheckedChanged calls it
		' again after changing gstrPrtReg.
		subGetReg(1)
		
		'プリントの設定
        With cmbPrnSet1
            .SelectedIndex = gintRPriterTateyo
        End With

        With cmbPrnSet3
            .SelectedIndex = gintRPriterYokoyo
        End With

        lblFontSET(0).Text = gstrRFontName
		
		' A size that is a whole multiple of 0.25 is shown through CInt, so 12 becomes "12 ポイント".
		' Other sizes keep their fraction, so 10.3 shows as "10.3 ポイント".
		If gintRFontSize Mod 0.25 = 0 Then
			lblFontSET(3).Text = CInt(gintRFontSize).ToString & " ポイント"
		Else
			lblFontSET(3).Text = CStr(gintRFontSize).ToString & " ポイント"
		End If
		
		'フォントの設定
		mdi2020.Instance.CmnDialogFont.Font = New System.Drawing.Font(gstrRFontName, gintRFontSize)
		With mdi2020.Instance.CmnDialogFont
			' Regular is 0 and adds nothing. Each other style flag survives the And only when the
			' stored value converts to a number with that bit set, such as -1 for True. A value of
			' 0 clears the flag.
			.Font = New System.Drawing.Font(.Font, FontStyle.Regular Or (FontStyle.Bold And gstrRFontBold) Or (FontStyle.Italic And gstrRFontItalic) Or (FontStyle.Strikeout And CShort(gstrRFontStrike)) Or (FontStyle.Underline And CShort(gstrRFontLine)))
		End With
		
		'現在の使用プリンタの設定
		lblFontSET(1).Text = CStr(gstrRDevName)
		ps = New Printing.PaperSize
		ps.RawKind = gintRPaperSize
		
		' The Custom kind skips the search and shows the user-defined label. A stored kind that
		' the printer does not list leaves lblFontSET(2) unchanged. Any exception while reading
		' the printer's sizes falls back to the user-defined label.
		If gintRPaperSize <> Printing.PaperKind.Custom Then
			Try
				For Each pSize As Printing.PaperSize In mdi2020.Instance.CmnDialogPrint.PrinterSettings.PaperSizes
					
					If pSize.RawKind = gintRPaperSize Then
						
						mdi2020.Instance.CmnDialogPrint.PrinterSettings.DefaultPageSettings.PaperSize.RawKind = gintRPaperSize
						lblFontSET(2).Text = yoshiName(gintRPaperSize)
					End If
				Next pSize
			Catch ex As Exception
				lblFontSET(2).Text = "ユーザー定義のサイズ"
			End Try
		Else
			lblFontSET(2).Text = "ユーザー定義のサイズ"
		End If
		
		'1行の印刷行数
		If gintprnRYAKU >= 0 And gintprnRYAKU <= 2 Then Option1(gintprnRYAKU).Checked = True Else Option1(0).Checked = True
		intLetters = gintLetters
		'罫線
		OptSen(gintSenflg).Checked = True
		ChkScls.CheckState = gintSenClsflg
        OptsenM(gintSenMeiflg).Checked = True
        ' ChkScls and both OptsenM buttons are usable only when ruled lines are on (OptSen(1)).
        ' OptSen_CheckedChanged applies the same rule when the user changes it.
        If OptSen(1).Checked = True Then
            ChkScls.Enabled = True
            OptsenM(0).Enabled = True
            OptsenM(1).Enabled = True
        Else
            ChkScls.Enabled = False
            OptsenM(0).Enabled = False
            OptsenM(1).Enabled = False
        End If



        'サイズ縮小
        CheckSIZE.CheckState = gintPageSizeFlg
        gintPageSizeFlg2 = gintPageSizeFlg
        chkHaBaSize.CheckState = gintWidthSizeFlg
        'カラー
        gintFileflg = 0
        ' CheckPrnALL is enabled only while ChkTate is unchecked. Its stored state is still
        ' restored afterwards in either case.
        ChkTate.CheckState = gintTateFlg
        '書式に合わせて印刷
        If ChkTate.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            CheckPrnALL.Enabled = True
        Else
            CheckPrnALL.Enabled = False
        End If
        CheckPrnALL.CheckState = gintPRNALLFLG
        '９＊を印刷
        CheckKaku.CheckState = gintPRNStarFLG
        ChkNaname.CheckState = gintPrintNaname
        CheckLCNT.CheckState = gintLCNT

        CheckItte.CheckState = gintIttePrintFLG

        '項目印刷の設定
        For I = 0 To 3
            ' Entries 1 to 4 of gintCPflg map to controls 0 to 3. A nonzero value is shown as text
            ' and checks the box, and 0 clears both. Each box is disabled while it is written and
            ' enabled again afterwards. The three loops below apply the same pattern to gintTPflg,
            ' gintRPflg and gintLPflg.
            chkCls(I).Enabled = False
            If gintCPflg(I + 1) Then
                txtCls(I).Text = CStr(gintCPflg(I + 1))
                chkCls(I).CheckState = 1
            Else
                txtCls(I).Text = ""
                chkCls(I).CheckState = 0
            End If
            chkCls(I).Enabled = True
        Next 
        
        Call ClsPaint()
        
        For I = 0 To 3
            chkTea(I).Enabled = False
            If gintTPflg(I + 1) Then
                txtTea(I).Text = CStr(gintTPflg(I + 1))
                chkTea(I).CheckState = 1
            Else
                txtTea(I).Text = ""
                chkTea(I).CheckState = 0
            End If
            chkTea(I).Enabled = True
        Next 
        Call TeaPaint()
        
        For I = 0 To 3
            chkRom(I).Enabled = False
            If gintRPflg(I + 1) Then
                txtRom(I).Text = CStr(gintRPflg(I + 1))
                chkRom(I).CheckState = 1
            Else
                txtRom(I).Text = ""
                chkRom(I).CheckState = 0
            End If
            chkRom(I).Enabled = True
        Next 
        Call RomPaint()
        
        For I = 0 To 3
            chkLsn(I).Enabled = False
            If gintLPflg(I + 1) Then
                txtLsn(I).Text = CStr(gintLPflg(I + 1))
                chkLsn(I).CheckState = 1
            Else
                txtLsn(I).Text = ""
                chkLsn(I).CheckState = 0
            End If
            chkLsn(I).Enabled = True
        Next 
        Call LsnPaint()
        
        '概況書の設定
        '1行の印刷行数
        TextLetter.Text = CStr(gintLetters)
        '契約種別のオプション
        OptionKei(gintPrintKei).Checked = True
        TextKeiMulti.Text = CStr(gintPrintKeiMulti)
        CheckKeiN.CheckState = gintPrintKeiN
        CheckKeiL.CheckState = gintPrintKeiL
        
        'ズーム表示
        gintPrintEView = 1
        ' The zoom check box is derived only from gintPrintEViewZoom > 0. Command1(4) to
        ' Command1(6) follow its state.
        If gintPrintEViewZoom > 0 Then
            CheckZoom.CheckState = 1
        Else
            CheckZoom.CheckState = 0
        End If
        If CheckZoom.CheckState Then
            Command1(4).Enabled = True 'MaxZoom
            Command1(5).Enabled = True 'MinZoom
            Command1(6).Enabled = True 'DemoZoom
        Else
            Command1(4).Enabled = False 'MaxZoom
            Command1(5).Enabled = False 'MinZoom
            Command1(6).Enabled = False 'DemoZoom
        End If

        PicPreview.Enabled = True
        ' Scales the form width by the system font ratio. A ratio of 1 gives 865, and a ratio of
        ' 1.25 gives CInt(692.27) = 692.
        Me.Width = CInt(865.3333333333334 / GSngSysFntHRatio)
        ' forbidprint must be cleared before the next call, otherwise PicPreView_Paint would exit
        ' without drawing.
        forbidprint = False
        PicPreView_Paint(Me)

        Label9.Text = " " & CStr(gintViewPage) & " 頁"
        Call sEnblCtrl()

	End Sub
	
	
	''' <summary>
	''' Calls subUNLoadSetteiTOnly first and then subSetPrinterReg.
	''' </summary>
	Private Sub fmdcPrnSettei_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Call subUNLoadSetteiTOnly()
		Call subSetPrinterReg()
	End Sub
	
	''' <summary>
	''' Frame4_SET and the other FrameN_SET methods below copy the frame's Enabled state onto each
	''' control it groups, one control at a time.
	''' </summary>
	Private Sub Frame4_SET()
		chkTea(0).Enabled = Frame4.Enabled
		chkTea(1).Enabled = Frame4.Enabled
		chkTea(2).Enabled = Frame4.Enabled
		chkTea(3).Enabled = Frame4.Enabled
	End Sub
	
	Private Sub Frame5_SET()
		chkCls(0).Enabled = Frame5.Enabled
		chkCls(1).Enabled = Frame5.Enabled
		chkCls(2).Enabled = Frame5.Enabled
		chkCls(3).Enabled = Frame5.Enabled
	End Sub
	
	
	Private Sub Frame8_SET()
		
		chkRom(0).Enabled = Frame8.Enabled
		chkRom(1).Enabled = Frame8.Enabled
		chkRom(2).Enabled = Frame8.Enabled
		chkRom(3).Enabled = Frame8.Enabled
		
	End Sub
	
	Private Sub Frame9_SET()
		
		chkLsn(0).Enabled = Frame9.Enabled
		chkLsn(1).Enabled = Frame9.Enabled
		chkLsn(2).Enabled = Frame9.Enabled
		chkLsn(3).Enabled = Frame9.Enabled
		
	End Sub
	
	Private Sub Frame7_SET()
		Option1(0).Enabled = Frame7.Enabled
		Option1(1).Enabled = Frame7.Enabled
		Option1(2).Enabled = Frame7.Enabled
		TextLetter.Enabled = Frame7.Enabled
	End Sub
	
	Private Sub Frame13_SET()
		
		OptionKei(0).Enabled = Frame13.Enabled
		OptionKei(1).Enabled = Frame13.Enabled
		OptionKei(2).Enabled = Frame13.Enabled
		TextKeiMulti.Enabled = Frame13.Enabled
		CheckKeiN.Enabled = Frame13.Enabled
		CheckKeiL.Enabled = Frame13.Enabled
	End Sub
	
	Private Sub Hbar_Change(ByVal newScrollValue As Integer)
		
		' The factor 0.0666… is 1/15, so a scroll value of 30 moves the preview to Left = -4.
		' Larger values shift it further left.
		PicPreview.Left = CInt(0.06666666666666667 * -(newScrollValue * 2.0))
		
	End Sub
	
	''' <summary>
	''' Unchecking the previous button also raises CheckedChanged, so only the newly checked sender
	''' acts. Its Tag holds the value stored in gintprnRYAKU.
	''' </summary>
	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option1_2.CheckedChanged, _Option1_1.CheckedChanged, _Option1_0.CheckedChanged
		If sfin = False Then Exit Sub
		If eventSender.Checked Then
			
			gintprnRYAKU = CInt(eventSender.Tag)
			PicPreView_Paint(Me)
            PicPreview.InvalidatePreview()

        End If
	End Sub
	
	Private Sub Option2_MouseDoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles _Option2_5.MouseDoubleClick, _Option2_4.MouseDoubleClick, _Option2_3.MouseDoubleClick, _Option2_2.MouseDoubleClick, _Option2_1.MouseDoubleClick, _Option2_0.MouseDoubleClick
		Option2_DblClick(CInt(eventSender.Tag))
	End Sub
	
	''' <summary>
	''' MouseClick, MouseDown and MouseUp share one pattern, and each has its own Static F. F is
	''' True only while the inner DoEvents pumps messages. So a second event of the same kind
	''' handled during that pump, or any event with Clicks = 2, opens the rename prompt.
	''' </summary>
	Private Sub Option2_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Option2_5.MouseClick, _Option2_4.MouseClick, _Option2_3.MouseClick, _Option2_2.MouseClick, _Option2_1.MouseClick, _Option2_0.MouseClick
		System.Windows.Forms.Application.DoEvents()
		Static F As Boolean
		If F Or e.Clicks = 2 Then
			Call Option2_MouseDoubleClick(sender, e)
			F = False
		Else
			F = True
			System.Windows.Forms.Application.DoEvents()
			F = False
		End If
	End Sub
	
	Private Sub Option2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Option2_5.MouseDown, _Option2_4.MouseDown, _Option2_3.MouseDown, _Option2_2.MouseDown, _Option2_1.MouseDown, _Option2_0.MouseDown
		System.Windows.Forms.Application.DoEvents()
		Static F As Boolean
		If F Or e.Clicks = 2 Then
			Call Option2_MouseDoubleClick(sender, e)
			F = False
		Else
			F = True
			System.Windows.Forms.Application.DoEvents()
			F = False
		End If
	End Sub
	
	Private Sub Option2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _Option2_5.MouseUp, _Option2_4.MouseUp, _Option2_3.MouseUp, _Option2_2.MouseUp, _Option2_1.MouseUp, _Option2_0.MouseUp
		System.Windows.Forms.Application.DoEvents()
		Static F As Boolean
		If F Or e.Clicks = 2 Then
			Call Option2_MouseDoubleClick(sender, e)
			F = False
		Else
			F = True
			System.Windows.Forms.Application.DoEvents()
			F = False
		End If
	End Sub
	
	''' <summary>
	''' The Tag gives the slot number from 0 to 5. On Error Resume Next makes any error in the rest
	''' of the method skip to the next statement.
	''' </summary>
	Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option2_5.CheckedChanged, _Option2_4.CheckedChanged, _Option2_3.CheckedChanged, _Option2_2.CheckedChanged, _Option2_1.CheckedChanged, _Option2_0.CheckedChanged
		If sfin = False Then Exit Sub
		
		If eventSender.Checked Then
			
			Dim b As Integer
			b = CInt(eventSender.Tag)
			On Error Resume Next
            setti.Enabled = False

            comPrnSetPrinter.Enabled = False
            Dim I As Integer
            For I = 0 To 5
                Option2(I).Enabled = False
            Next 
            ' Runs while gstrPrtReg still holds the old slot. The new slot number is assigned and
            ' saved only after this call.
            Call subSetPrinterReg()
            gstrPrtReg = CStr(b)
            SaveSetting("belneDexT", "USER", "gstrPrtReg", gstrPrtReg)
            Call subGetReg(1)
            optSenakuPrn1(gintPrnBANGO).Checked = True
            ' Abs means a negative stored gintPrintSNPP checks the same button as its positive
            ' value.
            Option3(System.Math.Abs(gintPrintSNPP)).Checked = True

            ' A slot without a name prompts for one, but only when the form is already visible.
            If gstrPrintSettei = "" And Me.Visible = True Then Call Option2_DblClick(b)


            For I = 0 To 5
                Option2(I).Enabled = True
            Next 
            Call fmdcPrnSettei_Paint(Me)
            comPrnSetPrinter.Enabled = True
            setti.Enabled = True
            PicPreView_Paint(Me)
            PicPreview.InvalidatePreview()
        End If
    End Sub
    ''' <summary>
    ''' The prompt asks for six characters or fewer and defaults to the current gstrPrintSettei. An
    ''' empty reply leaves the caption and gstrPrintSettei unchanged. The name is always saved under
    ''' the active slot gstrPrtReg, not under Index.
    ''' </summary>
    Private Sub Option2_DblClick(ByRef Index As Integer)

        Dim buf As String
        buf = InhInputBox("六文字以下で印刷設定名を入力してください", "印刷設定名変更", gstrPrintSettei, -1, -1)
        If buf = "" Then
        Else
            Option2(Index).Text = Trim(buf)
            Option2(Index).Font = NFontSize(Option2(Index).Font, 9 + CShort(Len(Trim(buf)) > 6) + CShort(Len(Trim(buf)) > 7) + (CShort(Len(Trim(buf)) > 8) * 0))
            gstrPrintSettei = Option2(Index).Text
        End If

        SaveSetting("belneDexT", "Print" & gstrPrtReg, "SetteiName", gstrPrintSettei)

    End Sub
	
	''' <summary>
	''' gintPrintSNPP always takes the Tag. gintPrintNPP follows it only while gintPageSizeFlg is 1.
	''' The view returns to page 1 because the page count may change.
	''' </summary>
	Private Sub Option3_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option3_8.CheckedChanged, _Option3_6.CheckedChanged, _Option3_4.CheckedChanged, _Option3_1.CheckedChanged
		If sfin = False Then Exit Sub
		If eventSender.Checked Then
			
			Dim b As Integer
			b = CInt(eventSender.Tag)
			gintPrintSNPP = b
			If gintPageSizeFlg = 1 Then gintPrintNPP = b
			
            gintViewPage = 1
            PicPreView_Paint(Me)
            PicPreview.InvalidatePreview()
        End If
    End Sub
    ''' <summary>
    ''' Stores the index in gintprnRYAKUM and repaints through PicPreView_Paint without calling
    ''' InvalidatePreview.
    ''' </summary>
    Private Sub Option4_Click(ByRef Index As Integer)

        gintprnRYAKUM = Index
        PicPreView_Paint(PicPreview)

    End Sub
	
	
	Private Sub OptionKei_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _OptionKei_0.CheckedChanged, _OptionKei_1.CheckedChanged, _OptionKei_2.CheckedChanged
		If sfin = False Then Exit Sub
		If eventSender.Checked Then
			
			gintPrintKei = CInt(eventSender.Tag)
			PicPreView_Paint(Me)
            PicPreview.InvalidatePreview()
        End If
    End Sub
	
	Private Sub OptSen_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _OptSen_1.CheckedChanged, _OptSen_0.CheckedChanged
		If sfin = False Then Exit Sub
		If eventSender.Checked Then
			
			gintSenflg = CInt(eventSender.Tag)
            If gintSenflg = 1 Then
                ChkScls.Enabled = True
                OptsenM(0).Enabled = True
                OptsenM(1).Enabled = True
            Else
                ChkScls.Enabled = False
                OptsenM(0).Enabled = False
                OptsenM(1).Enabled = False
            End If

            PicPreView_Paint(Me)
            PicPreview.InvalidatePreview()
        End If
    End Sub
	
	''' <summary>
	''' The chosen number is written to the registry at once under the active slot. sEnblCtrl runs
	''' before the repaint, and the view goes back to page 1.
	''' </summary>
	Private Sub optSenakuPrn1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _optSenakuPrn1_56.CheckedChanged, _optSenakuPrn1_11.CheckedChanged, _optSenakuPrn1_10.CheckedChanged, _optSenakuPrn1_6.CheckedChanged, _optSenakuPrn1_3.CheckedChanged, _optSenakuPrn1_2.CheckedChanged, _optSenakuPrn1_1.CheckedChanged, _optSenakuPrn1_12.CheckedChanged, _optSenakuPrn1_13.CheckedChanged, _optSenakuPrn1_54.CheckedChanged, _optSenakuPrn1_7.CheckedChanged, _optSenakuPrn1_4.CheckedChanged, _optSenakuPrn1_55.CheckedChanged, _optSenakuPrn1_8.CheckedChanged, _optSenakuPrn1_5.CheckedChanged
        If sfin = False Then Exit Sub
        If eventSender.Checked Then

            gintPrnBANGO = CInt(eventSender.Tag)
            Call SaveSetting("belneDexT", "Print" & gstrPrtReg, "PrnBANGO", CStr(gintPrnBANGO))

            Call sEnblCtrl()
            gintViewPage = 1
            PicPreView_Paint(PicPreview)
            PicPreview.InvalidatePreview()

        End If

    End Sub

    ''' <summary>
    ''' Saves the settings and closes the form before comSenakuPrn is called with the index. Closing
    ''' also raises FormClosing, which calls subSetPrinterReg again.
    ''' </summary>
    Private Sub optSenakuPrn1_DblClick(ByRef Index As Integer)

        gintPrinter = False
        Call subSetPrinterReg()
        Me.Close()
        Call comSenakuPrn(Index)

    End Sub
	
	Private Sub OptsenM_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _OptsenM_1.CheckedChanged, _OptsenM_0.CheckedChanged
		If sfin = False Then Exit Sub
		If eventSender.Checked Then
			
			gintSenMeiflg = CInt(eventSender.Tag)
			PicPreView_Paint(Me)
            PicPreview.InvalidatePreview()
        End If
    End Sub

    ''' <summary>
    ''' Returns early while the form is hidden or forbidprint is set. The title gets a save stamp
    ''' only when gintNNoPage or gintNNoPageN is 0. If gSavedDate is not a date or equals OADate 0,
    ''' the stamp reads "( 未保存 )" instead of the date and time.
    ''' </summary>
    Public Sub PicPreView_Paint(ByVal eventSender As System.Object)

        If Me.Visible = False Then Exit Sub
        If forbidprint = True Then Exit Sub

        If PicPreview.Enabled = True Then

            gstrTitles = Trim(gstrJName)

            If gintNNoPage = 0 Or gintNNoPageN = 0 Then
                If IsDate(gSavedDate) = False Or (gSavedDate = System.DateTime.FromOADate(0)) Then
                    gstrTitles = gstrTitles & "( 未保存 )"
                Else
                    gstrTitles = gstrTitles & "(" & _
                        String.Format("{0:yyyy/MM/dd}　", gSavedDate) & _
                        String.Format("{0:HH:mm:ss}", gSavedTime) & " )"
                End If
            End If
            gintPrinter = False
            ' Clamps the page to at least 1. gintMAXPage is reset to 1 before sINSATU, and its
            ' value afterwards decides the navigation buttons. On the last page Command2(1) is
            ' disabled, and on page 1 Command2(2) is disabled.
            If gintViewPage <= 0 Then gintViewPage = 1
            gintMAXPage = 1
            sINSATU(gintViewPage)

            If gintViewPage = gintMAXPage Then Command2(1).Enabled = False Else Command2(1).Enabled = True
            If gintViewPage > 1 Then Command2(2).Enabled = True Else Command2(2).Enabled = False
        End If
        Label9.Text = " " & CStr(gintViewPage) & " 頁"

        ' A positive gintPrintEViewZoom applies the fixed gDblPrintVZoom value. Otherwise the
        ' preview sizes itself.
        If gintPrintEViewZoom > 0 Then
            PicPreview.Zoom = gDblPrintVZoom
        Else
            PicPreview.AutoZoom = True
        End If

    End Sub
	
	Private Sub TextKeiMulti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextKeiMulti.KeyPress
		' Enter runs the same validation as leaving the box. It is then swallowed by turning it
		' into Chr(0) and setting Handled.
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Call TextKeiMulti_Leave(TextKeiMulti, New System.EventArgs())
			KeyAscii = 0
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub TextKeiMulti_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextKeiMulti.Leave
		
		If sfin = False Then Exit Sub
		' Narrow turns full-width digits into half-width ones, so "１２" becomes "12" before the
		' check.
		TextKeiMulti.Text = Trim(StrConv(TextKeiMulti.Text, VbStrConv.Narrow))
		' OrElse short-circuits, so the conversions run only on numeric text. When the check fails, the
		' global keeps its old value but the preview is still repainted.
		If Len(TextKeiMulti.Text) = 0 OrElse Not IsNumeric(TextKeiMulti.Text) OrElse Math.Round(CDbl(TextKeiMulti.Text)) < 1 OrElse Math.Round(CDbl(TextKeiMulti.Text)) > 99 Then
			MsgBox("倍率は１～９９の範囲で指定してください", MsgBoxStyle.Exclamation, "入力エラー")
			TextKeiMulti.Focus()
		Else
			' The check rounds the value, so "12.6" passes as 13, and CShort also rounds it to 13.
			' "0.4" rounds to 0 and is rejected.
			gintPrintKeiMulti = CShort(TextKeiMulti.Text)
		End If
		
		PicPreView_Paint(Me)
        PicPreview.InvalidatePreview()

    End Sub
	
	
	''' <summary>
	''' Esc restores the last accepted gintLetters into the box, but the key itself is not marked
	''' handled.
	''' </summary>
	Private Sub TextLetter_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextLetter.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Call TextLetter_Leave(TextLetter, New System.EventArgs())
			KeyAscii = 0
		ElseIf KeyAscii = 27 Then 
			TextLetter.Text = CStr(gintLetters)
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Unlike TextKeiMulti_Leave, an invalid entry exits here without repainting, and focus returns
	''' to the box.
	''' </summary>
	Private Sub TextLetter_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextLetter.Leave
		If sfin = False Then Exit Sub
		
		TextLetter.Text = Trim(StrConv(TextLetter.Text, VbStrConv.Narrow))
		If TextLetter.Text = "" Or Not IsNumeric(TextLetter.Text) Then
			MsgBox("文字数は１～９の範囲で指定してください", MsgBoxStyle.Exclamation, "入力エラー")
			TextLetter.Focus()
			Exit Sub
		End If
		
		' This second check is reached only with numeric text, so CDbl cannot fail here.
		' Math.Round rounds halves to even, so "9.5" becomes 10 and is rejected, while "9.4" is
		' accepted as 9.
		If TextLetter.Text = "" Or Math.Round(CDbl(TextLetter.Text)) < 1 Or Math.Round(CDbl(TextLetter.Text)) > 9 Then
			MsgBox("文字数は１～９の範囲で指定してください", MsgBoxStyle.Exclamation, "入力エラー")
            TextLetter.Focus()
            Exit Sub
        Else
            ' Both intLetters and gintLetters take the new value so they stay equal, as
            ' fmdcPrnSettei_Paint also sets them.
            intLetters = CShort(TextLetter.Text)
            gintLetters = CShort(TextLetter.Text)
            PicPreView_Paint(Me)
            PicPreview.InvalidatePreview()
        End If

    End Sub
	
	
End Class

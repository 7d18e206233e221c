' A print settings window that shows a live preview through a shared print document. Load fills
' the indexed control arrays from the designer fields and attaches the main MDI form's pdPrinter
' to the preview. It closes certain MDI children by name and builds print-order tables for
' teachers, rooms, lessons and classes, then restores the saved choices and paints. The button
' handlers change the global print settings or the viewed page, call subSetPrinterReg where
' settings change, and then repaint with PicPreView_Paint followed by InvalidatePreview. An
' "ErrPrinter" registry value is written early in Load and cleared on its last line, so a name
' still stored at the next Load resets the printer choice.
Option Strict Off
Option Explicit On
Partial Public Class PrnSet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Preview control that Load binds to mdi2020's pdPrinter; every handler here repaints it by
    ''' calling PicPreView_Paint and then InvalidatePreview.
    ''' </summary>
    Public WithEvents PicPreview As ScrollPrintPreviewControl

    ''' <summary>
    ''' The button's Tag picks the action: 0 prints, 1 goes to the next page, 2 to the previous one.
    ''' After any of them the navigation buttons and page label are recomputed from gintViewPage and
    ''' gintMAXPage.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_1.Click, _Command2_2.Click
        Select Case CInt(eventSender.Tag)
            Case 0 'プリント
                ' gintPrinter is forced to True only for this print and is restored on both the
                ' cancel path and after Print returns, so the preview state afterwards matches
                ' what it was before.
                bakgintPrinter = gintPrinter
                gintPrinter = True
                mdi2020.Instance.CmnDialogPrint.ShowHelp = True
                mdi2020.Instance.CmnDialogPrint.PrinterSettings.Collate = True
                If mdi2020.Instance.CmnDialogPrint.ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                    gintPrinter = bakgintPrinter
                    Exit Sub
                End If

                mdi2020.Instance.pdPrinter.Print()

                Me.BringToFront()

                gintPrinter = bakgintPrinter
                PicPreview.Visible = True
            Case 1 '次頁
                ' The page is clamped to the range 1..gintMAXPage, e.g. on page 3 of 3 Next leaves
                ' it at 3.
                If gintViewPage < gintMAXPage Then
                    gintViewPage = gintViewPage + 1
                End If
                PicPreview.StartPage = gintViewPage '開始ページ番号 0が先頭

                PicPreView_Paint(Me)
                PicPreview.InvalidatePreview()
            Case 2 '前頁
                If gintViewPage > 1 Then
                    gintViewPage = gintViewPage - 1
                End If
                PicPreview.StartPage = gintViewPage

                PicPreView_Paint(Me)
                PicPreview.InvalidatePreview()
        End Select

        ' Next is disabled on the last page and Previous on page 1, so with gintMAXPage = 1 both
        ' are off.
        If gintViewPage = gintMAXPage Then
            Command2(1).Enabled = False
        Else
            Command2(1).Enabled = True
        End If
        If gintViewPage > 1 Then
            Command2(2).Enabled = True
        Else
            Command2(2).Enabled = False
        End If
        Label9.Text = " " & CStr(gintViewPage) & " 頁"
    End Sub


    ''' <summary>
    ''' Has no Handles clause; it clears gintPCDateFlg before showing the date dialog modally and
    ''' repaints once the dialog returns.
    ''' </summary>
    Private Sub CommandDate_Click()
        gintPCDateFlg = 0
        frmDateSet.Instance.ShowDialog(mdi2020.Instance)

        PicPreView_Paint(Me)
        PicPreview.InvalidatePreview()
    End Sub

    ''' <summary>
    ''' Whether the font dialog is accepted or cancelled, the dialog's current Font is copied into
    ''' the global font settings below; only acceptance clears the two size checkboxes.
    ''' </summary>
    Private Sub comPrnSetFont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comPrnSetFont.Click

        mdi2020.Instance.CmnDialogFont.ShowEffects = True
        mdi2020.Instance.CmnDialogFont.FontMustExist = True

        If mdi2020.Instance.CmnDialogFont.ShowDialog(mdi2020.Instance) <> System.Windows.Forms.DialogResult.Cancel Then
            CheckSIZE.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkHaBaSize.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        PFont = mdi2020.Instance.CmnDialogFont.Font
        lblFontSET(0).Text = mdi2020.Instance.CmnDialogFont.Font.Name
        gstrRFontName = mdi2020.Instance.CmnDialogFont.Font.Name
        gintRFontSize = mdi2020.Instance.CmnDialogFont.Font.Size
        gstrRFontBold = mdi2020.Instance.CmnDialogFont.Font.Bold
        gstrRFontItalic = mdi2020.Instance.CmnDialogFont.Font.Italic
        gstrRFontStrike = mdi2020.Instance.CmnDialogFont.Font.Strikeout
        gstrRFontLine = mdi2020.Instance.CmnDialogFont.Font.Underline

        ' A size with no fractional part is shown through CInt, so 12 gives "12 ポイント"; any other
        ' value is shown as it is.
        If (gintRFontSize Mod 1) = 0 Then
            lblFontSET(3).Text = CInt(gintRFontSize).ToString & " ポイント"
        Else
            lblFontSET(3).Text = CStr(gintRFontSize).ToString & " ポイント"
        End If

        ' Runs after the globals are updated so subSetPrinterReg sees the new font values.
        subSetPrinterReg()
        Me.Show()
        PicPreView_Paint(Me)
        PicPreview.InvalidatePreview()
    End Sub

    ''' <summary>
    ''' Tag 0 stores choice 0 and closes. Tag 1 and Tag 4 close, clear gintPrinter, store settings
    ''' and run comSenakuPrn for the selected report. Tag 1 also calls subUNLoadSetteiTOnly first
    ''' and uses choice 0, while Tag 4 uses choice 1. Tag 5 opens PrnSetT over a refreshed preview.
    ''' </summary>
    Private Sub comPrnSetOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comPrnSetOK_5.Click, _comPrnSetOK_4.Click, _comPrnSetOK_1.Click, _comPrnSetOK_0.Click

        Select Case CInt(eventSender.Tag)
            Case 0
                gintPrnChoice = 0
                subSetPrinterReg()

                Me.Close()

            Case 1 'プレビュー
                gintPrnChoice = 0

                ' Close does not end this handler; the steps after it still run in this branch.
                Me.Close()


                gintPrinter = False

                subUNLoadSetteiTOnly()

                subSetPrinterReg()

                comSenakuPrn(gintPrnBANGO)

            Case 3
            Case 4 '変更を表示
                gintPrnChoice = 1

                Me.Close()


                gintPrinter = False

                subSetPrinterReg()

                comSenakuPrn(gintPrnBANGO)

            Case 5

                PrnSetT.Instance.Show()

                ' Lets pending window messages, such as the newly shown PrnSetT painting, be
                ' processed before the preview is repainted.
                Windows.Forms.Application.DoEvents()

                PicPreView_Paint(Me)
                PicPreview.InvalidatePreview()

                PrnSetT.Instance.BringToFront()
        End Select


    End Sub

    ''' <summary>
    ''' gintDAME is 1 only while the printer dialog is open. UseEXDialog and AllowSomePages are
    ''' switched off just for this dialog and set back to True on both the cancel and OK paths,
    ''' because the same dialog object is shared with the print button.
    ''' </summary>
    Private Sub comPrnSetPrinter_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comPrnSetPrinter.Click

        mdi2020.Instance.CmnDialogPrint.PrinterSettings.Collate = True

        mdi2020.Instance.CmnDialogPrint.ShowHelp = True
        gintDAME = 1
        mdi2020.Instance.CmnDialogPrint.UseEXDialog = False
        mdi2020.Instance.CmnDialogPrint.AllowSomePages = False

        ' A stored paper raw kind, when nonzero, is pushed into the dialog's default page so it
        ' opens on that paper.
        If gintRPaperSize <> 0 Then
            mdi2020.Instance.CmnDialogPrint.PrinterSettings.DefaultPageSettings.PaperSize.RawKind = gintRPaperSize
        End If

        If mdi2020.Instance.CmnDialogPrint.ShowDialog(mdi2020.Instance) = Windows.Forms.DialogResult.Cancel Then
            mdi2020.Instance.CmnDialogPrint.UseEXDialog = True
            mdi2020.Instance.CmnDialogPrint.AllowSomePages = True
            gintDAME = 0
            Exit Sub
        Else
            mdi2020.Instance.CmnDialogPrint.UseEXDialog = True
            mdi2020.Instance.CmnDialogPrint.AllowSomePages = True
            gintDAME = 0
        End If

        ' Kind 0 is PaperKind.Custom. In that case the chosen paper is looked up in the paper
        ' list by its raw kind; the previous value is kept if it is not found, or set to
        ' Custom if reading the paper list throws.
        If mdi2020.Instance.CmnDialogPrint.PrinterSettings.DefaultPageSettings.PaperSize.Kind <> 0 Then
            gintRPaperSize = mdi2020.Instance.CmnDialogPrint.PrinterSettings.DefaultPageSettings.PaperSize.Kind
        Else
            'でも用紙サイズが０ならユーザー設定である可能性あり、
            Try
                For Each ps As System.Drawing.Printing.PaperSize In mdi2020.Instance.CmnDialogPrint.PrinterSettings.PaperSizes
                    If ps.RawKind = mdi2020.Instance.CmnDialogPrint.PrinterSettings.DefaultPageSettings.PaperSize.RawKind Then
                        gintRPaperSize = ps.RawKind
                    End If
                Next
            Catch ex As Exception
                gintRPaperSize = System.Drawing.Printing.PaperKind.Custom
            End Try

            If gintRPaperSize = Drawing.Printing.PaperKind.Custom Then
                gintRPaperSize = System.Drawing.Printing.PaperKind.Custom
            End If

        End If

        ' Orientation, printer name and paper source are read only after the dialog was accepted.
        gintROrientation = mdi2020.Instance.CmnDialogPrint.PrinterSettings.DefaultPageSettings.Landscape
        lblFontSET(1).Text = mdi2020.Instance.CmnDialogPrint.PrinterSettings.PrinterName
        gstrRDevName = mdi2020.Instance.CmnDialogPrint.PrinterSettings.PrinterName

        ' A paper value of 0 (Custom) gets the fixed user-defined-size label; any other value is
        ' named through yoshiName.
        If Not gintRPaperSize = 0 Then
            lblFontSET(2).Text = yoshiName(gintRPaperSize)
        Else
            lblFontSET(2).Text = "ユーザー定義のサイズ"
        End If

        gintRPaperBin = mdi2020.Instance.CmnDialogPrint.PrinterSettings.DefaultPageSettings.PaperSource.RawKind

        subSetPrinterReg()

        Dim i As Integer
        ' Option2 radios 0 to 5 are enabled once a printer has been chosen.
        For i = 0 To 5
            Option2(i).Enabled = True
        Next

        ' The dialog's page settings are copied into pdPrinter so the preview uses the chosen
        ' printer's page. Landscape and paper size are then assigned again from the values just
        ' read.
        mdi2020.Instance.pdPrinter.DefaultPageSettings = mdi2020.Instance.CmnDialogPrint.PrinterSettings.DefaultPageSettings
        mdi2020.Instance.pdPrinter.DefaultPageSettings.Landscape = gintROrientation
        mdi2020.Instance.pdPrinter.DefaultPageSettings.PaperSize = mdi2020.Instance.CmnDialogPrint.PrinterSettings.DefaultPageSettings.PaperSize

        PicPreView_Paint(Me)
        PicPreview.InvalidatePreview()


    End Sub

    ''' <summary>
    ''' Setup order matters: the control arrays are filled before anything indexes them, and LoadFLG
    ''' stays 0 until the saved Option2 choice has been checked.
    ''' </summary>
    Private Sub fmdcPrnSettei_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Installs a PreviewPrintController on the shared document, then binds the document to the
        ' preview control.
        mdi2020.Instance.pdPrinter.PrintController = New Drawing.Printing.PreviewPrintController

        Me.PicPreview.Document = mdi2020.Instance.pdPrinter


        ' Each array is sized to the highest designer index. Slots without a matching control stay
        ' Nothing, e.g. Command1(0..3), Option3(0,2,3,5,7), comPrnSetOK(2,3) and most of
        ' optSenakuPrn1.
        ReDim Command1(6) 'リサイズ処理用
        ReDim Command2(2) 'リサイズ処理用
        ReDim Label8(2) 'リサイズ処理用
        ReDim OptSen(1) 'リサイズ処理用
        ReDim Option1(2) 'リサイズ処理用
        ReDim Option2(5) 'リサイズ処理用
        ReDim Option3(8) 'リサイズ処理用
        ReDim OptionKei(2) 'リサイズ処理用
        ReDim OptsenM(1) 'リサイズ処理用
        ReDim chkCls(3) 'リサイズ処理用
        ReDim chkLsn(3) 'リサイズ処理用
        ReDim chkRom(3) 'リサイズ処理用
        ReDim chkTea(3) 'リサイズ処理用
        ReDim comPrnSetOK(5) 'リサイズ処理用
        ReDim lblFontSET(3) 'リサイズ処理用
        ReDim optSenakuPrn1(56) 'リサイズ処理用
        ReDim txtCls(3) 'リサイズ処理用
        ReDim txtLsn(3) 'リサイズ処理用
        ReDim txtRom(3) 'リサイズ処理用
        ReDim txtTea(3) 'リサイズ処理用

        Me.Command1(4) = _Command1_4
        Me.Command1(5) = _Command1_5
        Me.Command1(6) = _Command1_6
        Me.Command2(1) = _Command2_1
        Me.Command2(2) = _Command2_2
        Me.Label8(0) = _Label8_0
        Me.Label8(1) = _Label8_1
        Me.Label8(2) = _Label8_2
        Me.OptSen(0) = _OptSen_0
        Me.OptSen(1) = _OptSen_1
        Me.Option1(0) = _Option1_0
        Me.Option1(1) = _Option1_1
        Me.Option1(2) = _Option1_2
        Me.Option2(0) = _Option2_0
        Me.Option2(1) = _Option2_1
        Me.Option2(2) = _Option2_2
        Me.Option2(3) = _Option2_3
        Me.Option2(4) = _Option2_4
        Me.Option2(5) = _Option2_5
        Me.Option3(1) = _Option3_1
        Me.Option3(4) = _Option3_4
        Me.Option3(6) = _Option3_6
        Me.Option3(8) = _Option3_8
        Me.OptionKei(0) = _OptionKei_0
        Me.OptionKei(1) = _OptionKei_1
        Me.OptionKei(2) = _OptionKei_2
        Me.OptsenM(0) = _OptsenM_0
        Me.OptsenM(1) = _OptsenM_1
        Me.chkCls(0) = _chkCls_0
        Me.chkCls(1) = _chkCls_1
        Me.chkCls(2) = _chkCls_2
        Me.chkCls(3) = _chkCls_3
        Me.chkLsn(0) = _chkLsn_0
        Me.chkLsn(1) = _chkLsn_1
        Me.chkLsn(2) = _chkLsn_2
        Me.chkLsn(3) = _chkLsn_3
        Me.chkRom(0) = _chkRom_0
        Me.chkRom(1) = _chkRom_1
        Me.chkRom(2) = _chkRom_2
        Me.chkRom(3) = _chkRom_3
        Me.chkTea(0) = _chkTea_0
        Me.chkTea(1) = _chkTea_1
        Me.chkTea(2) = _chkTea_2
        Me.chkTea(3) = _chkTea_3
        Me.comPrnSetOK(0) = _comPrnSetOK_0
        Me.comPrnSetOK(1) = _comPrnSetOK_1
        Me.comPrnSetOK(4) = _comPrnSetOK_4
        Me.comPrnSetOK(5) = _comPrnSetOK_5
        Me.lblFontSET(0) = _lblFontSET_0
        Me.lblFontSET(1) = _lblFontSET_1
        Me.lblFontSET(2) = _lblFontSET_2
        Me.lblFontSET(3) = _lblFontSET_3
        Me.optSenakuPrn1(1) = _optSenakuPrn1_1
        Me.optSenakuPrn1(10) = _optSenakuPrn1_10
        Me.optSenakuPrn1(11) = _optSenakuPrn1_11
        Me.optSenakuPrn1(12) = _optSenakuPrn1_12
        Me.optSenakuPrn1(13) = _optSenakuPrn1_13
        Me.optSenakuPrn1(2) = _optSenakuPrn1_2
        Me.optSenakuPrn1(3) = _optSenakuPrn1_3
        Me.optSenakuPrn1(4) = _optSenakuPrn1_4
        Me.optSenakuPrn1(5) = _optSenakuPrn1_5
        Me.optSenakuPrn1(54) = _optSenakuPrn1_54
        Me.optSenakuPrn1(55) = _optSenakuPrn1_55
        Me.optSenakuPrn1(56) = _optSenakuPrn1_56
        Me.optSenakuPrn1(6) = _optSenakuPrn1_6
        Me.optSenakuPrn1(7) = _optSenakuPrn1_7
        Me.optSenakuPrn1(8) = _optSenakuPrn1_8
        Me.txtCls(0) = _txtCls_0
        Me.txtCls(1) = _txtCls_1
        Me.txtCls(2) = _txtCls_2
        Me.txtCls(3) = _txtCls_3
        Me.txtLsn(0) = _txtLsn_0
        Me.txtLsn(1) = _txtLsn_1
        Me.txtLsn(2) = _txtLsn_2
        Me.txtLsn(3) = _txtLsn_3
        Me.txtRom(0) = _txtRom_0
        Me.txtRom(1) = _txtRom_1
        Me.txtRom(2) = _txtRom_2
        Me.txtRom(3) = _txtRom_3
        Me.txtTea(0) = _txtTea_0
        Me.txtTea(1) = _txtTea_1
        Me.txtTea(2) = _txtTea_2
        Me.txtTea(3) = _txtTea_3

        ' Fallback so the preview always has a document, even if pdPrinter was Nothing.
        If PicPreview.Document Is Nothing Then
            PicPreview.Document = New Drawing.Printing.PrintDocument
        End If


        Dim i As Integer
        Dim j As Integer

        ' From here to the end of Load, a statement that fails is skipped and the next one runs,
        ' e.g. an Option2 or optSenakuPrn1 index with no control.
        On Error Resume Next
        Dim strprn As String
        ' If the stored name equals the current non-empty printer, the last Load did not reach its
        ' final line, which clears this value. The printer is then reset to empty with A4 paper.
        ' Otherwise the current name is recorded for the next Load to check.
        strprn = GetSetting("belneDexT", "Print", "ErrPrinter", "")
        If Trim(strprn) = gstrRDevName And gstrRDevName <> "" Then
            gstrRDevName = ""
            gintRPaperSize = System.Drawing.Printing.PaperKind.A4
        ElseIf gstrRDevName <> "" Then
            Call SaveSetting("belneDexT", "Print", "ErrPrinter", gstrRDevName)
        End If
        Dim mdc As Form
        ' Closes the MDI children with any of the listed form names before this window is laid
        ' out.
        For Each mdc In mdi2020.Instance.MdiChildren
            If mdc.Name = "fmdcPrnFrm1" Then
                mdc.Close()
            ElseIf mdc.Name = "fmdcPrnFrm2" Then
                mdc.Close()
            ElseIf mdc.Name = "fmdcPrnFrm3" Then
                mdc.Close()
            ElseIf mdc.Name = "fmdcPrnFrm5" Then
                mdc.Close()
            ElseIf mdc.Name = "fmdcNokoriPrn" Then
                mdc.Close()
            ElseIf mdc.Name = "fmdcPrnFrm6" Then
                mdc.Close()
            ElseIf mdc.Name = "fmdcPrnFrm12" Then
                mdc.Close()
            End If
        Next

        LoadFLG = 0

        Me.Top = 0
        Me.Left = 0
        ' Size is scaled by GSngSysFntHRatio: a ratio of 1 gives about 865 by 600, and 1.25 gives
        ' about 692 by 480.
        Me.Width = 865.3333333333334 / GSngSysFntHRatio
        Me.Height = 600 / GSngSysFntHRatio

        ' ReDim clears the table, so slot 0's iNum starts as a count of 0. Slot j records the
        ' first teacher whose intPRTJun equals j. For example, teachers 1, 2, 3 with orders 2, 0,
        ' 1 give slot 1 = teacher 3 and slot 2 = teacher 1, leave slot 3 unset, and give a count
        ' of 2.
        ReDim WKintPrnOptTeach(gintTeach + 1)

        For j = 1 To gintTeach
            For i = 1 To gintTeach
                If Teach(i).intPRTJun = j Then
                    WKintPrnOptTeach(j).iJUN = j
                    WKintPrnOptTeach(j).iNum = i
                    WKintPrnOptTeach(j).FLG = 1
                    WKintPrnOptTeach(0).iNum = WKintPrnOptTeach(0).iNum + 1
                    Exit For
                End If
            Next
        Next

        ' When no teacher has an order in 1..gintTeach, every teacher is flagged in natural order
        ' and the count is gintTeach.
        If WKintPrnOptTeach(0).iNum <= 0 Then
            For i = 1 To gintTeach
                WKintPrnOptTeach(i).iJUN = i
                WKintPrnOptTeach(i).iNum = i
                WKintPrnOptTeach(i).FLG = 1
            Next i
            WKintPrnOptTeach(0).iNum = gintTeach
        End If

        ' Rooms use the same order-table and fallback as teachers.
        ReDim WKintPrnOptRoom(gintRoom + 1)

        For j = 1 To gintRoom
            For i = 1 To gintRoom
                If Room(i).intPRTJun = j Then
                    WKintPrnOptRoom(j).iJUN = j
                    WKintPrnOptRoom(j).iNum = i
                    WKintPrnOptRoom(j).FLG = 1
                    WKintPrnOptRoom(0).iNum = WKintPrnOptRoom(0).iNum + 1
                    Exit For
                End If
            Next
        Next


        If WKintPrnOptRoom(0).iNum <= 0 Then
            For i = 1 To gintRoom
                WKintPrnOptRoom(i).iJUN = i
                WKintPrnOptRoom(i).iNum = i
                WKintPrnOptRoom(i).FLG = 1
            Next i
            WKintPrnOptRoom(0).iNum = gintRoom
        End If

        ' Lessons use the same order-table and fallback as teachers.
        ReDim WKintPrnOptLesson(gintLesson + 1)

        For j = 1 To gintLesson
            For i = 1 To gintLesson
                If Lesson(i).intPRTJun = j Then
                    WKintPrnOptLesson(j).iJUN = j
                    WKintPrnOptLesson(j).iNum = i
                    WKintPrnOptLesson(j).FLG = 1
                    WKintPrnOptLesson(0).iNum = WKintPrnOptLesson(0).iNum + 1
                    Exit For
                End If
            Next
        Next

        If WKintPrnOptLesson(0).iNum <= 0 Then
            For i = 1 To gintLesson
                WKintPrnOptLesson(i).iJUN = i
                WKintPrnOptLesson(i).iNum = i
                WKintPrnOptLesson(i).FLG = 1
            Next i
            WKintPrnOptLesson(0).iNum = gintLesson
        End If

        ' Classes use the same order-table and fallback as teachers.
        ReDim WKintPrnOptClass(gintClass + 1)

        For j = 1 To gintClass
            For i = 1 To gintClass
                If Class_Renamed(i).intPRTJun = j Then
                    WKintPrnOptClass(j).iJUN = j
                    WKintPrnOptClass(j).iNum = i
                    WKintPrnOptClass(j).FLG = 1
                    WKintPrnOptClass(0).iNum = WKintPrnOptClass(0).iNum + 1
                    Exit For
                End If
            Next
        Next
        If WKintPrnOptClass(0).iNum <= 0 Then
            For i = 1 To gintClass
                WKintPrnOptClass(i).iJUN = i
                WKintPrnOptClass(i).iNum = i
                WKintPrnOptClass(i).FLG = 1
            Next i
            WKintPrnOptClass(0).iNum = gintClass
        End If
        ' Preserve keeps earlier selections. Slot 0 is recounted as the number of entries equal to
        ' 1, and if none are selected every entry is set to 1.
        ReDim Preserve gintPrnOptSentaku(gintSJyugyo + 1)
        gintPrnOptSentaku(0) = 0
        For i = 1 To gintSJyugyo
            If gintPrnOptSentaku(i) = 1 Then
                gintPrnOptSentaku(0) = gintPrnOptSentaku(0) + 1
            End If
        Next i
        If gintPrnOptSentaku(0) = 0 Then
            For i = 1 To gintSJyugyo
                gintPrnOptSentaku(i) = 1
            Next i
            gintPrnOptSentaku(0) = gintSJyugyo
        End If

        ' The leading "0" makes an empty gstrPrtReg parse as 0, while "3" becomes "03", which is
        ' 3.
        Option2(CShort("0" & gstrPrtReg)).Checked = True
        LoadFLG = 1

        ' And binds tighter than Or, so report numbers 0, 14 and 31 to 39 are replaced with report
        ' 4; for example 35 selects option 4, while 12 checks option 12.
        If gintPrnBANGO = 0 Or gintPrnBANGO >= 31 And gintPrnBANGO <= 39 Or gintPrnBANGO = 14 Then
            gintPrnBANGO = 4
            optSenakuPrn1(4).Checked = True
        Else
            optSenakuPrn1(gintPrnBANGO).Checked = True
        End If

        ' The sign of gintPrintSNPP is dropped, so -4 and 4 both check Option3(4).
        Option3(System.Math.Abs(gintPrintSNPP)).Checked = True

        sfin = True

        fmdcPrnSettei_Paint(Me)
        Me.Visible = True


        PicPreView_Paint(Me)
        PicPreview.InvalidatePreview()


        ' The guide text is shown only while MESfmdcPrinSettei is 0; it is then set to 1, so later
        ' loads skip it.
        If MESfmdcPrinSettei = 0 Then
            gstrGuideMES(1) = "印刷設定を行い、プレビューによる確認につづいて印刷を行います。" & vbCr & _
            vbCr & _
            "はじめに右上の印刷する帳票をクリックして選択します。" & vbCr & _
            vbCr & _
            "必要な項目や印刷のオプションを指定します。" & vbCr & _
            vbCr & _
            "下にある「対象の印刷とプレビュー＆印刷」ボタンをクリックして印刷対象の選択と印刷順の設定を行い、" & vbCr & _
            "プレビューによる確認のあと印刷を行って下さい"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfmdcPrinSettei = 1
        End If

        ' Clearing the value marks this Load as completed for the check at its start.
        SaveSetting("belneDexT", "Print", "ErrPrinter", "")


    End Sub

End Class

' Handles the print-settings form: it enables or disables the option controls according to the
' current print number, copies each checkbox or combo choice into shared global flags (persisting
' a few with SaveSetting), then redraws the preview by calling PicPreView_Paint and
' InvalidatePreview. Nearly every change handler returns at once while sfin is False, so control
' values set while that flag is off leave the globals unchanged. Each of the four detail-row
' groups (Cls, Tea, Rom, Lsn) holds four checkboxes with an order number in a text box, tracked in
' its counter array, and its matching Paint routine stacks the rows by that order.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class PrnSet
    Inherits System.Windows.Forms.Form

    Public WithEvents pdPreview As System.Drawing.Printing.PrintDocument
    Public WithEvents LineScontrol3 As LineSControl
    Public WithEvents LineSControl2 As LineSControl
    Public WithEvents LineSControl1 As LineSControl

    ''' <summary>
    ''' Lazily creates the single form and creates a new one once the previous one has been
    ''' disposed, so callers always receive a usable form rather than a closed one.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As PrnSet
        Get
            If (_instance Is Nothing) OrElse _instance.IsDisposed Then
                _instance = New PrnSet
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the enabled state of every option from scratch: everything is first disabled, then
    ''' frames are enabled by print number, and finally one of two control sets (normal or the
    ''' label-marked card path) is switched on.
    ''' </summary>
    Private Sub sEnblCtrl()

        ' Re-enables the form itself first; otherwise enabling the child controls below would have
        ' no visible effect.
        If Me.Enabled = False Then Me.Enabled = True
        CheckSIZE.Enabled = False
        chkHaBaSize.Enabled = False
        ChkTate.Enabled = False
        CheckPrnALL.Enabled = False
        OptSen(0).Enabled = False
        OptSen(1).Enabled = False
        ChkScls.Enabled = False
        OptsenM(0).Enabled = False
        OptsenM(1).Enabled = False
        CheckKaku.Enabled = False
        CheckItte.Enabled = False
        ChkNaname.Enabled = False
        CheckKeiN.Enabled = False
        CheckKeiL.Enabled = False
        ' Each frame change is followed by its _SET call, so that routine runs against the frame's
        ' new Enabled value; the same pairing is kept wherever a frame is toggled.
        Me.Frame4.Enabled = False
        Frame4_SET()
        Me.Frame5.Enabled = False
        Frame5_SET()
        Me.Frame7.Enabled = False
        Frame7_SET()
        Me.Frame8.Enabled = False
        Frame8_SET()
        Me.Frame9.Enabled = False
        Frame9_SET()
        Me.Frame13.Enabled = False
        Frame13_SET()
        ' First pass enables only the frames for the print number, e.g. 55 enables Frame5 and 12
        ' enables Frame9; 13 enables both Frame4 and Frame5. Numbers 1, 2, 3 and 6 stop here with
        ' all options disabled.
        Select Case gintPrnBANGO

            Case 1, 2, 3, 6
                Exit Sub
            Case 4, 7, 54
                Me.Frame4.Enabled = True
                Frame4_SET()
            Case 5, 8, 55
                Me.Frame5.Enabled = True
                Frame5_SET()
            Case 13
                Me.Frame5.Enabled = True
                Frame5_SET()
                Frame4.Enabled = True
                Frame4_SET()

            Case 10, 11, 56
                Me.Frame8.Enabled = True
                Frame8_SET()
            Case 12
                Me.Frame9.Enabled = True
                Frame9_SET()
            Case 9
                '空欄プリンター
        End Select
        ' Second pass picks the control set: 4, 5, 10 and 54 to 56 fall through to the normal
        ' block, while 7, 8, 11, 12 and 13 jump to the card block. Any other number, such as 9,
        ' exits with only the first pass's frames enabled.
        Select Case gintPrnBANGO
            Case 54 To 56
            Case 1, 2, 3, 6
                Exit Sub
            Case 4, 5, 10
            Case 7, 8, 11, 12, 13
                GoTo Mk_Taihi_Rest
            Case 9
                Exit Sub
            Case Else
                Exit Sub
        End Select

        '通常
        CheckSIZE.Enabled = True
        OptSen(0).Enabled = True
        OptSen(1).Enabled = True
        ' The sub-options under OptSen(1) are enabled only while it is selected; otherwise they
        ' stay disabled from the reset at the top.
        If OptSen(1).Checked = True Then
            ChkScls.Enabled = True
            OptsenM(0).Enabled = True
            OptsenM(1).Enabled = True
        End If
        CheckKaku.Enabled = True
        CheckItte.Enabled = True
        ChkNaname.Enabled = True
        Frame7.Enabled = True
        Frame7_SET()
        Frame13.Enabled = True
        Frame13_SET()
        ' Option3 entries 1, 4, 6 and 8 depend on the page-size flag, which the CheckSIZE handler
        ' sets before calling this routine again.
        If gintPageSizeFlg = 1 Then
            Option3(1).Enabled = True
            Option3(4).Enabled = True
            Option3(6).Enabled = True
            Option3(8).Enabled = True
        Else
            Option3(1).Enabled = False
            Option3(4).Enabled = False
            Option3(6).Enabled = False
            Option3(8).Enabled = False
        End If

        ' On the normal path the two Kei checkboxes remain disabled; only the card path enables
        ' them.
        CheckKeiN.Enabled = False
        CheckKeiL.Enabled = False
        Exit Sub
Mk_Taihi_Rest:
        '大灰カード
        CheckSIZE.Enabled = True
        chkHaBaSize.Enabled = True
        ChkTate.Enabled = True
        ' CheckPrnALL is offered only when ChkTate is unchecked, the same rule the ChkTate handler
        ' applies when it changes.
        If ChkTate.CheckState = System.Windows.Forms.CheckState.Unchecked Then CheckPrnALL.Enabled = True
        OptSen(0).Enabled = True
        OptSen(1).Enabled = True
        If OptSen(1).Checked = True Then
            ChkScls.Enabled = True
            OptsenM(0).Enabled = True
            OptsenM(1).Enabled = True
        End If
        CheckKaku.Enabled = True
        CheckItte.Enabled = True
        ChkNaname.Enabled = True
        Frame7.Enabled = True
        Frame7_SET()
        Frame13.Enabled = True
        Frame13_SET()
        ' On this path the four Option3 entries are disabled whatever the page-size flag is.
        Option3(1).Enabled = False
        Option3(4).Enabled = False
        Option3(6).Enabled = False
        Option3(8).Enabled = False

        CheckKeiN.Enabled = True
        CheckKeiL.Enabled = True
    End Sub

    ''' <summary>
    ''' Positions the Cls rows: a checked row goes to its order number taken from its text box, and
    ''' the unchecked rows are placed after the checked count in index order. Top = order * 240 / 15
    ''' / ratio, so with ratio 1, order 2 gives 32. Example: rows 0 and 2 checked, so points is 2
    ''' after the first loop; row 1 then goes to slot 3 and row 3 to slot 4.
    ''' </summary>
    Private Sub ClsPaint()
        Dim points As Integer
        Dim i As Integer
        points = 0
        For i = 0 To 3
            If chkCls(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                ' Prefixing "0" turns an empty text box into 0 instead of a conversion error; any
                ' other non-numeric text still fails in CShort.
                txtCls(i).Top = (0.06666666666666667 * (CShort("0" & Trim(txtCls(i).Text)) * 240) / GSngSysFntHRatio)
                chkCls(i).Top = (0.06666666666666667 * (CShort("0" & Trim(txtCls(i).Text)) * 240) / GSngSysFntHRatio)
                points = points + 1
            End If
        Next i
        For i = 0 To 3
            If chkCls(i).CheckState <> System.Windows.Forms.CheckState.Checked Then
                points = points + 1
                txtCls(i).Top = (0.06666666666666667 * (points * 240) / GSngSysFntHRatio)
                chkCls(i).Top = (0.06666666666666667 * (points * 240) / GSngSysFntHRatio)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Same layout rule as ClsPaint, applied to the Tea rows and their text boxes.
    ''' </summary>
    Private Sub TeaPaint()
        Dim points As Integer
        Dim i As Integer
        points = 0
        For i = 0 To 3
            If chkTea(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                txtTea(i).Top = (0.06666666666666667 * (CShort("0" & Trim(txtTea(i).Text)) * 240) / GSngSysFntHRatio)
                chkTea(i).Top = (0.06666666666666667 * (CShort("0" & Trim(txtTea(i).Text)) * 240) / GSngSysFntHRatio)
                points = points + 1
            End If
        Next i
        For i = 0 To 3
            If chkTea(i).CheckState <> System.Windows.Forms.CheckState.Checked Then
                points = points + 1
                txtTea(i).Top = (0.06666666666666667 * (points * 240) / GSngSysFntHRatio)
                chkTea(i).Top = (0.06666666666666667 * (points * 240) / GSngSysFntHRatio)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Same layout rule as ClsPaint, applied to the Rom rows.
    ''' </summary>
    Private Sub RomPaint()
        Dim points As Integer
        Dim i As Integer
        points = 0
        For i = 0 To 3
            If chkRom(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                txtRom(i).Top = (0.06666666666666667 * (CShort("0" & Trim(txtRom(i).Text)) * 240) / GSngSysFntHRatio)
                chkRom(i).Top = (0.06666666666666667 * (CShort("0" & Trim(txtRom(i).Text)) * 240) / GSngSysFntHRatio)
                points = points + 1
            End If
        Next i
        For i = 0 To 3
            If chkRom(i).CheckState <> System.Windows.Forms.CheckState.Checked Then
                points = points + 1
                txtRom(i).Top = (0.06666666666666667 * (points * 240) / GSngSysFntHRatio)
                chkRom(i).Top = (0.06666666666666667 * (points * 240) / GSngSysFntHRatio)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Same layout rule as ClsPaint, applied to the Lsn rows.
    ''' </summary>
    Private Sub LsnPaint()
        Dim points As Integer
        Dim i As Integer
        points = 0
        For i = 0 To 3
            If chkLsn(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                txtLsn(i).Top = (0.06666666666666667 * (CShort("0" & Trim(txtLsn(i).Text)) * 240) / GSngSysFntHRatio)
                chkLsn(i).Top = (0.06666666666666667 * (CShort("0" & Trim(txtLsn(i).Text)) * 240) / GSngSysFntHRatio)
                points = points + 1
            End If
        Next i
        For i = 0 To 3
            If chkLsn(i).CheckState <> System.Windows.Forms.CheckState.Checked Then
                points = points + 1
                txtLsn(i).Top = (0.06666666666666667 * (points * 240) / GSngSysFntHRatio)
                chkLsn(i).Top = (0.06666666666666667 * (points * 240) / GSngSysFntHRatio)
            End If
        Next i
    End Sub

    Private Sub CheckItte_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckItte.CheckStateChanged
        If sfin = False Then Exit Sub
        ' Stores the raw CheckState as an integer: 0 unchecked, 1 checked, 2 indeterminate. The
        ' other simple checkbox handlers below follow the same store-then-repaint pattern.
        gintIttePrintFLG = CheckItte.CheckState
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    Private Sub CheckKaku_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckKaku.CheckStateChanged
        If sfin = False Then Exit Sub
        gintPRNStarFLG = CheckKaku.CheckState
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    Private Sub CheckKeiL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckKeiL.CheckStateChanged
        If sfin = False Then Exit Sub
        gintPrintKeiL = CheckKeiL.CheckState
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    Private Sub CheckKeiN_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckKeiN.CheckStateChanged
        If sfin = False Then Exit Sub
        gintPrintKeiN = CheckKeiN.CheckState
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    Private Sub CheckLCNT_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckLCNT.CheckStateChanged
        If sfin = False Then Exit Sub
        ' Unlike the other flags, the value is reduced to 0 or 1, so an indeterminate state counts
        ' as on, and it is persisted under the OPTION section so it survives restarts.
        If CheckLCNT.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            gintLCNT = 0
        Else
            gintLCNT = 1
        End If
        SaveSetting("belneDexT", "OPTION", "OPTLCNT", gintLCNT)
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    Private Sub CheckPrnALL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckPrnALL.CheckStateChanged
        If sfin = False Then Exit Sub
        ' Only invalidates the preview; PicPreView_Paint is not rerun for this flag.
        gintPRNALLFLG = CheckPrnALL.CheckState
        Me.PicPreview.InvalidatePreview()
    End Sub

    Private Sub CheckSIZE_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckSIZE.CheckStateChanged
        If sfin = False Then Exit Sub
        ' Both page-size flags receive the same state. When it is on, the page count is reset from
        ' gintPrintSNPP, and sEnblCtrl runs again because the Option3 choices depend on this flag.
        gintPageSizeFlg = CheckSIZE.CheckState
        gintPageSizeFlg2 = CheckSIZE.CheckState
        If gintPageSizeFlg = 1 Then
            gintPrintNPP = gintPrintSNPP
        End If
        Call sEnblCtrl()
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    Private Sub CheckZoom_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckZoom.CheckStateChanged
        If sfin = False Then Exit Sub
        gintPrintEViewZoom = CheckZoom.CheckState
        ' Any non-zero state, including indeterminate, selects fixed zoom and applies the stored
        ' gDblPrintVZoom. Turning it off first saves the current zoom into gDblPrintVZoom so the
        ' next switch to fixed zoom restores it.
        If gintPrintEViewZoom > 0 Then
            CheckZoom.CheckState = System.Windows.Forms.CheckState.Checked
            PicPreview.AutoZoom = False
            PicPreview.Zoom = gDblPrintVZoom
        Else
            CheckZoom.CheckState = System.Windows.Forms.CheckState.Unchecked
            gDblPrintVZoom = PicPreview.Zoom
            PicPreview.AutoZoom = True
        End If
        ' The zoom-in, zoom-out and home buttons are usable only in fixed-zoom mode, since auto
        ' zoom would override their changes.
        If CheckZoom.CheckState = System.Windows.Forms.CheckState.Checked Then
            Command1(4).Enabled = True
            Command1(5).Enabled = True
            Command1(6).Enabled = True
        Else
            Command1(4).Enabled = False
            Command1(5).Enabled = False
            Command1(6).Enabled = False
        End If
        Call PicPreView_Paint(Me)
    End Sub

    Private Sub chkCls_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkCls_0.CheckStateChanged, _chkCls_1.CheckStateChanged, _chkCls_2.CheckStateChanged, _chkCls_3.CheckStateChanged
        Dim points, i As Integer
        If sfin = False Then Exit Sub
        ' The array index comes from the checkbox Tag, so each of the four controls must carry its
        ' own position 0 to 3 there.
        Dim Index As Integer = eventSender.Tag
        ' This guard lets the revert below set CheckState without being processed again: the
        ' control is disabled, rechecked, then re-enabled.
        If chkCls(Index).Enabled = False Then Exit Sub
        points = 0
        For i = 0 To 3
            If chkCls(i).CheckState = System.Windows.Forms.CheckState.Checked Then points = points + 1
        Next i
        ' The count is taken after the change, so zero means the last checked row was just
        ' cleared; the row is rechecked and the order data is left untouched.
        If points = 0 Then
            Call MsgBox("少なくとも一行の明細行を指定する必要があります。", MsgBoxStyle.OkOnly, "印刷設定")
            chkCls(Index).Enabled = False
            chkCls(Index).CheckState = System.Windows.Forms.CheckState.Checked
            chkCls(Index).Enabled = True
            Exit Sub
        End If

        '行のチェック状態が入れ替わった時の処理
        If Trim(txtCls(Index).Text) = "" And chkCls(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
            gintCPflg(Index + 1) = gintCPflg(0) + 1
            gintCPflg(0) = gintCPflg(0) + 1
            txtCls(Index).Text = gintCPflg(0)
        Else
            ' Removing frees this row's order and moves every later order down by one. Example:
            ' rows 0, 1 and 2 hold 1, 2 and 3; unchecking row 0 gives row 1 order 1 and row 2
            ' order 2, and the count falls from 3 to 2.
            points = CShort("0" & txtCls(Index).Text)
            txtCls(Index).Text = ""
            gintCPflg(Index + 1) = 0
            gintCPflg(0) = gintCPflg(0) - 1
            For i = 1 To 4
                If gintCPflg(i) > points Then
                    gintCPflg(i) = gintCPflg(i) - 1
                    If gintCPflg(i) > 0 Then txtCls(i - 1).Text = gintCPflg(i) Else txtCls(i - 1).Text = ""
                End If
            Next
        End If

        '上と下にコントロールの再表示処理
        Call ClsPaint()
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    Private Sub chkHaBaSize_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkHaBaSize.CheckStateChanged
        If sfin = False Then Exit Sub
        gintWidthSizeFlg = chkHaBaSize.CheckState
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    ''' <summary>
    ''' Same add-or-remove ordering as chkCls, using gintLPflg for the Lsn rows.
    ''' </summary>
    Private Sub chkLsn_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkLsn_0.CheckStateChanged, _chkLsn_1.CheckStateChanged, _chkLsn_2.CheckStateChanged, _chkLsn_3.CheckStateChanged
        Dim points, i As Integer
        If sfin = False Then Exit Sub
        Dim Index As Integer = eventSender.Tag
        If chkLsn(Index).Enabled = False Then Exit Sub
        points = 0
        For i = 0 To 3
            If chkLsn(i).CheckState = System.Windows.Forms.CheckState.Checked Then points = points + 1
        Next i
        If points = 0 Then
            Call MsgBox("少なくとも一行の明細行を指定する必要があります。", MsgBoxStyle.OkOnly, "印刷設定")
            chkLsn(Index).Enabled = False
            chkLsn(Index).CheckState = System.Windows.Forms.CheckState.Checked
            chkLsn(Index).Enabled = True
            Exit Sub
        End If

        '行のチェック状態が入れ替わった時の処理
        If Trim(txtLsn(Index).Text) = "" Then
            gintLPflg(Index + 1) = gintLPflg(0) + 1
            gintLPflg(0) = gintLPflg(0) + 1
            txtLsn(Index).Text = gintLPflg(0)
        Else
            points = CShort("0" & txtLsn(Index).Text)
            txtLsn(Index).Text = ""
            gintLPflg(Index + 1) = 0
            gintLPflg(0) = gintLPflg(0) - 1
            For i = 1 To 4
                If gintLPflg(i) > points Then
                    gintLPflg(i) = gintLPflg(i) - 1
                    If gintLPflg(i) > 0 Then txtLsn(i - 1).Text = gintLPflg(i) Else txtLsn(i - 1).Text = ""
                End If
            Next
        End If

        '上と下にコントロールの再表示処理
        Call LsnPaint()
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    Private Sub ChkNaname_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkNaname.CheckStateChanged
        If sfin = False Then Exit Sub
        gintPrintNaname = ChkNaname.CheckState
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    ''' <summary>
    ''' Same ordering scheme for the Rom rows, kept in gintRPflg; as with Lsn, an empty text box
    ''' alone selects the add branch.
    ''' </summary>
    Private Sub chkRom_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkRom_0.CheckStateChanged, _chkRom_1.CheckStateChanged, _chkRom_2.CheckStateChanged, _chkRom_3.CheckStateChanged
        Dim points, i As Integer
        If sfin = False Then Exit Sub
        Dim Index As Integer = eventSender.Tag
        If chkRom(Index).Enabled = False Then Exit Sub
        points = 0
        For i = 0 To 3
            If chkRom(i).CheckState = System.Windows.Forms.CheckState.Checked Then points = points + 1
        Next i
        If points = 0 Then
            Call MsgBox("少なくとも一行の明細行を指定する必要があります。", MsgBoxStyle.OkOnly, "印刷設定")
            chkRom(Index).Enabled = False
            chkRom(Index).CheckState = System.Windows.Forms.CheckState.Checked
            chkRom(Index).Enabled = True
            Exit Sub
        End If

        '行のチェック状態が入れ替わった時の処理
        If Trim(txtRom(Index).Text) = "" Then
            gintRPflg(Index + 1) = gintRPflg(0) + 1
            gintRPflg(0) = gintRPflg(0) + 1
            txtRom(Index).Text = gintRPflg(0)
        Else
            points = CShort("0" & txtRom(Index).Text)
            txtRom(Index).Text = ""
            gintRPflg(Index + 1) = 0
            gintRPflg(0) = gintRPflg(0) - 1
            For i = 1 To 4
                If gintRPflg(i) > points Then
                    gintRPflg(i) = gintRPflg(i) - 1
                    If gintRPflg(i) > 0 Then txtRom(i - 1).Text = gintRPflg(i) Else txtRom(i - 1).Text = ""
                End If
            Next
        End If

        '上と下にコントロールの再表示処理
        Call RomPaint()
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    Private Sub ChkScls_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkScls.CheckStateChanged
        If sfin = False Then Exit Sub
        gintSenClsflg = ChkScls.CheckState
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    ''' <summary>
    ''' The vertical flag also decides whether CheckPrnALL can be used, matching the rule in
    ''' sEnblCtrl.
    ''' </summary>
    Private Sub ChkTate_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkTate.CheckStateChanged
        If sfin = False Then Exit Sub
        gintTateFlg = ChkTate.CheckState
        If ChkTate.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            CheckPrnALL.Enabled = True
        Else
            CheckPrnALL.Enabled = False
        End If

        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    ''' <summary>
    ''' Same ordering scheme for the Tea rows, kept in gintTPflg; an empty text box alone selects
    ''' the add branch.
    ''' </summary>
    Private Sub chkTea_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _chkTea_0.CheckStateChanged, _chkTea_1.CheckStateChanged, _chkTea_2.CheckStateChanged, _chkTea_3.CheckStateChanged
        Dim points, i As Integer
        If sfin = False Then Exit Sub
        Dim Index As Integer = eventSender.Tag
        If chkTea(Index).Enabled = False Then Exit Sub
        points = 0
        For i = 0 To 3
            If chkTea(i).CheckState = System.Windows.Forms.CheckState.Checked Then points = points + 1
        Next i
        If points = 0 Then
            Call MsgBox("少なくとも一行の明細行を指定する必要があります。", MsgBoxStyle.OkOnly, "印刷設定")
            chkTea(Index).Enabled = False
            chkTea(Index).CheckState = System.Windows.Forms.CheckState.Checked
            chkTea(Index).Enabled = True
            Exit Sub
        End If

        '行のチェック状態が入れ替わった時の処理
        If Trim(txtTea(Index).Text) = "" Then
            gintTPflg(Index + 1) = gintTPflg(0) + 1
            gintTPflg(0) = gintTPflg(0) + 1
            txtTea(Index).Text = gintTPflg(0)
        Else
            points = CShort("0" & txtTea(Index).Text)
            txtTea(Index).Text = ""
            gintTPflg(Index + 1) = 0
            gintTPflg(0) = gintTPflg(0) - 1
            For i = 1 To 4
                If gintTPflg(i) > points Then
                    gintTPflg(i) = gintTPflg(i) - 1
                    If gintTPflg(i) > 0 Then txtTea(i - 1).Text = gintTPflg(i) Else txtTea(i - 1).Text = ""
                End If
            Next
        End If

        '上と下にコントロールの再表示処理
        Call TeaPaint()
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    'Pagesetup.Show で処理した場合、起動速度は速くなると思う
    Private Sub cmbPrnSet1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPrnSet1.SelectedIndexChanged
        ' The selected index is the vertical offset: it is scaled by 0.254 into the integer top
        ' margin, e.g. index 3 gives 0.762, stored as 1. It is also saved per printer key as
        ' YOffset.
        If sfin = False Then Exit Sub
        indexCmbSet1 = cmbPrnSet1.SelectedIndex
        mdi2020.Instance.pdPrinter.DefaultPageSettings.Margins.Top = indexCmbSet1 * 0.254
        gintRPriterTateyo = indexCmbSet1
        SaveSetting("belneDexT", "Print" & gstrPrtReg, "YOffset", gintRPriterTateyo)
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    Private Sub cmbPrnSet1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPrnSet1.Leave

    End Sub

    Private Sub cmbPrnSet3_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPrnSet3.SelectedIndexChanged
        If sfin = False Then Exit Sub
        ' The horizontal offset uses the index unscaled as the left margin, e.g. index 5 gives
        ' margin 5, and it is saved per printer key as XOffset.
        indexCmbSet3 = cmbPrnSet3.SelectedIndex
        mdi2020.Instance.pdPrinter.DefaultPageSettings.Margins.Left = indexCmbSet3
        gintRPriterYokoyo = indexCmbSet3
        SaveSetting("belneDexT", "Print" & gstrPrtReg, "XOffset", gintRPriterYokoyo)
        Call PicPreView_Paint(Me)
        Me.PicPreview.InvalidatePreview()
    End Sub

    Private Sub cmbPrnSet3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPrnSet3.Leave

    End Sub

    Private Sub cmbPrnSet3_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles cmbPrnSet3.Validating

    End Sub

    ''' <summary>
    ''' Only buttons 4 to 6 are wired to this handler, and the Tag supplies the index. Zoom changes
    ''' are copied to gDblPrintVZoom so switching fixed zoom off and on keeps them.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_4.Click, _Command1_5.Click, _Command1_6.Click
        Dim Index As Integer = eventSender.Tag
        Select Case Index
            Case 0
            Case 1
            Case 2
            Case 3
            Case 4
                PicPreview.Zoom += 0.1
                gDblPrintVZoom = PicPreview.Zoom
            Case 5
                ' Zoom is reduced only while it is above 0.1, so one step can never reach zero or
                ' below; e.g. 0.15 becomes 0.05, after which further presses have no effect.
                If PicPreview.Zoom > 0.1 Then PicPreview.Zoom -= 0.1
                gDblPrintVZoom = PicPreview.Zoom
            Case 6
                ' Scrolls the preview back to its top-left corner without changing the zoom.
                PicPreview.SetCurrentPosition(New System.Drawing.Point(0, 0))
            Case Else
        End Select
    End Sub
End Class

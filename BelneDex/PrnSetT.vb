Option Strict Off
Option Explicit On

Public Class PrnSetT
    ''' <summary>
    ''' The check handlers change the print settings only after Load has set the boxes.
    ''' </summary>
    Dim sFin As Boolean = False

    Private Sub PrnSetT_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        sFin = False
        CheckDATE.CheckState = IIf(gintPrintDATE = 1, CheckState.Checked, CheckState.Unchecked)
        CheckNoPage.CheckState = IIf(gintNNoPage <> 0, CheckState.Checked, CheckState.Unchecked)
        CheckPageN.CheckState = IIf(gintNNoPageN <> 0, CheckState.Checked, CheckState.Unchecked)
        CheckPageP.CheckState = IIf(gintNNoPageP <> 0, CheckState.Checked, CheckState.Unchecked)
        CheckPageT.CheckState = IIf(gintNNoPageT <> 0, CheckState.Checked, CheckState.Unchecked)
        CheckCMT.CheckState = IIf(gintCMTFlg = 1, CheckState.Checked, CheckState.Unchecked)
        CheckKobetu.CheckState = IIf(gintKobetu = 1, CheckState.Checked, CheckState.Unchecked)
        TextCMT.Text = gstrCMT
        Call sEnblCtrl()
        sFin = True

        If MESfmdcPrinSetteiT = 0 Then
            gstrGuideMES(1) = "曜日の代わりに印刷する日付、印刷するタイトルやページ番号、時間割の下に印刷するメモを指定します。" & vbCr & vbCr & "指定した内容は印刷設定の画面のプレビューに反映されます"
            gintGuideFLG = 1
            gintGuideNum = 0
            MESfmdcPrinSetteiT = 1
        End If
    End Sub

    ''' <summary>
    ''' The date button follows the date box, the three header boxes follow the header choice and
    ''' the memo text follows the memo box.
    ''' </summary>
    Private Sub sEnblCtrl()
        CommandDate.Enabled = (CheckDATE.CheckState = CheckState.Checked)
        CheckPageN.Enabled = (CheckNoPage.CheckState = CheckState.Checked)
        CheckPageP.Enabled = CheckPageN.Enabled
        CheckPageT.Enabled = CheckPageN.Enabled
        TextCMT.Enabled = (CheckCMT.CheckState = CheckState.Checked)
    End Sub

    ''' <summary>
    ''' Redraws the preview of the print settings window, when it is open, with the new settings.
    ''' </summary>
    Private Sub sPrnSetPaint()
        Dim f As Form
        For Each f In mdi2020.Instance.MdiChildren
            If TypeOf f Is PrnSet AndAlso f.Visible Then
                DirectCast(f, PrnSet).PicPreView_Paint(f)
                DirectCast(f, PrnSet).PicPreview.InvalidatePreview()
            End If
        Next
    End Sub

    Private Sub CheckDATE_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckDATE.CheckStateChanged
        If Not sFin Then Exit Sub
        gintPrintDATE = IIf(CheckDATE.CheckState = CheckState.Checked, 1, 0)
        Call sEnblCtrl()
        ' With no date stored yet, checking the box opens the date dialog at once.
        If gintPrintDATE = 1 AndAlso Trim(gstrPrintDATE(1)) = "" Then
            Call CommandDate_Click(CommandDate, New System.EventArgs())
        Else
            Call sPrnSetPaint()
        End If
    End Sub

    Private Sub CommandDate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandDate.Click
        ' 0 makes the date dialog edit the print dates, not the text-output dates.
        gintPCDateFlg = 0
        frmDateSet.Instance.ShowDialog(mdi2020.Instance)
        Call sPrnSetPaint()
    End Sub

    Private Sub CheckPage_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckNoPage.CheckStateChanged, CheckPageN.CheckStateChanged, CheckPageP.CheckStateChanged, CheckPageT.CheckStateChanged
        If Not sFin Then Exit Sub
        ' gintNNoPage 0 prints every header item; otherwise only the items whose own flag is set.
        gintNNoPage = IIf(CheckNoPage.CheckState = CheckState.Checked, 1, 0)
        gintNNoPageN = IIf(CheckPageN.CheckState = CheckState.Checked, 1, 0)
        gintNNoPageP = IIf(CheckPageP.CheckState = CheckState.Checked, 1, 0)
        gintNNoPageT = IIf(CheckPageT.CheckState = CheckState.Checked, 1, 0)
        Call sEnblCtrl()
        Call sPrnSetPaint()
    End Sub

    Private Sub CheckCMT_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckCMT.CheckStateChanged, CheckKobetu.CheckStateChanged
        If Not sFin Then Exit Sub
        gintCMTFlg = IIf(CheckCMT.CheckState = CheckState.Checked, 1, 0)
        gintKobetu = IIf(CheckKobetu.CheckState = CheckState.Checked, 1, 0)
        Call sEnblCtrl()
        Call sPrnSetPaint()
    End Sub

    Private Sub TextCMT_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextCMT.Leave
        If Not sFin Then Exit Sub
        If gstrCMT <> TextCMT.Text Then
            gstrCMT = TextCMT.Text
            Call sPrnSetPaint()
        End If
    End Sub

    Private Sub CommandOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandOK.Click
        Me.Close()
    End Sub

    Private Sub PrnSetT_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not sFin Then Exit Sub
        gstrCMT = TextCMT.Text
        ' The print settings, these included, are stored where subGetReg reads them.
        Call subSetPrinterReg()
        Call sPrnSetPaint()
    End Sub

    Private Shared _instance As PrnSetT
    Public Shared ReadOnly Property Instance As PrnSetT
        Get
            ' A closed form is disposed, so a new instance is made on the next access.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New PrnSetT
            End If
            Return _instance
        End Get
    End Property
End Class

' Options screen for the school pack edition: each checkbox mirrors one global flag, and the Load
' handler copies those globals into the checkboxes. Every change handler writes the new value back
' to its global and saves it with SaveSetting under "belneDexT"/"OPTION". The two mask checkboxes
' also enable their selection buttons, and they repaint the form through sfrmPaintALLnMe only when
' the mask value really changes. Instance keeps one reusable form and builds a new one once the
' old one has been disposed.
Option Strict Off
Option Explicit On
Public Class frmOptionSP

    '
    ' 　画面設定スクールパック版
    '
    '*********************************************************************

    Public Shared ReadOnly Property Instance() As frmOptionSP
        Get

            ' A closed form is disposed, so testing IsDisposed lets callers reopen the screen
            ' through Instance without touching a dead object.
            If _instance Is Nothing OrElse _instance.IsDisposed = True Then
                _instance = New frmOptionSP
            End If

            Return _instance

        End Get
    End Property
    Private Shared _instance As frmOptionSP


    Private Sub Check1_Click()

    End Sub

    ''' <summary>
    ''' Unchecked stores 0 and any other state, Indeterminate included, stores 5; Load treats every
    ''' nonzero value as checked.
    ''' </summary>
    Private Sub CheckBUNKATU_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckBUNKATU.CheckStateChanged
        If CheckBUNKATU.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            gSPFlgS = 0
        Else
            gSPFlgS = 5
        End If
        SaveSetting("belneDexT", "OPTION", "GSPFLGS", CStr(gSPFlgS))
    End Sub

    Private Sub CheckDGuide_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckDGuide.CheckStateChanged
        If CheckDGuide.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            gSPFlgDG = 0
        Else
            gSPFlgDG = 5
        End If
        SaveSetting("belneDexT", "OPTION", "GSPFLGDG", CStr(gSPFlgDG))
    End Sub

    Private Sub CheckIdoSel_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckIdoSel.CheckStateChanged
        If CheckIdoSel.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            gintIdoSel = 0
        Else
            gintIdoSel = 1
        End If
        SaveSetting("belneDexT", "OPTION", "IDOSEL", CStr(gintIdoSel))
    End Sub

    ''' <summary>
    ''' blnRET is a flag, not a Boolean, and becomes 1 only when the stored mask differs from the
    ''' new state. For example, gintClassMASK = 0 and the user ticks the box gives blnRET = 1, the
    ''' mask becomes 1 and the form repaints. When Load sets the box to the value it already holds,
    ''' no repaint happens.
    ''' </summary>
    Private Sub CheckMASKC_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckMASKC.CheckStateChanged
        Dim blnRET As Integer
        blnRET = 0
        If CheckMASKC.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            If gintClassMASK <> 0 Then
                blnRET = 1
            End If
            gintClassMASK = 0
            ' The selection button is usable only while masking is on.
            CommandMASKC.Enabled = False
        Else
            If gintClassMASK <> 1 Then
                blnRET = 1
            End If
            gintClassMASK = 1
            CommandMASKC.Enabled = True
        End If
        SaveSetting("belneDexT", "OPTION", "OPTMASKC", CStr(gintClassMASK))
        If blnRET = 1 Then
            sfrmPaintALLnMe(Me)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the class mask, applied to gintLessonMASK, OPTMASKL and CommandMASKL.
    ''' </summary>
    Private Sub CheckMASKL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckMASKL.CheckStateChanged
        Dim blnRET As Integer
        blnRET = 0
        If CheckMASKL.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            If gintLessonMASK <> 0 Then
                blnRET = 1
            End If
            gintLessonMASK = 0
            CommandMASKL.Enabled = False
        Else
            If gintLessonMASK <> 1 Then
                blnRET = 1
            End If
            gintLessonMASK = 1
            CommandMASKL.Enabled = True
        End If
        SaveSetting("belneDexT", "OPTION", "OPTMASKL", CStr(gintLessonMASK))
        If blnRET = 1 Then
            sfrmPaintALLnMe(Me)
        End If
    End Sub

    Private Sub CheckRNULL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckRNULL.CheckStateChanged
        If CheckRNULL.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            gSPFlg2 = 0
        Else
            gSPFlg2 = 5
        End If
        SaveSetting("belneDexT", "OPTION", "GSPFLG2", CStr(gSPFlg2))
    End Sub

    Private Sub CheckTNULL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckTNULL.CheckStateChanged
        If CheckTNULL.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            gSPFlg = 0
        Else
            gSPFlg = 5
        End If
        SaveSetting("belneDexT", "OPTION", "GSPFLG", CStr(gSPFlg))
    End Sub

    ''' <summary>
    ''' This flag, like IdoSel, uses 1 rather than 5 for the checked state.
    ''' </summary>
    Private Sub Checkv3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Checkv3.CheckStateChanged
        If Checkv3.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            gintSPv3 = 0
        Else
            gintSPv3 = 1
        End If
        SaveSetting("belneDexT", "OPTION", "SPv3", CStr(gintSPv3))
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Any error raised while closing is ignored.
        On Error Resume Next
        Me.Close()

    End Sub

    Private Sub CommandMASKT_Click()
        frmMASKClassSEL.Instance.ShowDialog(mdi2020.Instance)

        sfrmPaintALLnMe(Me)

    End Sub


    Private Sub CommandMASKC_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandMASKC.Click
        ' The class selection dialog is modal to the main MDI window, and the form is repainted
        ' after it closes whatever the user chose.
        frmMASKClassSEL.Instance.ShowDialog(mdi2020.Instance)

        sfrmPaintALLnMe(Me)

    End Sub

    Private Sub CommandMASKL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandMASKL.Click
        ' Same flow as the class button, but it opens the lesson mask selection dialog.
        frmMASKLessonSEL.Instance.ShowDialog(mdi2020.Instance)

        sfrmPaintALLnMe(Me)

    End Sub

    Private Sub frmOptionSP_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' The size is fixed each time the form loads.
        Me.Width = 325
        Me.Height = 313

        ' Setting CheckState here raises the matching CheckStateChanged handler whenever the state
        ' differs from the designer default, so the loaded value is saved again unchanged.
        If gSPFlg = 0 Then
            CheckTNULL.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            CheckTNULL.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        If gSPFlg2 = 0 Then
            CheckRNULL.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            CheckRNULL.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        If gSPFlgS = 0 Then
            CheckBUNKATU.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            CheckBUNKATU.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        If gSPFlgDG = 0 Then
            CheckDGuide.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            CheckDGuide.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        ' With Option Strict Off the integer converts straight to a CheckState, so 0 gives
        ' Unchecked and 1 gives Checked.
        CheckMASKC.CheckState = gintClassMASK
        If gintClassMASK = 0 Then
            CommandMASKC.Enabled = False
        Else
            CommandMASKC.Enabled = True
        End If

        CheckMASKL.CheckState = gintLessonMASK
        If gintLessonMASK = 0 Then
            CommandMASKL.Enabled = False
        Else
            CommandMASKL.Enabled = True
        End If


        If gintIdoSel = 0 Then
            CheckIdoSel.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            CheckIdoSel.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        If gintSPv3 = 0 Then
            Checkv3.CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            Checkv3.CheckState = System.Windows.Forms.CheckState.Checked
        End If

        ' MESfrmOptionSP gates the guide so it runs only while the flag is 0. It then fills guide
        ' slot 1, raises gintGuideFLG, shows frmAutoReport, resets gintGuideNum and sets the flag
        ' to 1.
        If MESfrmOptionSP = 0 Then
            gstrGuideMES(1) = "スクールパック製品だけのオプション条件を指定します。"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmOptionSP = 1

        End If


    End Sub

End Class

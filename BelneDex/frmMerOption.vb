''' <summary>
''' Option dialog, shown as an MDI child, that mirrors eight global 0/1 option flags in check boxes.
''' On load, each box takes its state from its flag. After that, every check change writes the flag
''' back and persists it with SaveSetting under application "belneDexT", section "OPTION", using the
''' flag's name as the key. The form keeps a fixed size scaled by the system font ratio and closes
''' from Command1.
''' </summary>
Public Class frmMerOption

    Private L2 As Short
    Private L0 As Short
    Private L1 As Short
    Private L3 As Short
    Private JNO As Short
    Private Jnum As Short

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' The parent is assigned after InitializeComponent, and showing mdi2020.Instance makes the
        ' container visible so this child can appear inside it.
        Me.MdiParent = mdi2020.Instance

        mdi2020.Instance.Show()
    End Sub


    Private Sub CheckDB_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckDB.CheckStateChanged
        ' Any state other than Unchecked, Indeterminate included, stores 1. The seven handlers
        ' below follow the same pattern with their own flag and key.
        If (CheckDB.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
            gintOPTDbl = 0
        Else
            gintOPTDbl = 1
        End If
        ' Saving on every change means no separate save step is needed, and the next Load reads
        ' the updated global.
        SaveSetting("belneDexT", "OPTION", "OPTDbl", gintOPTDbl)
    End Sub



    Private Sub Checkadd_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckAdd.CheckStateChanged
        If (CheckAdd.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
            gintOPTMAdd = 0
        Else
            gintOPTMAdd = 1
        End If
        SaveSetting("belneDexT", "OPTION", "OPTMAdd", gintOPTMAdd)
    End Sub


    Private Sub CheckC_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckC.CheckStateChanged
        If (CheckC.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
            gintOPTMC = 0
        Else
            gintOPTMC = 1
        End If
        SaveSetting("belneDexT", "OPTION", "OPTMC", gintOPTMC)

    End Sub

    Private Sub CheckDBL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Checkdbl.CheckStateChanged
        If (Checkdbl.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
            gintOPTMdbl = 0
        Else
            gintOPTMdbl = 1
        End If
        SaveSetting("belneDexT", "OPTION", "OPTMdbl", gintOPTMdbl)

    End Sub

    Private Sub CheckR_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckR.CheckStateChanged
        If (CheckR.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
            gintOPTMR = 0
        Else
            gintOPTMR = 1
        End If
        SaveSetting("belneDexT", "OPTION", "OPTMR", gintOPTMR)

    End Sub


    Private Sub CheckL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckL.CheckStateChanged
        If (CheckL.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
            gintOPTML = 0
        Else
            gintOPTML = 1
        End If
        SaveSetting("belneDexT", "OPTION", "OPTML", gintOPTML)

    End Sub

    Private Sub CheckSAdd_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckSAdd.CheckStateChanged
        If (CheckSAdd.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
            gintOPTMSAdd = 0
        Else
            gintOPTMSAdd = 1
        End If
        SaveSetting("belneDexT", "OPTION", "OPTMSAdd", gintOPTMSAdd)

    End Sub

    Private Sub CheckT_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckT.CheckStateChanged
        If (CheckT.CheckState = System.Windows.Forms.CheckState.Unchecked) Then
            gintOPTMT = 0
        Else
            gintOPTMT = 1
        End If
        SaveSetting("belneDexT", "OPTION", "OPTMT", gintOPTMT)
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' An error raised while closing is ignored rather than shown as a message.
        On Error Resume Next

        Close()
    End Sub


    Private Sub frmMOption_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Minimized or maximized windows keep the size the system gives them, and only a Normal
        ' window is forced back to the fixed size.
        If WindowState <> FormWindowState.Normal Then Exit Sub
        ' Dividing by the font ratio shrinks the form as that ratio grows. With a ratio of 1.25,
        ' the width becomes 323.33 / 1.25 ≈ 258.7, stored as 259, and the height becomes 230 /
        ' 1.25 = 184.
        Me.Width = 323.3333333333333 / [Define].GSngSysFntHRatio
        Me.Height = 230 / [Define].GSngSysFntHRatio

    End Sub

    Private Sub frmMOption_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' A flag of 0 gives Unchecked and 1 gives Checked. When the value differs from the
        ' designer state, CheckStateChanged fires and its handler saves the same flag again.
        CheckAdd.CheckState = gintOPTMAdd
        CheckSAdd.CheckState = gintOPTMSAdd
        CheckDB.CheckState = gintOPTDbl
        Checkdbl.CheckState = gintOPTMdbl
        CheckC.CheckState = gintOPTMC
        CheckR.CheckState = gintOPTMR
        CheckL.CheckState = gintOPTML
        CheckT.CheckState = gintOPTMT
        Enabled = True
    End Sub


End Class

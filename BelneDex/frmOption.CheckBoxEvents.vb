' Turns each option check box on the options form into a stored setting: a handler reads the box's
' CheckState, writes a module-level flag, saves it under belneDexT/OPTION with SaveSetting, and
' often calls sfrmPaintALLnMe(Me) to redraw. Every handler does nothing unless sFin is True, so
' boxes can be set from code while sFin is False without touching the flags or the registry.
' Several flags keep on/off in their sign and a chosen amount in their size, so switching off
' keeps the amount for later. Handlers enable or disable the controls that depend on a box, and
' CheckObi sets other boxes' CheckState, which runs their handlers in turn. Option Strict Off lets
' handlers read Tag and Checked from the late-bound eventSender and store False or a CheckState in
' Integer flags.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class frmOption
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses below attach the handlers to these controls.
    ''' </summary>
    Public WithEvents CheckAutoNum As System.Windows.Forms.CheckBox
    Public WithEvents TabSP As System.Windows.Forms.TabPage
    Public WithEvents Checkv3 As System.Windows.Forms.CheckBox
    Public WithEvents ToolTip3 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' CommandMASKL and CommandMASKC are enabled only while CheckMASKL and CheckMASKC are checked,
    ''' as their handlers set it.
    ''' </summary>
    Public WithEvents CommandMASKL As System.Windows.Forms.Button
    Public WithEvents CheckMASKL As System.Windows.Forms.CheckBox
    Public WithEvents CheckIdoSel As System.Windows.Forms.CheckBox
    Public WithEvents CheckDGuide As System.Windows.Forms.CheckBox
    Public WithEvents CheckMASKC As System.Windows.Forms.CheckBox
    Public WithEvents CommandMASKC As System.Windows.Forms.Button
    Public WithEvents CheckRNULL As System.Windows.Forms.CheckBox
    Public WithEvents CheckBUNKATU As System.Windows.Forms.CheckBox
    Public WithEvents CheckTNULL As System.Windows.Forms.CheckBox
    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Panel3 As System.Windows.Forms.Panel
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents Button2 As System.Windows.Forms.Button
    ''' <summary>
    ''' ButtonOPTDAYS is enabled by CheckOPTDAYS's handler only while the per-day switch is on.
    ''' </summary>
    Public WithEvents ButtonOPTDAYS As System.Windows.Forms.Button
    Public WithEvents CheckOPTDAYS As System.Windows.Forms.CheckBox
#End Region

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Returns the one shared form, making a new frmOption when none exists yet or the previous one
    ''' has been disposed, so callers never get a disposed instance.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmOption
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmOption()
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds ComboL so that item index matches lesson number: item 0 is a single space and item
    ''' i is the trimmed name of Lesson(i), for i from 1 to gintLesson. With gintLesson at 0 only
    ''' the blank item remains. The combo is disabled while its items change and is left hidden but
    ''' enabled.
    ''' </summary>
    Public Sub LessonCHG()
        Dim i As Integer

        ComboL.Enabled = False
        ComboL.Items.Clear()
        ComboL.Items.Insert(0, " ")
        For i = 1 To gintLesson
            ComboL.Items.Insert(i, Trim(Lesson(i).strName))
        Next i
        ComboL.Visible = False
        ComboL.Enabled = True
    End Sub

#End Region
    ''' <summary>
    ''' The sign of gintOPT1JKN is on/off and its size the value, so off and on keeps it: 3 becomes
    ''' -3 and back to 3. A repaint follows when unchecking a nonzero value, or when checking any
    ''' value other than exactly 1, so checking -3 repaints because -3 is not 1.
    ''' </summary>
    Private Sub Check1Jikan_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1Jikan.CheckStateChanged
        Dim j As Integer
        If sFin Then
            j = 0
            If Check1Jikan.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If gintOPT1JKN Then j = 1
                gintOPT1JKN = -Math.Abs(gintOPT1JKN)
                ' The three controls that refine this setting are usable only while it is on.
                Text1JKN.Enabled = False
                CheckGOZEN.Enabled = False
                Check1JKin.Enabled = False
            Else
                If gintOPT1JKN <> 1 Then j = 1
                gintOPT1JKN = Math.Abs(gintOPT1JKN)
                Text1JKN.Enabled = True
                CheckGOZEN.Enabled = True
                Check1JKin.Enabled = True
            End If
            ' The signed value is saved, so the stored text is "-3" while off.
            SaveSetting("belneDexT", "OPTION", "OPT1JKN", CStr(gintOPT1JKN))
            If j = 1 Then sfrmPaintALLnMe(Me)
        End If
    End Sub

    ''' <summary>
    ''' Assigning False to the Integer flag under Option Strict Off stores 0, so the saved text is
    ''' "0" or "1".
    ''' </summary>
    Private Sub Check1JKin_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1JKin.CheckStateChanged
        Dim j As Integer
        If sFin Then
            j = 0
            If Check1JKin.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                ' An Integer used as a condition is true when nonzero, so the repaint happens only
                ' if the flag was not already 0.
                If gintOPT1JKI Then j = 1
                gintOPT1JKI = False
            Else
                If gintOPT1JKI <> 1 Then j = 1
                gintOPT1JKI = 1
            End If
            SaveSetting("belneDexT", "OPTION", "OPT1JKI", CStr(gintOPT1JKI))
            If j = 1 Then sfrmPaintALLnMe(Me)
        End If
    End Sub


    ''' <summary>
    ''' CommandABC can only be pressed while the box is checked; the repaint happens only when
    ''' gintABC actually moves between 0 and 1. CheckObi also clears and disables this box from
    ''' code.
    ''' </summary>
    Private Sub CheckABC_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckABC.CheckStateChanged
        Dim j As Integer
        If sFin Then
            j = 0
            If CheckABC.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If gintABC Then j = 1
                gintABC = False
                CommandABC.Enabled = False
            Else
                If gintABC <> 1 Then j = 1
                gintABC = 1
                CommandABC.Enabled = True
            End If
            SaveSetting("belneDexT", "OPTION", "ABC", CStr(gintABC))
            If j = 1 Then sfrmPaintALLnMe(Me)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the handlers that compare old and new values, this one repaints on every change.
    ''' </summary>
    Private Sub CheckChoukou_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckChoukou.CheckStateChanged
        If sFin Then
            If CheckChoukou.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                gintOPTCHO = False
            Else
                gintOPTCHO = 1
            End If
            SaveSetting("belneDexT", "OPTION", "OPTCHOU", CStr(gintOPTCHO))
            sfrmPaintALLnMe(Me)
        End If
    End Sub

    ''' <summary>
    ''' Stores 0 or 1 and always repaints; CheckObi clears this box from code, which runs this
    ''' handler.
    ''' </summary>
    Private Sub CheckCLREN_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckCLREN.CheckStateChanged
        If sFin Then
            If CheckCLREN.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                gintTCLSRen = 0
            Else
                gintTCLSRen = 1
            End If
            SaveSetting("belneDexT", "OPTION", "OPTTCLSREN", CStr(gintTCLSRen))
            sfrmPaintALLnMe(Me)
        End If
    End Sub

    ''' <summary>
    ''' CheckGOZEN is usable only while Check1Jikan is on; it stores 0 or 1 and always repaints.
    ''' </summary>
    Private Sub CheckGOZEN_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckGOZEN.CheckStateChanged
        If sFin Then
            If CheckGOZEN.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                gintOPTGOZEN = 0
            Else
                gintOPTGOZEN = 1
            End If
            SaveSetting("belneDexT", "OPTION", "OPTGOZEN", CStr(gintOPTGOZEN))
            sfrmPaintALLnMe(Me)
        End If
    End Sub

    ''' <summary>
    ''' gintOPTMAX keeps a day count in its size and on/off in its sign. Unchecking always repaints;
    ''' checking repaints only when the value was negative, e.g. -5 becomes 5. A value of 0 stays 0
    ''' either way, so off and on cannot be told apart then.
    ''' </summary>
    Private Sub CheckJIKAN_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckJIKAN.CheckStateChanged
        Dim j As Integer
        If sFin Then
            j = 0
            If CheckJIKAN.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                j = 1
                gintOPTMAX = -Math.Abs(gintOPTMAX)
                TextDAY.Enabled = False
            Else
                If gintOPTMAX <> Math.Abs(gintOPTMAX) Then j = 1
                gintOPTMAX = Math.Abs(gintOPTMAX)
                TextDAY.Enabled = True
            End If
            SaveSetting("belneDexT", "OPTION", "OPTMAX", CStr(gintOPTMAX))
            If j = 1 Then sfrmPaintALLnMe(Me)
        End If
    End Sub

    ''' <summary>
    ''' Cells iNM(0,0) and iNM(0,1) of gintMASK move together to 0 or 1, and the whole gintMASK
    ''' structure is saved as the string fstriNMComp returns, not as a single number.
    ''' </summary>
    Private Sub CheckMASK_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckMASK.CheckStateChanged
        Dim j As Integer
        If sFin Then
            j = 0
            If CheckMASK.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If gintMASK.iNM(0, 0) Then j = 1
                gintMASK.iNM(0, 0) = 0
                gintMASK.iNM(0, 1) = 0
                CommandMASK.Enabled = False
            Else
                If gintMASK.iNM(0, 0) <> 1 Then j = 1
                gintMASK.iNM(0, 0) = 1
                gintMASK.iNM(0, 1) = 1
                CommandMASK.Enabled = True
            End If
            SaveSetting("belneDexT", "OPTION", "OPTMASK", fstriNMComp(gintMASK))
            If j = 1 Then sfrmPaintALLnMe(Me)
        End If
    End Sub


    ''' <summary>
    ''' Same pattern as CheckABC: CommandMASKT follows the box and the repaint happens only on a
    ''' real change of gintTeachMASK.
    ''' </summary>
    Private Sub CheckMASKT_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckMASKT.CheckStateChanged
        Dim j As Integer
        If sFin Then
            j = 0
            If CheckMASKT.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If gintTeachMASK Then j = 1
                gintTeachMASK = False
                CommandMASKT.Enabled = False
            Else
                If gintTeachMASK <> 1 Then j = 1
                gintTeachMASK = 1
                CommandMASKT.Enabled = True
            End If
            SaveSetting("belneDexT", "OPTION", "OPTMASKT", CStr(gintTeachMASK))
            If j = 1 Then sfrmPaintALLnMe(Me)
        End If
    End Sub


    ''' <summary>
    ''' Saved without a repaint, so the new arrangement is not redrawn here.
    ''' </summary>
    Private Sub CheckNARABI_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckNARABI.CheckStateChanged
        If sFin Then
            If CheckNARABI.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                gintOPTYOKO = 0
            Else
                gintOPTYOKO = 1
            End If
            SaveSetting("belneDexT", "OPTION", "OPTYOKO", CStr(gintOPTYOKO))
        End If
    End Sub

    ''' <summary>
    ''' CheckNIDOJS and CheckNIDOSEN refine this setting, so they are enabled and disabled with it;
    ''' CheckObi also sets this box from gintONAJI.
    ''' </summary>
    Private Sub CheckNIDO_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckNIDO.CheckStateChanged
        Dim j As Integer
        If sFin Then
            j = 0
            If CheckNIDO.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If gintONAJI Then j = 1
                gintONAJI = 0
                CheckNIDOJS.Enabled = False
                CheckNIDOSEN.Enabled = False
            Else
                If gintONAJI <> 1 Then j = 1
                gintONAJI = 1
                CheckNIDOJS.Enabled = True
                CheckNIDOSEN.Enabled = True
            End If
            SaveSetting("belneDexT", "OPTION", "ONAJI", CStr(gintONAJI))
            If j = 1 Then sfrmPaintALLnMe(Me)
        End If
    End Sub
    ''' <summary>
    ''' Stores 0 or 1 and repaints only when the flag changes; CheckObi enables this box only while
    ''' CheckObi is checked.
    ''' </summary>
    Private Sub CheckNIDOBI_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckNIDOBI.CheckStateChanged
        Dim j As Integer
        If sFin Then
            j = 0
            If CheckNIDOBI.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If gintNIDOBI Then j = 1
                gintNIDOBI = 0
            Else
                If gintNIDOBI <> 1 Then j = 1
                gintNIDOBI = 1
            End If
            SaveSetting("belneDexT", "OPTION", "NIDOBI", CStr(gintNIDOBI))
            If j = 1 Then sfrmPaintALLnMe(Me)
        End If
    End Sub
    ''' <summary>
    ''' Same change-only repaint as CheckNIDO, for gintONAJIJS.
    ''' </summary>
    Private Sub CheckNIDOJS_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckNIDOJS.CheckStateChanged
        Dim j As Integer
        If sFin Then
            j = 0
            If CheckNIDOJS.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If gintONAJIJS Then j = 1
                gintONAJIJS = 0
            Else
                If gintONAJIJS <> 1 Then j = 1
                gintONAJIJS = 1
            End If
            SaveSetting("belneDexT", "OPTION", "ONAJIJS", CStr(gintONAJIJS))
            If j = 1 Then sfrmPaintALLnMe(Me)
        End If
    End Sub

    ''' <summary>
    ''' Same change-only repaint, for gintONAJIJSEN.
    ''' </summary>
    Private Sub CheckNIDOSEN_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckNIDOSEN.CheckStateChanged
        Dim j As Integer
        If sFin Then
            j = 0
            If CheckNIDOSEN.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If gintONAJIJSEN Then j = 1
                gintONAJIJSEN = 0
            Else
                If gintONAJIJSEN <> 1 Then j = 1
                gintONAJIJSEN = 1
            End If
            SaveSetting("belneDexT", "OPTION", "ONAJIJSEN", CStr(gintONAJIJSEN))
            If j = 1 Then sfrmPaintALLnMe(Me)
        End If
    End Sub
    ''' <summary>
    ''' CheckObi sets this box from code in both of its branches, which runs this handler because
    ''' sFin is True then.
    ''' </summary>
    Private Sub CheckNoTndm_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckNoTndm.CheckStateChanged
        Dim j As Integer
        If sFin Then
            j = 0
            If CheckNoTndm.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                If gintNoTndm Then j = 1
                gintNoTndm = 0
            Else
                If gintNoTndm <> 1 Then j = 1
                gintNoTndm = 1
            End If
            SaveSetting("belneDexT", "OPTION", "NOTNDM", CStr(gintNoTndm))
            If j = 1 Then sfrmPaintALLnMe(Me)
        End If
    End Sub
    ''' <summary>
    ''' gintOBIFLG uses its sign as on/off. Checking it shuts off a group of other options:
    ''' gintONAJI is negated so the choice is kept but off, CLREN, NoTndm and ABC are cleared, and
    ''' their controls are disabled. Unchecking enables them again and makes gintONAJI positive.
    ''' </summary>
    Private Sub CheckObi_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckObi.CheckStateChanged
        Dim j As Integer
        j = 0
        If sFin Then
            If CheckObi.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                ' Unchecking always repaints.
                j = 1
                gintOBIFLG = -Math.Abs(gintOBIFLG)

                TextObi.Enabled = False
                CheckNIDOBI.Enabled = False
                ' Making gintONAJI positive and then pushing it into CheckNIDO.CheckState restores
                ' that box as it was, with 1 mapping to Checked and 0 to Unchecked. When that
                ' changes the box, CheckNIDO's handler runs and saves ONAJI.
                gintONAJI = Math.Abs(gintONAJI)
                CheckABC.Enabled = True
                CheckNIDO.Enabled = True
                CheckNIDO.CheckState = gintONAJI
                ' The two refining boxes come back only if CheckNIDO is on.
                If gintONAJI > 0 Then
                    CheckNIDOJS.Enabled = True
                    CheckNIDOSEN.Enabled = True
                End If
                ' Reapplies gintNoTndm to its box; the checked branch below leaves that flag at 0.
                CheckNoTndm.CheckState = gintNoTndm
                CheckJIKAN.Enabled = True
                TextDAY.Enabled = True
                CheckREN.Enabled = True
                TextRen.Enabled = True
                CheckRENBRK.Enabled = True
                Check1Jikan.Enabled = True
                CheckNoTndm.Enabled = True
                Text1JKN.Enabled = True
                Check1JKin.Enabled = True
                CheckGOZEN.Enabled = True
                CheckCLREN.Enabled = True
                CheckNARABI.Enabled = True
                Label2(0).Enabled = True
                Label2(1).Enabled = True
            Else
                ' Checking repaints only when gintOBIFLG was negative, e.g. -2 becomes 2.
                If gintOBIFLG <> Math.Abs(gintOBIFLG) Then j = 1
                gintOBIFLG = Math.Abs(gintOBIFLG)
                TextObi.Enabled = True
                CheckNIDOBI.Enabled = True
                ' Negated rather than zeroed, so the unchecked branch can restore the earlier
                ' choice with Math.Abs.
                gintONAJI = -Math.Abs(gintONAJI)
                gintTCLSRen = 0
                ' Setting these boxes to Unchecked runs their own handlers, which save their keys
                ' and may repaint. gintABC is cleared before its box, so CheckABC's handler sees 0
                ' and does not repaint; CheckNoTndm's box is cleared before gintNoTndm, so its
                ' handler repaints if the flag was 1.
                CheckCLREN.CheckState = System.Windows.Forms.CheckState.Unchecked
                CheckNoTndm.CheckState = System.Windows.Forms.CheckState.Unchecked
                gintNoTndm = 0
                gintABC = 0
                CheckABC.CheckState = System.Windows.Forms.CheckState.Unchecked
                CheckABC.Enabled = False
                CommandABC.Enabled = False
                CheckNIDO.Enabled = False
                CheckNIDOJS.Enabled = False
                CheckNIDOSEN.Enabled = False
                CheckJIKAN.Enabled = False
                CheckNoTndm.Enabled = False
                TextDAY.Enabled = False
                CheckREN.Enabled = False
                TextRen.Enabled = False
                CheckRENBRK.Enabled = False
                Check1Jikan.Enabled = False
                Text1JKN.Enabled = False
                Check1JKin.Enabled = False
                CheckGOZEN.Enabled = False
                CheckCLREN.Enabled = False
                CheckNARABI.Enabled = False
                Label2(0).Enabled = False
                Label2(1).Enabled = False
            End If
            ' Only OBIFLG is saved here; the other boxes touched above save through their own
            ' handlers.
            SaveSetting("belneDexT", "OPTION", "OBIFLG", CStr(gintOBIFLG))
            If j = 1 Then sfrmPaintALLnMe(Me)
        End If
    End Sub

    ''' <summary>
    ''' Saved as 0 or 1 with no repaint, as is the room variant below.
    ''' </summary>
    Private Sub CheckOSIDASI_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckOSIDASI.CheckStateChanged
        If sFin Then
            If CheckOSIDASI.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                gintOSIDASI = 0
            Else
                gintOSIDASI = 1
            End If
            SaveSetting("belneDexT", "OPTION", "OSIDASI", CStr(gintOSIDASI))
        End If
    End Sub

    Private Sub CheckOSIDASIRoom_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckOSIDASIRoom.CheckStateChanged
        If sFin Then
            If CheckOSIDASIRoom.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                gintOSIDASIRoom = 0
            Else
                gintOSIDASIRoom = 1
            End If
            SaveSetting("belneDexT", "OPTION", "OSIDASIR", CStr(gintOSIDASIRoom))
        End If
    End Sub

    Private Sub CheckAutoNum_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckAutoNum.CheckStateChanged
        If sFin = False Then Exit Sub
        ' Checked: no number is added to new selection lesson names. The value is kept in the
        ' timetable file (not the registry), so the file is marked as changed.
        If CheckAutoNum.CheckState = 0 Then gintAutoNUM = 0 Else gintAutoNUM = 1
        gintUpdateFlg = 1
    End Sub

    Private Sub CheckBUNKATU_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckBUNKATU.CheckStateChanged
        If sFin = False Then Exit Sub
        ' The school-pack flags are stored as 0 or 5, as in frmOptionSP.
        If CheckBUNKATU.CheckState = System.Windows.Forms.CheckState.Unchecked Then gSPFlgS = 0 Else gSPFlgS = 5
        SaveSetting("belneDexT", "OPTION", "GSPFLGS", CStr(gSPFlgS))
    End Sub

    ''' <summary>
    ''' CheckState 0 is Unchecked; Checked and Indeterminate both store 1.
    ''' </summary>
    Private Sub CheckColor_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckColor.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckColor.CheckState = 0 Then gintTEIANColor = 0 Else gintTEIANColor = 1
        SaveSetting("belneDexT", "OPTION", "OPTTEICOLOR", CStr(gintTEIANColor))
        sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' Stores 0 or 1 and always repaints.
    ''' </summary>
    Private Sub CheckDBL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckDBL.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckDBL.CheckState = 0 Then gintOPTDBLV = 0 Else gintOPTDBLV = 1
        SaveSetting("belneDexT", "OPTION", "OPTDBLV", CStr(gintOPTDBLV))
        sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' Same 0-or-5 encoding as CheckBUNKATU, saved without a repaint.
    ''' </summary>
    Private Sub CheckDGuide_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckDGuide.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckDGuide.CheckState = System.Windows.Forms.CheckState.Unchecked Then gSPFlgDG = 0 Else gSPFlgDG = 5
        SaveSetting("belneDexT", "OPTION", "GSPFLGDG", CStr(gSPFlgDG))
    End Sub

    Private Sub CheckGuide_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckGuide.CheckStateChanged
        If sFin = False Then Exit Sub
        ' The box reads "do not show guide messages", so checked stores 1.
        If CheckGuide.CheckState = 0 Then gintGuideMSG = 0 Else gintGuideMSG = 1
        SaveSetting("belneDexT", "OPTION", "GUIDEMSG", CStr(gintGuideMSG))
    End Sub

    ''' <summary>
    ''' Saved as 0 or 1 with no repaint.
    ''' </summary>
    Private Sub CheckGuideB_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckGuideB.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckGuideB.CheckState = 0 Then gintGuideMSGB = 0 Else gintGuideMSGB = 1
        SaveSetting("belneDexT", "OPTION", "GUIDEMSGB", CStr(gintGuideMSGB))
    End Sub

    ''' <summary>
    ''' Saved as 0 or 1 with no repaint.
    ''' </summary>
    Private Sub CheckIdoSel_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckIdoSel.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckIdoSel.CheckState = System.Windows.Forms.CheckState.Unchecked Then gintIdoSel = 0 Else gintIdoSel = 1
        SaveSetting("belneDexT", "OPTION", "IDOSEL", CStr(gintIdoSel))
    End Sub

    ''' <summary>
    ''' Both boxes give gintItteView, as the Itte menu does: 0 no blue frames, 2 every remembered
    ''' change (CheckItteVA), 1 only the last move (CheckItteV as well).
    ''' </summary>
    Private Sub CheckItteV_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckItteV.CheckStateChanged, CheckItteVA.CheckStateChanged
        If sFin = False Then Exit Sub
        ' Both boxes are read on every call, so the result does not depend on which one raised the
        ' event: VA checked with V unchecked gives 2, both checked gives 1, and VA unchecked gives
        ' 0 whatever V shows.
        If CheckItteVA.CheckState = 0 Then
            gintItteView = 0
        ElseIf CheckItteV.CheckState = 0 Then
            gintItteView = 2
        Else
            gintItteView = 1
        End If
        ' CheckItteV is only disabled, not cleared, so its state counts again once CheckItteVA is
        ' checked.
        CheckItteV.Enabled = (gintItteView > 0)
        SaveSetting("belneDexT", "OPTION", "ITTEVIEW", CStr(gintItteView))
        sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' Stores 0 or 1 and always repaints.
    ''' </summary>
    Private Sub CheckLCNT_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckLCNT.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckLCNT.CheckState = 0 Then gintLCNT = 0 Else gintLCNT = 1
        SaveSetting("belneDexT", "OPTION", "OPTLCNT", CStr(gintLCNT))
        sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' j starts at 0 from Dim; the repaint runs only when gintClassMASK really changes, and
    ''' CommandMASKC is usable only while the box is checked.
    ''' </summary>
    Private Sub CheckMASKC_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckMASKC.CheckStateChanged
        Dim j As Integer
        If sFin = False Then Exit Sub
        If CheckMASKC.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            If gintClassMASK <> 0 Then j = 1
            gintClassMASK = 0
            CommandMASKC.Enabled = False
        Else
            If gintClassMASK <> 1 Then j = 1
            gintClassMASK = 1
            CommandMASKC.Enabled = True
        End If
        SaveSetting("belneDexT", "OPTION", "OPTMASKC", CStr(gintClassMASK))
        If j = 1 Then sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' Same as CheckMASKC, for gintLessonMASK and CommandMASKL.
    ''' </summary>
    Private Sub CheckMASKL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckMASKL.CheckStateChanged
        Dim j As Integer
        If sFin = False Then Exit Sub
        If CheckMASKL.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            If gintLessonMASK <> 0 Then j = 1
            gintLessonMASK = 0
            CommandMASKL.Enabled = False
        Else
            If gintLessonMASK <> 1 Then j = 1
            gintLessonMASK = 1
            CommandMASKL.Enabled = True
        End If
        SaveSetting("belneDexT", "OPTION", "OPTMASKL", CStr(gintLessonMASK))
        If j = 1 Then sfrmPaintALLnMe(Me)
    End Sub

    Private Sub CheckOPTDAYS_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckOPTDAYS.CheckStateChanged
        If sFin = False Then Exit Sub
        ' The per-day switch is kept in the timetable file, so the file is marked as changed.
        If CheckOPTDAYS.CheckState = 0 Then Gint_OPT_DAYS_ONOFF = 0 Else Gint_OPT_DAYS_ONOFF = 1
        ButtonOPTDAYS.Enabled = (Gint_OPT_DAYS_ONOFF <> 0)
        gintUpdateFlg = 1
    End Sub

    ''' <summary>
    ''' Saved as 0 or 1 with no repaint.
    ''' </summary>
    Private Sub CheckRENDO_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckRENDO.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckRENDO.CheckState = 0 Then gintRENDO = 0 Else gintRENDO = 1
        SaveSetting("belneDexT", "OPTION", "RENDO", CStr(gintRENDO))
    End Sub

    ''' <summary>
    ''' Same 0-or-5 encoding as CheckBUNKATU.
    ''' </summary>
    Private Sub CheckRNULL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckRNULL.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckRNULL.CheckState = System.Windows.Forms.CheckState.Unchecked Then gSPFlg2 = 0 Else gSPFlg2 = 5
        SaveSetting("belneDexT", "OPTION", "GSPFLG2", CStr(gSPFlg2))
    End Sub

    Private Sub CheckRY_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckRY.CheckStateChanged
        If sFin = False Then Exit Sub
        ' The box reads "do not show the red and yellow frames"; the views draw them only at 0.
        If CheckRY.CheckState = 0 Then gintJOHOV = 0 Else gintJOHOV = 1
        SaveSetting("belneDexT", "OPTION", "JOHOV", CStr(gintJOHOV))
        sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' CheckSINTYOK and its two option buttons give gintSINTYOK: 0 no list while making, 1 the
    ''' class list (_Option02_1), 2 the teacher list (_Option02_0), as Redesign reads it.
    ''' </summary>
    Private Sub CheckSINTYOK_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckSINTYOK.CheckStateChanged, _Option02_0.CheckedChanged, _Option02_1.CheckedChanged
        If sFin = False Then Exit Sub
        ' If neither option button is checked, a checked box still gives 2.
        If CheckSINTYOK.CheckState = 0 Then
            gintSINTYOK = 0
        ElseIf _Option02_1.Checked Then
            gintSINTYOK = 1
        Else
            gintSINTYOK = 2
        End If
        ' The option buttons are disabled, not cleared, so the chosen list returns when the box is
        ' checked again.
        _Option02_0.Enabled = (gintSINTYOK > 0)
        _Option02_1.Enabled = (gintSINTYOK > 0)
        SaveSetting("belneDexT", "OPTION", "SINTYOK", CStr(gintSINTYOK))
    End Sub

    ''' <summary>
    ''' The sign of gintSSName is on/off (CheckSSName) and its size the Tag of the chosen option
    ''' button, so the choice survives being switched off, as Redesign reads it.
    ''' </summary>
    Private Sub CheckSSName_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckSSName.CheckStateChanged, _Option3_1.CheckedChanged, _Option3_2.CheckedChanged, _Option3_3.CheckedChanged
        If sFin = False Then Exit Sub
        ' eventSender is late bound under Option Strict Off, so Checked and Tag are read from
        ' whichever option button raised the event.
        If eventSender IsNot CheckSSName Then
            ' An option button acts only when it becomes the checked one.
            If eventSender.Checked = False Then Exit Sub
            ' Example: Tag "2" gives 2; with CheckSSName unchecked the next line makes it -2,
            ' saved as "-2".
            gintSSName = CInt(eventSender.Tag)
        End If
        ' A change of the box alone keeps the size from the last chosen button and only flips the
        ' sign.
        If CheckSSName.CheckState = 0 Then gintSSName = -Math.Abs(gintSSName) Else gintSSName = Math.Abs(gintSSName)
        _Option3_1.Enabled = (CheckSSName.CheckState <> 0)
        _Option3_2.Enabled = (CheckSSName.CheckState <> 0)
        _Option3_3.Enabled = (CheckSSName.CheckState <> 0)
        SaveSetting("belneDexT", "OPTION", "SSName", CStr(gintSSName))
        sfrmPaintALLnMe(Me)
    End Sub

    Private Sub CheckTEIANV_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckTEIANV.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckTEIANV.CheckState = 0 Then gintTEIANV = 0 Else gintTEIANV = 1
        ' The four "what to show" boxes matter only while the graphic display is on.
        _Check1_0.Enabled = (gintTEIANV = 1)
        _Check1_1.Enabled = (gintTEIANV = 1)
        _Check1_2.Enabled = (gintTEIANV = 1)
        _Check1_3.Enabled = (gintTEIANV = 1)
        SaveSetting("belneDexT", "OPTION", "TEIANV", CStr(gintTEIANV))
        sfrmPaintALLnMe(Me)
    End Sub

    ''' <summary>
    ''' Stored under the key AIRENDO with no repaint.
    ''' </summary>
    Private Sub CheckTenAll_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckTenAll.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckTenAll.CheckState = 0 Then gintAIRENDO = 0 Else gintAIRENDO = 1
        SaveSetting("belneDexT", "OPTION", "AIRENDO", CStr(gintAIRENDO))
    End Sub

    ''' <summary>
    ''' Same 0-or-5 encoding as CheckBUNKATU.
    ''' </summary>
    Private Sub CheckTNULL_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckTNULL.CheckStateChanged
        If sFin = False Then Exit Sub
        If CheckTNULL.CheckState = System.Windows.Forms.CheckState.Unchecked Then gSPFlg = 0 Else gSPFlg = 5
        SaveSetting("belneDexT", "OPTION", "GSPFLG", CStr(gSPFlg))
    End Sub

    Private Sub Checkv3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Checkv3.CheckStateChanged
        If sFin = False Then Exit Sub
        ' Saved as 0 or 1 with no repaint.
        If Checkv3.CheckState = System.Windows.Forms.CheckState.Unchecked Then gintSPv3 = 0 Else gintSPv3 = 1
        SaveSetting("belneDexT", "OPTION", "SPv3", CStr(gintSPv3))
    End Sub

    ''' <summary>
    ''' The Check1 array picks what the proposal graphics show; the Tag selects the flag:
    ''' 0 teacher (TenaVFLGT), 1 class (TenaVFLGC), 2 room (TenaVFLGR), 3 subject (TenaVFLGL).
    ''' </summary>
    Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Check1_0.CheckStateChanged, _Check1_1.CheckStateChanged, _Check1_2.CheckStateChanged, _Check1_3.CheckStateChanged
        Dim i As Integer
        If sFin = False Then Exit Sub
        ' eventSender is late bound; Unchecked (0) gives 0 and any other state gives 1.
        If eventSender.CheckState = 0 Then i = 0 Else i = 1
        ' A Tag outside 0 to 3 stores nothing, but the repaint below still runs.
        Select Case CInt(eventSender.Tag)
            Case 0
                TenaVFLGT = i
                SaveSetting("belneDexT", "OPTION", "TenaVFLGT", CStr(i))
            Case 1
                TenaVFLGC = i
                SaveSetting("belneDexT", "OPTION", "TenaVFLGC", CStr(i))
            Case 2
                TenaVFLGR = i
                SaveSetting("belneDexT", "OPTION", "TenaVFLGR", CStr(i))
            Case 3
                TenaVFLGL = i
                SaveSetting("belneDexT", "OPTION", "TenaVFLGL", CStr(i))
        End Select
        sfrmPaintALLnMe(Me)
    End Sub

End Class

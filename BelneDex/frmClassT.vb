' Shows one class's timetable as a day-by-hour grid in an MDI child window and lets the user mark
' exam periods and assign entries to them. Load and Shown size the font from the picture box, and
' every redraw goes through frmClassT_Paint, which reloads the class from lblClass and then calls
' Picture1_Paint. Picture1_Paint stores the cell pitch in pXX/pYY, and the mouse handlers divide
' by those values to find the clicked or hovered cell, so no hit-testing works before the first
' paint. MouseDown only arms DwnFlg; the edit itself runs on MouseUp, which changes the shared
' global tables and then repaints all open forms.
Option Strict Off
Option Explicit On
Public Class frmClassT
    ''' <summary>
    ''' Index of the class being shown, reloaded from lblClass on every frmClassT_Paint; values of 0
    ''' or above gintClass make that method close the form.
    ''' </summary>
    Private cNO As Integer
    Private SNo As Integer
    Private Iflg As Integer
    ''' <summary>
    ''' Font size for cell text, recomputed from the picture box size whenever the window is shown
    ''' or resized.
    ''' </summary>
    Private fonSZ As Single
    ''' <summary>
    ''' Height of the first text line in a cell; the second line is drawn this far down, plus 5% of
    ''' the row height.
    ''' </summary>
    Private fonSZW As Single
    ''' <summary>
    ''' Tens digit of the class's iLock, set in frmClassT_Paint; together with JyuFLG it decides
    ''' whether MouseUp may edit.
    ''' </summary>
    Private Lockflg As Integer
    ''' <summary>
    ''' Set by MouseDown and cleared by MouseUp, so a release only edits when the press also started
    ''' on Picture1.
    ''' </summary>
    Private DwnFlg As Integer
    Private JyuFLG As Integer
    ''' <summary>
    ''' Drawn cell width and height, which are 98% of the pitch held in pXX/pYY.
    ''' </summary>
    Private pX, pY As Single
    ''' <summary>
    ''' Column pitch (client width / gintDay); it stays 0 until the first paint, and MouseMove
    ''' checks for that before dividing.
    ''' </summary>
    Private pXX As Single
    Private pYY As Single
    Private optGflg As Integer
    ''' <summary>
    ''' Stays False until Load has finished, so Resize events raised during construction do not save
    ''' sizes or repaint.
    ''' </summary>
    Dim sFin As Boolean = False

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
        ' The form attaches itself to the single MDI parent and makes sure that parent is visible
        ' before the child appears.
        Me.MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()
    End Sub

    Private Sub Combo1_KeyPress(ByRef KeyAscii As Integer)
        ' KeyAscii is ByRef, so setting it to 0 consumes Enter (13) and Escape (27); both keys are
        ' then handled as if the combo lost focus.
        If KeyAscii = 13 Then
            KeyAscii = 0
            Call Combo1_LostFocus()
        ElseIf KeyAscii = 27 Then
            KeyAscii = 0
            Call Combo1_LostFocus()
        End If
    End Sub

    Private Sub Combo1_LostFocus()

    End Sub

    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click
        On Error Resume Next
        Me.Close()
    End Sub

    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click
        Dim ii As Integer
        Dim frm As Object
        ' The lock value of the class being left is copied onto the next class, so the lock state
        ' follows the user while paging.
        ii = Class_Renamed(cNO).iLock
        cNO = cNO + 1
        Class_Renamed(cNO).iLock = ii
        ' If another frmClassT already shows the target class, that window is restored and brought
        ' forward and this one closes, so no class is open twice.
        For Each frm In mdi2020.Instance.MdiChildren
            If "frmClassT" = frm.Name Then
                If Val(frm.lblClass.Text) = cNO Then
                    frm.Show
                    frm.WindowState = 0
                    frm.BringToFront
                    Me.Close
                    Return '中止
                End If
            End If
        Next frm
        ' The new index goes through the label because frmClassT_Paint reads cNO back from it; an
        ' index past gintClass makes that paint close the form.
        lblClass.Text = CStr(cNO)
        frmClassT_Paint(Me)
    End Sub

    Private Sub Command5_Click(eventSender As Object, eventArgs As EventArgs) Handles Command5.Click
        Dim ii As Integer
        Dim frm As Object
        ii = Class_Renamed(cNO).iLock
        cNO = cNO - 1
        ' Going back from class 1 wraps around to the last class, gintClass.
        If cNO <= 0 Then
            cNO = gintClass
        End If
        On Error Resume Next
        Class_Renamed(cNO).iLock = ii
        For Each frm In mdi2020.Instance.MdiChildren
            If "frmClassT" = frm.Name Then
                If Val(frm.lblClass.Text) = cNO Then
                    frm.Show
                    frm.WindowState = 0
                    frm.BringToFront
                    Me.Close
                    Return '中止
                End If
            End If
        Next frm
        lblClass.Text = CStr(cNO)
        frmClassT_Paint(Me)
    End Sub

    Public Sub frmClassT_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles MyBase.DoubleClick
        ' The form closes itself when the label no longer holds a valid class index.
        cNO = Val(lblClass.Text)
        If cNO = 0 Or cNO > gintClass Then Me.Close()
    End Sub

    Private Sub frmClassT_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        Me.Enabled = True
        ' Marks the shared data as changed.
        gintUpdateFlg = 1
        cNO = gintCNO
        Iflg = 0
        lblClass.Text = CStr(cNO)
        If gintCColorFlg > 0 Then
            _txtName_0.ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(cNO).lngColor)
        Else
            _txtName_0.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
        End If
        _txtName_0.Text = Trim(Class_Renamed(cNO).strName)
        ' Stored sizes are kept at 15 units per pixel, so a minimum of 3980 × 2720 gives a window
        ' of about 265 × 181 pixels.
        If ViewSYPic < 2720 Then ViewSYPic = 2720
        Me.Height = 0.06666666666666667 * ViewSYPic
        If ViewSXPic < 3980 Then ViewSXPic = 3980
        Me.Width = 0.06666666666666667 * ViewSXPic
        Me.Text = "試験時間割の詳細（" + Trim(Class_Renamed(cNO).strName) & ")"

        ' The font size is limited by width and by height. For example, width 600 and 5 days give
        ' 600*15/20/4.2/5/1.1 ≈ 19.5. Height 400 and 6 hours give a limit of (6000-40)/20/2.5/6 ≈
        ' 19.9, which is higher, so 19.5 is kept.
        fonSZ = (15 * Picture1.Width / 20) / 4.2 / gintDay / 1.1!
        ' The comparison uses the height limit without the 1.1 divisor, but when that limit wins
        ' it is also divided by 1.1.
        If fonSZ > (15 * Picture1.Height - 40) / 20 / 2.5 / gintHour Then fonSZ = (15 * Picture1.Height - 40) / 20 / 2.5 / gintHour / 1.1!
        fonSZW = fonSZ * 1.333!


        ' The two swatch boxes are filled with the palette colours chosen by their Tag values.
        Call Picture2_Paint(_Picture2_0)
        Call Picture2_Paint(_Picture2_1)
        sFin = True
    End Sub

    Sub frmClassT_Paint(eventSender As Object)
        On Error Resume Next
        ' cNO is reloaded from the label on each call, so paging, double-click and external
        ' repaints all use the label as the single source.
        cNO = Val(lblClass.Text)
        '中止
        If cNO = 0 Or cNO > gintClass Then
            Me.Close
            Return
        End If
        If gintCColorFlg > 0 Then
            _txtName_0.ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(cNO).lngColor)
        Else
            _txtName_0.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
        End If
        _txtName_0.Text = Trim(Class_Renamed(cNO).strName)
        ' iLock holds two flags as decimal digits. For example, 10 gives Lockflg=1 and JyuFLG=0,
        ' which blocks edits in MouseUp, while 11 gives 1 and 1, which allows them.
        Lockflg = Int(Class_Renamed(cNO).iLock / 10)
        JyuFLG = Class_Renamed(cNO).iLock Mod 10

        Me.Text = "試験時間割の詳細（" + Trim(Class_Renamed(cNO).strName) & ")"
        Picture1_Paint(Picture1)
        ' Error trapping is switched off again so errors in later code are not silently ignored.
        On Error GoTo 0
    End Sub

    Private Sub frmClassT_Resize(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Resize
        If sFin = False Then Return
        ' Size is stored only in the normal window state, so maximised dimensions never overwrite
        ' the saved ones; minimised or disabled windows skip the whole update.
        If Me.WindowState = FormWindowState.Minimized Or Me.Enabled = False Then Return
        If Me.WindowState = FormWindowState.Normal Then
            ' Pixels are stored multiplied by 15, the inverse of the 1/15 scale that Load applies.
            ViewSXPic = 15 * Me.Width
            SaveSetting("belneDexT", "SIZE", "ViewSXPic", CStr(ViewSXPic))
            ViewSYPic = 15 * Me.Height
            SaveSetting("belneDexT", "SIZE", "ViewSYPic", CStr(ViewSYPic))
        End If
        fonSZ = (15 * Picture1.Width / 20) / 4.2 / gintDay / 1.1!
        If fonSZ > (15 * Picture1.Height - 40) / 20 / 2.5 / gintHour Then fonSZ = (15 * Picture1.Height - 40) / 20 / 2.5 / gintHour / 1.1!
        fonSZW = fonSZ * 1.333!
        Call frmClassT_Paint(Me)
    End Sub

    Private Sub Picture1_MouseDown(eventSender As Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseDown
        Dim Shift As Integer = Math.Abs(CInt((Windows.Forms.Control.ModifierKeys And Windows.Forms.Keys.Shift) = Windows.Forms.Keys.Shift))
        ' MouseButtons.Left is &H100000 and Right is &H200000, so this integer division gives 1
        ' for left and 2 for right.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y


        DwnFlg = 1
    End Sub

    Private Sub Picture1_MouseMove(eventSender As Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseMove
        ' The Static flag blocks re-entry while Application.DoEvents below lets further move
        ' events run.
        Static ke As Boolean

        Dim Shift As Integer = Math.Abs(CInt((Windows.Forms.Control.ModifierKeys And Windows.Forms.Keys.Shift) = Windows.Forms.Keys.Shift))
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        ' Before the first Picture1_Paint, pXX and pYY are 0 and no cell can be computed.
        If ke = True Or pXX = 0 Or pYY = 0 Then Return

        ke = True

        Dim KND As Integer
        Dim jN As Integer
        Dim YY As Integer
        Dim XX As Integer
        Dim DD As Integer
        Dim JCNO As Integer
        Dim JJ As Integer
        Dim WYHS As String
        Dim HH As Integer
        Dim LL As Integer

        ' Maps the pointer to a 1-based cell. For example, with pXX=100, X=250 gives day 3;
        ' positions past the last column give a day above gintDay and leave early.
        DD = Int(X / pXX) + 1
        If DD <= 0 Then DD = 1
        HH = Int(Y / pYY) + 1
        If HH <= 0 Then HH = 1
        JCNO = cNO
        If DD > gintDay Or HH > gintHour Or DD <= 0 Or HH <= 0 Then
            ke = False : Return '中止
        End If

        '履修科目数
        If JCNO > gintClass Then
            ToolTip1.SetToolTip(Picture1, "")
            Application.DoEvents
            ke = False : Return '中止
        End If
        '2020.7.22追加↓（以降3行）
        If InClass2020(JCNO).DDHH(DD)(HH).intNum(0) > 1 Then
            WYHS = "、ほか" + CStr(InClass2020(JCNO).DDHH(DD)(HH).intNum(0) - 1)
        Else
            WYHS = ""
        End If

        '一般
        If InClass2020(JCNO).DDHH(DD)(HH).intHOPT(1) = 0 Then
            ToolTip1.SetToolTip(Picture1, "")
        ElseIf InClass2020(JCNO).DDHH(DD)(HH).intHOPT(1) < 29 Then
            YY = InClass2020(JCNO).DDHH(DD)(HH).intNum(1)
            JCNO = JUGYO(YY).CRLT(0).intC
            XX = JUGYO(YY).CRLT(0).intR
            jN = JUGYO(YY).CRLT(0).intL
            JJ = JUGYO(YY).CRLT(0).intT
            KND = 0
            ToolTip1.SetToolTip(Picture1, "先生:" + Trim(Teach(JJ).strName) + "、科目:" + Trim(Lesson(jN).strName) + "、教室:" + Trim(Room(XX).strName) + "" & WYHS)
        Else
            KND = InClass2020(JCNO).DDHH(DD)(HH).intNum(1)
            ' Row 1 of the group is the default. The loop then looks for the row whose jFlg has
            ' "○" at position intKnum(1) and whose class is this one; when no row matches, the row
            ' 1 values stay.
            XX = Sentaku(KND).CRLT(1).intR
            jN = Sentaku(KND).CRLT(1).intL
            JJ = Sentaku(KND).CRLT(1).intT
            YY = 0
            For LL = 1 To Sentaku(KND).intCRLTMAX
                If Mid$(Sentaku(KND).CRLT(LL).jFlg, InClass2020(JCNO).DDHH(DD)(HH).intKnum(1), 1) = "○" And JCNO = Sentaku(KND).CRLT(LL).intC Then
                    JCNO = Sentaku(KND).CRLT(LL).intC
                    XX = Sentaku(KND).CRLT(LL).intR
                    jN = Sentaku(KND).CRLT(LL).intL
                    JJ = Sentaku(KND).CRLT(LL).intT
                    Exit For
                End If
            Next
            ToolTip1.SetToolTip(Picture1, "先生:" + Trim(Teach(JJ).strName) + "、科目:" + Trim(Sentaku(KND).strName) + "(" + Trim(Lesson(jN).strName) + ")" + "、教室:" + Trim(Room(XX).strName) + "" & WYHS)
        End If

        Application.DoEvents
        ke = False
    End Sub

    Private Sub Picture1_MouseUp(eventSender As Object, eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        Dim Shift As Integer = Math.Abs(CInt((Windows.Forms.Control.ModifierKeys And Windows.Forms.Keys.Shift) = Windows.Forms.Keys.Shift))
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim SBC As Integer
        Dim YY As Integer
        Dim DD As Integer
        Dim HH As Integer
        Dim JCNO As Integer
        Dim WKC As Integer

        ' Edits are refused only when the tens digit of iLock is 1 and the units digit is 0.
        If Lockflg = 1 And JyuFLG = 0 Then
            Return
        End If
        If DwnFlg = 0 Then
            Return
        End If
        DwnFlg = 0
        On Error GoTo 0

        gintSansyo = 0
        ' Uses the pitch saved by the last Picture1_Paint; releases outside the grid do nothing,
        ' but they have already cleared DwnFlg.
        DD = Int(X / pXX) + 1
        HH = Int(Y / pYY) + 1
        If DD > gintDay Or HH > gintHour Or DD <= 0 Or HH <= 0 Then
            Return
        End If

        ' Every accepted click counts as one operation, even if a message box then cancels it.
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1

        ' Called with the class before anything is changed, so it sees the state from before this
        ' edit.
        sItteC(cNO)

        '履修科目数
        '一般
        If Button = &H2 Then
            If Class_Renamed(cNO).iOPT.iNM(DD, HH) <> 0 Then
                Class_Renamed(cNO).iOPT.iNM(DD, HH) = 0
            Else
                Class_Renamed(cNO).iOPT.iNM(DD, HH) = 1
            End If
            ' Searches the 19 tNen groups for the one whose CC is this class; when none matches,
            ' the loop leaves YY at 20.
            For YY = 1 To 19
                If tNen(YY).CC = cNO Then Exit For
            Next YY
            ' Iflg is set to 0 in Load and not changed on this form, so the warning appears each
            ' time the class has no group.
            If YY = 20 And Iflg = 0 Then
                MsgBox("この時間割は設定されているデータが不十分です。この時間割を元にして" + "試験監督の時間割を作成すると、適切な試験時間割とならない可能性があります。", MsgBoxStyle.Exclamation, "時間割のデータが試験時間割作成には不適切です")
            End If
            SBC = tNen(YY).iCC(0)
            ' iCC(0) holds how many class indexes follow in iCC(1..).
            For WKC = 1 To SBC
                Class_Renamed(tNen(YY).iCC(WKC)).iOPT.iNM(DD, HH) = Class_Renamed(cNO).iOPT.iNM(DD, HH)
            Next WKC

            Picture1_Paint(Picture1)
            Call sfrmPaintALL()
            Me.BringToFront
        Else
            ' Left click is only accepted on exam periods; a period marked 0 has to be switched
            ' with a right click first.
            If Class_Renamed(cNO).iOPT.iNM(DD, HH) = 0 Then
                MsgBox("この時間は試験を行わない時間です。右クリックで試験時間に変更してから設定してください。", MsgBoxStyle.Information + MsgBoxStyle.ApplicationModal, "登録できません")

            Else
                ' An empty cell gets a new Sentaku entry. sItteS receives the index the entry is
                ' about to get, before the counter is raised.
                If InClass2020(cNO).DDHH(DD)(HH).intNum(0) = 0 Then

                    Call sItteS(gintSJyugyo + 1)
                    gintSJyugyo = gintSJyugyo + 1
                    ' The array is resized to one past the new last index, so one spare slot
                    ' always stays beyond gintSJyugyo.
                    ReDim Preserve Sentaku(gintSJyugyo + 1)
                    Sentaku(0).strName = ""
                    Sentaku(0).strName1 = ""
                    Sentaku(0).strName2 = ""
                    Sentaku(gintSJyugyo) = New TblAllJYUGYO(True)
                    Sentaku(gintSJyugyo).intNum = gintSJyugyo
                    ' The new entry takes a copy of the base period mask gintKihon.
                    Sentaku(gintSJyugyo).iOPT = gintKihon.iNM.Clone()
                    Sentaku(gintSJyugyo).strName = ""
                    Sentaku(gintSJyugyo).strName1 = ""
                    Sentaku(gintSJyugyo).strName2 = ""

                    Sentaku(gintSJyugyo).JName(0) = "待機"
                    Sentaku(gintSJyugyo).JName(1) = "待機"
                    Sentaku(gintSJyugyo).JName1(0) = "待機"
                    Sentaku(gintSJyugyo).JName1(1) = "待機"
                    Sentaku(gintSJyugyo).JName2(0) = "待機"
                    Sentaku(gintSJyugyo).JName2(1) = "待機"

                    Sentaku(gintSJyugyo).numMAX = 1
                    '*一般知的
                    Sentaku(gintSJyugyo).intCRLTMAX = 1
                    ' Rows 0 and 1 are both marked "○" at position 1. Row 1 is tied to this class
                    ' and cell (DD, HH) with category 40, which the paint code draws with colour
                    ' index 4.
                    Mid$(Sentaku(gintSJyugyo).CRLT(0).jFlg, 1, 1) = "○"

                    Sentaku(gintSJyugyo).intHOPT(0) = 40
                    Sentaku(gintSJyugyo).intJnum(0) = 1 ''1からCNOの時間割数
                    Sentaku(gintSJyugyo).intKnum(0) = 1 ''1からCNOの科目等の時間割数
                    Sentaku(gintSJyugyo).intDnum(0) = DD
                    Sentaku(gintSJyugyo).intHnum(0) = HH
                    Mid$(Sentaku(gintSJyugyo).CRLT(1).jFlg, 1, 1) = "○"

                    Sentaku(gintSJyugyo).intHOPT(1) = 40
                    Sentaku(gintSJyugyo).intJnum(1) = 1 ''1からCNOの時間割数
                    Sentaku(gintSJyugyo).intKnum(1) = 1 ''1からCNOの科目等の時間割数
                    Sentaku(gintSJyugyo).intDnum(1) = DD
                    Sentaku(gintSJyugyo).intHnum(1) = HH
                    Sentaku(gintSJyugyo).CRLT(1).intC = cNO
                    ' The room and name are taken from this class's tNen group; without a group
                    ' they stay unset, apart from the empty names assigned above.
                    For YY = 1 To 19
                        If tNen(YY).CC = cNO Then
                            Sentaku(gintSJyugyo).CRLT(1).intR = tNen(YY).RR
                            Sentaku(gintSJyugyo).strName = tNen(YY).sNEN
                            Sentaku(gintSJyugyo).strName1 = ""
                            Sentaku(gintSJyugyo).strName2 = ""
                            Exit For
                        End If
                    Next YY
                    ' The selection-group form is shown and pointed at the new entry before the
                    ' modal dialog opens, so that dialog can work with it.
                    If frmSJyugyo.Instance.Visible = False Then
                        frmSJyugyo.Instance.Show
                        Application.DoEvents
                    End If
                    Call frmSJyugyo.Instance.SentakuCHG2()
                    frmSJyugyo.Instance.ComboS.SelectedIndex = gintSJyugyo
                    Call frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)

                    gstrSNAME = Trim(Sentaku(gintSJyugyo).strName)
                    gstrSNAME1 = Trim(Sentaku(gintSJyugyo).strName1)
                    gstrSNAME2 = Trim(Sentaku(gintSJyugyo).strName2)
                    gintSTANI = 1
                    gintSNameSS = gintSJyugyo
                    ' gintSNameSFlg tells the dialog whether the entry is new (0) or existing (1);
                    ' the other globals pass it the name, the unit count and the index.
                    gintSNameSFlg = 0
                    frmTSLessonSEL.Instance.ShowDialog(mdi2020.Instance)
                    ' ShowDialog is modal, so this commit runs only after the user closes the
                    ' selection dialog.
                    sJSetKakutei2(gintSJyugyo, 1, 1, DD, HH)
                Else   '4.11まで
                    ' An occupied cell reuses the entry stored in intNum(1) and sets gintSansyo to
                    ' it; gintSansyo was reset to 0 at the start of this handler.
                    SNo = InClass2020(cNO).DDHH(DD)(HH).intNum(1)
                    sItteS(SNo)

                    gintSansyo = SNo
                    For YY = 1 To 19
                        If tNen(YY).CC = cNO Then
                            ' The entry is renamed after the class's tNen group before the dialog
                            ' opens.
                            Sentaku(SNo).strName = tNen(YY).sNEN
                            Sentaku(SNo).strName1 = ""
                            Sentaku(SNo).strName2 = ""
                            Exit For
                        End If
                    Next YY
                    gstrSNAME = Trim(Sentaku(SNo).strName)
                    gstrSNAME1 = Trim(Sentaku(SNo).strName1)
                    gstrSNAME2 = Trim(Sentaku(SNo).strName2)
                    gintSTANI = Sentaku(SNo).numMAX
                    gintSNameSS = SNo
                    gintSNameSFlg = 1
                    If frmSJyugyo.Instance.Visible = False Then
                        frmSJyugyo.Instance.Show
                        Application.DoEvents
                    End If
                    frmTSLessonSEL.Instance.ShowDialog(mdi2020.Instance)
                    ' After the dialog, the entry is prepared with S_PrepareForAI and then
                    ' committed to the cell.
                    Sentaku(SNo).S_PrepareForAI()
                    sJSetKakutei2(SNo, 1, 1, DD, HH)
                End If
                JCNO = cNO

                If gClassAFLG = 1 Then
                End If
                ' After either path, the global tables are rebuilt and every open timetable form
                ' is repainted, which includes this one.
                Call sJSSETALL(True)
                Call sfrmPaintALL()
                Me.BringToFront
            End If
        End If
    End Sub

    Sub Picture1_Paint(eventSender As Object)
        Dim DD, HH, RR, tHHH, tDDD, hHH As Integer
        Dim SNo As Integer
        Dim sFOnt As Object
        Dim WB, HB As Single
        Dim strWB, strHB As Single
        Dim HKG As Single = 2.0!

        Dim STRin As String
        '2020.12.12
        Dim pOPT3 As TENAOSI.tblTEIAN
        Dim pHyouka As tblHYOUKA

        With Me
            ' The pitch is client size divided by days or hours, and cells are drawn at 98% of it.
            ' For example, width 500 with 5 days gives pXX=100 and pX=98, and day 2 is drawn from
            ' 101 to 199.
            pX = (Picture1.ClientRectangle.Width / gintDay) * 0.98
            pXX = (Picture1.ClientRectangle.Width / gintDay)
            pY = (Picture1.ClientRectangle.Height / gintHour) * 0.98
            pYY = (Picture1.ClientRectangle.Height / gintHour)
        End With
        Call ClsP(Picture1)
        Dim gg As Graphics = Graphics.FromImage(Picture1.Image)
        gg.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        ' The size computed in Load, Shown or Resize is applied once for the whole grid.
        Picture1.Font = CFontSize(Picture1.Font, fonSZ)

        For DD = 1 To gintDay
            WB = pXX * (DD - 1) + (pXX * 0.01)
            For HH = 1 To gintHour
                HB = pYY * (HH - 1) + (pYY * 0.01)
                ' The default colour index is the period mask value; the Select below replaces it
                ' for assigned categories, and hHH records the category family (1 for 10–23, 2 for
                ' 30–43, otherwise 0).
                tHHH = Class_Renamed(cNO).iOPT.iNM(DD, HH)
                hHH = 0
                Select Case InClass2020(cNO).DDHH(DD)(HH).intHOPT(1)
                    Case 0, 1, 2, 3
                    Case 10 '"合同授業
                        tHHH = 2
                        hHH = 1
                    Case 11, 12, 13 '"合同教室１～３
                        tHHH = 58
                        hHH = 1
                    Case 20 '0"普通
                        tHHH = 6
                        hHH = 1
                    Case 21, 22, 23 '2～4"特活３種
                        tHHH = 62
                        hHH = 1
                    Case 30 '0"普通
                        tHHH = 3
                        hHH = 2
                    Case 31, 32, 33 '2～4"特活３種
                        tHHH = 59
                        hHH = 2
                    Case 40 'ここは操作していない'//日直等
                        tHHH = 4
                        hHH = 2
                    Case 41, 42, 43
                        tHHH = 60
                        hHH = 2
                    Case 90, 91
                        tHHH = 41
                    Case 99
                        tHHH = 49
                End Select
                pOPT3.intDDD = DD
                pOPT3.intDHH = HH
                pOPT3.intJnum = InClass2020(cNO).DDHH(DD)(HH).intJnum(1)
                pOPT3.intKnum = InClass2020(cNO).DDHH(DD)(HH).intKnum(1)
                pOPT3.intNum = InClass2020(cNO).DDHH(DD)(HH).intNum(1)
                pOPT3.intLEN = 1
                ' The evaluation result is written into pHyouka, and its StatFLG picks the warning
                ' outline further down.
                If InClass2020(cNO).DDHH(DD)(HH).intHOPT(1) < 29 Then '一般
                    pOPT3.intSJ = 1
                    sFOnt = AIgogo.fWatchJ(pOPT3, pHyouka)
                Else
                    pOPT3.intSJ = 2
                    sFOnt = AIgogo.fWatchS(pOPT3, pHyouka)
                End If
                Call PRcaMaker(ClsO(tHHH), gg, WB, HB, pX, pY)
                ' Red marks show masked cells: a diagonal for the global mask, when gintMASK(0,0)
                ' is non-zero, the opposite diagonal for teacher conflicts, and a horizontal
                ' midline for class or lesson masks.
                If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(DD, HH) > 0 Then
                    Call POLNMaker(gg, WB, HB, WB + pX, HB + pY, RGB(255, 0, 0), HKG)
                End If
                '2020.6.21

                If fTeachMASKCheck(InClass2020(cNO).DDHH(DD)(HH).intNum(1), InClass2020(cNO).DDHH(DD)(HH).intHOPT(1), InClass2020(cNO).DDHH(DD)(HH).intKnum(1)) <> 0 Then
                    Call POLNMaker(gg, WB + pX, HB, WB, HB + pY, RGB(255, 0, 0), HKG)
                End If
                If (gintClassMASK > 0 And Class_Renamed(cNO).optMASK > 0) Or (fClassMASKCheck(InClass2020(cNO).DDHH(DD)(HH).intNum(1), InClass2020(cNO).DDHH(DD)(HH).intHOPT(1), InClass2020(cNO).DDHH(DD)(HH).intKnum(1)) <> 0) Then
                    Call POLNMaker(gg, WB + pX, HB + pY / 2, WB, HB + pY / 2, RGB(255, 0, 0), HKG)
                End If
                If gintLessonMASK > 0 And fLessonMASKCheck(InClass2020(cNO).DDHH(DD)(HH).intNum(1), InClass2020(cNO).DDHH(DD)(HH).intHOPT(1), InClass2020(cNO).DDHH(DD)(HH).intKnum(1)) <> 0 Then
                    Call POLNMaker(gg, WB + pX, HB + pY / 2, WB, HB + pY / 2, RGB(255, 0, 0), HKG)
                End If

                '2020.8.8
                RR = InClass2020(cNO).DDHH(DD)(HH).intNum(1)
                ' When gintItteView is on and this check returns a positive value, the cell is
                ' outlined in blue.
                tDDD = sItteModosiTZN(hHH, RR, 0, DD, HH, 0, 0)
                If gintItteView > 0 And tDDD > 0 Then
                    Call PRLNMaker(gg, WB, HB, WB + pX, HB + pY, RGB(0, 0, 255), HKG)
                End If
                ' When gintJOHOV is 0, status 4–6 draws a yellow outline and status 7–9 a red one.
                If gintJOHOV = 0 Then
                    Select Case pHyouka.StatFLG
                        Case 4 To 6
                            Call PRLNMaker(gg, WB, HB, WB + pX, HB + pY, RGB(255, 240, 0), HKG)
                        Case 7 To 9
                            Call PRLNMaker(gg, WB, HB, WB + pX, HB + pY, RGB(255, 10, 0), HKG)
                    End Select
                End If
                '2020.8.18ここまで
                If InClass2020(cNO).DDHH(DD)(HH).intHOPT(1) > 29 Then
                    SNo = InClass2020(cNO).DDHH(DD)(HH).intNum(1)
                    If gintSColorFlg = 0 Then
                        Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    Else
                        Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(Sentaku(SNo).lngColor)
                    End If
                    STRin = Trim(Sentaku(SNo).strName)
                    strWB = (pXX * (DD - 1))
                    strHB = (pYY * (HH - 1)) + (pYY * 0.04)
                    Using br As New SolidBrush(Picture1.ForeColor), sf As New StringFormat(StringFormatFlags.NoClip)
                        gg.DrawString(STRin, Picture1.Font, br, New RectangleF(strWB, strHB, pX * 1.3!, fonSZW), sf)
                    End Using

                    strWB = (pXX * (DD - 1))
                    strHB = (pYY * (HH - 1)) + (fonSZW) + (pYY * 0.05)
                    Call picPrnSentakuT(Picture1, SNo, InClass2020(cNO).DDHH(DD)(HH).intJnum(1), 1, cNO, InClass2020(cNO).DDHH(DD)(HH).intKnum(1), strWB, strHB, gg)
                Else
                    ' For a general lesson, the first line shows the subject and the second line
                    ' the teacher, each in black unless its colour flag is set.
                    SNo = InClass2020(cNO).DDHH(DD)(HH).intNum(1)

                    strWB = (pXX * (DD - 1))
                    strHB = (pYY * (HH - 1)) + (pYY * 0.04)
                    STRin = Trim(Lesson(JUGYO(SNo).CRLT(0).intL).strName)

                    If gintLColorFlg = 0 Then
                        Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    Else
                        Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(JUGYO(SNo).CRLT(0).intL).lngColor)
                    End If
                    PSTRMaker(strWB, strHB, Picture1.Font, Picture1.ForeColor, gg, STRin)

                    strWB = (pXX * (DD - 1))
                    strHB = (pYY * (HH - 1)) + (fonSZW) + (pYY * 0.05)
                    STRin = Trim(Teach(JUGYO(SNo).CRLT(0).intT).strName)

                    If gintTColorFlg = 0 Then
                        Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    Else
                        Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(JUGYO(SNo).CRLT(0).intT).lngColor)
                    End If
                    PSTRMaker(strWB, strHB, Picture1.Font, Picture1.ForeColor, gg, STRin)
                End If
                ' The colour is reset to black so the count badge and the next cell start from the
                ' default colour.
                Picture1.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                ' Cells holding more than one entry get the count at 60% size near the
                ' bottom-right corner, right-aligned in two characters, so 3 is drawn as " 3". The
                ' original size is then restored for the next cell.
                If InClass2020(cNO).DDHH(DD)(HH).intNum(0) > 1 Then
                    sFOnt = Picture1.Font.SizeInPoints
                    strWB = (pXX * (DD)) - (pXX * 0.2!)
                    strHB = (pYY * (HH)) - (pYY * 0.25!)
                    Picture1.Font = NFontSize(Picture1.Font, sFOnt * 0.6)
                    PSTRMaker(strWB, strHB, Picture1.Font, Picture1.ForeColor, gg, Microsoft.VisualBasic.Right("  " & InClass2020(cNO).DDHH(DD)(HH).intNum(0), 2))
                    Picture1.Font = NFontSize(Picture1.Font, sFOnt)
                End If
            Next HH
        Next DD
        gg.Dispose()
    End Sub

    Private Sub Picture2_Paint(eventSender As Object)
        Dim TFG As Integer
        ' The Tag holds the palette index whose colour fills the whole box.
        TFG = eventSender.Tag
        Call ClsP(eventSender)
        Dim gg As Graphics = Graphics.FromImage(eventSender.Image)

        Call PRcaMaker(ClsO(TFG), gg, 0, 0, eventSender.ClientRectangle.Width, eventSender.ClientRectangle.Height)
        gg.Dispose()
    End Sub


    Private Sub frmClassT_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The font is sized again here because Picture1 has its final layout size only once the
        ' form is shown; the grid is then drawn for the first time.
        fonSZ = (15 * Picture1.Width / 20) / 4.2 / gintDay / 1.1!
        If fonSZ > (15 * Picture1.Height - 40) / 20 / 2.5 / gintHour Then fonSZ = (15 * Picture1.Height - 40) / 20 / 2.5 / gintHour / 1.1!
        fonSZW = fonSZ * 1.333!
        Call frmClassT_Paint(Me)
    End Sub
End Class

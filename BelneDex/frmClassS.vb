Option Strict Off
Option Explicit On
''' <summary>
''' Detail window of one class: names, colour and the class timetable. The class number is kept in
''' the hidden lblClass label; other windows find an open window for a class by reading it and
''' repaint it through frmClassS_Paint after changing it. The units digit of iLock picks the view:
''' 0 sets the periods the class cannot use (禁制), 1 shows the placed lessons.
''' </summary>
Partial Public Class frmClassS
    Inherits System.Windows.Forms.Form

    Private cNO As Integer
    Private fonSZ As Single
    Private JyuFLG As Integer
    Private DwnFlg As Integer
    ''' <summary>
    ''' Cell pitch of the timetable, the same ClassPicture1_Paint draws with; 0 until painted.
    ''' </summary>
    Private pXX As Single
    Private pYY As Single
    ''' <summary>
    ''' False while the controls are being filled, so Resize and the name boxes do not react.
    ''' </summary>
    Private sFin As Boolean = False

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
        Me.MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()
    End Sub

    Private Sub frmClassS_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' Every opener sets gintCNO before Show.
        cNO = gintCNO
        lblClass.Text = CStr(cNO)
        ' The detail windows share one stored size, 15 units per pixel (as frmClassT).
        If ViewSYPic < 2720 Then ViewSYPic = 2720
        Me.Height = ViewSYPic / 15
        If ViewSXPic < 3980 Then ViewSXPic = 3980
        Me.Width = ViewSXPic / 15
        If MESfrmClassS = 0 Then
            gstrGuideMES(1) = "クラスの名称や略称、カラーを編集し、クラスに授業を置けない時限（禁制）を設定します。" & vbCr & vbCr & "時間割の時限をクリックすると禁制のon/offが切り替わります。" & vbCr & vbCr & "[手直しへ]ボタンで配置済みの授業を表示します"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmClassS = 1
        End If
    End Sub

    Private Sub frmClassS_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        frmClassS_Paint(Me)
    End Sub

    ''' <summary>
    ''' Not a Paint event handler: it reloads every control from Class_Renamed(lblClass) and
    ''' redraws the timetable. A class number of 0 or past gintClass closes the window.
    ''' </summary>
    Public Sub frmClassS_Paint(ByVal eventSender As Object)
        cNO = Val(lblClass.Text)
        If cNO = 0 Or cNO > gintClass Then
            Me.Close()
            Exit Sub
        End If
        sFin = False
        Try
            If gintCColorFlg > 0 Then
                _txtName_0.ForeColor = ColorTranslator.FromOle(Class_Renamed(cNO).lngColor)
                _txtName_1.ForeColor = _txtName_0.ForeColor
                _txtName_2.ForeColor = _txtName_0.ForeColor
                Command7.Enabled = True
                ' A colour of 0 counts as none and shows the button-face colour.
                If Class_Renamed(cNO).lngColor = 0 Then
                    Picture3.BackColor = SystemColors.Control
                Else
                    Picture3.BackColor = ColorTranslator.FromOle(Class_Renamed(cNO).lngColor)
                End If
            Else
                _txtName_0.ForeColor = ColorTranslator.FromOle(0)
                _txtName_1.ForeColor = _txtName_0.ForeColor
                _txtName_2.ForeColor = _txtName_0.ForeColor
                Command7.Enabled = False
                Picture3.BackColor = SystemColors.Control
            End If
            _txtName_0.Text = Trim(Class_Renamed(cNO).strName)
            _txtName_1.Text = Trim(Class_Renamed(cNO).strName1)
            _txtName_2.Text = Trim(Class_Renamed(cNO).strName2)

            JyuFLG = Class_Renamed(cNO).iLock Mod 10
            ' Placed lessons can only be shown when lessons exist.
            Command2.Enabled = (gintJyugyo > 0 Or gintSJyugyo > 0)
            If JyuFLG = 1 Then
                Command2.Text = "設定へ"
            Else
                Command2.Text = "手直しへ"
            End If

            SetTitle()

            Picture1_Paint()
            PictY_Paint(PicY)
            PictJ_Paint(PicJ)
        Catch ex As Exception
        End Try
        sFin = True
    End Sub

    Private Sub SetTitle()
        ' The fourth count of fCJcheck is the class's total hours, as frmClassJS shows it.
        Dim jCnt, sCnt, hCnt, c0 As Integer
        fCJcheck(cNO, jCnt, sCnt, hCnt, c0)
        Me.Text = "クラスの詳細（" & Trim(Class_Renamed(cNO).strName) & " " & hCnt & "h)"
    End Sub

    Private Sub Picture1_Paint()
        If Picture1.ClientSize.Width <= 0 Or Picture1.ClientSize.Height <= 0 Then Exit Sub
        pXX = Picture1.ClientSize.Width / ((gintDay + 1) * 0.05! + gintDay * 0.9!) * 0.95!
        pYY = Picture1.ClientSize.Height / ((gintHour + 1) * 0.05! + gintHour * 0.9!) * 0.95!
        ' Two lines of text per cell, about four and a half characters wide (as frmTeachS).
        fonSZ = pYY * 0.9! / 2 / 1.333!
        If fonSZ > pXX * 0.9! / 4.5! Then fonSZ = pXX * 0.9! / 4.5!
        ClassPicture1_Paint(Picture1, cNO, fonSZ, JyuFLG)
        Picture1.Refresh()
    End Sub

    Private Sub frmClassS_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Resize
        If sFin = False Or Me.WindowState = FormWindowState.Minimized Then Exit Sub
        ' Only a normal-state size is stored, so a maximized size never overwrites it.
        If Me.WindowState = FormWindowState.Normal Then
            ViewSXPic = 15 * Me.Width
            SaveSetting("belneDexT", "SIZE", "ViewSXPic", CStr(ViewSXPic))
            ViewSYPic = 15 * Me.Height
            SaveSetting("belneDexT", "SIZE", "ViewSYPic", CStr(ViewSYPic))
        End If
        frmClassS_Paint(Me)
    End Sub

    ''' <summary>
    ''' Called after classes are cut: re-reads lblClass, closing the window when the class is gone.
    ''' </summary>
    Public Sub Form_DblClick() Handles MyBase.DoubleClick
        frmClassS_Paint(Me)
    End Sub

    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    Private Sub Command2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command2.Click
        JyuFLG = 1 - JyuFLG
        ' The tens digit of iLock is kept; the units digit holds the view.
        Class_Renamed(cNO).iLock = Int(Class_Renamed(cNO).iLock / 10) * 10 + JyuFLG
        frmClassS_Paint(Me)
    End Sub

    Private Sub Command4_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command4.Click
        StepClass(1)
    End Sub

    Private Sub Command5_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command5.Click
        StepClass(-1)
    End Sub

    ''' <summary>
    ''' Moves to the next or previous class, wrapping at both ends, and takes the view with it. If
    ''' another window already shows that class, it is raised and this one closes.
    ''' </summary>
    Private Sub StepClass(ByVal d As Integer)
        Dim ii As Integer = Class_Renamed(cNO).iLock
        cNO = cNO + d
        If cNO > gintClass Then cNO = 1
        If cNO < 1 Then cNO = gintClass
        Class_Renamed(cNO).iLock = ii
        Me.WindowState = FormWindowState.Normal
        Dim frm As Object
        For Each frm In mdi2020.Instance.MdiChildren
            If "frmClassS" = frm.Name AndAlso frm IsNot Me AndAlso Val(frm.lblClass.Text) = cNO Then
                frm.Show()
                frm.WindowState = FormWindowState.Normal
                frm.BringToFront()
                Me.Close()
                Exit Sub
            End If
        Next
        lblClass.Text = CStr(cNO)
        frmClassS_Paint(Me)
    End Sub

    Private Sub Command7_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command7.Click
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        sItteC(cNO)
        comColorSetl(Class_Renamed(cNO).lngColor)
        sfrmPaintALL()
    End Sub

    Private Sub Picture1_MouseDown(ByVal eventSender As Object, ByVal eventArgs As MouseEventArgs) Handles Picture1.MouseDown
        DwnFlg = 1
    End Sub

    ''' <summary>
    ''' In the setting view a left click toggles a period between blocked (90) and its value in the
    ''' basic timetable. A lesson already placed there goes back to the remaining pieces first.
    ''' </summary>
    Private Sub Picture1_MouseUp(ByVal eventSender As Object, ByVal eventArgs As MouseEventArgs) Handles Picture1.MouseUp
        Static busy As Boolean
        If DwnFlg = 0 Then Exit Sub
        DwnFlg = 0
        If busy Or JyuFLG <> 0 Or eventArgs.Button <> MouseButtons.Left Or pXX = 0 Or pYY = 0 Then Exit Sub
        Dim DD As Integer = Int(eventArgs.X / pXX) + 1
        Dim HH As Integer = Int(eventArgs.Y / pYY) + 1
        If DD < 1 Or DD > gintDay Or HH < 1 Or HH > gintHour Then Exit Sub
        busy = True
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        sItteC(cNO)
        Select Case Class_Renamed(cNO).iOPT.iNM(DD, HH)
            Case 90, 91
                Class_Renamed(cNO).iOPT.iNM(DD, HH) = gintKihon.iNM(DD, HH)
            Case Else
                If InClass2020(cNO).DDHH(DD)(HH).intNum(0) > 0 Then
                    If MsgBox("この時間に配置されている授業を残り駒にして禁制時間にしますか？", MsgBoxStyle.OkCancel, "確認") = MsgBoxResult.Ok Then
                        Class_Renamed(cNO).iOPT.iNM(DD, HH) = 90
                        CsjOut(cNO, DD, HH, 2)
                    End If
                Else
                    Class_Renamed(cNO).iOPT.iNM(DD, HH) = 90
                End If
        End Select
        sfrmPaintALL()
        busy = False
    End Sub

    Private Sub txtName_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles _txtName_0.KeyPress, _txtName_1.KeyPress, _txtName_2.KeyPress
        ' Enter commits; double quotes become single quotes, as in the other detail windows.
        Select Case eventArgs.KeyChar
            Case ChrW(13)
                txtName_Leave(eventSender, New EventArgs())
                eventArgs.Handled = True
            Case """"c
                eventArgs.KeyChar = "'"c
            Case "”"c
                eventArgs.KeyChar = "’"c
        End Select
    End Sub

    ''' <summary>
    ''' Commits a name box. An empty box keeps the stored name. The short names follow a new full
    ''' name only while they still look derived from the old one (as frmLessonS).
    ''' </summary>
    Private Sub txtName_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _txtName_0.Leave, _txtName_1.Leave, _txtName_2.Leave
        If sFin = False Or cNO = 0 Or cNO > gintClass Then Exit Sub
        If Trim(eventSender.Text) = "" Then Exit Sub
        Select Case CInt(eventSender.Tag)
            Case 0
                Dim stBefore As String = Trim(Class_Renamed(cNO).strName)
                If Trim(_txtName_0.Text) = stBefore Then Exit Sub
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                sItteC(cNO)
                _txtName_0.Text = Trim(_txtName_0.Text)
                Class_Renamed(cNO).strName = _txtName_0.Text
                If _txtName_1.Text = "" Or _txtName_1.Text = "新規" Or _txtName_1.Text = stBefore OrElse _txtName_1.Text = Trim(Strings.Left(fsMTrim(stBefore) & "    ", 4)) Then
                    _txtName_1.Text = Trim(Strings.Left(fsMTrim(_txtName_0.Text) & "    ", 4))
                    Class_Renamed(cNO).strName1 = _txtName_1.Text
                    If _txtName_2.Text = "" Or _txtName_2.Text = "新規" Or _txtName_2.Text = StrConv(stBefore, VbStrConv.Narrow) OrElse _txtName_2.Text = StrConv(Trim(Strings.Left(fsMTrim(stBefore) & "    ", 4)), VbStrConv.Narrow) Then
                        _txtName_2.Text = StrConv(_txtName_1.Text, VbStrConv.Narrow)
                        Class_Renamed(cNO).strName2 = _txtName_2.Text
                    End If
                End If
                ' A teacher's homeroom is stored as the class name (frmTeachS_Paint matches it), so
                ' it follows the new name.
                For j As Integer = 1 To gintTeach
                    If Trim(Teach(j).strZoku3) = stBefore Then
                        sItteT(j)
                        Teach(j).strZoku3 = Class_Renamed(cNO).strName
                    End If
                Next
            Case 1
                If Trim(_txtName_1.Text) = Trim(Class_Renamed(cNO).strName1) Then Exit Sub
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                sItteC(cNO)
                _txtName_1.Text = Trim(_txtName_1.Text)
                Class_Renamed(cNO).strName1 = _txtName_1.Text
            Case 2
                If Trim(_txtName_2.Text) = Trim(Class_Renamed(cNO).strName2) Then Exit Sub
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                sItteC(cNO)
                _txtName_2.Text = Trim(_txtName_2.Text)
                Class_Renamed(cNO).strName2 = _txtName_2.Text
        End Select
        SetTitle()
        If gClassAFLG = 1 Then frmClassA.Instance.frmClassA_Paint(frmClassA.Instance)
        updateCJAJS()
    End Sub

End Class

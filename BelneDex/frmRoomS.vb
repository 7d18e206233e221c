Option Strict Off
Option Explicit On
''' <summary>
''' Detail window of one room: names, capacity (同時収容数), colour and the room timetable. It
''' works like frmClassS: the room number is kept in the hidden lblRoom label, and the units digit
''' of iLock picks the view (0 sets the blocked periods, 1 shows the placed lessons).
''' </summary>
Partial Public Class frmRoomS
    Inherits System.Windows.Forms.Form

    Private rNO As Integer
    Private fonSZ As Single
    Private JyuFLG As Integer
    Private DwnFlg As Integer
    ''' <summary>
    ''' Cell pitch of the timetable; 0 until painted.
    ''' </summary>
    Private pXX As Single
    Private pYY As Single
    ''' <summary>
    ''' False while the controls are being filled, so Resize and the text boxes do not react.
    ''' </summary>
    Private sFin As Boolean = False

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
        Me.MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()
    End Sub

    Private Sub frmRoomS_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' Every opener sets gintRNO before Show.
        rNO = gintRNO
        lblRoom.Text = CStr(rNO)
        ' The detail windows share one stored size, 15 units per pixel (as frmClassT).
        If ViewSYPic < 2720 Then ViewSYPic = 2720
        Me.Height = ViewSYPic / 15
        If ViewSXPic < 3980 Then ViewSXPic = 3980
        Me.Width = ViewSXPic / 15
        If MESfrmRoomS = 0 Then
            gstrGuideMES(1) = "教室の名称や略称、同時収容数、カラーを編集し、教室に授業を置けない時限（禁制）を設定します。" & vbCr & vbCr & "時間割の時限をクリックすると禁制のon/offが切り替わります。" & vbCr & vbCr & "[手直しへ]ボタンで配置済みの授業を表示します"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmRoomS = 1
        End If
    End Sub

    Private Sub frmRoomS_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        frmRoomS_Paint(Me)
    End Sub

    ''' <summary>
    ''' Not a Paint event handler: it reloads every control from Room(lblRoom) and redraws the
    ''' timetable. A room number of 0 or past gintRoom closes the window.
    ''' </summary>
    Public Sub frmRoomS_Paint(ByVal eventSender As Object)
        rNO = Val(lblRoom.Text)
        If rNO = 0 Or rNO > gintRoom Then
            Me.Close()
            Exit Sub
        End If
        sFin = False
        Try
            If gintRColorFlg > 0 Then
                _txtName_0.ForeColor = ColorTranslator.FromOle(Room(rNO).lngColor)
                _txtName_1.ForeColor = _txtName_0.ForeColor
                _txtName_2.ForeColor = _txtName_0.ForeColor
                Command7.Enabled = True
                ' A colour of 0 counts as none and shows the button-face colour.
                If Room(rNO).lngColor = 0 Then
                    Picture3.BackColor = SystemColors.Control
                Else
                    Picture3.BackColor = ColorTranslator.FromOle(Room(rNO).lngColor)
                End If
            Else
                _txtName_0.ForeColor = ColorTranslator.FromOle(0)
                _txtName_1.ForeColor = _txtName_0.ForeColor
                _txtName_2.ForeColor = _txtName_0.ForeColor
                Command7.Enabled = False
                Picture3.BackColor = SystemColors.Control
            End If
            _txtName_0.Text = Trim(Room(rNO).strName)
            _txtName_1.Text = Trim(Room(rNO).strName1)
            _txtName_2.Text = Trim(Room(rNO).strName2)
            TextLEN.Text = CStr(Room(rNO).intLEN)

            JyuFLG = Room(rNO).iLock Mod 10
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
        ' The fourth count of fRJcheck is the room's total hours, as frmRoomA shows it.
        Dim jCnt, sCnt, hCnt, c0 As Integer
        fRJcheck(rNO, jCnt, sCnt, hCnt, c0)
        Me.Text = "教室の詳細（" & Trim(Room(rNO).strName) & " " & hCnt & "h)"
    End Sub

    ''' <summary>
    ''' Draws the room timetable the way FenteRio.ClassPicture1_Paint draws a class: the period
    ''' kind, and in the lesson view the placed lesson with its marks, the lesson name and the
    ''' teachers.
    ''' </summary>
    Private Sub Picture1_Paint()
        If Picture1.ClientSize.Width <= 0 Or Picture1.ClientSize.Height <= 0 Then Exit Sub
        Dim tmpTenYou As TENAOSI.tblTEIAN
        Dim TmpStatus As AIgogo.tblHYOUKA
        Dim K, I, J, COS, Num, S As Integer
        Dim Xpoint, Ypoint, i2, j2 As Single
        Dim SIZEs As Object
        Dim STRs As String
        Dim Penw As Single = 2
        pXX = Picture1.ClientSize.Width / ((gintDay + 1) * 0.05! + gintDay * 0.9!) * 0.95!
        pYY = Picture1.ClientSize.Height / ((gintHour + 1) * 0.05! + gintHour * 0.9!) * 0.95!
        Dim Wid As Single = pXX / 0.95! * 0.9!
        Dim Hei As Single = pYY / 0.95! * 0.9!
        ' Two lines of text per cell, about four and a half characters wide (as frmTeachS).
        fonSZ = Hei / 2 / 1.333!
        If fonSZ > Wid / 4.5! Then fonSZ = Wid / 4.5!
        Dim FontH As Single = fonSZ * 1.333!

        ClsP(Picture1)
        Dim G As Graphics = Graphics.FromImage(Picture1.Image)
        Picture1.Font = CFontSize(Picture1.Font, fonSZ)
        For K = 1 To gintDay
            Xpoint = pXX * (K - 1) + pXX * 0.05!
            For I = 1 To gintHour
                Ypoint = pYY * (I - 1) + pYY * 0.07!
                J = Room(rNO).iOPT.iNM(K, I)
                Select Case J
                    Case 90, 91 : J = 41
                    Case 99 : J = 49
                End Select
                COS = 0
                Num = InRoom2020(rNO).DDHH(K)(I).intNum(0)
                If JyuFLG = 1 Then
                    Select Case InRoom2020(rNO).DDHH(K)(I).intHOPT(1)
                        Case 10 : J = 2 : COS = 1
                        Case 11 To 13 : J = 58 : COS = 1
                        Case 20 : J = 6 : COS = 1
                        Case 21 To 23 : J = 62 : COS = 1
                        Case 30 : J = 3 : COS = 2
                        Case 31 To 33 : J = 59 : COS = 2
                        Case 40 : J = 4 : COS = 2
                        Case 41 To 43 : J = 60 : COS = 2
                        Case 90, 91 : J = 41
                        Case 99 : J = 49
                    End Select
                End If
                TmpStatus.StatFLG = 0
                If Num > 0 Then
                    tmpTenYou.intDDD = K
                    tmpTenYou.intDHH = I
                    tmpTenYou.intJnum = InRoom2020(rNO).DDHH(K)(I).intJnum(1)
                    tmpTenYou.intKnum = InRoom2020(rNO).DDHH(K)(I).intKnum(1)
                    tmpTenYou.intNum = InRoom2020(rNO).DDHH(K)(I).intNum(1)
                    tmpTenYou.intLEN = 1
                    If InRoom2020(rNO).DDHH(K)(I).intHOPT(1) < 29 Then
                        tmpTenYou.intSJ = 1
                        SIZEs = AIgogo.fWatchJ(tmpTenYou, TmpStatus)
                    Else
                        tmpTenYou.intSJ = 2
                        SIZEs = AIgogo.fWatchS(tmpTenYou, TmpStatus)
                    End If
                End If
                PRcaMaker(ClsO(J), G, Xpoint, Ypoint, Wid, Hei)

                If JyuFLG = 1 Then
                    If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(K, I) > 0 Then
                        POLNMaker(G, Xpoint, Ypoint, Xpoint + Wid, Ypoint + Hei, RGB(255, 0, 0), Penw)
                    End If
                    If AIgogo.fTeachMASKCheck(InRoom2020(rNO).DDHH(K)(I).intNum(1), InRoom2020(rNO).DDHH(K)(I).intHOPT(1), InRoom2020(rNO).DDHH(K)(I).intKnum(1)) Then
                        POLNMaker(G, Xpoint + Wid, Ypoint, Xpoint, Ypoint + Hei, RGB(255, 0, 0), Penw)
                    End If
                    If AIgogo.fClassMASKCheck(InRoom2020(rNO).DDHH(K)(I).intNum(1), InRoom2020(rNO).DDHH(K)(I).intHOPT(1), InRoom2020(rNO).DDHH(K)(I).intKnum(1)) Or
                       AIgogo.fLessonMASKCheck(InRoom2020(rNO).DDHH(K)(I).intNum(1), InRoom2020(rNO).DDHH(K)(I).intHOPT(1), InRoom2020(rNO).DDHH(K)(I).intKnum(1)) Then
                        POLNMaker(G, Xpoint + Wid, Ypoint + Hei / 2, Xpoint, Ypoint + Hei / 2, RGB(255, 0, 0), Penw)
                    End If

                    ' A nonzero result of sItteModosiTZN marks a lesson changed by the last steps.
                    COS = ItteModosi.sItteModosiTZN(COS, InRoom2020(rNO).DDHH(K)(I).intNum(1), 0, K, I, False, 0)
                    If ItteModosi.gintItteView > 0 And COS > 0 Then
                        PRLNMaker(G, Xpoint, Ypoint, Xpoint + Wid, Ypoint + Hei, RGB(0, 0, 255), Penw)
                    End If
                    If gintJOHOV = 0 Then
                        Select Case TmpStatus.StatFLG
                            Case 4, 5, 6
                                PRLNMaker(G, Xpoint, Ypoint, Xpoint + Wid, Ypoint + Hei, RGB(255, 240, 0), Penw)
                            Case 7, 8, 9
                                PRLNMaker(G, Xpoint, Ypoint, Xpoint + Wid, Ypoint + Hei, RGB(255, 10, 0), Penw)
                        End Select
                    End If

                    If Num > 0 Then
                        S = InRoom2020(rNO).DDHH(K)(I).intNum(1)
                        i2 = pXX * (K - 1) + pXX * 0.1!
                        j2 = pYY * (I - 1) + pYY * 0.05!
                        If InRoom2020(rNO).DDHH(K)(I).intHOPT(1) > 29 Then
                            ' An elective shows its name and the teachers using this room.
                            If gintSColorFlg = 0 Then
                                Picture1.ForeColor = ColorTranslator.FromOle(0)
                            Else
                                Picture1.ForeColor = ColorTranslator.FromOle(Sentaku(S).lngColor)
                            End If
                            STRs = fstrSSName(S, InRoom2020(rNO).DDHH(K)(I).intJnum(1), 0, 0, rNO)
                            PSTRMaker(i2, j2, Picture1.Font, Picture1.ForeColor, G, STRs)
                            picPrnSentakuT(Picture1, S, InRoom2020(rNO).DDHH(K)(I).intJnum(1), 2, rNO, InRoom2020(rNO).DDHH(K)(I).intKnum(1), i2, j2 + FontH, G)
                        Else
                            If gintLColorFlg = 0 Then
                                Picture1.ForeColor = ColorTranslator.FromOle(0)
                            Else
                                Picture1.ForeColor = ColorTranslator.FromOle(Lesson(JUGYO(S).CRLT(0).intL).lngColor)
                            End If
                            PSTRMaker(i2, j2, Picture1.Font, Picture1.ForeColor, G, Trim(Lesson(JUGYO(S).CRLT(0).intL).strName))
                            If gintTColorFlg = 0 Then
                                Picture1.ForeColor = ColorTranslator.FromOle(0)
                            Else
                                Picture1.ForeColor = ColorTranslator.FromOle(Teach(JUGYO(S).CRLT(0).intT).lngColor)
                            End If
                            PSTRMaker(i2, j2 + FontH, Picture1.Font, Picture1.ForeColor, G, Trim(Teach(JUGYO(S).CRLT(0).intT).strName))
                        End If
                        Picture1.ForeColor = ColorTranslator.FromOle(0)
                    End If

                    ' More than one lesson in the period: a small count, or with gintOPTDBLV a
                    ' shadow and a one-character count (as ClassPicture1_Paint).
                    If Num > 1 Then
                        STRs = Strings.Right("  " & Num, 2)
                        If gintOPTDBLV = 1 Then
                            PRFLMaker(G, Xpoint + Wid, Ypoint, Xpoint + Wid + 2, Ypoint + Hei + 2, RGB(0, 0, 0))
                            PRFLMaker(G, Xpoint, Ypoint + Hei, Xpoint + Wid + 2, Ypoint + Hei + 2, RGB(0, 0, 0))
                            STRs = Trim(Num)
                            If Num > 9 Then STRs = "*"
                        End If
                        i2 = pXX * K - 20 - FontH
                        j2 = pYY * (I - 1) + FontH + pYY * 0.05!
                        PSTRMaker(i2, j2, Picture1.Font, Picture1.ForeColor, G, STRs)
                    End If
                End If
            Next I
        Next K
        Picture1.Refresh()
    End Sub

    Private Sub frmRoomS_Resize(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Resize
        If sFin = False Or Me.WindowState = FormWindowState.Minimized Then Exit Sub
        ' Only a normal-state size is stored, so a maximized size never overwrites it.
        If Me.WindowState = FormWindowState.Normal Then
            ViewSXPic = 15 * Me.Width
            SaveSetting("belneDexT", "SIZE", "ViewSXPic", CStr(ViewSXPic))
            ViewSYPic = 15 * Me.Height
            SaveSetting("belneDexT", "SIZE", "ViewSYPic", CStr(ViewSYPic))
        End If
        frmRoomS_Paint(Me)
    End Sub

    ''' <summary>
    ''' Called after rooms are renumbered, with lblRoom already changed, and on a double-click:
    ''' re-reads lblRoom, closing the window when the room is gone.
    ''' </summary>
    Public Sub frmRoomS_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.DoubleClick
        frmRoomS_Paint(Me)
    End Sub

    ''' <summary>
    ''' Called after rooms are cut.
    ''' </summary>
    Public Sub Form_DblClick()
        frmRoomS_DoubleClick(Me, New EventArgs())
    End Sub

    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    Private Sub Command2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command2.Click
        JyuFLG = 1 - JyuFLG
        ' The tens digit of iLock is kept; the units digit holds the view.
        Room(rNO).iLock = Int(Room(rNO).iLock / 10) * 10 + JyuFLG
        frmRoomS_Paint(Me)
    End Sub

    Private Sub Command4_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command4.Click
        StepRoom(1)
    End Sub

    Private Sub Command5_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command5.Click
        StepRoom(-1)
    End Sub

    ''' <summary>
    ''' Moves to the next or previous room, wrapping at both ends, and takes the view with it. If
    ''' another window already shows that room, it is raised and this one closes.
    ''' </summary>
    Private Sub StepRoom(ByVal d As Integer)
        Dim ii As Integer = Room(rNO).iLock
        rNO = rNO + d
        If rNO > gintRoom Then rNO = 1
        If rNO < 1 Then rNO = gintRoom
        Room(rNO).iLock = ii
        Me.WindowState = FormWindowState.Normal
        Dim frm As Object
        For Each frm In mdi2020.Instance.MdiChildren
            If "frmRoomS" = frm.Name AndAlso frm IsNot Me AndAlso Val(frm.lblRoom.Text) = rNO Then
                frm.Show()
                frm.WindowState = FormWindowState.Normal
                frm.BringToFront()
                Me.Close()
                Exit Sub
            End If
        Next
        lblRoom.Text = CStr(rNO)
        frmRoomS_Paint(Me)
    End Sub

    Private Sub Command7_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command7.Click
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        sItteR(rNO)
        comColorSetl(Room(rNO).lngColor)
        sfrmPaintALL()
    End Sub

    Private Sub Picture1_MouseDown(ByVal eventSender As Object, ByVal eventArgs As MouseEventArgs) Handles Picture1.MouseDown
        DwnFlg = 1
    End Sub

    ''' <summary>
    ''' In the setting view a left click toggles a period between blocked (90) and its value in the
    ''' basic timetable. Lessons already placed there go back to the remaining pieces first.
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
        sItteR(rNO)
        Select Case Room(rNO).iOPT.iNM(DD, HH)
            Case 90, 91
                Room(rNO).iOPT.iNM(DD, HH) = gintKihon.iNM(DD, HH)
            Case Else
                If InRoom2020(rNO).DDHH(DD)(HH).intNum(0) > 0 Then
                    If MsgBox("この時間に配置されている授業を残り駒にして禁制時間にしますか？", MsgBoxStyle.OkCancel, "確認") = MsgBoxResult.Ok Then
                        Room(rNO).iOPT.iNM(DD, HH) = 90
                        RsjOut(rNO, DD, HH, 2)
                    End If
                Else
                    Room(rNO).iOPT.iNM(DD, HH) = 90
                End If
        End Select
        sfrmPaintALL()
        busy = False
    End Sub

    Private Sub txtName_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles _txtName_0.KeyPress, _txtName_1.KeyPress, _txtName_2.KeyPress, TextLEN.KeyPress
        ' Enter commits; double quotes become single quotes, as in the other detail windows.
        Select Case eventArgs.KeyChar
            Case ChrW(13)
                If eventSender Is TextLEN Then
                    TextLEN_Leave(eventSender, New EventArgs())
                Else
                    txtName_Leave(eventSender, New EventArgs())
                End If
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
        If sFin = False Or rNO = 0 Or rNO > gintRoom Then Exit Sub
        If Trim(eventSender.Text) = "" Then Exit Sub
        Select Case CInt(eventSender.Tag)
            Case 0
                Dim stBefore As String = Trim(Room(rNO).strName)
                If Trim(_txtName_0.Text) = stBefore Then Exit Sub
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                sItteR(rNO)
                _txtName_0.Text = Trim(_txtName_0.Text)
                Room(rNO).strName = _txtName_0.Text
                If _txtName_1.Text = "" Or _txtName_1.Text = "新規" Or _txtName_1.Text = stBefore OrElse _txtName_1.Text = Trim(Strings.Left(fsMTrim(stBefore) & "    ", 4)) Then
                    _txtName_1.Text = Trim(Strings.Left(fsMTrim(_txtName_0.Text) & "    ", 4))
                    Room(rNO).strName1 = _txtName_1.Text
                    If _txtName_2.Text = "" Or _txtName_2.Text = "新規" Or _txtName_2.Text = StrConv(stBefore, VbStrConv.Narrow) OrElse _txtName_2.Text = StrConv(Trim(Strings.Left(fsMTrim(stBefore) & "    ", 4)), VbStrConv.Narrow) Then
                        _txtName_2.Text = StrConv(_txtName_1.Text, VbStrConv.Narrow)
                        Room(rNO).strName2 = _txtName_2.Text
                    End If
                End If
            Case 1
                If Trim(_txtName_1.Text) = Trim(Room(rNO).strName1) Then Exit Sub
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                sItteR(rNO)
                _txtName_1.Text = Trim(_txtName_1.Text)
                Room(rNO).strName1 = _txtName_1.Text
            Case 2
                If Trim(_txtName_2.Text) = Trim(Room(rNO).strName2) Then Exit Sub
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                sItteR(rNO)
                _txtName_2.Text = Trim(_txtName_2.Text)
                Room(rNO).strName2 = _txtName_2.Text
        End Select
        SetTitle()
        If gRoomAFLG = 1 Then frmRoomA.Instance.frmRoomA_Paint(frmRoomA.Instance)
    End Sub

    ''' <summary>
    ''' Commits the capacity: the number of lessons the room takes in one period, at least 1.
    ''' Full-width digits are read as well.
    ''' </summary>
    Private Sub TextLEN_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles TextLEN.Leave
        If sFin = False Or rNO = 0 Or rNO > gintRoom Then Exit Sub
        Dim n As Integer = Val(StrConv(TextLEN.Text, VbStrConv.Narrow))
        If n < 1 Then n = 1
        TextLEN.Text = CStr(n)
        If n = Room(rNO).intLEN Then Exit Sub
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        sItteR(rNO)
        Room(rNO).intLEN = n
        sfrmPaintALL()
    End Sub

End Class

' Builds, resizes, closes and tracks the mouse over a window that proposes new timetable slots for
' a lesson. On load it locks the main menu and the other forms, rebuilds the control arrays and
' fills the shared TEACHTeNA record from the Tena* globals. It then runs STeianGONext to fill the
' candidate grid TenaARI and the counts AnnNo and AnnNo2, and draws the timetable, the lesson
' details and a hint. Resize does nothing until Load sets sFin, and mouse tracking needs the cell
' sizes pXX and pYY to be nonzero. Closing undoes the locks and resets the shared limit and
' selection state.
Option Strict Off
Option Explicit On

Partial Public Class frmTEIAN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' gintEnableFLG is 3 while this handler runs and becomes 2 only at its end. Closing the form
    ''' later sets it to 1.
    ''' </summary>
    Private Sub frmTEIAN_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '**
        'ＦＯＲＭ初期処理
        '**
        Dim s As Integer, ii As Integer, sk As Integer, ax As Integer, gx As Graphics
        Dim i As Integer
        gintEnableFLG = 3
        mdi2020.Instance.MainMenuStrip.Enabled = False
        sfrmEnableALLnMe(Me, False)
        ' These arrays let the rest of the code address the designer controls by index. Command7
        ' puts Nothing in slots 0 and 1 so that each remaining slot number matches its control's
        ' suffix.
        Command5 = New System.Windows.Forms.Button() {_Command5_0, _Command5_1, _Command5_2}
        Command6 = New System.Windows.Forms.Button() {_Command6_0, _Command6_1, _Command6_2}
        Command7 = New System.Windows.Forms.Button() {Nothing, Nothing, _Command7_2, _Command7_3, _Command7_4, _Command7_5}
        Frame1 = New System.Windows.Forms.GroupBox() {_Frame1_0, _Frame1_1, _Frame1_2}
        Label1 = New System.Windows.Forms.Label() {_Label1_0, _Label1_1, _Label1_2, _Label1_3, _Label1_4, _Label1_5, _Label1_6, _Label1_7, _Label1_8, _Label1_9, _Label1_10, _Label1_11, _Label1_12, _Label1_13, _Label1_14}
        'フォームの大きさ指定（製作時）
        If TeianYSize > 0 Then
            ' TeianYSize holds the height in twips, which is 15 times the pixel height saved by
            ' Resize. For example, 9000 gives a height of 600 pixels.
            Me.Height = 1 / 15 * TeianYSize
        End If

        ' Preserve keeps the current selections while making room for indices up to each count
        ' plus one.
        ReDim Preserve gintSELClass(gintClass + 1), gintSELRoom(gintRoom + 1), gintSELLesson(gintLesson + 1), gintSELTeach(gintTeach + 1)

        ' Clears the chosen day, hour, proposal and selection indices so that nothing from an
        ' earlier proposal stays selected.
        selDD = 0 : selHH = 0 : TeNAMAX = 0 : selNO = 0 : selANN = 0 : selAnnE = 0
        i = 0 : ax = 0

        For sk = 0 To 2
            M1selDD(sk) = 0 : M1selHH(sk) = 0 : M1selNO(sk) = 0
        Next

        ' The Command6 buttons start disabled; nothing in this handler enables them.
        _Command6_0.Enabled = False
        _Command6_1.Enabled = False
        _Command6_2.Enabled = False

        ' Shifts the start hour by the change in tenaJnum and then copies it into tenaKnum, so the
        ' same shift is not applied twice. For example, with tenaJnum 3, tenaKnum 1 and TenaHH 2,
        ' TenaHH becomes 4. A negative result is clamped to 0 on the next line.
        If tenaJnum <> tenaKnum Then
            TenaHH += tenaJnum - tenaKnum
            tenaKnum = tenaJnum
        End If
        If TenaHH < 0 Then TenaHH = 0
        ' Copies cell (0,1) of the mask into cell (0,0) before the search uses the mask.
        gintMASK.iNM(0, 0) = gintMASK.iNM(0, 1)

        TeNAMAX = 0
        ' Only modes 1, 2 and 5 run a search; any other mode leaves AnnNo and AnnNo2 as they were.
        Select Case TeachTeNaMode
            Case 1 '試験中（全通り）
                ' A progress window with two timers is shown only when the try limit is 5 or more.
                ' The same test closes it after the search.
                If gintTryLIMIT < 5 Then
                    '表示しない
                Else
                    gintLIMIT = gintTryLIMIT
                    With frmMsg.Instance
                        .Show()
                        .BringToFront()
                        .Enabled = True
                        .Timer2.Interval = 1000
                        .Timer1.Interval = 2000
                        .Timer2.Enabled = True
                        .Timer1.Enabled = True
                        .picBox.Visible = False
                    End With
                End If
                ' The destination day and hour are set to Nothing, which is zero for numeric
                ' fields, so the search starts with no target.
                TEACHTeNA.intSJ = TenaSJ : TEACHTeNA.intNum = tenaNUM : TEACHTeNA.intJnum = tenaJnum
                TEACHTeNA.intKnum = tenaKnum : TEACHTeNA.intLEN = tenaLen : TEACHTeNA.intSDD = TenaDD
                TEACHTeNA.intSHH = TenaHH : TEACHTeNA.intDDD = Nothing : TEACHTeNA.intDHH = Nothing
                STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                ' i and ax are both 0 here. The search therefore runs a second time, with gintSIKO
                ' temporarily set to 0, only when the first pass returns a negative AnnNo.
                If AnnNo < i Then
                    s = gintSIKO : gintSIKO = ax
                    STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                    gintSIKO = s
                End If
                If gintTryLIMIT < 5 Then
                    '表示しない
                Else
                    gintLIMIT = gintTryLIMIT
                    With frmMsg.Instance
                        .Timer2.Enabled = False
                        .Timer1.Enabled = False
                        .Timer2.Enabled = False
                        .Timer1.Enabled = False
                        .picBox.Visible = False
                        .Close()
                    End With
                End If
            Case 2 '手動　全調整
                ' In manual full-adjust mode the Command5 buttons are disabled. The search runs
                ' with gintSIKO forced to 1, and the caller's value is restored afterwards.
                Command5(0).Enabled = False : Command5(1).Enabled = False : Command5(2).Enabled = False
                TEACHTeNA.intSJ = TenaSJ : TEACHTeNA.intNum = tenaNUM : TEACHTeNA.intJnum = tenaJnum
                TEACHTeNA.intKnum = tenaKnum : TEACHTeNA.intLEN = tenaLen : TEACHTeNA.intSDD = TenaDD
                TEACHTeNA.intSHH = TenaHH : TEACHTeNA.intDDD = Nothing : TEACHTeNA.intDHH = Nothing
                ii = gintSIKO : gintSIKO = 1
                STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                gintSIKO = ii
            Case 5 '試験中（全通り）　手動
                If gintTryLIMIT < 5 Then
                    '表示しない
                Else
                    gintLIMIT = gintTryLIMIT
                    With frmMsg.Instance
                        .Show()
                        .Enabled = True
                        .BringToFront()
                        .Timer2.Interval = 1000
                        .Timer1.Interval = 2000
                        .Timer2.Enabled = True
                        .Timer1.Enabled = True
                        .picBox.Visible = False
                    End With
                End If
                TEACHTeNA.intSJ = TenaSJ : TEACHTeNA.intNum = tenaNUM : TEACHTeNA.intJnum = tenaJnum
                TEACHTeNA.intKnum = tenaKnum : TEACHTeNA.intLEN = tenaLen : TEACHTeNA.intSDD = TenaDD
                TEACHTeNA.intSHH = TenaHH : TEACHTeNA.intDDD = Nothing : TEACHTeNA.intDHH = Nothing
                STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                ' Same retry as mode 1: a second pass with gintSIKO set to 0, only when AnnNo is
                ' negative.
                If AnnNo < i Then
                    s = gintSIKO : gintSIKO = ax
                    STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                    gintSIKO = s
                End If
                If gintTryLIMIT < 5 Then
                    '表示しない
                Else
                    gintLIMIT = gintTryLIMIT
                    With frmMsg.Instance
                        .Timer2.Enabled = False
                        .Timer1.Enabled = False
                        .Timer2.Enabled = False
                        .Timer1.Enabled = False
                        .picBox.Visible = False
                        .Close()
                    End With
                End If
        End Select

        ' From this point any runtime error skips to the next statement. Layout, drawing and label
        ' filling therefore cannot abort Load before sFin is set.
        On Error Resume Next
        mdi2020.Instance.MainMenuStrip.Enabled = False
        sfrmEnableALLnMe(Me, False)
        sCom7Enabled(False)
        '初期文字サイズ設定
        fonSZ = ((15 * Picture1.Width) / 20) / 4.2 / gintDay
        If fonSZ > ((15 * Picture1.Height) - 40) / 20 / 2.5 / gintHour Then
            fonSZ = (((15 * Picture1.Height) - 40) / 20) / 2.5 / gintHour
        End If
        fonSZW = fonSZ + 1
        '時間割表 初期１回　書き込み
        Picture1_Paint(Picture1)
        '選択した授業情報
        If TenaSJ = 1 Then
            ' TenaSJ 1 describes a single lesson from its first CRLT entry. TenaSJ 2 describes an
            ' elective group from entry 1 and adds "etc."/"others" suffixes, because the group
            ' covers several lessons.
            Label1(6).Text = Trim(JUGYO(tenaNUM).strName)
            Label1(7).Text = Trim(Teach(JUGYO(tenaNUM).CRLT(0).intT).strName)
            Label1(8).Text = Trim(Class_Renamed(JUGYO(tenaNUM).CRLT(0).intC).strName)
            Label1(9).Text = Trim(Lesson(JUGYO(tenaNUM).CRLT(0).intL).strName)
            Label1(10).Text = Trim(Room(JUGYO(tenaNUM).CRLT(0).intR).strName)
        Else
            If TenaSJ = 2 Then
                Label1(11).Text = Trim(Sentaku(tenaNUM).strName)
                Label1(6).Text = Trim(Sentaku(tenaNUM).JName(1)) & "等"
                Label1(7).Text = Trim(Teach(Sentaku(tenaNUM).CRLT(1).intT).strName) & "他"
                Label1(8).Text = Trim(Class_Renamed(Sentaku(tenaNUM).CRLT(1).intC).strName) & "他"
                Label1(9).Text = Trim(Lesson(Sentaku(tenaNUM).CRLT(1).intL).strName) & "他"
                Label1(10).Text = Trim(Room(Sentaku(tenaNUM).CRLT(1).intR).strName) & "他"
            End If
        End If
        ' These labels show the two proposal counts that STeianGONext returned.
        Label1(5).Text = CStr(AnnNo)
        Label1(14).Text = CStr(AnnNo2)

        ' The hint area is widened only on a wide enough form. Its font scales as width/50 with a
        ' floor of 8 points, so a width of 600 gives 12 points.
        If 15 * Me.Width > 1400 Then
            Picture2.Width = Me.Width - 18 / GSngSysFntHRatio
            If Picture2.Width / 50 > 8 Then
                Picture2.Font = CFontSize(Picture2.Font, Picture2.Width / 50)
            Else
                Picture2.Font = CFontSize(Picture2.Font, 8)
            End If
        End If

        ClsP(Picture2)
        gx = Graphics.FromImage(Picture2.Image)
        ' When both counts are zero, the hint tells the user to click a slot to see the reason.
        ' Otherwise it says the blue cells are candidates to click.
        If AnnNo = 0 And AnnNo2 = 0 Then
            PSTRMaker(0, 0, Picture2.Font, Picture2.ForeColor, gx, "適当な提案が見つかりません。")
            ' The second hint line is placed 1.3 font heights lower, scaled by the system font
            ' ratio.
            PSTRMaker(0, Picture2.Font.Size * 1.3 / GSngSysFntHRatio, Picture2.Font, Picture2.ForeColor, gx, "授業枠をクリックすると理由が表示されます")
        Else
            PSTRMaker(0, 0, Picture2.Font, Picture2.ForeColor, gx, "青色の部分が提案された候補です")
            PSTRMaker(0, Picture2.Font.Size * 1.3 / GSngSysFntHRatio, Picture2.Font, Picture2.ForeColor, gx, "クリックして選択して下さい")
        End If
        gx.Dispose()
        ' With gintTEIANV set to 1, the form is pinned to the top of the screen. It moves to the
        ' right half only if the screen is more than twice as wide as the form: for example, a
        ' screen 1920 wide and a form 800 wide give Left = 960.
        If gintTEIANV = 1 Then
            Me.Top = 0
            If 15 * Screen.PrimaryScreen.Bounds.Width > 15 * Me.Width * 2 Then
                Me.Left = Screen.PrimaryScreen.Bounds.Width \ 2
            Else
                Me.Left = 0
            End If
        End If
        Me.BringToFront()
        gintEnableFLG = 2

        ' The guide text is shown only the first time the form opens, because MESfrmTEIAN is set
        ' to 1 right after.
        If MESfrmTEIAN = 0 Then
            gstrGuideMES(1) = "現在のオプションに従って作成した提案内容を示します。" & vbCr & vbCr &
                "上の提案表示マークをクリックすると提案内容や理由の表示で確認出来ます。" & vbCr & vbCr &
                "提案内容を表示した状態で「採用」ボタンをクリックすると提案内容の通りに変更されます。" & vbCr & vbCr &
                "複数提案がある場合は「次提案」ボタンで別の提案を表示します"

            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmTEIAN = 1
        End If

        PictY_Paint(PicY)
        PictJ_Paint(PicJ)
        ' Setting sFin lets the Resize handler run from now on. Resize events raised during Load
        ' are ignored.
        sFin = True

    End Sub

    Private Sub frmTEIAN_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        ' This local Static flag stops the repaint below from re-entering this handler when a
        ' paint changes the layout.
        Static busy As Boolean = False
        If busy Then Exit Sub
        If sFin = False Then Exit Sub

        ' The hint area's height follows the form only above a minimum height. Both the threshold
        ' and the margin are scaled by the system font ratio.
        If 15 * Me.Height > 2500 / GSngSysFntHRatio Then Picture2.Height = Me.Height - 208 / GSngSysFntHRatio

        If 15 * Me.Width > 1400 / GSngSysFntHRatio Then
            Picture2.Width = Me.Width - 18 / GSngSysFntHRatio
            If Picture2.Width / 50 > 8 Then
                Picture2.Font = CFontSize(Picture2.Font, Picture2.Width / 50)
            Else
                Picture2.Font = CFontSize(Picture2.Font, 8)
            End If

            Picture2_Paint(Picture2)
        End If

        busy = True

        ' The height is stored in twips so that the next Load can restore it by dividing by 15.
        TeianYSize = 15 * Me.Height

        PictY_Paint(PicY)
        PictJ_Paint(PicJ)

        busy = False

    End Sub


    ''' <summary>
    ''' Closes the first MDI child named frmTeianV, if one is open, and disables the Command7
    ''' buttons along with it.
    ''' </summary>
    Private Sub frmTEIAN_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim sFRM As Object
        TeBlue.sJJ = 0
        For Each sFRM In mdi2020.Instance.MdiChildren
            If sFRM.Name = "frmTeianV" Then
                sFRM.Close()
                sCom7Enabled(False)
                Exit For
            End If
        Next
        ' Undoes the locks set in Load and resets the shared limit, abort and failure flags, so
        ' other windows work normally again.
        mdi2020.Instance.MainMenuStrip.Enabled = True
        sfrmEnableALLnMe(Me, True)
        gintDAME = 0
        gintLIMIT = 0     'リミット解放
        gintCHUDAN = 0
        gintEnableFLG = 1
        ' Empties both TeDDS and TeDDD so that no proposal data carries over to the next opening.
        sTeTCRTClear(TeDDS)
        sTeTCRTClear(TeDDD)
    End Sub

    Private Sub Picture1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseDown

        ' Dividing by &H100000 maps MouseButtons.Left to 1 and Right to 2. Of all the values
        ' computed here, only DwnFlg is used.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        ' While DwnFlg is 1, MouseMove exits at once, so no tooltips are updated after a press.
        DwnFlg = 1

    End Sub

    Private Sub Picture1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseMove
        '*
        '* Mouse Move
        '*
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim XX As Integer, YY As Integer
        Dim HOLD As String
        Static XXX As Integer, YYY As Integer, busyS As Boolean

        ' Exiting when pXX or pYY is zero prevents a division by zero before the grid has been
        ' drawn. busyS blocks re-entry during the DoEvents call below.
        If busyS Or busy Or pXX = 0 Or pYY = 0 Or DwnFlg = 1 Then Exit Sub

        ' The cell is found with 1-based indices: X 130 with pXX 60 gives cell 3. In this
        ' single-line If, everything after Else runs together, so X ≤ 0 releases capture and
        ' exits.
        If X > 0 Then XX = Int(X / pXX) + 1 Else X = 1 : Picture1.Capture = False : Exit Sub
        If Y > 0 Then YY = Int(Y / pYY) + 1 Else Y = 1 : Picture1.Capture = False : Exit Sub
        If Y > Picture1.Height Or X > Picture1.Width Then
            Picture1.Capture = False : ToolTip1.Hide(Me.Picture1)
            Exit Sub
        End If

        busyS = True
        ' The tooltip text changes only when the pointer enters a different cell. The static XXX
        ' and YYY remember the last cell.
        If XXX <> XX Or YYY <> YY Then
            ' The TenaARI code for the cell selects the reason shown: 0 means a clickable
            ' proposal, and the other codes give the reason the lesson cannot be placed there.
            Select Case TenaARI.iNM(XX, YY)
                Case 0 : ToolTip1.SetToolTip(Me.Picture1, "クリックすると提案内容を表示します")
                Case 10 : ToolTip1.SetToolTip(Me.Picture1, "先生の禁制時間です")
                Case 11 : ToolTip1.SetToolTip(Me.Picture1, "科目の禁制時間です")
                Case 20
                    ' In modes 2 and 5, an occupied slot is described as one whose lesson would be
                    ' pushed out, rather than as blocked.
                    If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then
                        ToolTip1.SetToolTip(Me.Picture1, "現在入っている他の授業を押し出します")
                    Else
                        ToolTip1.SetToolTip(Me.Picture1, "他の授業があり、この授業を振替できません")
                    End If
                Case 21 : ToolTip1.SetToolTip(Me.Picture1, "使用する教室に空きがありません")
                Case 22
                    If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then
                        ToolTip1.SetToolTip(Me.Picture1, "現在入っている他の授業を押し出します")
                    Else
                        ToolTip1.SetToolTip(Me.Picture1, "他の授業があり、この授業を振替できません")
                    End If
                Case 24
                    If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then
                        ToolTip1.SetToolTip(Me.Picture1, "使用する教室に現在入っている他の授業を押し出します")
                    Else
                        ToolTip1.SetToolTip(Me.Picture1, "他の授業があり、この授業を振替できません")
                    End If
                Case 27
                    ' For an elective already in the slot, the push-out text also requires
                    ' gintOSIDASI to be 0.
                    If (TeachTeNaMode = 2 Or TeachTeNaMode = 5) And gintOSIDASI = 0 Then
                        ToolTip1.SetToolTip(Me.Picture1, "現在入っている他の選択授業を押し出します")
                    Else
                        ToolTip1.SetToolTip(Me.Picture1, "選択授業があります")
                    End If
                Case 25 : ToolTip1.SetToolTip(Me.Picture1, "確定授業があります")
                Case 30 : ToolTip1.SetToolTip(Me.Picture1, "すでに同じ授業がこの日にあります")
                Case 31 : ToolTip1.SetToolTip(Me.Picture1, "同じ日に授業できない科目があるで指定された科目があります")
                Case 32 : ToolTip1.SetToolTip(Me.Picture1, "指定された授業時数の制限を越えます")
                Case 33 : ToolTip1.SetToolTip(Me.Picture1, "指定された連続する授業時数の制限を越えます")
                Case 34 : ToolTip1.SetToolTip(Me.Picture1, "帯(スライド)指定の授業間隔が確保できません")
                Case 35 : ToolTip1.SetToolTip(Me.Picture1, "指定された１日の空き時間が確保できません")
                Case 36 : ToolTip1.SetToolTip(Me.Picture1, "この科目はこの日に２時間配置済みです")
                '****************20030720 ここから
                Case 37 : ToolTip1.SetToolTip(Me.Picture1, "この科目は１日以上の間隔を確保するためここには配置出来ません")
                Case 38 : ToolTip1.SetToolTip(Me.Picture1, "同じクラスの授業が連続するためここには配置できません")
                Case 39 : ToolTip1.SetToolTip(Me.Picture1, "この日に同じクラスの授業があるためここには配置できません")
                Case 40 : ToolTip1.SetToolTip(Me.Picture1, "二単位のうち一つは午前に配置しなければなりません")
                Case 42 : ToolTip1.SetToolTip(Me.Picture1, "同じ教科の授業が連続するのでここには配置できません")
                    '******************20030726 ここから
                Case 43 : ToolTip1.SetToolTip(Me.Picture1, "違う学年の授業が連続するのでここには配置できません")
                    '******************20030726 ここまで
                Case 62 : ToolTip1.SetToolTip(Me.Picture1, "もとの授業です")
                Case 63 : ToolTip1.SetToolTip(Me.Picture1, "もとの授業と同じ授業です")
                Case 99 : ToolTip1.SetToolTip(Me.Picture1, "ここには授業が入りません")
                    '****************20030720 ここまで
                Case Else : ToolTip1.SetToolTip(Me.Picture1, "")
            End Select
        Else
            ' Within the same cell the current text is set again without change.
            HOLD = ToolTip1.GetToolTip(Me.Picture1)
            ToolTip1.SetToolTip(Me.Picture1, HOLD)
        End If
        ' DoEvents lets the tooltip display while busyS still blocks nested move events. The last
        ' cell is then recorded.
        System.Windows.Forms.Application.DoEvents()
        XXX = XX : YYY = YY : busyS = False
    End Sub

End Class

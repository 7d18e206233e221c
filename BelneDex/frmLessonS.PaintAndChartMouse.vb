' Loads one lesson's stored settings into the lesson detail form and handles the form's resizing,
' its school-type option buttons and mouse events on its timetable grid. frmLessonS_Paint reads
' the lesson number from lblLesson, copies that Lesson record into the names, colours, check
' boxes, school buttons and combos, then redraws Picture1, PicY and PicJ. Resize recomputes the
' font sizes and then calls it again. sFin is cleared when loading starts and set when it ends,
' and both Resize and the school-button handler return while it is False. In the grid, pXX and pYY
' are the cell width and height; MouseMove shows who occupies the pointed cell, and a press
' followed by a release either toggles the cell's prohibition mark or opens teacher windows,
' depending on JyuFLG.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports VB = Microsoft.VisualBasic

Partial Public Class frmLessonS
    Inherits System.Windows.Forms.Form

    Public WithEvents TabControl1 As System.Windows.Forms.TabControl
    ''' <summary>
    ''' Check2DayWKEND, CheckCareAFTN and Check2PDEach are loaded from the lesson's int2DayWKEND,
    ''' intCareAFTN and int2PDEach fields. Each is enabled only while Check3, nothing, and
    ''' Check2PerDay respectively is checked. CheckCareAFTN in turn decides whether Check4 is
    ''' enabled.
    ''' </summary>
    Public WithEvents Check2DayWKEND As System.Windows.Forms.CheckBox
    Public WithEvents CheckCareAFTN As System.Windows.Forms.CheckBox
    Public WithEvents Check2PDEach As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Takes only a sender argument, so it is called directly, for example from Resize, rather than
    ''' wired to the Paint event. Every field it reads is indexed by lNO, which it sets first.
    ''' </summary>
    Public Sub frmLessonS_Paint(ByVal eventSender As Object)

        ' sFin stays False until every control is loaded. Resize and the level buttons ignore
        ' events until then.
        sFin = False

        Try

            ' Val gives 0 for an empty or non-numeric label, and the next line then closes the
            ' form.
            lNO = Val(lblLesson.Text)

            If lNO = 0 Or lNO > gintLesson Then Me.Close() : Exit Sub

            ' When gintOBIFLG is set, Check2PerDay gets a different caption and four
            ' interval-related boxes are hidden instead of shown.
            If gintOBIFLG > 0 Then
                Check2PerDay.Text = "帯で指定された間隔より短い間隔でも配置"
                Check3.Visible = False
                Check2DayWKEND.Visible = False
                Check4.Visible = False
                Check2PDEach.Visible = False
            Else
                Check2PerDay.Text = "１日に２度授業しない指定でも1日２時限まで配置(２時限可)"
                Check3.Visible = True
                Check2DayWKEND.Visible = True
                Check4.Visible = True
                Check2PDEach.Visible = True
            End If

            ' Colour mode: the three name boxes take the lesson's OLE colour. Picture3 falls back
            ' to the system control colour when the stored colour is 0, so an unset colour does
            ' not paint a black swatch. Without colour mode the names are black and Command6 is
            ' disabled.
            If gintLColorFlg > 0 Then
                Me._txtName_0.ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(lNO).lngColor)
                Me._txtName_1.ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(lNO).lngColor)
                Me._txtName_2.ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(lNO).lngColor)



                Me.Command6.Enabled = True
                If Lesson(lNO).lngColor = 0 Then
                    Picture3.BackColor = System.Drawing.SystemColors.Control
                Else
                    Picture3.BackColor = System.Drawing.ColorTranslator.FromOle(Lesson(lNO).lngColor)
                End If

            Else
                Me._txtName_0.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 0))
                Me._txtName_1.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 0))
                Me._txtName_2.ForeColor = System.Drawing.ColorTranslator.FromOle(RGB(0, 0, 0))

                Me.Command6.Enabled = False
                Picture3.BackColor = System.Drawing.SystemColors.Control

            End If

            Me._txtName_0.Text = Trim(Lesson(lNO).strName)
            Me._txtName_1.Text = Trim(Lesson(lNO).strName1)
            Me._txtName_2.Text = Trim(Lesson(lNO).strName2)

            ' Each box is disabled while its stored value is written and then re-enabled. The
            ' dependency checks below then disable any box whose controlling box is unchecked.
            Me.Check2DayWKEND.Enabled = False
            Me.Check2DayWKEND.CheckState = Lesson(lNO).int2DayWKEND
            Me.Check2DayWKEND.Enabled = True
            Me.Check1.Enabled = False
            Me.Check1.CheckState = Lesson(lNO).intNOCount
            Me.Check1.Enabled = True
            Me.Check2PDEach.Enabled = False
            Me.Check2PDEach.CheckState = Lesson(lNO).int2PDEach
            Me.Check2PDEach.Enabled = True
            Me.Check2PerDay.Enabled = False
            Me.Check2PerDay.CheckState = Lesson(lNO).int2PerDay
            Me.Check2PerDay.Enabled = True
            Me.Check3.Enabled = False
            Me.Check3.CheckState = Lesson(lNO).int2DayRun
            Me.Check3.Enabled = True
            Me.Check4.Enabled = False
            Me.Check4.CheckState = Lesson(lNO).int2NoAFTN
            Me.Check4.Enabled = True
            If Check3.CheckState = CheckState.Checked Then
                Me.Check2DayWKEND.Enabled = True
            Else
                Me.Check2DayWKEND.Enabled = False
            End If

            Me.CheckCareAFTN.Enabled = False
            Me.CheckCareAFTN.CheckState = Lesson(lNO).intCareAFTN
            Me.CheckCareAFTN.Enabled = True
            If Me.CheckCareAFTN.CheckState = CheckState.Checked Then
                Me.Check4.Enabled = True
            Else
                Me.Check4.Enabled = False
            End If

            If Me.Check2PerDay.CheckState = CheckState.Checked Then
                Me.Check2PDEach.Enabled = True
            Else
                Me.Check2PDEach.Enabled = False
            End If

            ' iLock packs two flags into one value: tens digit to Lockflg, units digit to JyuFLG.
            ' For example, iLock = 11 gives Lockflg 1 and JyuFLG 1, and iLock = 10 gives Lockflg 1
            ' and JyuFLG 0.
            Lockflg = Int(Lesson(lNO).iLock / 10)
            JyuFLG = Lesson(lNO).iLock Mod 10

            Me.Text = "科目の詳細（" & Trim(Lesson(lNO).strName) & ")"

            _Text1_2.Text = Trim(Lesson(lNO).strZoku2)

            ' optGflg is 0 while the matching option button is checked, so OptGaku_CheckedChanged
            ' ignores this programmatic change. It also exits on sFin, which is still False here.
            optGflg = 0
            ' The school type is coded by which character position holds a marker: 1 for 小, 2 for
            ' 中, 3 for 高, 4–5 for 高専, 5 for 大 and 6 for 他. 高専 is tested before 大 because both use
            ' position 5. Any other value selects the last button.
            If Mid(Lesson(lNO).strsCHOOL, 1, 1) = "小" Then
                _OptGaku_0.Checked = True
            ElseIf Mid(Lesson(lNO).strsCHOOL, 2, 1) = "中" Then
                _OptGaku_1.Checked = True
            ElseIf Mid(Lesson(lNO).strsCHOOL, 3, 1) = "高" Then
                _OptGaku_2.Checked = True
            ElseIf Mid(Lesson(lNO).strsCHOOL, 4, 2) = "高専" Then
                _OptGaku_3.Checked = True
            ElseIf Mid(Lesson(lNO).strsCHOOL, 5, 1) = "大" Then
                _OptGaku_4.Checked = True
            ElseIf Mid(Lesson(lNO).strsCHOOL, 6, 1) = "他" Then
                _OptGaku_5.Checked = True
            Else
                _OptGaku_5.Checked = True
            End If
            optGflg = 1


            ' Command2 is usable only when gintJyugyo or gintSJyugyo is positive.
            If gintJyugyo > 0 Or gintSJyugyo > 0 Then
                Me.Command2.Enabled = True
            Else
                Me.Command2.Enabled = False
            End If

            ' JyuFLG selects which of Frame2 and Frame3 is shown and sets Command2's caption.
            ' Picture1_MouseUp uses the same flag to choose between toggling a cell and opening
            ' teacher windows.
            If JyuFLG = 1 Then
                Me.Command2.Text = "設定へ"
                Frame2.Visible = False
                Frame3.Visible = True
            Else
                Me.Command2.Text = "手直しへ"
                Frame2.Visible = True
                Frame3.Visible = False
            End If

            ' With Lockflg = 1, TabControl1 is hidden and Picture1_MouseUp ignores clicks.
            If Lockflg = 1 Then
                Me.comMODE.Text = "全て表示"
                TabControl1.Visible = False
            Else
                Me.comMODE.Text = "上部を隠す"
                TabControl1.Visible = True

            End If


            ' Combo1 shows the lesson's room by index only when rooms exist. Otherwise it stays
            ' disabled.
            If gintRoom > 0 Then
                Me.Combo1.Enabled = False
                Me.Combo1.SelectedIndex = Lesson(lNO).intRoom
                Me.Combo1.Enabled = True
            Else
                Me.Combo1.Enabled = False
            End If

            Call sComb2Set(Me.Combo2, Lesson(lNO).strZoku1)

            ' Redraws the grid and the two side pictures after all flags above are set, since the
            ' drawing routines may read them.
            Picture1_Paint(Picture1)

            Call PictY_Paint(PicY)
            Call PictJ_Paint(PicJ)

            ' Command9 needs ItteCount above zero. Command10 is off when ItteCountMAX is 0 or
            ' ItteCount has reached it. The school-button and grid-click handlers both raise
            ' ItteCount.
            If ItteCount > 0 Then
                Command9.Enabled = True
            Else
                Command9.Enabled = False
            End If
            If ItteCountMAX = 0 Or ItteCount = ItteCountMAX Then
                Command10.Enabled = False
            Else
                Command10.Enabled = True
            End If


        Catch ex As Exception

        End Try
        ' Set even when a step throws (as frmTeachS_Paint), so the window still takes edits.
        sFin = True

    End Sub


    ''' <summary>
    ''' Runs only after loading has finished and while the form is neither minimized nor disabled.
    ''' </summary>
    Private Sub frmLessonS_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize

        If Me.sFin = False Then Exit Sub


        If Me.WindowState = FormWindowState.Minimized Or Me.Enabled = False Then Exit Sub

        ' Only a normal-state window saves its size, scaled by 15, so a maximized size is not
        ' stored in the SaveSetting store.
        If Me.WindowState = FormWindowState.Normal Then
            ViewSXPic = 15 * Me.Width
            SaveSetting("belneDexT", "SIZE", "ViewSXPic", CStr(ViewSXPic))
            ViewSYPic = 15 * Me.Height
            SaveSetting("belneDexT", "SIZE", "ViewSYPic", CStr(ViewSYPic))
        End If

        ' Font size is the smaller of a width-based and a height-based value. Example: Picture1 is
        ' 560 by 400 with 5 days and 6 hours. Width gives 15*560/20/4.2/5 = 20. Height gives
        ' (15*400-40)/20/2.5/6 ≈ 19.87, which is smaller, so fonSZ ≈ 19.87 and fonSZW ≈ 20.87.
        fonSZ = ((15 * Me.Picture1.Width) / 20) / 4.2 / gintDay
        If fonSZ > ((15 * Me.Picture1.Height - 40) / 20) / 2.5 / gintHour Then
            fonSZ = ((15 * Me.Picture1.Height - 40) / 20) / 2.5 / gintHour
        End If
        fonSZW = fonSZ + 1

        Call frmLessonS_Paint(Me)

    End Sub


    ''' <summary>
    ''' eventSender is late-bound, which Option Strict Off allows, and its Tag holds the button
    ''' index 0–5. Only the button that became checked acts; the one that was unchecked also raises
    ''' this event and is ignored.
    ''' </summary>
    Private Sub OptGaku_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Me.sFin = False Then Exit Sub

        If eventSender.Checked Then

            Dim Index2 As Integer = eventSender.Tag

            If optGflg = 0 Then Exit Sub
            ' Every branch bumps TesuCNT and ItteCount and calls sItteL with the lesson number
            ' before overwriting strsCHOOL with the positional code that frmLessonS_Paint decodes.
            Select Case Index2
                Case 0 '小学
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1 : Call sItteL(lNO)
                    Lesson(lNO).strsCHOOL = "小　　　　　"
                Case 1 '中学
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1 : Call sItteL(lNO)
                    Lesson(lNO).strsCHOOL = "　中　　　　"
                Case 2 '高校
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1 : Call sItteL(lNO)
                    Lesson(lNO).strsCHOOL = "　　高　　　"
                Case 3 '高専
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1 : Call sItteL(lNO)
                    Lesson(lNO).strsCHOOL = "　　　高専　　"
                Case 4 '大学
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1 : Call sItteL(lNO)
                    Lesson(lNO).strsCHOOL = "　　　　大　"
                Case 5 '学校以外
                    TesuCNT = TesuCNT + 1
                    ItteCount = ItteCount + 1 : Call sItteL(lNO)
                    Lesson(lNO).strsCHOOL = "　　　　　他"
            End Select

        End If

    End Sub

    Private Sub PicJ_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicJ.MouseDown
        ' Integer division by &H100000 maps MouseButtons.Left to 1, Right to 2 and Middle to 4.
        ' The shift test turns the True result (-1) into 1 through Abs.
        Dim button As Integer = eventArgs.Button \ &H100000
        Dim shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift))
        Dim csrX As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        ' iMBDown is set only for a press whose Y lies within PicJ's height.
        If Y >= 0 And Y <= PicJ.Height Then

            iMBDown = 1
        End If


    End Sub

    Private Sub Picture1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseDown
        Dim button As Integer = eventArgs.Button \ &H100000
        Dim shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift))
        Dim csrX As Single = eventArgs.X
        Dim csrY As Single = eventArgs.Y

        ' Marks that the press began in Picture1; Picture1_MouseUp acts only while this is 1 and
        ' clears it.
        DwnFlg = 1

    End Sub


    Dim Picture1MouseMoveBusy As Boolean
    Private Sub Picture1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseMove
        Dim button As Integer = eventArgs.Button \ &H100000
        Dim shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift))
        Dim csrX As Single = eventArgs.X
        Dim csrY As Single = eventArgs.Y

        Dim CI, TI, K, RI, CYI, ClassNumber As Integer
        Dim tt As String
        Dim iDay As Integer, iHour As Integer
        Dim CYSTR As Integer

        ' Picture1MouseMoveBusy stops a second MouseMove from running while one is still building the tooltip.
        If Picture1MouseMoveBusy Then Exit Sub
        ' Returns before the divisions below when the cell size is not yet known, which also
        ' avoids a division by zero.
        If pXX = 0 Or pYY = 0 Or pXX = 0 Or pYY = 0 Then Exit Sub

        Picture1MouseMoveBusy = True

        ' Cells are 1-based. For example, with pXX = 50 and csrX = 120, Int(2.4)+1 gives day 3.
        ' Positions past gintDay or gintHour, or left of or above the grid, clear the busy flag
        ' and return.
        iDay = Int(csrX / pXX) + 1
        iHour = Int(csrY / pYY) + 1

        If iDay <= gintDay And iHour <= gintHour And iDay > 0 Then
        Else
            Picture1MouseMoveBusy = False
            Exit Sub
        End If
        If iHour > 0 Then
        Else
            Picture1MouseMoveBusy = False
            Exit Sub
        End If

        CI = lNO

        If iDay > 12 Or iHour > 16 Then
            Exit Sub
        End If

        If CI > gintLesson Then
            ToolTip1.SetToolTip(Picture1, "") 'メッセージを設定する
        Else

            ' intNum(0) counts the entries in the cell. With 3 entries the suffix is "、ほか2", the
            ' number of entries beyond the first one shown.
            If InLesson2020(CI).DDHH(iDay)(iHour).intNum(0) > 1 Then
                tt = "、ほか" & (InLesson2020(CI).DDHH(iDay)(iHour).intNum(0) - 1)
            Else
                tt = ""
            End If

            ' intHOPT(1) = 0 means an empty cell. Its tooltip is blank unless the lesson's iNM
            ' value there is 90, the same mark that Picture1_MouseUp toggles.
            If InLesson2020(CI).DDHH(iDay)(iHour).intHOPT(1) = 0 Then
                If Lesson(CI).iOPT.iNM(iDay, iHour) <> 90 Then
                    ToolTip1.SetToolTip(Picture1, "") 'メッセージを設定する
                Else
                    ToolTip1.SetToolTip(Picture1, "科目禁制：ここから授業を配置できません") 'メッセージを設定する
                End If

            ElseIf InLesson2020(CI).DDHH(iDay)(iHour).intHOPT(1) < 29 Then
                CYI = InLesson2020(CI).DDHH(iDay)(iHour).intNum(1)
                ClassNumber = JUGYO(CYI).CRLT(0).intC
                TI = JUGYO(CYI).CRLT(0).intT
                CI = JUGYO(CYI).CRLT(0).intL

                RI = JUGYO(CYI).CRLT(0).intR
                K = 0
                ToolTip1.SetToolTip(Picture1, "先生:" & Trim(Teach(TI).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(ClassNumber).strName) & "、教室:" & Trim(Room(RI).strName) & tt)

            Else
                ' Other codes point into Sentaku. Row 1 is the default, replaced by the first row
                ' from 1 to intCRLTMAX whose jFlg has "○" at position intKnum(1) and whose lesson
                ' is this one.
                CYI = InLesson2020(CI).DDHH(iDay)(iHour).intNum(1)
                ClassNumber = Sentaku(CYI).CRLT(1).intC
                RI = Sentaku(CYI).CRLT(1).intR
                TI = Sentaku(CYI).CRLT(1).intT
                K = 0
                For CYSTR = 1 To Sentaku(CYI).intCRLTMAX
                    If Mid$(Sentaku(CYI).CRLT(CYSTR).jFlg, InLesson2020(CI).DDHH(iDay)(iHour).intKnum(1), 1) = "○" And CI = Sentaku(CYI).CRLT(CYSTR).intL Then
                        ClassNumber = Sentaku(CYI).CRLT(CYSTR).intC
                        RI = Sentaku(CYI).CRLT(CYSTR).intR
                        CI = Sentaku(CYI).CRLT(CYSTR).intL
                        TI = Sentaku(CYI).CRLT(CYSTR).intT
                        Exit For
                    End If
                Next
                ToolTip1.SetToolTip(Picture1, "先生:" & Trim(Teach(TI).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(ClassNumber).strName) & "、選択:" & Trim(Sentaku(CYI).strName) & "、教室:" & Trim(Room(RI).strName) & tt)

            End If

        End If

        Picture1MouseMoveBusy = False

    End Sub

    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp

        Dim button As Integer = eventArgs.Button \ &H100000
        Dim shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift))
        Dim csrX As Single = eventArgs.X
        Dim csrY As Single = eventArgs.Y

        Dim CI, iDay, iHour As Integer, TI As Integer

        ' Ignored when the lesson is locked or the press did not start in Picture1. DwnFlg is
        ' cleared only after the cell size check passes.
        If Lockflg = 1 Or DwnFlg = 0 Then Exit Sub
        If pXX = 0 Or pYY = 0 Then Exit Sub
        DwnFlg = 0

        Try
            iDay = Int(csrX / pXX) + 1
            iHour = Int(csrY / pYY) + 1

            If iDay <= gintDay And iHour <= gintHour And iDay > 0 Then
            Else
                Exit Sub
            End If
            If iHour > 0 Then
            Else
                Exit Sub
            End If

            Dim cxp As Integer

            ' Mode 0 toggles the cell's prohibition. A value of 90 or 91 is replaced by the
            ' gintKihon value for that cell, which is then drawn. Any other value becomes 90 and
            ' is drawn with pattern 33. A second click on the same cell therefore restores it.
            If JyuFLG = 0 Then '配置生成

                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1 : Call sItteL(lNO)

                '教室制限　クリックした時間に授業を置けなくなる

                Dim iNUM As Integer, iNMK As Integer
                Dim g23 As Graphics
                With Lesson(lNO)
                    iNUM = .iOPT.iNM(iDay, iHour)
                    If iNUM = 90 Or iNUM = 91 Then
                        .iOPT.iNM(iDay, iHour) = gintKihon.iNM(iDay, iHour)
                        iNMK = gintKihon.iNM(iDay, iHour)
                    Else
                        .iOPT.iNM(iDay, iHour) = 90
                        iNMK = 33
                    End If
                    ' Draws straight onto Picture1's image, inset by 5% of a cell. For example,
                    ' pXX = 50 and day 3 give x = 100 + 2.5 = 102.5. Refresh then shows the change
                    ' without a full repaint.
                    g23 = System.Drawing.Graphics.FromImage(Picture1.Image)
                    Call PRcaMaker(ClsO(iNMK), g23, pXX * (iDay - 1) + pXX * 0.05!, pYY * (iHour - 1) + pYY * 0.05!, pX, pY)
                    g23.Dispose()

                    Picture1.Refresh()
                End With

                CI = lNO
                ' When gLessonAFLG is 1, sfrmPaintALL is also called.
                If gLessonAFLG = 1 Then sfrmPaintALL()
            Else
                ' The other mode opens teacher windows for every entry in a non-empty cell. It
                ' asks first unless gintRENDO is 1, in which case the loop below runs without a
                ' prompt.
                If InLesson2020(lNO).DDHH(iDay)(iHour).intNum(0) > 0 Then
                    If gintRENDO <> 1 Then
                        If MsgBox("クリックした授業の先生ウインドウを開きますか？", vbOKCancel, "表示の連動指定") = vbOK Then


                            For i As Integer = 1 To InLesson2020(lNO).DDHH(iDay)(iHour).intNum(0)
                                ' Codes 10–13 and 20–23 take the single teacher from JUGYO row 0.
                                ' Codes 30–33 and 40–43 open every teacher in the Sentaku rows
                                ' 1..intCRLTMAX. Other codes are skipped.
                                Select Case InLesson2020(lNO).DDHH(iDay)(iHour).intHOPT(i)
                                    Case 20, 21, 22, 23, 10, 11, 12, 13
                                        TI = JUGYO(InLesson2020(lNO).DDHH(iDay)(iHour).intNum(i)).CRLT(0).intT
                                        Call sTeachShow(TI)
                                    Case 30, 31, 32, 33
                                        cxp = InLesson2020(lNO).DDHH(iDay)(iHour).intNum(i)
                                        For SI As Integer = 1 To Sentaku(cxp).intCRLTMAX
                                            TI = Sentaku(cxp).CRLT(SI).intT
                                            Call sTeachShow(TI)
                                        Next
                                    Case 40, 41, 42, 43
                                        cxp = InLesson2020(lNO).DDHH(iDay)(iHour).intNum(i)
                                        For SI As Integer = 1 To Sentaku(cxp).intCRLTMAX
                                            TI = Sentaku(cxp).CRLT(SI).intT
                                            Call sTeachShow(TI)
                                        Next
                                    Case Else
                                End Select
                            Next
                        End If
                    End If


                    If gintRENDO = 1 Then
                        For i As Integer = 1 To InLesson2020(lNO).DDHH(iDay)(iHour).intNum(0)
                            Select Case InLesson2020(lNO).DDHH(iDay)(iHour).intHOPT(i)
                                Case 20, 21, 22, 23, 10, 11, 12, 13
                                    TI = JUGYO(InLesson2020(lNO).DDHH(iDay)(iHour).intNum(i)).CRLT(0).intT
                                    Call sTeachShow(TI)
                                Case 30, 31, 32, 33
                                    cxp = InLesson2020(lNO).DDHH(iDay)(iHour).intNum(i)
                                    For SI As Integer = 1 To Sentaku(cxp).intCRLTMAX
                                        TI = Sentaku(cxp).CRLT(SI).intT
                                        Call sTeachShow(TI)
                                    Next
                                Case 40, 41, 42, 43
                                    cxp = InLesson2020(lNO).DDHH(iDay)(iHour).intNum(i)
                                    For SI As Integer = 1 To Sentaku(cxp).intCRLTMAX
                                        TI = Sentaku(cxp).CRLT(SI).intT
                                        Call sTeachShow(TI)
                                    Next
                                Case Else
                            End Select
                        Next

                    End If

                End If

            End If
            ' Lets pending window messages, such as those from opened teacher windows, be handled
            ' before the handler returns.
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception

        End Try

    End Sub

End Class

' Fills the teacher detail form from the Teach record whose index is read from lblTeach, setting
' its names, colors, option checkboxes and homeroom list, then sizes the font and repaints the
' timetable pictures. Resize saves the window size and reruns the same fill. The shared flag sFin
' is False while the fill runs, and Resize and Option2_CheckedChanged ignore events until it is
' True again. Double-clicking a row of the remaining-pieces grid copies that tNOKORI entry into
' the tena globals, runs the teacher mask check and opens frmTEIAN. Moving the mouse over Picture1
' maps the pointer to a day and period cell, shows what is placed there as a tooltip, calls sRendo
' when the class, lesson or room changes, and repaints when the selected item changes.
Option Strict Off
Option Explicit On

Partial Public Class frmTeachS

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Command8 and Command6 are enabled from the ItteModosi counts in frmTeachS_Paint when JyuFLG
    ''' is 1.
    ''' </summary>
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents Command6 As System.Windows.Forms.Button
    ''' <summary>
    ''' Hidden by frmTeachS_Paint when Lockflg is 1.
    ''' </summary>
    Public WithEvents TabControl1 As System.Windows.Forms.TabControl
    Public WithEvents CheckGOZEN As System.Windows.Forms.CheckBox
    Public WithEvents Check1JKin As System.Windows.Forms.CheckBox
    Public WithEvents CheckCLREN As System.Windows.Forms.CheckBox
    Public WithEvents CheckRENBRK As System.Windows.Forms.CheckBox
    Public WithEvents CheckREN As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Shows the absolute value of optRENs and is editable only when optRENs is positive.
    ''' </summary>
    Public WithEvents TextRen As REMOVEcrlfTextBox
    Public WithEvents CheckGakunen As System.Windows.Forms.CheckBox

    Public Sub frmTeachS_Paint(eventSender As Object)

        ' The passed sender is discarded; the method always works on this form.
        eventSender = Me


        ' sFin stays False until the end of the fill, so Resize and Option2_CheckedChanged ignore
        ' the events raised by the control changes below.
        sFin = False
        Call SuspendLayout()
        Try
            tNO = Val(lblTeach.Text)
            ' And binds tighter than Or, so the form closes when index 0 is loaded with gintUsers
            ' = 1, or when the index is past gintTeach. Exit Sub inside the Try skips the
            ' ResumeLayout and sFin = True that follow it.
            If tNO = 0 And gintUsers = 1 Or tNO > gintTeach Then
                Call Close()
                Exit Sub
            End If
            ' lngColor is an OLE color; when colors are on, a stored 0 gives black text but the
            ' default control background for Picture3 rather than black.
            If gintTColorFlg > 0 Then
                Me._txtName_0.ForeColor = ColorTranslator.FromOle(Teach(tNO).lngColor)
                Me._txtName_1.ForeColor = ColorTranslator.FromOle(Teach(tNO).lngColor)
                Me._txtName_2.ForeColor = ColorTranslator.FromOle(Teach(tNO).lngColor)
                Command7.Enabled = True
                If Teach(tNO).lngColor = 0 Then
                    Me.Picture3.BackColor = SystemColors.Control
                Else
                    Me.Picture3.BackColor = ColorTranslator.FromOle(Teach(tNO).lngColor)
                End If
            Else
                Me._txtName_0.ForeColor = ColorTranslator.FromOle(&H0)
                Me._txtName_1.ForeColor = ColorTranslator.FromOle(&H0)
                Me._txtName_2.ForeColor = ColorTranslator.FromOle(&H0)
                Command7.Enabled = False
                Me.Picture3.BackColor = SystemColors.Control
            End If

            Me._txtName_0.Text = Trim(Teach(tNO).strName)
            Me._txtName_1.Text = Trim(Teach(tNO).strName1)
            Me._txtName_2.Text = Trim(Teach(tNO).strName2)

            ' iLock packs two flags as decimal digits: the tens digit goes to Lockflg and the ones
            ' digit to JyuFLG, so iLock = 11 gives 1 and 1, and iLock = 10 gives 1 and 0.
            Lockflg = Int(Teach(tNO).iLock / 10)
            JyuFLG = Teach(tNO).iLock Mod 10
            If tNO = 0 Then
                Me.Text = "先生の詳細（" & " 未設定 )"
            Else
                Dim btmp As Integer
                Dim stmp As Integer
                Dim etmp As Integer
                Dim wtmp As Integer
                '先生Check work 
                Call fTJcheck(tNO, btmp, etmp, stmp, wtmp)
                ' The title shows the value fTJcheck writes into its fourth argument, stmp,
                ' followed by h.
                Me.Text = "先生の詳細（" & Trim(Teach(tNO).strName) & " " & stmp & "h)"
            End If

            '第二情報  
            Me._Text1_0.Text = Trim(Teach(tNO).strZoku4)
            Me._Text1_2.Text = Trim(Teach(tNO).strZoku2)
            Me._Text1_3.Text = Trim(Teach(tNO).strZoku6)

            '作成オプション 
            '１日時間
            Me.Text1JKN.Text = Trim(CStr(Math.Abs(Teach(tNO).optNJKN)))
            '時間数設定
            If gintJyugyo > 0 Or gintSJyugyo > 0 Then
                Me.Command2.Enabled = True
            Else
                Me.Command2.Enabled = False
            End If
            Me.CheckJIKAN.Enabled = False
            ' The sign of optMAX carries the on/off state and its magnitude the count: a positive
            ' value checks CheckJIKAN and shows that count, while zero or less leaves it unchecked
            ' and shows the absolute value of gintOPTMAX instead.
            If Teach(tNO).optMAX > 0 Then
                Me.CheckJIKAN.CheckState = System.Windows.Forms.CheckState.Checked
                Me.TextDAY.Enabled = True
                Me.TextDAY.Text = CStr(Math.Abs(Teach(tNO).optMAX))
            Else
                Me.CheckJIKAN.CheckState = System.Windows.Forms.CheckState.Unchecked
                Me.TextDAY.Text = CStr(Math.Abs(gintOPTMAX))
                Me.TextDAY.Enabled = False
            End If
            Me.CheckJIKAN.Enabled = True

            '連続時間数
            Me.CheckREN.Enabled = False
            ' This test decides the CheckRENBRK enabling; the final CheckREN state and TextRen
            ' text are set again further down from optRENs alone.
            If Teach(tNO).optRENs > 0 OrElse gintOPTREN > 0 Then
                If Teach(tNO).optRENs > 0 Then
                    Me.CheckREN.CheckState = System.Windows.Forms.CheckState.Checked
                    Me.TextRen.Enabled = True
                Else
                    Me.TextRen.Enabled = False
                End If
                Me.TextRen.Text = CStr(CInt(Math.Abs(Teach(tNO).optRENs)))

                If gintHiruyasumi > 0 Then
                    Me.CheckRENBRK.Enabled = True
                Else
                    Me.CheckRENBRK.Enabled = False
                End If
            Else
                Me.CheckREN.CheckState = System.Windows.Forms.CheckState.Unchecked
                '2009/10/29 追加
                Me.TextRen.Text = CStr(Math.Abs(gintOPTREN))
                Me.CheckRENBRK.Enabled = False
            End If
            Me.CheckREN.Enabled = True

            ' With JyuFLG = 1, Frame3 replaces Frame2, Command6 needs ItteModosi.ItteCount above
            ' 0, and Command8 is off when ItteCountMAX is 0 or the count has reached it.
            If JyuFLG = 1 Then
                Me.Command2.Text = "設定へ"
                Me.Frame2.Visible = False
                Me.Frame3.Visible = True
                If ItteModosi.ItteCount > 0 Then
                    Me.Command6.Enabled = True
                Else
                    Me.Command6.Enabled = False
                End If
                If ItteModosi.ItteCountMAX = 0 Or ItteModosi.ItteCount = ItteModosi.ItteCountMAX Then
                    Me.Command8.Enabled = False
                Else
                    Me.Command8.Enabled = True
                End If
            Else
                Me.Frame2.Visible = True
                Me.Frame3.Visible = False
                Me.Command2.Text = "手直しへ"
            End If
            '先生残り駒 備なし



            Call grdNOKORISET()


            If Lockflg = 1 Then
                Me.comMODE.Text = "全て表示"
                Me.TabControl1.Visible = False
            Else
                Me.comMODE.Text = "上部を隠す"
                Me.TabControl1.Visible = True
            End If

            '担任 
            If gintClass > 0 Then
                Me.Combo1.Items.Clear()
                Me.Combo1.Enabled = False
                Dim bw As Integer
                Me.Combo1.Items.Insert(0, "担任なし")
                ' Items are inserted at the same index as the class number, so the combo index
                ' equals intRoom, with 0 meaning no homeroom. A class whose trimmed name matches
                ' strZoku3 sets intRoom; with duplicate names the last match wins, and with no
                ' match intRoom keeps its stored value.
                For bw = 1 To gintClass
                    Me.Combo1.Items.Insert(bw, Trim(Class_Renamed(bw).strName))
                    If Trim(Teach(tNO).strZoku3) = Trim(Class_Renamed(bw).strName) Then Teach(tNO).intRoom = bw
                Next
                ' An index beyond the current class count falls back to 0, the no-homeroom entry.
                If Teach(tNO).intRoom > gintClass Then Teach(tNO).intRoom = 0
                Me.Combo1.SelectedIndex = Teach(tNO).intRoom
                Me.Combo1.Enabled = True
            Else
                Me.Combo1.Items.Clear()
                Me.Combo1.Items.Add("＊")
                Me.Combo1.Enabled = False
            End If

            ' _Check1, CheckNJKN, CheckONAJ, CheckCLREN and CheckREN are enabled again at the end
            ' of the fill; CheckGOZEN and Check1JKin get their enabled state from the optNJKN test
            ' below.
            Me._Check1_0.Enabled = False
            Me._Check1_1.Enabled = False
            Me._Check1_2.Enabled = False
            Me.CheckNJKN.Enabled = False
            Me.CheckONAJ.Enabled = False
            Me.CheckCLREN.Enabled = False

            Me.CheckGOZEN.Enabled = False
            Me.Check1JKin.Enabled = False
            Me.CheckREN.Enabled = False


            If Teach(tNO).strZoku5 = "非常勤" Then
                Me._Check1_0.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Me._Check1_0.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If Teach(tNO).optRENZOK = 1 Then
                Me._Check1_1.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Me._Check1_1.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If Teach(tNO).opt1JKN = 1 Then
                Me._Check1_2.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Me._Check1_2.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            '常時１日時間
            If Teach(tNO).optNJKN >= 1 Then
                Me.CheckNJKN.CheckState = System.Windows.Forms.CheckState.Checked
                Me.Text1JKN.Enabled = True
            Else
                Me.CheckNJKN.CheckState = System.Windows.Forms.CheckState.Unchecked
                Me.Text1JKN.Enabled = False
            End If
            ' CheckGOZEN and Check1JKin are usable when the teacher has optNJKN of 1 or more or
            ' the global gintOPT1JKN is above 0; otherwise they stay disabled.
            If Teach(tNO).optNJKN >= 1 OrElse gintOPT1JKN > 0 Then
                Me.CheckGOZEN.Enabled = True
                Me.Check1JKin.Enabled = True
            Else
                Me.CheckNJKN.CheckState = System.Windows.Forms.CheckState.Unchecked
                Me.CheckGOZEN.Enabled = False
                Me.Check1JKin.Enabled = False
            End If

            If Teach(tNO).optONAJ >= 1 Then
                Me.CheckONAJ.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Me.CheckONAJ.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            '連続打ち切り
            If Teach(tNO).optRENBRK = 0 Then '初期値 1 打ち切りしない
                ' The check is inverted against the stored value: optRENBRK = 0 shows checked and
                ' any other value unchecked.
                Me.CheckRENBRK.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Me.CheckRENBRK.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            'チェック_先生連続
            If Teach(tNO).optTCLSRen = 1 Then
                Me.CheckCLREN.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Me.CheckCLREN.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            '午前のみ
            '追加
            If Teach(tNO).optGOZEN = 1 Then
                Me.CheckGOZEN.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Me.CheckGOZEN.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            '１日に１回
            '追加
            If Teach(tNO).opt1JKin = 1 Then
                Me.Check1JKin.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Me.Check1JKin.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            '2009/10/29
            Me.TextRen.Text = Math.Abs(Teach(tNO).optRENs).ToString
            ' This block sets the final CheckREN state and TextRen text, overriding the earlier
            ' assignments: optRENs of 3 shows 3 checked, while -3 shows 3 unchecked with TextRen
            ' disabled.
            If Teach(tNO).optRENs > 0 Then
                Me.CheckREN.CheckState = System.Windows.Forms.CheckState.Checked
                Me.TextRen.Enabled = True
            Else
                Me.CheckREN.CheckState = System.Windows.Forms.CheckState.Unchecked
                Me.TextRen.Enabled = False
            End If

            If Teach(tNO).optGakunen > 0 Then
                Me.CheckGakunen.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Me.CheckGakunen.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If

            Me.CheckREN.Enabled = True
            Me._Check1_0.Enabled = True
            Me._Check1_1.Enabled = True
            Me._Check1_2.Enabled = True
            Me.CheckNJKN.Enabled = True
            Me.CheckONAJ.Enabled = True
            Me.CheckCLREN.Enabled = True
            Call sComb2Set(Me.Combo2, Teach(tNO).strZoku1)

            ' Font size is the smaller of a width-based and a height-based fit for the day by
            ' period grid. Example: Picture1 840 wide with gintDay 5 gives 15*840/20/4.2/5 = 30;
            ' 600 high with gintHour 6 gives (9000-40)/20/2.5/6 ≈ 29.87, so fonSZ ≈ 29.87 and
            ' fonSZW ≈ 30.87.
            fonSZ = 15 * Picture1.Width / 20 / 4.2 / gintDay
            If fonSZ > (15 * Picture1.Height - 40) / 20 / 2.5 / gintHour Then fonSZ = (15 * Picture1.Height - 40) / 20 / 2.5 / gintHour
            fonSZW = fonSZ + 1
            ' Picture1, PicY and PicJ are repainted last, after every field and option has been
            ' loaded.
            Call Picture1_Paint(Picture1)
            Call PictY_Paint(Me.PicY)
            Call PictJ_Paint(Me.PicJ)
        Catch ex As Exception
        End Try

        ' Any exception in the fill is swallowed, and layout resumes and sFin turns True whether
        ' or not the fill completed.
        Call ResumeLayout(False)
        sFin = True

    End Sub

    Private Sub frmTeachS_Resize(eventSender As Object, eventArgs As EventArgs) Handles Me.Resize
        ' Resizes during the fill are ignored because sFin is False then; a minimized or disabled
        ' form is skipped too.
        If sFin = False Then Exit Sub
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Or Me.Enabled = False Then
            Exit Sub
        End If

        ' Only the normal window size is stored, multiplied by 15, under belneDexT/SIZE through
        ' SaveSetting, so maximized sizes are not saved.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            ViewSXPic = 15 * Me.Width
            Call SaveSetting("belneDexT", "SIZE", "ViewSXPic", ViewSXPic)
            ViewSYPic = 15 * Me.Height
            Call SaveSetting("belneDexT", "SIZE", "ViewSYPic", ViewSYPic)
        End If

        fonSZ = 15 * Picture1.Width / 20 / 4.2 / gintDay
        If fonSZ > (15 * Picture1.Height - 40) / 20 / 2.5 / gintHour Then fonSZ = (15 * Picture1.Height - 40) / 20 / 2.5 / gintHour
        fonSZW = fonSZ + 1

        ' Resizing reruns the whole fill, reloading every field from Teach(tNO), recomputing the
        ' font size and repainting.
        Call frmTeachS_Paint(Me)

    End Sub

    Private NokoriDoubleClickBusy As Boolean
    Private Sub grdNokori_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdNokori.CellMouseDoubleClick
        Try
            ' When tNOKORI(0).intNum is 0 the message is shown and the handler stops before the
            ' busy flag is set.
            If tNOKORI(0).intNum = 0 Then
                MsgBox(Trim(Teach(tNO).strName) + "先生には残り駒がありません", MsgBoxStyle.OkOnly, "残り駒なし")
                Exit Sub
            End If

            ' NokoriDoubleClickBusy blocks a second double-click while one is being handled; every exit after it is
            ' set clears it again.
            If NokoriDoubleClickBusy Then Exit Sub
            NokoriDoubleClickBusy = True


            TeachTeNaMode = 5
            ' A header double-click gives RowIndex -1; the array access then throws, and the Catch
            ' ends the handler with NokoriDoubleClickBusy cleared.
            Dim ii As Integer = e.RowIndex

            ' The grid row index maps straight to the tNOKORI index. Ktype is stored plus one in
            ' TenaSJ, and the mask check receives TenaSJ * 20, so Ktype 0 gives TenaSJ 1 and a
            ' mask argument of 20.
            TenaSJ = tNOKORI(ii).Ktype + 1
            tenaNUM = tNOKORI(ii).intNum
            tenaJnum = tNOKORI(ii).intJnum
            tenaKnum = tNOKORI(ii).intKnum
            tenaLen = tNOKORI(ii).intLEN
            TenaDD = 0 : TenaHH = 0

            '先生マスク有りはスルー（制約画面以外先生マスクはスルーするため）
            If fTeachMASKCheck(tenaNUM, TenaSJ * 20, 0) Then
                MsgBox("先生マスクが有効なため、提案できません", MsgBoxStyle.OkOnly, "マスクされています")
                NokoriDoubleClickBusy = False
                Exit Sub
            End If

            ' The form is restored to normal before frmTEIAN is shown modelessly with mdi2020 as
            ' owner; Show returns at once, so the busy flag clears right after.
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
            frmTEIAN.Instance.Show(mdi2020.Instance)
        Catch ex As Exception
        End Try
        ' Reached after normal completion and after any caught exception.
        NokoriDoubleClickBusy = False
    End Sub

    Private Sub grdNokori_Scroll(eventSender As Object, eventArgs As EventArgs)
        ' Refills the grid through grdNOKORISET each time it scrolls.
        Call grdNOKORISET()
    End Sub


    Private Sub Option2_CheckedChanged(eventSender As Object, eventArgs As EventArgs)
        If sFin = False Then Exit Sub

        ' Only the option that becomes checked updates TenaFLG; its Tag is converted to Integer
        ' through late binding, so it must hold a number.
        If eventSender.Checked Then
            Dim jj As Integer = eventSender.Tag
            TenaFLG = jj
        End If
    End Sub


    Private Sub Picture1_MouseDown(eventSender As Object, eventArgs As MouseEventArgs) Handles Picture1.MouseDown
        ' Dividing by &H100000 turns MouseButtons into 1 for left, 2 for right and 4 for middle;
        ' Shift becomes 1 when the Shift key is down, because CInt(True) is -1.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        ' Only DwnFlg is kept; it records that a button went down over Picture1.
        DwnFlg = 1
    End Sub
    Private Picture1MouseMoveBusy As Boolean
    ''' <summary>
    ''' The class, lesson and room last passed to sRendo, so it is called only when that triple
    ''' changes; all start at 0.
    ''' </summary>
    Private LastRendoLesson, LastRendoClass, LastRendoRoom As Integer
    Private Sub Picture1_MouseMove(eventSender As Object, eventArgs As MouseEventArgs) Handles Picture1.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        ' Picture1MouseMoveBusy stops re-entry while a tooltip is being built. pXX and pYY are the cell width and
        ' height; a zero in either means no grid size is known yet.
        If Picture1MouseMoveBusy = True Or pXX = 0 Or pYY = 0 Or X < 0 Or Y < 0 Then Exit Sub
        If pXX = 0 Or pYY = 0 Then Exit Sub
        Picture1MouseMoveBusy = True
        Dim i As Integer
        ' Cells are numbered from 1: with pXX = 50, X = 120 gives Int(2.4) + 1 = 3. Results past
        ' gintDay or gintHour are clamped to the last day or period.
        Dim ii As Integer = (Int(X / pXX) + 1)
        Dim jj As Integer = (Int(Y / pYY) + 1)
        Dim Max22, Max23, Max24, Max25 As Integer, jj2 As String
        Dim SS1, SS2 As Integer
        Dim iTemp As Integer
        Dim k As Integer
        If ii < 0 Then ii = 0
        If ii > gintDay Then ii = gintDay
        If jj < 0 Then jj = 0
        If jj > gintHour Then jj = gintHour
        ' The previous selection, compared at the end to decide whether Picture1 must be
        ' repainted.
        SS1 = intSSJJ : SS2 = sjFlg


        '先生備考があればそれを表示
        iTemp = tNO

        ' An index past gintTeach clears the tooltip and the selection.
        If iTemp > gintTeach Then
            ToolTip1.SetToolTip(Me.Picture1, "")
            intSSJJ = 0 : sjFlg = 0
        Else
            ' intNum(0) counts the items in the cell; above 1 the tooltip adds how many others
            ' there are, so 3 gives 、ほか2.
            If InTeach2020(iTemp).DDHH(ii)(jj).intNum(0) > 1 Then
                jj2 = "、ほか" & CStr(InTeach2020(iTemp).DDHH(ii)(jj).intNum(0) - 1)
            Else
                jj2 = ""
            End If

            ' intHOPT(1) picks the kind of cell: 0 is empty, any other value below 29 a basic
            ' lesson from JUGYO, and 29 or above an elective from Sentaku. An empty cell shows the
            ' prohibition text only when iNM is 90 and leaves Max22 to Max24 at 0, so sRendo gets
            ' zeros if the previous triple differed.
            If InTeach2020(iTemp).DDHH(ii)(jj).intHOPT(1) = 0 Then
                If Teach(iTemp).iOPT.iNM(ii, jj) <> 90 Then
                    ToolTip1.SetToolTip(Me.Picture1, "")
                Else
                    ToolTip1.SetToolTip(Me.Picture1, "先生禁制:ここには授業が配置できません")
                End If
            ElseIf InTeach2020(iTemp).DDHH(ii)(jj).intHOPT(1) < 29 Then
                ' intNum(1) is the JUGYO index; its CRLT(0) entry supplies class, room and lesson.
                k = InTeach2020(iTemp).DDHH(ii)(jj).intNum(1)

                intSSJJ = k
                sjFlg = 1

                '基本時間割 
                Max22 = JUGYO(k).CRLT(0).intC : Max23 = JUGYO(k).CRLT(0).intR : Max24 = JUGYO(k).CRLT(0).intL
                iTemp = JUGYO(k).CRLT(0).intT '大元 
                Max25 = 0 '  0:基本
                ToolTip1.SetToolTip(Me.Picture1, "ｸﾗｽ:" & Trim(Class_Renamed(Max22).strName) & "、科目:" & Trim(Lesson(Max24).strName) & "、教室:" & Trim(Room(Max23).strName) & jj2)
            Else
                ' intNum(1) is the Sentaku index here. CRLT(1) is the default; the loop takes the
                ' first entry for this teacher whose jFlg has ○ at the 1-based position
                ' intKnum(1).
                Max25 = InTeach2020(iTemp).DDHH(ii)(jj).intNum(1) : intSSJJ = Max25 : sjFlg = 2
                '選択科目 
                Max22 = Sentaku(Max25).CRLT(1).intC : Max23 = Sentaku(Max25).CRLT(1).intR
                Max24 = Sentaku(Max25).CRLT(1).intL : k = 0

                For i = 1 To Sentaku(Max25).intCRLTMAX
                    If Mid$(Sentaku(Max25).CRLT(i).jFlg, InTeach2020(iTemp).DDHH(ii)(jj).intKnum(1), 1) = "○" And iTemp = Sentaku(Max25).CRLT(i).intT Then
                        Max22 = Sentaku(Max25).CRLT(i).intC : Max23 = Sentaku(Max25).CRLT(i).intR
                        Max24 = Sentaku(Max25).CRLT(i).intL : iTemp = Sentaku(Max25).CRLT(i).intT

                        Exit For
                    End If
                Next

                ToolTip1.SetToolTip(Me.Picture1, "ｸﾗｽ:" & Trim(Class_Renamed(Max22).strName) & "、科目:" & Trim(Sentaku(Max25).strName) & "(" & Trim(Lesson(Max24).strName) & ")、教室:" & Trim(Room(Max23).strName) & jj2)
            End If
            If LastRendoClass <> Max22 Or LastRendoLesson <> Max24 Or LastRendoRoom <> Max23 Then
                Call sRendo(Max22, Max24, Max23)
                LastRendoClass = Max22 : LastRendoLesson = Max24 : LastRendoRoom = Max23
            End If
        End If

        '次の行に抜けた場合、備考が残る為の試験  

        If SS1 <> intSSJJ Or SS2 <> sjFlg Then
            ' Picture1 is repainted only when the selected item or its kind changed and JyuFLG is
            ' 1.
            If JyuFLG = 1 Then
                Call Picture1_Paint(Picture1)
            End If
        End If
        Picture1MouseMoveBusy = False
    End Sub
End Class

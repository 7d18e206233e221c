'先生時数表(教科別）
Option Strict Off
Option Explicit On
Public Class frmTeachJA
    Inherits System.Windows.Forms.Form
    Dim XX As Integer
    Dim Pcount As Integer
    Dim yy As Integer
    Dim CurPoint As Integer
    Dim modeFLG As Integer
    Dim updateFLG As Integer
    Dim popupMODE As Integer
    Dim fonSZ, fonSZW As Single
    Dim pX, pY, pXX, pYY As Single
    Dim busy As Integer
    ''' <summary>
    ''' Stays False until Load has finished its first paint, so the Resize events raised while Load
    ''' sets Width and Height do not repaint a half-built form.
    ''' </summary>
    Private sFin As Boolean = False

    Public Picture1() As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Holds the single form handed out by Instance; a closed, disposed form is replaced by a fresh
    ''' one on the next access.
    ''' </summary>
    Private Shared _instance As frmTeachJA

    Public Shared ReadOnly Property Instance() As frmTeachJA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmTeachJA()
            Return _instance
        End Get
    End Property

    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error Resume Next
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves the four page and zoom buttons that Load wires up. The button's Tag picks
    ''' the action, and a non-numeric Tag does nothing. Every branch repaints, and the final
    ''' OnResize raises Resize, which repaints again once sFin is set.
    ''' </summary>
    Public Sub Command3_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
        Dim obj As Object

        If IsNumeric(eventSender.Tag) = False Then Exit Sub

        Select Case CInt(eventSender.Tag)
            Case 0  '次頁
                ' Moves forward only while a later page exists. With gintTeach 50 and Pcount 20,
                ' CurPoint 21 moves to 41, but 41 stays put because 61 is past 50.
                If Not (CurPoint + Pcount > gintTeach) Then
                    If gintTeach > 0 And gintTeach > Pcount Then
                        For Each obj In Picture1
                        Next obj

                    End If
                    CurPoint = CurPoint + Pcount
                    frmTeachJA_Paint(Me)
                End If

            Case 1  '前頁
                If CurPoint > 1 Then
                    If gintTeach > 0 And gintTeach > Pcount Then
                        For Each obj In Picture1
                        Next obj

                    End If
                    CurPoint = CurPoint - Pcount
                    ' Stepping back from a page start that is not a multiple of Pcount could go
                    ' below 1, so it is clamped to the first teacher.
                    If CurPoint < 1 Then CurPoint = 1
                    frmTeachJA_Paint(Me)
                End If

            Case 3  '縮小
                If fonSZ > 2 Then
                    If gintTeach > 0 And gintTeach > Pcount Then
                        For Each obj In Picture1
                        Next obj

                    End If
                    ' Shrinks the tile width and height by the same ratio, so the aspect is kept
                    ' and Paint's fonSZ (tile width / 155) drops by exactly one. Default 1100 x
                    ' 380 gives fonSZ 7.10, and one step gives about 945 x 326, so fonSZ becomes
                    ' 6.10. Below fonSZ 2 the step is refused.
                    ViewXpT2 = ViewXpT2 * (fonSZ - 1) / fonSZ
                    ViewYpT2 = ViewYpT2 * (fonSZ - 1) / fonSZ
                    fonSZ = fonSZ - 1
                    frmTeachJA_Paint(Me)
                End If

            Case 2  '拡大
                ' Tile sizes are in units 15 times a pixel (Paint converts with 1/15), so this
                ' compares the grown tile against the MDI parent's width in the same units.
                If ViewXpT2 + 100 < 15 * mdi2020.Instance.Width Then
                    If gintTeach > 0 And gintTeach > Pcount Then
                        For Each obj In Picture1
                        Next obj

                    End If
                    ViewXpT2 = ViewXpT2 * (fonSZ + 1) / fonSZ
                    ViewYpT2 = ViewYpT2 * (fonSZ + 1) / fonSZ
                    fonSZ = fonSZ + 1
                    frmTeachJA_Paint(Me)
                End If

        End Select
        OnResize(New System.EventArgs())
    End Sub

    Private Sub Command6_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        ' Blocks re-entry while the input box or a detail window is opening; st is cleared on the
        ' normal exits and after an error.
        Static st As Boolean
        If st = True Then Exit Sub
        st = True
        On Error GoTo ErorrHND

        Dim strSearch As String
        Dim flg, i As Integer
        Dim frm As Object
        Dim ff As frmTeachJS

        ' Nothing to search with no teachers; the jump still clears st.
        If gintTeach <= 0 Then GoTo EXIT_Renamed

        flg = 0
        strSearch = FenteRio.InhInputBox("検索する先生名称を入力してください" & vbCr & vbCr & _
                                  "名称に検索文字列が含まれる先生の詳細ウインドウを開きます", _
                                  "先生名称の検索", "", -1, -1)
        If strSearch = "" Then GoTo EXIT_Renamed
        ' Every teacher whose trimmed name contains the trimmed search text is a match, so several
        ' detail windows can open from one search.
        For i = 1 To gintTeach
            If InStr(Trim(Teach(i).strName), Trim(strSearch)) Then
                flg = 1
                gintTNO = i
                Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                ' If a detail window whose LblTeach shows this index is already open, it is raised
                ' and the whole search ends there, skipping any later matches and the not-found
                ' message.
                For Each frm In mdi2020.Instance.MdiChildren
                    If "frmTeachJS" = frm.Name Then
                        If Val(frm.LblTeach.Text) = i Then
                            frm.Show()
                            frm.WindowState = System.Windows.Forms.FormWindowState.Normal
                            frm.BringToFront()
                            st = False
                            Exit Sub

                        End If
                    End If
                Next frm
                ' A new ff instance is shown for each match, with gintTNO set just before each
                ' Show.
                ff = New frmTeachJS
                ff.Show()
                ff.BringToFront()
            End If
        Next i
        If flg = 0 Then
            MsgBox("[" & strSearch & "]を含む先生が見つかりませんでした", MsgBoxStyle.Critical, "先生名称の検索")
        End If
EXIT_Renamed:
        st = False
        On Error Resume Next
        Exit Sub

ErorrHND:
        ' Resume clears the error state before the message, and st is released so the button works
        ' again; any error gives this same message.
        Resume ERRMSG
ERRMSG:
        MsgBox("メモリまたはディスク容量が不足してきました", MsgBoxStyle.OkOnly, "システムリソース不足")
        st = False
    End Sub

    Private Sub frmTeachJA_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim LOOPFLG As Integer

        Me.Enabled = False
        ' Removing before adding leaves each button with one Click subscription even if Load runs
        ' again on the same form.
        RemoveHandler _Command3_0.Click, AddressOf Command3_Click
        AddHandler _Command3_0.Click, AddressOf Command3_Click
        RemoveHandler _Command3_1.Click, AddressOf Command3_Click
        AddHandler _Command3_1.Click, AddressOf Command3_Click
        RemoveHandler _Command3_2.Click, AddressOf Command3_Click
        AddHandler _Command3_2.Click, AddressOf Command3_Click
        RemoveHandler _Command3_3.Click, AddressOf Command3_Click
        AddHandler _Command3_3.Click, AddressOf Command3_Click
        LOOPFLG = 0
        modeFLG = 0
        updateFLG = 0
        popupMODE = 0
        CurPoint = 1

        sfrmEnableALLnMe(Me, False)
        sJSSETALL(False)

        PictureBoxARM(Picture1, gintTeach, False)

        On Error GoTo ERR_Renamed
        ' A zero ViewXFT2 means no saved window size, so a default scaled by the system font ratio
        ' is used. Otherwise the size saved by FormClosing (15 times Width) is converted back.
        If ViewXFT2 = 0 Then
            Me.Width = 394.6666666666667 / GSngSysFntHRatio
            Me.Height = 271.2 / GSngSysFntHRatio
        Else
            Me.Width = 0.06666666666666667 * ViewXFT2
            Me.Height = 0.06666666666666667 * ViewYFT2
        End If
        ' Default tile size in the 15x units; zoom and FormClosing change and save it.
        If ViewXpT2 = 0 Then
            ViewXpT2 = 1100
            ViewYpT2 = 380

        End If

        ' Columns and rows are the usable area divided by a tile plus a 5% gap. With font ratio 1
        ' and the default size, (5920 - 100) / 1155 gives 5 columns, (4068 - 900) / 399 gives 7
        ' rows, and Pcount is 35.
        XX = Int((15 * Me.Width - 100 / GSngSysFntHRatio) / (ViewXpT2 * 1.05))
        yy = Int((15 * Me.Height - 900 / GSngSysFntHRatio) / (ViewYpT2 * 1.05))
        If XX = 0 Then XX = 1
        If yy = 0 Then yy = 1
        Pcount = XX * yy

        sfrmEnableALLnMe(Me, True)
        Me.Enabled = True

        ' A combined value above 4 marks this guide as already handled (2), so the branch below is
        ' skipped. Otherwise the guide is shown once and the flag is set to 1.
        If MESfrmClassJA + MESfrmLessonJA + MESfrmRoomJA + MESfrmTeachJA > 4 Then
            MESfrmTeachJA = 2
        End If
        If MESfrmTeachJA = 0 Then
            gstrGuideMES(1) = "登録されている授業や選択・合同・展開・ＴＴ授業の合計時数を一覧出来ます。" & vbCr & vbCr & _
            "背景の色が水色は「不足」、ピンク色は「過剰」を示します。" & vbCr & vbCr & _
            "名称をダブルクリックして詳細ウインドウを開き内訳の明細を確認し編集を行います"
            gintGuideFLG = 1
            frmAutoReport.Instance().Visible = True
            gintGuideNum = 0
            MESfrmTeachJA = 1
        End If

        frmTeachJA_Paint(Me)
        sFin = True

        Exit Sub

' For error 7, Resume retries the failing line. LOOPFLG counts up, so six retries run before the
' seventh failure closes the form. Other errors are reported and the line is skipped.
ERR_Renamed:
        Select Case Err.Number
            Case 7
                If LOOPFLG > 5 Then
                    MsgBox("メモリまたはディスクの作業領域が不足しています。処理を正常に続けられません。", _
                        MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "memory error")
                    Me.Close()
                    Exit Sub
                End If
                LOOPFLG = LOOPFLG + 1
                Resume
            Case Else
                MsgBox("Load Error " & Err.Number, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Load Error")
                Resume Next
        End Select

    End Sub


    Public Sub frmTeachJA_Paint(ByVal eventSender As Object)
        Dim Xpoint As Integer
        Dim i As Integer


        ' XX is zeroed by FormClosing, so a closed form never lays out. A minimized form is also
        ' skipped, since its size would give no columns.
        If XX = 0 Or Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            Exit Sub
        End If
        XX = Int((15 * Me.Width - 100 / GSngSysFntHRatio) / (ViewXpT2 * 1.05))
        yy = Int((15 * Me.Height - 900 / GSngSysFntHRatio) / (ViewYpT2 * 1.05))
        ' A form too small for one tile is grown to fit one. Changing Width or Height raises
        ' Resize, which calls back here once sFin is set.
        If XX = 0 Then Me.Width = 0.06666666666666667 * (ViewXpT2 * 1.05) : XX = 1
        If yy = 0 Then Me.Height = 0.06666666666666667 * (ViewYpT2 * 1.05 + 900 / GSngSysFntHRatio) : yy = 1
        Pcount = XX * yy
        ' Font size is the smaller of tile width / 155 and tile height / 50. The default 1100 x
        ' 380 gives 7.10 against 7.6, so 7.10.
        fonSZ = ViewXpT2 / 155
        If fonSZ > ViewYpT2 / 50 Then fonSZ = ViewYpT2 / 50
        fonSZW = fonSZ + 1 'グリットを書いた後文字を描ける必要があるため余白を設ける
        pX = ViewXpT2 / 5
        pXX = (ViewXpT2 - 20) / 6
        pY = (ViewYpT2 - fonSZW) / 5
        pYY = (ViewYpT2 - fonSZW - 20) / 6

        If Pcount > 1 Then
            ' Snaps CurPoint to the start of its page. With Pcount 35, CurPoint 36 stays 36; if
            ' zooming changes Pcount to 20, CurPoint 36 becomes Int(1.75)*20+1 = 21.
            CurPoint = Int((CurPoint - 1) / Pcount) * Pcount + 1

        End If

        ' Past the last teacher, for example after teachers were removed, the view goes back to
        ' the first page.
        If CurPoint > gintTeach Then CurPoint = 1

        If gintTeach >= 0 Then
            ' The array is indexed 1 to gintTeach, so a changed teacher count rebuilds it before
            ' any tile is touched.
            If UBound(Picture1) <> gintTeach Then PrePictureBox(Me, Picture1, gintTeach)

        End If

        On Error GoTo ErrorHandler
        If gintTeach > 0 Then
            For i = 1 To gintTeach

                ' Only the current page is laid out row by row. With XX 5, Pcount 35, CurPoint 36
                ' and font ratio 1, teacher 42 sits in column 41 mod 5 = 1 at Left (1155 + 10) /
                ' 15 = 77.7. Its row is Int((41 mod 35) / 5) = 1, at Top (399 + 480) / 15 = 58.6.
                If (i >= CurPoint And i < CurPoint + Pcount) Then

                    Picture1(i).Width = 0.06666666666666667 * ViewXpT2
                    Picture1(i).Height = 0.06666666666666667 * ViewYpT2
                    Picture1(i).Left = 0.06666666666666667 * (((i - 1) Mod XX) * ViewXpT2 * 1.05 + 10)
                    Picture1(i).Top = 0.06666666666666667 * (Int(((i - 1) Mod Pcount) / XX) * ViewYpT2 * 1.05 + 480 / GSngSysFntHRatio)
                    Picture1(i).Visible = True

                    Call Picture1_Paint(Picture1(i))
                    ' Remove before Add keeps repeated paints from stacking duplicate handlers on
                    ' the same tile.
                    RemoveHandler Picture1(i).DoubleClick, AddressOf Picture1_DoubleClick
                    AddHandler Picture1(i).DoubleClick, AddressOf Picture1_DoubleClick
                    RemoveHandler Picture1(i).MouseUp, AddressOf Picture1_MouseUp
                    AddHandler Picture1(i).MouseUp, AddressOf Picture1_MouseUp

                Else
                    Picture1(i).Visible = False
                    ' Off-page tiles are hidden and removed here, then the whole array is added
                    ' back below, so they return to Controls but stay hidden.
                    Me.Controls.Remove(Picture1(i))

                End If
            Next i
        End If
        Me.Controls.AddRange(Picture1)
        Me.ResumeLayout(False)

        Exit Sub

ErrorHandler:
        ' For error 340 the tile is resized and the failing line is retried. Every other error
        ' skips to the next line.
        If Err.Number = 340 Then
            Picture1(i).Width = 0.06666666666666667 * ViewXpT2
            Picture1(i).Height = 0.06666666666666667 * ViewYpT2
            Resume
        End If
        Resume Next

    End Sub

    Private Sub frmTeachJA_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If sFin = False Then Exit Sub
        frmTeachJA_Paint(Me)
    End Sub
    Private Sub frmTeachJA_FormClosing(ByVal eventSender As Object, ByVal eventArgs As _
            System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim frm As Object

        ' Restores the normal state first, so the Width and Height saved below are the restored
        ' size, not a minimized or maximized one.
        WindowState = Windows.Forms.FormWindowState.Normal

        On Error Resume Next
        ' Closes every open detail window before the size is saved.
        For Each frm In mdi2020.Instance.MdiChildren
            If "frmTeachJS" = frm.Name Then
                frm.Close()
            End If
        Next frm


        ViewXFT2 = 15 * Me.Width
        ViewYFT2 = 15 * Me.Height
        SaveSetting("belneDexT", "SIZE", "ViewXpT2", CStr(ViewXpT2))
        SaveSetting("belneDexT", "SIZE", "ViewYpT2", CStr(ViewYpT2))
        SaveSetting("belneDexT", "SIZE", "ViewXFT2", CStr(ViewXFT2))
        SaveSetting("belneDexT", "SIZE", "ViewYFT2", CStr(ViewYFT2))
        ' Zeroing XX makes any later Paint call on this instance exit at once.
        XX = 0

    End Sub
    ''' <summary>
    ''' The tile's Tag is the teacher index. st ignores double-clicks that arrive while a window is
    ''' still being opened, and an open detail window for the same index is reused. Otherwise
    ''' gintTNO holds the index when a new one is created and shown.
    ''' </summary>
    Public Sub Picture1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
        Static st As Boolean
        Dim CindexDBL As Integer
        Dim frm As Object
        Dim ffTeachJS As frmTeachJS

        If IsNumeric(eventSender.Tag) = False Then Exit Sub

        CindexDBL = eventSender.Tag
        If st = True Then Exit Sub
        st = True
        gintTNO = CindexDBL
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        For Each frm In mdi2020.Instance.MdiChildren
            If "frmTeachJS" = frm.Name Then
                If Val(frm.LblTeach.Text) = CindexDBL Then
                    frm.Show()
                    frm.WindowState = System.Windows.Forms.FormWindowState.Normal
                    frm.BringToFront()
                    st = False
                    Exit Sub

                End If
            End If
        Next frm

        ffTeachJS = New frmTeachJS
        ffTeachJS.Show()
        ffTeachJS.BringToFront()
        st = False

    End Sub

    Private Sub Picture1_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        ' MouseButtons.Left is &H100000 and Right is &H200000, so integer division maps a right
        ' click to 2.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        Dim CindexDBL As Integer
        If IsNumeric(eventSender.Tag) = False Then Exit Sub

        CindexDBL = eventSender.Tag

        ' A right click records the tile index and current page start for the popup, then shows
        ' only menu entries 4, 5, 6 and 10 of entries 1 to 10.
        If Button = 2 Then
            'ポップアップマスク
            popupDEF1.popCINDEX = CindexDBL
            popupDEF1.gcurPoint = CurPoint
            gintTNO = CindexDBL

            mdi2020.Instance.menuClassJM(1).Visible = False
            mdi2020.Instance.menuClassJM(2).Visible = False
            mdi2020.Instance.menuClassJM(3).Visible = False
            mdi2020.Instance.menuClassJM(4).Visible = True
            mdi2020.Instance.menuClassJM(5).Visible = True
            mdi2020.Instance.menuClassJM(6).Visible = True
            mdi2020.Instance.menuClassJM(7).Visible = False
            mdi2020.Instance.menuClassJM(8).Visible = False
            mdi2020.Instance.menuClassJM(9).Visible = False
            mdi2020.Instance.menuClassJM(10).Visible = True
            'Click it to show popup
            mdi2020.Instance.popupClassJ.Show(CType(eventSender, System.Windows.Forms.Control), CInt(X), CInt(Y))
        End If

    End Sub

    Public Sub Picture1_Paint(ByVal eventSender As Object)

        Dim Index As Integer
        Dim cC As Integer
        Dim SS, sCS, sCE, s As Integer

        If IsNumeric(eventSender.Tag) = False Then Exit Sub
        Index = eventSender.Tag
        If Picture1(Index).Visible = False Or fonSZ = 0 Then Exit Sub

        Call ClsP(Picture1(Index))
        Dim objGT As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Picture1(Index).Image)
        objGT.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias


        ' cC comes from fTJcheck's return value, and sCE is shown below as the tile's total hours.
        cC = fTJcheck(Index, SS, sCS, sCE, s)

        ' Tooltip order matters. Too many hours wins first. Otherwise, being within one of s or
        ' having cC above -gintDay counts as tight. For example, s 25 with sCE 24 gives the
        ' warning.
        If sCE > s Then
            ToolTip1.SetToolTip(Picture1(Index), "割り当てされている授業時数が多すぎます。オプションを変更するか授業時数を減らしてください。")

        ElseIf sCE >= s - 1 Or cC > -gintDay Then
            ToolTip1.SetToolTip(Picture1(Index), "余裕が少なく残り駒が発生する可能性があります。ﾀﾞﾌﾞﾙｸﾘｯｸで授業内容を詳細表示します")

        Else
            ToolTip1.SetToolTip(Picture1(Index), "ﾀﾞﾌﾞﾙｸﾘｯｸで授業内容を詳細表示、右クリックでメニュー選択")

        End If

        If cC > -gintDay Then
            ' Int(x + 0.9) rounds up unless the fraction is under 0.1. With sCE 23 and gintHour 6,
            ' 3.83 becomes 4, so cC must be below -4 for the first colour.
            If -1 * cC > Int(sCE / gintHour + 0.9) Then
                Picture1(Index).BackColor = ColorTranslator.FromOle(14737632)

            Else
                Picture1(Index).BackColor = ColorTranslator.FromOle(13421823)


            End If
        Else
            Picture1(Index).BackColor = ColorTranslator.FromOle(14737632)

        End If

        Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ)

        Dim PWD As Single
        Dim PHD As Single

        PWD = 1
        PHD = 0

        '対象先生名称を描く
        If gintTColorFlg > 0 Then
            Picture1(Index).ForeColor = ColorTranslator.FromOle(Teach(Index).lngColor)
        Else
            Picture1(Index).ForeColor = ColorTranslator.FromOle(0)
        End If

        ' Text offsets scale with fonSZ. At 7.10 the name draws at (2.37, 0.95) and the total at
        ' (7.57, 11.35), keeping the layout proportional when zooming.
        PWD = fonSZ * 5 / 15
        PHD = fonSZ * 1.333F * 0.1
        Call PSTRMaker(PWD, PHD, Picture1(Index).Font, Picture1(Index).ForeColor, objGT, Trim(Teach(Index).strName) & " 先生")

        '合計時数
        Picture1(Index).ForeColor = ColorTranslator.FromOle(0)
        PWD = fonSZ * 20 * 0.8 / 15
        PHD = fonSZ * 1.333F * 1.2
        Call PSTRMaker(PWD, PHD, Picture1(Index).Font, Picture1(Index).ForeColor, objGT, "合計: " & sCE & " 時間")
        ' The Graphics object wraps the tile's Image and is released after both strings are drawn.
        objGT.Dispose()

        Exit Sub


    End Sub

End Class

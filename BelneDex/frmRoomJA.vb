' Shows one tile per room or facility on an MDI child form, with each tile giving the room's name
' and its total lesson hours. Load works out a grid from the saved form and tile sizes, creates
' the tile array and calls frmRoomJA_Paint. frmRoomJA_Paint lays out the current page of tiles and
' asks Picture1_Paint to draw each visible one. The paging and zoom buttons, Resize and the tile
' events all route back through frmRoomJA_Paint, which reads the shared fields CurPoint, Pcount,
' XX, yy and fonSZ. Closing saves the sizes and sets XX to 0, which makes any later paint call
' return at once.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Public Class frmRoomJA
    Inherits System.Windows.Forms.Form
    ''========================================================
    'ｆｒｍＲｏｏｍJＡ．ｆｏｒｍ：教室・施設別の授業時数一覧
    '
    '. 2012.05.01　改修       Ver2.3.0
    '. 2011.03.01　系統        Ver2.0.0
    '
    ''========================================================
    Dim XX As Integer
    ''' <summary>
    ''' Pcount is tiles per page, XX columns times yy rows; CurPoint is the 1-based room number
    ''' shown first on the page.
    ''' </summary>
    Dim Pcount As Integer
    Dim yy As Integer
    Dim CurPoint As Integer
    Dim modeFLG As Integer
    Dim updateFLG As Integer
    Dim popupMODE As Integer
    ''' <summary>
    ''' fonSZ is the tile font size, derived from the tile size in frmRoomJA_Paint and used as the
    ''' step for zooming.
    ''' </summary>
    Dim fonSZ As Single
    Dim fonSZW As Single
    Dim pX As Single      '１文字分幅＆高さ
    Dim pY As Single
    Dim pXX As Single      '翻訳後の１文字分幅＆高さ
    Dim pYY As Single

    Dim busy As Integer

    Dim sFin As Boolean = False

    '************************************************************************************************
    '　　教室（施設）別の授業コントロール配列 作成

    Public Picture1() As System.Windows.Forms.PictureBox
    '
    Private Shared _instance As frmRoomJA
    ' Windowsフォーム初期化関連
    Public Sub New()

        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()


        ' The form always opens inside the shared MDI parent, which is shown so the child is
        ' visible.
        MdiParent = mdi2020.Instance

        mdi2020.Instance.Show()

    End Sub
    Public Shared ReadOnly Property Instance As frmRoomJA
        Get
            ' A closed form is disposed, so a new one is made on the next access instead of
            ' returning the dead instance.
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmRoomJA
            Return _instance
        End Get
    End Property

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error Resume Next
        Me.Close()

    End Sub

    ''' <summary>
    ''' Shared handler for the four page and zoom buttons, which tell themselves apart by their Tag.
    ''' With gintRoom 40, Pcount 35 and CurPoint 1, next page moves to 36 and previous page returns
    ''' to 1.
    ''' </summary>
    Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        If Not IsNumeric(eventSender.tag) Then Exit Sub

        Select Case CInt(eventSender.tag)
            Case 0              '次ページ
                If CurPoint + Pcount <= gintRoom Then
                    CurPoint = CurPoint + Pcount
                    frmRoomJA_Paint(Me)
                End If
            Case 1              '前ページ
                If CurPoint > 1 Then
                    CurPoint = CurPoint - Pcount
                    If CurPoint < 1 Then
                        CurPoint = 1
                    End If
                    frmRoomJA_Paint(Me)
                End If

            Case 3  '縮小

                ' Shrinking scales both tile sides by (fonSZ-1)/fonSZ, and frmRoomJA_Paint then
                ' recomputes fonSZ as ViewXpR2/155, so each step changes the font by about one
                ' point; it stops once fonSZ reaches 2.
                If fonSZ > 2 Then
                    ViewXpR2 = ViewXpR2 * (fonSZ - 1) / fonSZ
                    ViewYpR2 = ViewYpR2 * (fonSZ - 1) / fonSZ
                    fonSZ = fonSZ - 1
                    frmRoomJA_Paint(Me)
                End If
            Case 2  '拡大

                ' Enlarging stops before a tile gets wider than the MDI window (15 units per
                ' pixel); 1100 at fonSZ 7.1 becomes 1100*8.1/7.1 ≈ 1255.
                If ViewXpR2 + 100 < 15 * mdi2020.Instance.Width Then
                    ViewXpR2 = ViewXpR2 * (fonSZ + 1) / fonSZ
                    ViewYpR2 = ViewYpR2 * (fonSZ + 1) / fonSZ
                    fonSZ = fonSZ + 1
                    frmRoomJA_Paint(Me)
                End If
        End Select
    End Sub

    Private Sub frmRoomJA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim loopCount As Integer

        '表示位置調整

        Me.Enabled = False
        '======================
        loopCount = 0
        modeFLG = 0     '初期表示
        updateFLG = 0
        popupMODE = 0
        CurPoint = 1

        ' Removing before adding keeps each button subscribed once even if Load runs again.
        RemoveHandler _Command3_0.Click, AddressOf Command3_Click
        AddHandler _Command3_0.Click, AddressOf Command3_Click
        RemoveHandler _Command3_1.Click, AddressOf Command3_Click
        AddHandler _Command3_1.Click, AddressOf Command3_Click
        RemoveHandler _Command3_2.Click, AddressOf Command3_Click
        AddHandler _Command3_2.Click, AddressOf Command3_Click
        RemoveHandler _Command3_3.Click, AddressOf Command3_Click
        AddHandler _Command3_3.Click, AddressOf Command3_Click

        sfrmEnableALLnMe(Me, False)
        Call sJSSETALL(False)

        On Error GoTo Load_Error
        ' A zero saved form size means no size has been stored yet, so a default size is used,
        ' scaled by the system font ratio.
        If ViewXFR2 = 0 Then
            Me.Width = 394.6666666666667 / GSngSysFntHRatio
            Me.Height = 271.2 / GSngSysFntHRatio
        Else
            Me.Width = 1 / 15 * ViewXFR2
            Me.Height = 1 / 15 * ViewYFR2
        End If

        If ViewXpR2 = 0 Then
            ViewXpR2 = 1100
            ViewYpR2 = 380
        End If

        ' Grid size: with width 394.67, ratio 1 and tile 1100, (5920-100)/1155 gives 5 columns;
        ' height 271.2 with tile 380 gives (4068-900)/399, so 7 rows, and Pcount is 35.
        XX = Int((15 * Me.Width - 100 / GSngSysFntHRatio) / (ViewXpR2 * 1.05))
        yy = Int((15 * Me.Height - 900 / GSngSysFntHRatio) / (ViewYpR2 * 1.05))

        ' A form smaller than one tile still gets one row or column, so Pcount is never zero.
        If XX = 0 Then XX = 1
        If yy = 0 Then yy = 1

        Pcount = XX * yy

        PictureBoxARM(Picture1, gintRoom, False)


        Call sfrmEnableALLnMe(Me, True)

        Me.Enabled = True
        Call frmRoomJA_Paint(Me)

        '/////////////////////////////////////////////////////////////////////////////////
        If MESfrmClassJA + MESfrmLessonJA + MESfrmRoomJA + MESfrmTeachJA > 4 Then MESfrmRoomJA = 2



        If MESfrmRoomJA = 0 Then
            gstrGuideMES(1) = "登録されている授業や選択・合同・展開・ＴＴ授業の合計時数を一覧出来ます。" & vbCr & vbCr & _
                "背景の色が水色は「不足」、ピンク色は「過剰」を示します。" & vbCr & vbCr & _
                "名称をダブルクリックして詳細ウインドウを開き内訳の明細を確認し編集を行います"

            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmRoomJA = 1

        End If

        Exit Sub
Load_Error:
        ' Error 7 retries the failing statement, up to six times, before the form closes with a
        ' memory warning; any other error is reported and skipped.
        Select Case Err.Number
            Case 7
                If loopCount > 5 Then
                    MsgBox("メモリまたはディスクの作業領域が不足しています。処理を正常に続けられません。", MsgBoxStyle.Critical, "memory error")
                    Me.Close()
                Else
                    loopCount = loopCount + 1
                    Resume
                End If
            Case Else
                MsgBox("Load Error " & Err.Number, MsgBoxStyle.Critical, "Load Error")
                Resume Next
        End Select
    End Sub

    Sub frmRoomJA_Paint(ByVal eventSender As System.Object)
        Dim workP As Integer
        Dim i As Integer

        ' XX is 0 before Load finishes and after closing, so the form is not drawn then or while
        ' minimized.
        If XX = 0 Or Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub
        Me.SuspendLayout()

        '描画

        If gintDAME = 0 Then
            ' gintDAME is set to 2 while painting only if it was 0, and later cleared only if it
            ' still holds that 2.
            gintDAME = 2
        End If
        XX = Int((15 * Me.Width - 100 / GSngSysFntHRatio) / (ViewXpR2 * 1.05))
        yy = Int((15 * Me.Height - 900 / GSngSysFntHRatio) / (ViewYpR2 * 1.05))

        ' If the form is narrower than one tile, it is widened to fit one; a short form is
        ' likewise made tall enough for one row plus the header.
        If XX = 0 Then
            Me.Width = 1 / 15 * (ViewXpR2 * 1.05)
            XX = 1
        End If

        If yy = 0 Then
            Me.Height = 1 / 15 * (ViewYpR2 * 1.05 + 900 / GSngSysFntHRatio)
            yy = 1
        End If

        Pcount = XX * yy
        fonSZ = ViewXpR2 / 155
        If fonSZ > ViewYpR2 / 50 Then fonSZ = ViewYpR2 / 50

        fonSZW = fonSZ + 1


        pX = ViewXpR2 / 5
        pXX = (ViewXpR2 - 20) / 6

        pY = (ViewYpR2 - fonSZW) / 5
        pYY = (ViewYpR2 - fonSZW - 20) / 6

        If Pcount > 1 Then
            ' The first room is snapped to a page start: with Pcount 35, CurPoint 50 gives
            ' Int(49/35)*35+1 = 36.
            CurPoint = Int((CurPoint - 1) / Pcount) * Pcount + 1
        End If

        If CurPoint > gintRoom Then
            CurPoint = 1
        End If

        ''コントロールの生成

        If gintRoom >= 0 Then
            ' The tile array holds indexes 0 to gintRoom, with rooms in 1 to gintRoom, so it is
            ' rebuilt whenever the room count changes.
            If UBound(Picture1) <> gintRoom Then

                PrePictureBox(Me, Picture1, gintRoom)

            End If

        End If


        On Error GoTo PaintERR
        If gintRoom > 0 Then
            For i = 1 To gintRoom
                If i >= CurPoint And i < CurPoint + Pcount Then
                    Picture1(i).Font = CFontSize(Picture1(i).Font, fonSZ)
                    Picture1(i).Width = 1 / 15 * ViewXpR2
                    Picture1(i).Height = 1 / 15 * ViewYpR2
                    ' Tiles fill rows left to right: with XX 5, room 12 sits in column (11 Mod 5)
                    ' = 1 and row Int(11/5) = 2 of its page, below a header band of 480 units.
                    Picture1(i).Left = 1 / 15 * (((i - 1) Mod XX) * ViewXpR2 * 1.05 + 10)
                    Picture1(i).Top = 1 / 15 * (Int(((i - 1) Mod Pcount) / XX) * ViewYpR2 * 1.05 + 480 / GSngSysFntHRatio)    '37/3.31

                    Picture1(i).Visible = True
                    Picture1_Paint(Picture1(i))
                    ' Handlers are removed and re-added on every paint so each tile keeps exactly
                    ' one subscription.
                    RemoveHandler Picture1(i).DoubleClick, AddressOf Picture1_DoubleClick
                    AddHandler Picture1(i).DoubleClick, AddressOf Picture1_DoubleClick
                    RemoveHandler Picture1(i).MouseUp, AddressOf Picture1_MouseUp
                    AddHandler Picture1(i).MouseUp, AddressOf Picture1_MouseUp
                Else
                    Picture1(i).Visible = False
                End If
            Next i
        End If


        'コントロール配列をフォームに追加します
        Me.Controls.AddRange(Picture1)
        Me.ResumeLayout(False)


        If gintDAME = 2 Then
            gintDAME = 0
        End If

        Exit Sub

PaintERR:
        ' Error 340 reapplies the tile size and retries the failing statement; other errors skip
        ' to the next statement, so one bad tile doesn't stop the page.
        If Err.Number = 340 Then
            Picture1(i).Width = 1 / 15 * ViewXpR2
            Picture1(i).Height = 1 / 15 * ViewYpR2
            Resume
        Else
            Resume Next
        End If
    End Sub

    Private Sub frmRoomJA_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        frmRoomJA_Paint(Me)
    End Sub

    Private Sub frmRoomJA_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing


        On Error Resume Next


        Dim obj As Object
        ' The form is returned to normal state first, so the width and height saved below are
        ' those of the normal window.
        Me.WindowState = Windows.Forms.FormWindowState.Normal
        On Error Resume Next

        For Each obj In mdi2020.Instance.MdiChildren
            If "frmRoomJS" = obj.Name Then
                obj.Close()
            End If
        Next

        ' Sizes are stored in units of 15 per pixel, the same scale Load divides by when it
        ' restores them.
        ViewXFR2 = 15 * Me.Width
        ViewYFR2 = 15 * Me.Height
        SaveSetting("belneDexT", "SIZE", "ViewXpR2", ViewXpR2)
        SaveSetting("belneDexT", "SIZE", "ViewYpR2", ViewYpR2)
        SaveSetting("belneDexT", "SIZE", "ViewXFR2", ViewXFR2)
        SaveSetting("belneDexT", "SIZE", "ViewYFR2", ViewYFR2)


        ' A zero XX makes frmRoomJA_Paint exit at once, so Resize events during closing draw
        ' nothing.
        XX = 0

    End Sub

    Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' The static pp flag drops a double-click that arrives while an earlier one is still
        ' opening a window.
        Static pp As Boolean
        Dim Index As Integer
        Dim obj As Object

        If Not IsNumeric(eventSender.tag) Then Exit Sub

        Index = CInt(eventSender.tag)

        If pp Then Exit Sub
        pp = True
        ' gintRNO holds the chosen room before any detail window is shown or created.
        gintRNO = Index
        Me.WindowState = Windows.Forms.FormWindowState.Normal

        For Each obj In mdi2020.Instance.MdiChildren
            If "frmRoomJS" = obj.Name Then
                ' An open detail window for the same room is brought forward instead of opening a
                ' second one.
                If Val(obj.lblRoom.Text) = Index Then
                    obj.Show()
                    obj.WindowState = Windows.Forms.FormWindowState.Normal
                    obj.BringToFront()
                    pp = False
                    Exit Sub
                End If
            End If
        Next

        Dim pobj = New frmRoomJS

        pobj.Show()
        pobj.BringToFront()
        pp = False

    End Sub
    '
    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        ' MouseButtons.Left is &H100000 and Right is &H200000, so this division gives 2 for the
        ' right button.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And Windows.Forms.Keys.Shift) = Windows.Forms.Keys.Shift))
        Dim X As Single = ((eventArgs.X))
        Dim Y As Single = ((eventArgs.Y))
        Dim Index As Integer

        If Not IsNumeric(eventSender.tag) Then Exit Sub

        Index = CInt(eventSender.tag)

        If Button = 2 Then

            ' The room and current page start are handed to the popup before the shared room menu
            ' is shown; only entries 2, 5, 6 and 8 are visible for rooms.
            popupDEF1.popRINDEX = Index
            gintRNO = Index

            popupDEF1.gcurPoint = CurPoint

            mdi2020.Instance.menuClassJM(1).Visible = False
            mdi2020.Instance.menuClassJM(2).Visible = True
            mdi2020.Instance.menuClassJM(3).Visible = False
            mdi2020.Instance.menuClassJM(4).Visible = False
            mdi2020.Instance.menuClassJM(5).Visible = True
            mdi2020.Instance.menuClassJM(6).Visible = True
            mdi2020.Instance.menuClassJM(7).Visible = False
            mdi2020.Instance.menuClassJM(8).Visible = True      'Ver2.3.0
            mdi2020.Instance.menuClassJM(9).Visible = False
            mdi2020.Instance.menuClassJM(10).Visible = False
            mdi2020.Instance.popupClassJ.Show(CType(eventSender, System.Windows.Forms.Control), X, Y)

        End If
    End Sub

    Sub Picture1_Paint(ByVal eventSender As System.Object)
        Dim tempC As Integer
        Dim index As Integer

        Dim L1 As Integer
        Dim L2 As Integer
        Dim MT1 As Integer
        Dim MT2 As Integer
        Dim NX As Single
        Dim NY As Single

        If Not IsNumeric(eventSender.tag) Then Exit Sub

        index = CInt(eventSender.tag)


        ' Hidden tiles and the state before the first layout (fonSZ 0) are skipped.
        If Not Picture1(index).Visible Or fonSZ = 0 Then Exit Sub


        ClsP(Picture1(index))

        Dim g As Graphics = Graphics.FromImage(Picture1(index).Image)
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias


        ' A positive result from fRJcheck gives the overload background and tooltip; MT1 is
        ' printed below as the total hours.
        tempC = fRJcheck(index, L1, L2, MT1, MT2)

        If tempC > 0 Then
            Picture1(index).BackColor = System.Drawing.ColorTranslator.FromOle(&HCCCCFF)
            Me.ToolTip1.SetToolTip(Picture1(index), "授業時数が多すぎます。授業時数を減らすか同時収容数を増加してください。ﾀﾞﾌﾞﾙｸﾘｯｸで授業内容を詳細表示します。")
        Else
            Me.ToolTip1.SetToolTip(Picture1(index), "ﾀﾞﾌﾞﾙｸﾘｯｸで授業内容を詳細表示、右クリックでメニュー選択")
            Picture1(index).BackColor = System.Drawing.ColorTranslator.FromOle(&HE0E0E0)
        End If
        NY = 1
        NX = 0

        ' The room's own color applies only to the name line; the total line is always drawn with
        ' color 0.
        If gintRColorFlg > 0 Then
            Picture1(index).ForeColor = System.Drawing.ColorTranslator.FromOle(Room(index).lngColor)
        Else
            Picture1(index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
        End If

        NY = 1
        ' Text is inset by about a tenth of the font size in pixels; the total line starts one
        ' font size down with a larger inset.
        NX = fonSZ * 1.333F * 0.1
        PSTRMaker(NY, NX, Picture1(index).Font, Picture1(index).ForeColor, g, Trim(Room(index).strName) & " 教室")

        Picture1(index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
        NY = (fonSZ)
        NX = fonSZ * 1.333F * 1.2
        PSTRMaker(NY, NX, Picture1(index).Font, Picture1(index).ForeColor, g, "合計: " & MT1 & " 時間")
        g.Dispose()

    End Sub
End Class

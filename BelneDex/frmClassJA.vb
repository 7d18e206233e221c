' Shows one tile per class in a paged, zoomable grid of picture boxes, coloured by whether the
' class's hour total is over, under or on target. Load resets the paging state, builds the tile
' array, sizes the form from saved values or defaults, works out the grid and calls
' frmClassJA_Paint. Paint recomputes columns and rows from the current form size, lays out the
' tiles on the current page and draws each through Picture1_Paint. The Command3 buttons page or
' zoom by changing CurPoint or the tile size, then repaint. Double-click opens or raises a
' frmClassJS detail window, right-click shows a context menu, and closing saves the sizes for the
' next Load.
Option Strict Off
Option Explicit On

Partial Public Class frmClassJA
#Region "プロパティ定義（ｼﾝｸﾞﾙﾄﾝ）"
    ''' <summary>
    ''' Shared single instance, recreated whenever it is Nothing or already disposed, so a closed
    ''' form yields a fresh one on next access.
    ''' </summary>
    Private Shared _instance As frmClassJA
    Public Shared ReadOnly Property Instance() As frmClassJA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmClassJA
            End If
            Return _instance
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Errors raised while closing are ignored.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        On Error Resume Next
        Me.Close()
    End Sub
    ''' <summary>
    ''' XX is the number of columns, yy the number of rows, and Pcount = XX * yy is the number of
    ''' tiles per page.
    ''' </summary>
    Private XX As Integer, Pcount As Integer, yy As Integer
    ''' <summary>
    ''' CurPoint is the 1-based class index shown first on the current page.
    ''' </summary>
    Private CurPoint As Integer, modeFLG As Integer, updateFLG As Integer, popupMODE As Integer
    ''' <summary>
    ''' fonSZ is derived from the tile size (see Paint), and fonSZW is always fonSZ + 1.
    ''' </summary>
    Private fonSZ As Single, fonSZW As Single
    Private pX As Single, pY As Single, pXX As Single, pYY As Single
    Private busy As Integer
    ''' <summary>
    ''' Tiles are indexed by class number 1..gintClass, and each tile's Tag holds that same index.
    ''' </summary>
    Public Picture1() As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Each button's Tag picks the action: 0 next page, 1 previous page, 2 enlarge, 3 shrink. Load
    ''' attaches this handler.
    ''' </summary>
    Public Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim rBTN As Object
        Dim Index As Integer = eventSender.tag
        Select Case Index
            Case 0 '次頁
                ' Moves only if the new first index stays within gintClass; e.g. with CurPoint=1,
                ' Pcount=6 and gintClass=10 the page moves to 7, but from 7 the result 13 exceeds
                ' 10, so nothing happens.
                If CurPoint + Pcount <= gintClass Then
                    If gintClass > 0 And gintClass > Pcount Then
                        For Each rBTN In Picture1
                        Next
                    End If
                    CurPoint = CurPoint + Pcount
                    Call frmClassJA_Paint(Me)
                End If
            Case 1 '前頁
                If CurPoint > 1 Then
                    If gintClass > 0 And gintClass > Pcount Then
                        For Each rBTN In Picture1
                        Next
                    End If
                    ' Steps back a page and clamps at 1; Paint then snaps CurPoint to a page
                    ' start.
                    CurPoint = CurPoint - Pcount
                    If CurPoint < 1 Then CurPoint = 1
                    Call frmClassJA_Paint(Me)
                End If
            Case 3 '縮小
                ' Only shrinks while fonSZ is above 2, which keeps the derived font size from
                ' falling below about 1.
                If fonSZ > 2 Then
                    ' Scales the tile by (fonSZ-1)/fonSZ, one font step smaller; e.g. 1100x380
                    ' gives fonSZ≈7.10 and a new size of about 945x326, so fonSZ becomes about
                    ' 6.10.
                    ViewXpC2 = ViewXpC2 * (fonSZ - 1) / fonSZ
                    ViewYpC2 = ViewYpC2 * (fonSZ - 1) / fonSZ
                    ' fonSZ is the smaller of width/155 and height/50, so the text fits the tile
                    ' in both directions.
                    fonSZ = ViewXpC2 / 155
                    If fonSZ > ViewYpC2 / 50 Then fonSZ = ViewYpC2 / 50
                    fonSZW = fonSZ + 1
                    Call frmClassJA_Paint(Me)
                End If
            Case 2 '拡大
                ' Enlarging stops once the tile width plus 100 would reach 15 times the main
                ' window's width.
                If ViewXpC2 + 100 < 15 * mdi2020.Instance.Width Then
                    ViewXpC2 = ViewXpC2 * (fonSZ + 1) / fonSZ
                    ViewYpC2 = ViewYpC2 * (fonSZ + 1) / fonSZ
                    fonSZ = ViewXpC2 / 155
                    If fonSZ > ViewYpC2 / 50 Then fonSZ = ViewYpC2 / 50
                    fonSZW = fonSZ + 1
                    Call frmClassJA_Paint(Me)
                End If
        End Select
    End Sub

    Private Sub frmClassJA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim RTN As Integer
        modeFLG = 0 'mode=0 -> Normal  mode=1 ->Remake 
        updateFLG = 0
        popupMODE = 0
        CurPoint = 1
        ' Each handler is removed before it is added, so reloading never attaches it twice.
        RemoveHandler _Command3_0.Click, AddressOf Command3_Click
        AddHandler _Command3_0.Click, AddressOf Command3_Click
        RemoveHandler _Command3_1.Click, AddressOf Command3_Click
        AddHandler _Command3_1.Click, AddressOf Command3_Click
        RemoveHandler _Command3_2.Click, AddressOf Command3_Click
        AddHandler _Command3_2.Click, AddressOf Command3_Click
        RemoveHandler _Command3_3.Click, AddressOf Command3_Click
        AddHandler _Command3_3.Click, AddressOf Command3_Click
        ' Form controls are disabled while the tile array is built and laid out, and re-enabled
        ' afterwards.
        Call sfrmEnableALLnMe(Me, False)
        Call PictureBoxARM(Picture1, gintClass, False) 'コントロール配列生成
        Call sJSSETALL(True)
        '初期位置・サイズの設定（テンポラリ）
        On Error GoTo INIT_ERR
        ' A zero saved form size means none was stored, so a default scaled by GSngSysFntHRatio is
        ' used; stored values are 15 times the pixel size.
        If ViewXFC2 = 0 Then
            Me.Width = (1 / 15) * 5920 / GSngSysFntHRatio
            Me.Height = 271.2 / GSngSysFntHRatio
        Else
            Me.Width = (1 / 15) * ViewXFC2
            Me.Height = (1 / 15) * ViewYFC2
        End If
        ' Default tile size when none is stored.
        If ViewXpC2 = 0 Then ViewXpC2 = 1100 : ViewYpC2 = 380
        ' Columns = (15x width minus a scaled margin of 100) / (tile width plus a 5% gap); e.g.
        ' width 400 with ratio 1 gives (6000-100)/1155 = 5.1, so 5.
        XX = Int((15 * Me.Width - (100 / GSngSysFntHRatio)) / (ViewXpC2 * 1.05))
        yy = Int((15 * Me.Height - (920 / GSngSysFntHRatio)) / (ViewYpC2 * 1.05))
        ' At least one column and one row, so Pcount is never zero.
        If XX = 0 Then XX = 1
        If yy = 0 Then yy = 1
        Pcount = XX * yy
        'ピクチャーボックスの描画
        Call frmClassJA_Paint(Me)
        Call sfrmEnableALLnMe(Me, True)
        Me.Enabled = True
        'ガイドメッセージの表示
        If MESfrmClassJA + MESfrmLessonJA + MESfrmRoomJA + MESfrmTeachJA > 4 Then MESfrmClassJA = 2
        ' The guide is shown only while the counter is 0, and setting it to 1 keeps it from
        ' showing again.
        If MESfrmClassJA = 0 Then
            gstrGuideMES(1) = "登録されている授業や選択・合同・展開・ＴＴ授業の合計時数を一覧出来ます。" & vbCr & _
                              vbCr & "背景の色が水色は「不足」、ピンク色は「過剰」を示します。" & vbCr & _
                              vbCr & "名称をダブルクリックして詳細ウインドウを開き内訳の明細を確認し編集を行います。"
            gintGuideFLG = 1 : frmAutoReport.Instance.Visible = True : gintGuideNum = 0 : MESfrmClassJA = 1
        End If
        Exit Sub
' Error 7 (out of memory) is retried after DoEvents six times; on the seventh failure the form
' closes. Any other error is reported and execution resumes at the next statement.
INIT_ERR:
        Select Case Err.Number
            Case 7
                If RTN > 5 Then
                    MsgBox("メモリまたはディスクの作業領域が不足しています。処理を正常に続けられません。", MsgBoxStyle.Critical, "memory error")
                    Me.Close() : Exit Sub
                Else : RTN = RTN + 1 : System.Windows.Forms.Application.DoEvents() : Resume
                End If
        End Select
        MsgBox("Load Error " & Err.Number, MsgBoxStyle.Critical, "Load Error") : Resume Next
    End Sub
    Public Sub frmClassJA_Paint(ByVal eventSender As System.Object)
        ' XX is 0 before Load finishes and after closing, so painting is skipped then and while
        ' minimized.
        If XX = 0 Or Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub
        Me.SuspendLayout()
        XX = Int((15 * Me.Width - (100 / GSngSysFntHRatio)) / (ViewXpC2 * 1.05))
        yy = Int((15 * Me.Height - (920 / GSngSysFntHRatio)) / (ViewYpC2 * 1.05))
        ' A form too small for one tile is enlarged to hold exactly one column or row.
        If XX = 0 Then Me.Width = (1 / 15) * (ViewXpC2 * 1.05) : XX = 1
        If yy = 0 Then Me.Height = (1 / 15) * ((ViewYpC2 * 1.05) + (920 / GSngSysFntHRatio)) : yy = 1
        Pcount = XX * yy
        fonSZ = ViewXpC2 / 155
        If fonSZ > ViewYpC2 / 50 Then fonSZ = ViewYpC2 / 50
        fonSZW = fonSZ + 1
        ' Snaps CurPoint to the start of its page; e.g. CurPoint=8 and Pcount=6 give Int(7/6)*6+1
        ' = 7.
        If Pcount > 1 Then CurPoint = Int((CurPoint - 1) / Pcount) * Pcount + 1
        ' If paging or a shrinking class count leaves CurPoint past the last class, it goes back
        ' to the first page.
        If CurPoint > gintClass Then CurPoint = 1
        If gintClass >= 0 Then
            ' The tile array is rebuilt whenever its upper bound differs from the class count.
            If UBound(Picture1) <> gintClass Then
                Call PrePictureBox(Me, Picture1, gintClass)
            End If
        End If
        Dim sw As Integer
        If gintClass > 0 Then
            For sw = 1 To gintClass
                ' Only tiles on the current page are sized, drawn and shown; all others are
                ' hidden.
                If sw >= CurPoint And sw < CurPoint + Pcount Then

                    Picture1(sw).Font = CFontSize(Picture1(sw).Font, fonSZ)
                    Picture1(sw).Enabled = True

                    Picture1(sw).Width = (1 / 15) * ViewXpC2
                    Picture1(sw).Height = (1 / 15) * ViewYpC2
                    Picture1(sw).Visible = True
                    Call Picture1_Paint(Picture1(sw))

                    ' Column is (sw-1) Mod XX and row is ((sw-1) Mod Pcount)\XX, below a scaled
                    ' 480 header; e.g. with XX=3, Pcount=6 and sw=8, the tile sits at column 1,
                    ' row 0.
                    Picture1(sw).Left = (1 / 15) * (((sw - 1) Mod XX) * ViewXpC2 * 1.05 + 10)
                    Picture1(sw).Top = (1 / 15) * (Int(((sw - 1) Mod Pcount) / XX) * ViewYpC2 * 1.05 + (480 / GSngSysFntHRatio))
                    ' Handlers are reattached on every paint, and removing them first prevents
                    ' duplicates.
                    RemoveHandler Picture1(sw).DoubleClick, AddressOf Picture1_DoubleClick
                    AddHandler Picture1(sw).DoubleClick, AddressOf Picture1_DoubleClick
                    RemoveHandler Picture1(sw).MouseUp, AddressOf Picture1_MouseUp
                    AddHandler Picture1(sw).MouseUp, AddressOf Picture1_MouseUp
                Else
                    Picture1(sw).Visible = False
                End If
            Next
        End If
        ' Tiles join the form's Controls only once they are visible, and never twice.
        Array.ForEach(Picture1, Sub(pbox)
                                    If Not Me.Controls.Contains(pbox) AndAlso pbox.Visible Then
                                        Me.Controls.Add(pbox)
                                    End If
                                End Sub)
        Me.ResumeLayout(True)
    End Sub
    Public Overloads Sub Picture1_Paint(ByVal eventSender As System.Object)
        ' Senders without a numeric Tag are not class tiles, so they are ignored.
        If Not IsNumeric(eventSender.Tag) Then Exit Sub
        Dim Index As Integer = eventSender.Tag
        ' Hidden tiles are skipped, and so is every tile before fonSZ has been computed.
        If Not Picture1(Index).Visible Or fonSZ = 0 Then Exit Sub
        ClsP(Picture1(Index))
        Dim W1 As Single, W2 As Single 'フォント用パラメータ
        Dim WKi As Integer, WKii As Integer, wKiii As Integer, WKiv As Integer, WKv As Integer
        ' Text is drawn into the tile's Image bitmap, and this Graphics object is disposed at the
        ' end.
        Dim PG As Graphics = Graphics.FromImage(Picture1(Index).Image)
        PG.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        ' The sign of WKi selects the over, under or normal styling, and WKiv is the hour total
        ' printed on the second line.
        WKi = fCJcheck(Index, WKii, wKiii, WKiv, WKv)
        If WKi > 0 Then
            Picture1(Index).BackColor = _
               System.Drawing.ColorTranslator.FromOle(13421823)
            ToolTip1.SetToolTip(Picture1(Index), "授業時数が多すぎます。授業時数を減らしてください。ﾀﾞﾌﾞﾙｸﾘｯｸで授業内容を詳細表示します。")
        ElseIf WKi < 0 Then
            Picture1(Index).BackColor = _
               System.Drawing.ColorTranslator.FromOle(16764108)
            ToolTip1.SetToolTip(Picture1(Index), "授業時数が少なく、クラスに空き時間が生じます。ﾀﾞﾌﾞﾙｸﾘｯｸで授業内容を詳細表示します。")
        Else
            Picture1(Index).BackColor = _
                System.Drawing.ColorTranslator.FromOle(14737632)
            ToolTip1.SetToolTip(Picture1(Index), "ﾀﾞﾌﾞﾙｸﾘｯｸで授業内容を詳細表示、右クリックでメニュー選択")
        End If
        W1 = 0 : W2 = 0
        ' The name line sits at 0.1 and the total line at 1.2 times fonSZ*1.333 from the top.
        W1 = 0 : W2 = fonSZ * 1.333F * 0.1
        ' The class name uses the class's own colour when gintCColorFlg is set, otherwise black.
        If gintCColorFlg > 0 Then
            Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(Index).lngColor)
        Else
            Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
        End If
        PSTRMaker(W1, W2, Picture1(Index).Font, Picture1(Index).ForeColor, PG, Trim(Class_Renamed(Index).strName) & " クラス")
        ' The total line is always drawn in black.
        Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)
        W1 = fonSZ * 1 : W2 = fonSZ * 1.333F * 1.2F
        PSTRMaker(W1, W2, Picture1(Index).Font, Picture1(Index).ForeColor, PG, "合計: " & WKiv & " 時間")
        PG.Dispose()
    End Sub

    ''' <summary>
    ''' Every resize reflows the grid, so the number of columns and rows follows the window.
    ''' </summary>
    Private Sub frmClassJA_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Call frmClassJA_Paint(Me)
    End Sub


    Private Sub frmClassJA_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        System.Windows.Forms.Application.DoEvents()
        On Error Resume Next
        ' The window is restored before it is measured, so the saved size is the normal size
        ' rather than the maximized one.
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        On Error Resume Next
        Dim childForm As Object
        ' Open frmClassJS detail windows are closed along with this form.
        For Each childForm In mdi2020.Instance.MdiChildren
            If "frmClassJS" = childForm.Name Then
                childForm.Close()
                System.Windows.Forms.Application.DoEvents()
            End If
        Next
        System.Windows.Forms.Application.DoEvents()
        ViewXFC2 = 15 * Me.Width
        ViewYFC2 = 15 * Me.Height
        ' The tile and form sizes are stored here and read back into ViewXpC2 and ViewXFC2 by the
        ' next Load.
        SaveSetting("belneDexT", "SIZE", "ViewXpC2", CStr(ViewXpC2))
        SaveSetting("belneDexT", "SIZE", "ViewYpC2", CStr(ViewYpC2))
        SaveSetting("belneDexT", "SIZE", "ViewXFC2", CStr(ViewXFC2))
        SaveSetting("belneDexT", "SIZE", "ViewYFC2", CStr(ViewYFC2))
        ' Setting XX to 0 makes any later Paint call, such as one from a resize during closing,
        ' exit immediately.
        XX = 0
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Guards against a second double-click reentering while a detail window is being opened.
    ''' </summary>
    Dim Picture1DoubleClickBusy As Boolean

    Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Not IsNumeric(eventSender.Tag) Then Exit Sub
        Dim Index As Integer = eventSender.Tag
        If Picture1DoubleClickBusy <> 0 Then Exit Sub
        Picture1DoubleClickBusy = True
        ' The selected class is recorded in gintCNO before any detail window is shown.
        gintCNO = Index
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Dim childForm As Object
        For Each childForm In mdi2020.Instance.MdiChildren
            If "frmClassJS" = childForm.Name Then
                ' An existing detail window whose lblClass shows this index is restored and raised
                ' instead of opening a duplicate.
                If Val(childForm.lblClass.Text) = Index Then
                    childForm.Show()
                    childForm.WindowState = 0 'FormWin.Normal
                    childForm.BringToFront()
                    Picture1DoubleClickBusy = False
                    Exit Sub
                End If
            End If
        Next childForm
        Dim frm As New frmClassJS
        frm.Show()
        frm.BringToFront()
        Picture1DoubleClickBusy = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        ' MouseButtons values divided by &H100000 give 1 for Left and 2 for Right.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        If Not IsNumeric(eventSender.Tag) Then Exit Sub
        Dim Index As Integer = eventSender.Tag
        Select Case Button
            Case 2 'メニュー
                ' A right-click records the tile and page, leaves only menu items 1, 5, 6 and 7
                ' visible, and shows the popup at the cursor.
                popCINDEX = Index
                gintCNO = Index
                popupDEF1.gcurPoint = CurPoint
                mdi2020.Instance.menuClassJM(1).Visible = True
                mdi2020.Instance.menuClassJM(2).Visible = False
                mdi2020.Instance.menuClassJM(3).Visible = False
                mdi2020.Instance.menuClassJM(4).Visible = False
                mdi2020.Instance.menuClassJM(5).Visible = True
                mdi2020.Instance.menuClassJM(6).Visible = True
                mdi2020.Instance.menuClassJM(7).Visible = True
                mdi2020.Instance.menuClassJM(8).Visible = False
                mdi2020.Instance.menuClassJM(9).Visible = False
                mdi2020.Instance.menuClassJM(10).Visible = False
                mdi2020.Instance.popupClassJ.Show(eventSender, X, Y)
        End Select
    End Sub
End Class

' Recomputes the form's grid layout whenever it is resized: the row count comes from
' TENAOSI.TenatblVICnt, cell height and width come from Pic1's client area, and then the font, the
' scroll bar ranges and every cell drawn through Disp1 follow. Closing saves the computed grid
' values and the window geometry with SaveSetting, then resets counters held in TeDDS and TeBlue.
' The font-ratio option buttons store the chosen ratio and call the resize handler directly to
' redraw.
Option Strict Off
Option Explicit On
Partial Public Class frmTenav3
    Inherits System.Windows.Forms.Form


    Private Sub frmTenav3_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        ' Nothing runs until sFin is True, so resize events raised while the form is still being
        ' set up are skipped.
        If Not sFin Then Exit Sub
        ' vx keeps its value between calls and is True while a pass runs, so a nested Resize
        ' raised during the pass returns at once.
        Static vx As Boolean


        If vx Or Me.Enabled = False Or Me.Visible = False Then
            Exit Sub
        End If

        vx = True


        Vbar.Enabled = False
        Hbar.Enabled = False

        On Error Resume Next

        '最小化で来る(2009/02/12)
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
        Else

            '2012/02/16
            '   ｽｸﾛｰﾙﾊﾞｰのLargeChangeとMaxの関係を
            '   バックアップで有効だったものに戻す
            '
            iLcnt = Check1(0).CheckState + Check1(1).CheckState + Check1(2).CheckState + Check1(3).CheckState


            ' With none of the four check boxes checked, the bars are re-enabled and vx is cleared
            ' before leaving; otherwise vx would stay True and block every later resize.
            If iLcnt = 0 Then
                Vbar.Enabled = True
                Hbar.Enabled = True
                vx = False
                Exit Sub
            End If

            YMAX = TENAOSI.TenatblVICnt        'ＹＭＡＸを再設定

            'Ｙ方向単位再設定
            Ydiff = Pic1.ClientRectangle.Height / (YMAX + 1.0F)

            'フォントサイズ再設定
            Pic1.Font = FenteRio.CFontSize(Pic1.Font, Ydiff / (0.5F + iLcnt) * Define.gintFontRatiov2 / 10.0F / 1.3F)


            'Ｘ方向単位再設定
            If Hiritu <= 0 Then Hiritu = 1
            ' This is a provisional width used only for the XMAX estimate below; for example,
            ' Ydiff 20 and Hiritu 10 give 40.
            Xdiff = Ydiff * Hiritu / 5.0        '保存用

            '単位再設定
            XMAX = Int((75 / 1125) * ((15 * (Me.Width) - 650) / Xdiff + 0.5) - 1)
            ' The loops below run 0 To XMAX, so a floor of 1 still draws two columns.
            If XMAX <= 0 Then XMAX = 1

            ' Columns never exceed Narabi, and once iYOKOFLG is 1 the count is pinned to Narabi
            ' whatever the width.
            If XMAX > Narabi Or iYOKOFLG = 1 Then
                XMAX = Narabi
            End If

            If BSFLG = True Then
                If Xdiff / (Ydiff / (0.5 + iLcnt)) < 0.4 = True Then
                End If
            End If


            'フォント高さによるＹ位置移動量再設定

            aida = Ydiff * 0.04
            If aida > 20 Then aida = 21


            'Ｘ方向単位再設定
            Xdiff = Pic1.ClientRectangle.Width / (XMAX + 1)


            ' Ratio of cell width to height times 5, rounded; for example, Xdiff 30 and Ydiff 20
            ' give 7.5, which CInt rounds to 8.
            Hiritu = CInt(Xdiff / Ydiff * 5)


            ' Hiritu is clamped to 1..20, and the Command2 button for the reached limit is
            ' disabled.
            If Hiritu <= 1 Or XMAX = 0 Then
                Command2(0).Enabled = False
                Hiritu = 1
            Else
                Command2(0).Enabled = True
            End If
            If Hiritu >= 20 Then
                Command2(1).Enabled = False
                Hiritu = 20
            Else
                Command2(1).Enabled = True
            End If

            P1FS = Ydiff / (0.5F + iLcnt) * Define.gintFontRatio / 13.33F

            Vbar.Height = Pic1.Height
            With Vbar
                .Maximum = .Maximum + YMAX - .LargeChange
                '２００２／０３／２５
                .LargeChange = YMAX                                   '表示行数の値を設定
                ' With LargeChange = YMAX, the highest reachable Value is Maximum - LargeChange +
                ' 1; for 100 rows and YMAX 20, Maximum is 100 and the top Value is 81.
                .Maximum = TENAOSI.TenatblVICnt - YMAX + 1 + .LargeChange - 1  'LargeChangeと整合をとるため（DEBUG）
            End With
            Hbar.Width = Pic1.Width
            With Hbar
                .Maximum = .Maximum + XMAX - .LargeChange
                '２００２／０３／２５
                .LargeChange = XMAX                                   '表示行数の値を設定
                .Maximum = Narabi - XMAX + 1 + .LargeChange - 1  'LargeChangeと整合をとるため（DEBUG）
            End With

            ' This pulls the view back so the last column stays at the right edge; for Narabi 50,
            ' XMAX 10 and Xstart 45, Xstart becomes 41.
            If Xstart + XMAX > Narabi AndAlso XMAX <= Narabi Then
                Xstart = Narabi - XMAX + 1
                Hbar.Value = Xstart
            End If

            Call FenteRio.ClsP(Pic1)

            ' A single Graphics on Pic1.Image draws every cell of the (XMAX+1) by (YMAX+1) grid
            ' and is disposed afterwards.
            Dim s As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Pic1.Image)
            For i As Integer = 0 To XMAX
                For j As Integer = 0 To YMAX
                    Call Disp1(i, j, 0, s)
                Next
            Next
            s.Dispose()

            For i As Integer = 0 To 8
                iCTN(i) = 0
            Next

            If ItteCount > 0 Then Command6.Enabled = True Else Command6.Enabled = False
            ' Command8 is enabled only when ItteCountMAX is nonzero and ItteCount has not reached
            ' it.
            If ItteCountMAX = 0 Or ItteCount = ItteCountMAX Then Command8.Enabled = False Else Command8.Enabled = True
        End If

        Vbar.Enabled = True
        Hbar.Enabled = True


        ' Once every column fits, this flag makes the check near the top keep XMAX at Narabi on
        ' later resizes.
        If XMAX = Narabi Then iYOKOFLG = 1
        vx = False


    End Sub

    Private Sub frmTenav3_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        On Error Resume Next
        ' The form is restored and pending messages are processed first, so the size and position
        ' saved below are those of the normal window.
        If Me.WindowState = System.Windows.Forms.FormWindowState.Minimized Then
            Me.WindowState = System.Windows.Forms.FormWindowState.Normal
            Application.DoEvents()
        End If


        SaveSetting("belneDexT", "v3SIZE" & sAA, "YMAX", CStr(YMAX))                       'ＹＭＡＸ保存
        SaveSetting("belneDexT", "v3SIZE" & sAA, "XMAX", CStr(XMAX))                       'ＸＭＡＸ保存
        SaveSetting("belneDexT", "v3SIZE" & sAA, "Hiritu", CStr(Hiritu))                     '縦横比率保存
        SaveSetting("belneDexT", "v3SIZE" & sAA, "TenaHei", CStr(15 * Me.Height))                      'サイズ保存
        SaveSetting("belneDexT", "v3SIZE" & sAA, "Tenawid", CStr(15 * Me.Width))                      'サイズ保存
        SaveSetting("belneDexT", "v3SIZE" & sAA, "Ydiff", CStr(Ydiff))                          'Ｙ単位保存
        SaveSetting("belneDexT", "v3SIZE" & sAA, "Xdiff", CStr(Xdiff))                          'Ｘ単位保存
        ' Sizes are stored under "v3SIZE" plus sAA, but the position goes under plain "v3SIZE", so
        ' it is shared across sAA values.
        SaveSetting("belneDexT", "v3SIZE", "ATOP", CStr(15 * (Me.Top)))                      '２００２／１１／１２
        SaveSetting("belneDexT", "v3SIZE", "ALEFT", CStr(15 * (Me.Left)))

        TeDDS.sCC = 0
        TeDDS.sTT = 0
        TeDDS.sTC = 0
        TeBlue.sJJ = 0
    End Sub
    Private Sub Hbar_Change(ByVal newScrollValue As Integer)
        Call subXDisp()
    End Sub
    Private Sub Hbar_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Hbar.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        ' Escape while gintDAME is 1 sets gintCHUDAN; the key itself is passed on unchanged.
        If KeyAscii = 27 And gintDAME = 1 Then gintCHUDAN = 1
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Hbar_Scroll_Renamed(ByVal newScrollValue As Integer)
    End Sub
    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_12.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged
        If Not sFin Then Exit Sub

        If eventSender.Checked Then


            ' The checked button's Tag becomes the ratio and is saved under "SIZE" plus sAA.
            gintFontRatiov2 = eventSender.Tag
            SaveSetting("belneDexT", ("SIZE" & sAA), "FontRatiov2", CStr(gintFontRatiov2))


            ' The direct call redoes the layout with the new ratio, but only when no pass is
            ' running and the form is enabled and visible.
            Call frmTenav3_Resize(Me, New System.EventArgs())


        End If
    End Sub

End Class

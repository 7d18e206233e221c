' Handles mouse, keyboard, scroll, slider and timer events for a form that shows a strip of
' remaining items in Pic3 and a main grid in Pic1. Releasing the left button over Pic3 builds a
' move from TeDDS, has sOsiMAKE fill the TeOSI table, and then either repaints (when a remaining
' item would result) or applies every TeOSI entry to JUGYO or Sentaku before clearing the redraw
' fields and repainting. Timer1_Tick waits for the background threads to end and then re-enables
' the Pic controls, and Timer1sub runs the Pic1 redraw on the UI thread. Most handlers return
' early until sFin is True, and several share gintDAME and gintCHUDAN, where Escape sets
' gintCHUDAN to 1 only while gintDAME is 1.
Imports System.Threading
Imports BelneDex.Define2

Partial Public Class frmTenall2
    Inherits System.Windows.Forms.Form


    Private Sub Pic3_MouseUp(eventSender As Object, eventArgs As MouseEventArgs) Handles Pic3.MouseUp
        ' MouseButtons.Left is &H100000 and Right is &H200000, so integer division gives 1 for
        ' left, 2 for right and 4 for middle.
        Dim Button As Integer = eventArgs.Button \ &H100000
        ' CInt(True) is -1, so Abs turns the Shift test into 0 or 1.
        Dim Shift As Integer = Math.Abs(CInt((ModifierKeys And Keys.Shift) = Keys.Shift))
        ' マウス ポインタの位置を取得
        Dim iX As Single = eventArgs.X
        Dim iY As Single = eventArgs.Y

        Cursor.Current = Cursors.Default  'ビジィーマウスカーソルの時ALTキー押下で落ちる対策2017.01.09

        ' Picks a zero-based column by dividing the strip width into iNokoriDisp equal cells; with
        ' Width 600 and iNokoriDisp 10, each cell is 60 px, so iX 135 gives Int(2.25) = 2.
        curOptLesxN = CInt(Int(iX / (Pic3.Width / iNokoriDisp)))  '2016.06.25

        If Button = 2 Then
            ' The popup appears only if this form is the active MDI child and the column, offset
            ' by Nstart, is still within the NOKORI(0).intNum count; any other right click just
            ' activates the form.
            If Me Is mdi2020.Instance.ActiveMdiChild And curOptLesxN + Nstart <= NOKORI(0).intNum Then
                mdi2020.Instance.popITIRANN.Show(CType(eventSender, Control), CInt(iX), CInt(iY))
            Else
                Activate()
            End If
        Else
            ' While gintDAME is above zero, only TeDDD is cleared and no move is applied.
            If gintDAME > 0 Then
                '内部的なエラーを軽減するため、処理を追加 2016.09.16
                'gintDAME=1 ならばRightClickにて修正履歴を初期化しているので手直しの処理は行わない
                sTeTCRTClear(TeDDD)
            Else

                ' The target record gets no day, row, item or length (all 0), but it carries the
                ' sCC, sRR, sTT and sTC values over from the source record TeDDS.
                TeDDD.sDD = 0
                TeDDD.sHH = 0
                TeDDD.sJJ = 0
                TeDDD.sCC = TeDDS.sCC
                TeDDD.sRR = TeDDS.sRR
                TeDDD.sLL = 0
                TeDDD.sTT = TeDDS.sTT
                TeDDD.sSJ = 0
                TeDDD.sTC = TeDDS.sTC '２０１７．０４．０６追加

                ' The request passed to sOsiMAKE is filled from the source TeDDS, with destination
                ' day and row both 0.
                TeachTeNaMode = 2 '2015.09.19
                TEACHTeNA.intSJ = CShort(TeDDS.sSJ)
                TEACHTeNA.intNum = CShort(TeDDS.sJJ)
                TEACHTeNA.intJnum = CShort(TeDDS.sjNUM)
                TEACHTeNA.intKnum = CShort(TeDDS.sKnum)
                TEACHTeNA.intLEN = TeDDS.sLEN
                TEACHTeNA.intSDD = CShort(TeDDS.sDD)
                TEACHTeNA.intSHH = CShort(TeDDS.sHH)
                TEACHTeNA.intDDD = 0
                TEACHTeNA.intDHH = 0
                Dim i As Integer = 0
                Dim j As Integer = 0
                Dim 残あり As Boolean
                Dim KK As Integer
                '********************************************
                'ＡＩ手直し："オシ"データをテーブルに格納する。
                TEACHTeNA.intDDD = 0
                TEACHTeNA.intDHH = 0

                'KアクセスのためJＮＵＭが確定

                sOsiMAKE(TEACHTeNA, TeDDD.sDD, TeDDD.sHH, 0)

                ' 7)残チェック
                '  残が発生した場合、現在行を全部クリアして描き直し
                残あり = False
                ' Checks every TeOSI entry from TeOSIMAX down to 1; if any is IsLikeNokori, the
                ' form only repaints and exits, so neither counter below is incremented.
                For i = TeOSIMAX To 1 Step -1
                    If TeOSI(i).IsLikeNokori Then
                        残あり = True
                    End If
                Next i
                If 残あり Then
                    Call frmTenall2_Paint(Me)
                    Exit Sub
                End If

                ' The counters advance only when the move is actually applied.
                TesuCNT = TesuCNT + 1
                ItteModosi.ItteCount += 1

                ' ７）一段前データの復元
                For i = TeOSIMAX To 1 Step -1

                    '--- 順序 --- Ａ．往路データの削除
                    If TeOSI(i).intSJ = 1 Then
                        ' Entries with intSJ = 1 are applied to JUGYO; all others go to Sentaku
                        ' through the mirror branch below.
                        ItteModosi.sItteJ(TeOSI(i).intNum) '2016.04.04

                        If TeOSI(i).intSDD > 0 And TeOSI(i).intSHH > 0 Then
                            ' Row offset for the old position: with intSHH 3, intJnum 2 and
                            ' intKnum 1, KK is 4. Removal runs only when both source coordinates
                            ' are positive.
                            KK = CShort(TeOSI(i).intSHH + TeOSI(i).intJnum - TeOSI(i).intKnum)
                            sJOutTujyo(TeOSI(i).intNum, TeOSI(i).intJnum, TeOSI(i).intLEN, TeOSI(i).intSDD, KK)
                        End If

                        ' Writes the destination into intLEN cells starting at intJnum; with
                        ' intDHH 5 and intKnum 1, cells j = 2 and 3 get rows 6 and 7. If intLEN is
                        ' 0, nothing is written.
                        For j = TeOSI(i).intJnum To TeOSI(i).intJnum + TeOSI(i).intLEN - 1
                            JUGYO(TeOSI(i).intNum).intDnum(j) = TeOSI(i).intDDD
                            JUGYO(TeOSI(i).intNum).intHnum(j) = CShort(TeOSI(i).intDHH + j - TeOSI(i).intKnum)
                        Next j

                        ' Placement at the new position runs only when both destination
                        ' coordinates are positive.
                        If TeOSI(i).intDDD > 0 And TeOSI(i).intDHH > 0 Then
                            KK = CShort(TeOSI(i).intDHH + TeOSI(i).intJnum - TeOSI(i).intKnum)
                            sJSetTujyo(TeOSI(i).intNum, TeOSI(i).intJnum, TeOSI(i).intLEN, TeOSI(i).intDDD, KK, TeOSI(i).intKnum)
                        End If

                    Else
                        ' This branch mirrors the JUGYO branch on Sentaku; the removal and set
                        ' calls here take the raw row (intSHH or intDHH) rather than KK.
                        ItteModosi.sItteS(TeOSI(i).intNum)

                        If TeOSI(i).intSDD > 0 And TeOSI(i).intSHH > 0 Then
                            KK = (TeOSI(i).intSHH + TeOSI(i).intJnum - TeOSI(i).intKnum)
                            sJOutTujyo2(TeOSI(i).intNum, TeOSI(i).intJnum, TeOSI(i).intLEN, TeOSI(i).intSDD, TeOSI(i).intSHH)
                        End If

                        For j = TeOSI(i).intJnum To TeOSI(i).intJnum + TeOSI(i).intLEN - 1
                            Sentaku(TeOSI(i).intNum).intDnum(j) = TeOSI(i).intDDD
                            Sentaku(TeOSI(i).intNum).intHnum(j) = CShort(TeOSI(i).intDHH + j - TeOSI(i).intKnum)
                        Next j

                        If TeOSI(i).intDDD > 0 And TeOSI(i).intDHH > 0 Then
                            KK = (TeOSI(i).intDHH + TeOSI(i).intJnum - TeOSI(i).intKnum)
                            sJSetTujyo2(TeOSI(i).intNum, TeOSI(i).intJnum, TeOSI(i).intLEN, TeOSI(i).intDDD, TeOSI(i).intDHH)
                        End If
                    End If
                Next i

                '******
                If TeDDS.sDD <> 0 AndAlso TeDDS.sHH <> 0 Then
                    ' A full repaint happens only when the source had both a day and a row.
                    Call sfrmPaintALL()
                End If

                ' 再描画データクリア
                TeDDS.sCC = 0
                ' Resets the redraw fields of both records once the move has been applied; TeDDD
                ' keeps the zeros set for sDD, sHH, sJJ, sLL and sSJ above.
                TeDDS.sTT = 0
                TeDDS.sRR = 0
                TeDDS.sLL = 0
                TeDDS.sTC = 0 '２０１７．０４．０６追加
                TeDDD.sCC = 0
                TeDDD.sTT = 0
                TeDDD.sRR = 0
                TeDDD.sTC = 0 '２０１７．０４．０６追加

                '<<<<<ＡＩ手直し>>>>>
                '中身を送り出して再描画しよう
                Dim bDRAGMODE As Boolean = False
                ' sJSSETALL is called with the drag mode off.
                sJSSETALL(bDRAGMODE)

                '********************************************
                'ＡＩ手直し：元に戻しボタンを押したことなる。
                Call Command10_Click(Command10, New System.EventArgs()) '2010/03/15
                ' After Command10_Click runs, frmTenav3 is repainted if it is visible, and this
                ' form is painted last.
                If frmTenav3.Instance.Visible Then frmTenav3.Instance.frmTenav3_Paint(frmTenav3.Instance)

                Call frmTenall2_Paint(Me) '2016.09.16
            End If
        End If
    End Sub






    ''' <summary>
    ''' Keys.Escape is 27, the same as the ASCII escape code. These two handlers have no Handles
    ''' clause, so they run only when called directly.
    ''' </summary>
    Private Sub PictIcon_KeyPress(ByRef KeyAscii As Integer)
        '内部的なエラーを軽減するため、処理を追加 2016.09.16
        If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
    End Sub

    Private Sub PictIcon2_KeyPress(ByRef KeyAscii As Integer)
        '内部的なエラーを軽減するため、処理を追加 2016.09.16
        If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
    End Sub

    ''' <summary>
    ''' The Static timerY keeps the previous slider value (starting at 1). Moving the slider up
    ''' removes 2 columns while XMAX &gt; 3; moving it down adds 2 columns, or 1, without going past
    ''' Narabi. For example, with Narabi 10 and XMAX 9, XMAX becomes 10.
    ''' </summary>
    Private Sub Slider1_ValueChanged(sender As System.Object, e As System.EventArgs) Handles Slider1.ValueChanged
        If Not sFin Then Exit Sub
        Static timerY As Integer = 1

        If Slider1.Enabled Then
            If Slider1.Value > timerY Then
                If XMAX > 3 Then
                    XMAX -= 2
                End If
            Else
                If XMAX + 2 <= Narabi Then
                    XMAX += 2
                ElseIf XMAX + 1 <= Narabi Then
                    XMAX += +1
                End If
            End If

            ' Rows change inversely to the slider; with Minimum 1, Maximum 10 and Value 3, YMAX is
            ' 8.
            YMAX = Slider1.Maximum - Slider1.Value + Slider1.Minimum

            If Not Slider1.Enabled Then Exit Sub
            ' Showing fewer columns than Narabi resets both flags, and both flags are then saved
            ' under the "SIZE" & sAA section.
            If XMAX < Narabi Then
                BSFLG = False
                iYOKOFLG = 0
            End If
            SaveSetting("belneDexT", "SIZE" & sAA, "iYokoFLG", CStr(iYOKOFLG))
            SaveSetting("belneDexT", "SIZE" & sAA, "BSFLG", CStr(BSFLG))

            ' Pulls the visible window back so it ends on the last column; with Narabi 10, XMAX 4
            ' and Xstart 8, Xstart becomes 5 and Hbar follows.
            If Xstart + XMAX > Narabi AndAlso XMAX <= Narabi Then
                Call frmTenall2_Resize(Me, New System.EventArgs())
                Xstart = Narabi - XMAX + 1
                Hbar.Value = Xstart
            End If
            Call frmTenall2_Resize(Me, New System.EventArgs())
        End If

        ' Recorded even when the slider is disabled, so the next change compares against the
        ' latest value.
        timerY = Slider1.Value

    End Sub
    ''' <summary>
    ''' The form stays disabled while gintLIMIT is above zero. TimerP stays True until the branch
    ''' below finds the background work finished.
    ''' </summary>
    Private Sub Timer1_Tick(eventSender As Object, eventArgs As EventArgs) Handles Timer1.Tick
        If Not sFin Then Exit Sub
        If Me.Visible = False Then Exit Sub
        If gintLIMIT > 0 Then
            Me.Enabled = False
        Else
            Me.Enabled = True
        End If

        TimerP = True

        Ystart = Vbar.Value

        If gintDAME = 0 OrElse gintCHUDAN = 1 Then

            ' ThreadState is a bit field, so a thread blocked in a wait is not Running; the Joins
            ' below then block the UI thread until each thread stops.
            If (mdi2020.Instance.BGThread Is Nothing AndAlso gintCHUDAN = 0) OrElse (mdi2020.Instance.BGThread IsNot Nothing AndAlso mdi2020.Instance.BGThread.ThreadState <> ThreadState.Running) Then

                If Timer1Thr IsNot Nothing AndAlso Timer1Thr.ThreadState <> ThreadState.Stopped Then
                    Timer1Thr.Join()
                End If
                Timer1.Enabled = False
                If mdi2020.Instance.BGThread IsNot Nothing AndAlso mdi2020.Instance.BGThread.ThreadState <> ThreadState.Stopped Then
                    mdi2020.Instance.BGThread.Join()
                End If

                For Each MyControl As Control In Me.Controls
                    ' InStr returns 0 when the text is absent, so every control whose name
                    ' contains "Pic" is re-enabled.
                    If InStr(MyControl.Name, "Pic") <> 0 Then MyControl.Enabled = True
                Next
                Me.Enabled = True
                TimerP = False

            End If
        End If
    End Sub

    ''' <summary>
    ''' Can be called from any thread. With BeginInvoke the redraw is only queued, so VokFlg returns
    ''' to True before Timer1SubINV has run. Exceptions are swallowed.
    ''' </summary>
    Sub Timer1sub()
        Try  'ログレベル高時にエラーとならないよう
            VokFlg = False
            If Me.InvokeRequired Then
                Me.BeginInvoke(New MethodInvoker(Sub() Timer1SubINV()))
            Else
                Timer1SubINV()
            End If
        Catch ex As Exception
            ex.Data.Clear()
        End Try
        VokFlg = True
    End Sub

    ''' <summary>
    ''' Redraws cells 1..XMAX by 1..YMAX into Pic1.Image with draw mode 0, then shows the image and
    ''' refreshes the other areas through subSDisp and Disp0.
    ''' </summary>
    Sub Timer1SubINV()

        Me.SuspendLayout()

        ' Only writes to the console when every intNum(0) in InClass2020(1).DDHH is 0; it has no
        ' effect on drawing.
        If Array.TrueForAll(InClass2020(1).DDHH, Function(wkinside) Array.TrueForAll(wkinside, Function(wkwkinside) wkwkinside.intNum(0) = 0)) Then
            Console.WriteLine("true")
        End If


        Const IJU As Integer = 0 '描画モードの設定 

        Dim iX As Integer, iY As Integer

        ' Graphics.FromImage needs Pic1.Image to be set, and the Using block disposes the Graphics
        ' after the loops.
        Using hGraphics = System.Drawing.Graphics.FromImage(Me.Pic1.Image)
            hGraphics.InterpolationMode = Drawing.Drawing2D.InterpolationMode.NearestNeighbor
            hGraphics.SmoothingMode = Drawing.Drawing2D.SmoothingMode.HighSpeed

            For iX = 1 To XMAX
                For iY = 1 To YMAX
                    Disp1(iX, iY, IJU, hGraphics)
                Next iY
            Next iX
        End Using

        Pic1.Refresh()
        Call subSDisp(0)

        Disp0(0)

        Me.ResumeLayout()
    End Sub

    '垂直スクロールバー移動時のリアルタイムスクロール


    Private Sub Vbar_Change(newScrollValue As Integer)

        ' Redraws only the titles; the grid itself is not redrawn here.
        subYDisp()       'スプレッドタイトルだけの描画
    End Sub

    '垂直スクロールバー移動でのスクロール確定
    Private Sub Vbar_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)

        ' Only resets the new-block fields of TeDDS.
        TeDDS.sCC = 0 '新規追加ブロックの初期値
        TeDDS.sTT = 0
        '元のコードでは垂直スクロールバー移動でのスクロール確定とリアルタイムスクロール
        'は共通のスクロール処理をコールしていた。

    End Sub

    Private Sub Vbar_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Vbar.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        '内部的なエラーを軽減するため、処理を追加 2016.09.16
        If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        ' Converts the code back to KeyChar; a code of 0 marks the key as handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Vbar_Scroll_Renamed(newScrollValue As Integer)

    End Sub
    Private Sub Hbar_ValueChanged(sender As System.Object, e As System.EventArgs) Handles Hbar.ValueChanged
        If Not sFin Then Exit Sub
        Hbar_Change(Hbar.Value)
        Pic1.Refresh()
        ' DoEvents lets the pending paint messages run before returning.
        Application.DoEvents()
    End Sub
    Private Sub Hbar2_Scroll(eventSender As Object, eventArgs As ScrollEventArgs) Handles Hbar2.Scroll
        If Not sFin Then Exit Sub
        ' Hbar2_ValueChanged also calls Hbar2_Change, without the sFin check.
        Hbar2_Change(eventArgs.NewValue)    '2008.03.29
    End Sub
    Private Sub Vbar_ValueChanged(sender As System.Object, e As System.EventArgs) Handles Vbar.ValueChanged
        If Not sFin Then Exit Sub
        Vbar_Change(Vbar.Value)     '一覧全体のスクロール
        Application.DoEvents()
    End Sub
    Private Sub frmTenall2_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Each wheel notch has a Delta of 120, so Delta / -120 scrolls up one row per notch up and
        ' down one row per notch down; a Delta of -240 adds 2. The move is made only if the new
        ' value stays above 0 and the value plus LargeChange stays within Maximum.
        If Vbar.Value + e.Delta / -120 > 0 AndAlso (Vbar.Value + Vbar.LargeChange) + e.Delta / -120 <= (Vbar.Maximum) AndAlso Vbar.Value + e.Delta / -120 <= (Vbar.Maximum) Then
            '12月15日追加    2013/12/18 
            Vbar.Value = CInt(Vbar.Value + e.Delta / -120)
        ElseIf Vbar.Value + e.Delta / -120 > 0 AndAlso (Vbar.Value + Vbar.LargeChange) <= (Vbar.Maximum) AndAlso Vbar.Value + 1 <= (Vbar.Maximum) Then '2017.01.08
            ' This fallback can only be reached when scrolling down near the end; it then moves a
            ' single row.
            Vbar.Value += 1
        Else
            Exit Sub
        End If
        Vbar_Change(Vbar.Value)     '一覧全体のスクロール
        Pic1.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub frmTenall2_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Call ReDesigner()
        Call Me.Refresh()
        Pic1.Capture = False
        Pic1.Enabled = True
        ' The guide message is shown only while TenaAflg, gintDAME and gintGuideMSG are all 0;
        ' setting TenaAflg to 1 suppresses it afterwards.
        If TenaAflg = 0 And gintDAME = 0 And gintGuideMSG = 0 Then
            MessageBox.Show(mdi2020.Instance, "一覧表示の授業をドラッグして、授業を押し出しながら調整できます。" & vbCr & vbCr & "授業をダブルクリックすると、先生別のＡＩ手直し画面が開きます。" & vbCr & vbCr & "授業を右クリックすると、ＡＩ手直しのショートカットメニューが開きます。", "ＡＩ手直し", MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            TenaAflg = 1
        End If

        _Com1_0.Focus()

    End Sub


    Public Sub MeDeactivation()
        ' TimerP marks the timer as busy; it is cleared again by MeActivation or by Timer1_Tick.
        TimerP = True
    End Sub
    Public Sub MeActivation()
        TimerP = False
    End Sub

    Private Sub frmTenall2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter


        '他のウィンドウからのドラッグでＭｅは一番上にくる
        If frmTenav3.Instance.Visible AndAlso Control.MouseButtons = Windows.Forms.MouseButtons.Left Then
            Me.Activate()

        End If
    End Sub

    Private Sub Hbar2_ValueChanged(sender As System.Object, e As System.EventArgs) Handles Hbar2.ValueChanged
        Hbar2_Change(Hbar2.Value)
    End Sub

    Private Sub Option2_Mousedown(sender As Object, e As MouseEventArgs) Handles _Option2_4.MouseDown,
        _Option2_3.MouseDown, _Option2_2.MouseDown, _Option2_1.MouseDown
        ' Each of the three handlers has its own Static DBSW, which is True only during its own
        ' DoEvents. An event re-entering the same handler during that time, or one with Clicks =
        ' 2, is treated as a double click.
        System.Windows.Forms.Application.DoEvents() '2008.7.16
        Static DBSW As Boolean = False '2008.7.9 block
        If DBSW Or e.Clicks = 2 Then
            Option2_DoubleClick(sender, e)
            DBSW = False
        Else
            DBSW = True
            Application.DoEvents()
            DBSW = False
        End If

    End Sub

    Private Sub Option2_MouseUp(sender As Object, e As MouseEventArgs) Handles _Option2_4.MouseUp,
        _Option2_3.MouseUp, _Option2_2.MouseUp, _Option2_1.MouseUp
        Static DBSW As Boolean = False '2008.7.9 block
        If DBSW Or e.Clicks = 2 Then

            Option2_DoubleClick(sender, e)
            DBSW = False

        Else
            DBSW = True
            Application.DoEvents()
            DBSW = False
        End If
    End Sub

    Private Sub Option2_MouseClick(sender As Object, e As MouseEventArgs) Handles _Option2_4.MouseClick,
        _Option2_3.MouseClick, _Option2_2.MouseClick, _Option2_1.MouseClick
        Static DBSW As Boolean = False '2008.7.9 block
        If DBSW Or e.Clicks = 2 Then
            Option2_DoubleClick(sender, e)
            DBSW = False
        Else
            DBSW = True
            Application.DoEvents()
            DBSW = False
        End If
    End Sub

    Private Sub frmTenall2_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
    End Sub

    Private Sub frmTenall2_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Keeps the form from sitting above or left of the visible area when it is activated.
        If Me.Top < 0 Then Me.Top = 0
        If Me.Left < 0 Then Me.Left = 0

    End Sub

    Private Sub Pic1_MouseCaptureChanged(sender As Object, e As EventArgs) Handles Pic1.MouseCaptureChanged
        ' Losing mouse capture on Pic1 ends any drag state.
        IntDRAGMOVE = 0
    End Sub

End Class

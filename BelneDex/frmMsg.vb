' Shows a progress dialog and drives it with timers while other code runs, coordinating through
' shared globals. Load sets gintDAME to 1 and gintCHUDAN to 0; the stop button, Escape, the
' countdown reaching zero and closing all set gintCHUDAN to 1, and closing also clears gintDAME
' and re-enables mdi2020's main menu. Timer2 and Timer4 count gintLIMIT down and close the form at
' zero. Timer1 calls frmTenall2's Timer1sub when a redraw was requested and refreshes the learning
' panel. Timer3 steps an eight-frame picture animation.
Option Strict Off
Option Explicit On

Partial Public Class frmMsg

	''' <summary>
	''' A closed form is disposed, so the next access builds a new frmMsg and its Load runs again.
	''' </summary>
	Public Shared ReadOnly Property Instance() As frmMsg
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmMsg()
			End If
			Return _instance
		End Get
	End Property
	Private Shared _instance As frmMsg

    ''' <summary>
    ''' Used only when gintCores is above 11; a new thread is started only after the previous one
    ''' has stopped, so ticks never stack threads.
    ''' </summary>
    Private T1Thread As System.Threading.Thread

    Private Sub comCHUDAN_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comCHUDAN.Click
        ' In learning mode the button also zeroes gintLIMIT.
        If GBolLearning = True Then gintLIMIT = 0
        gintCHUDAN = 1
    End Sub

    Private Sub comCHUDAN_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles comCHUDAN.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        ' Escape counts only while gintDAME is 1, which lasts from Load until the form starts
        ' closing.
        If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then
            gintCHUDAN = 1
            gintLIMIT = 0
        End If
        ' The key is passed back unchanged; a code of 0 would mark it as handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub frmMsg_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        ' Unlike the button's handler, Escape on the form leaves gintLIMIT untouched.
        If KeyAscii = System.Windows.Forms.Keys.Escape And gintDAME = 1 Then
            gintCHUDAN = 1
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub frmMsg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        'フォーム初期化


        gintDAME = 1

        gintCHUDAN = 0


        ' Gives picBox a blank bitmap of its own size to draw on.
        Me.picBox.Image = New System.Drawing.Bitmap(picBox.Width, picBox.Height)


        WindowState = System.Windows.Forms.FormWindowState.Normal

        Me.Top = 0
        Me.Left = 0

        If GBolLearning Then
            PanelLearning.Visible = True

            ' Setting the minimum and maximum to the same value fixes the size. The base pixels
            ' are divided by GSngSysFntHRatio: with 1.25, the width is 410/1.25 = 328 and the
            ' height is 266/1.25 = 212.8, which CInt rounds to 213.
            PanelLearnSave.Visible = GintLearnedSave > 0
            If PanelLearnSave.Visible Then
                '3行
                Me.MinimumSize = New Size(CInt(410 / GSngSysFntHRatio), CInt((231 + 35) / GSngSysFntHRatio))
                Me.MaximumSize = New Size(CInt(410 / GSngSysFntHRatio), CInt((231 + 35) / GSngSysFntHRatio))

            Else
                '2行
                Me.MinimumSize = New Size(CInt(410 / GSngSysFntHRatio), CInt(231 / GSngSysFntHRatio))
                Me.MaximumSize = New Size(CInt(410 / GSngSysFntHRatio), CInt(231 / GSngSysFntHRatio))
            End If
            LabelLearnSavePath.Text = LearnedSavePath
            LearnedPanelRefresh()

        Else

            ' Without learning mode the form is only 156 base pixels tall and the learning panel
            ' is hidden.
            Me.MinimumSize = New Size(CInt(410 / GSngSysFntHRatio), CInt(156 / GSngSysFntHRatio))
            Me.MaximumSize = New Size(CInt(410 / GSngSysFntHRatio), CInt(156 / GSngSysFntHRatio))
            PanelLearning.Visible = False
        End If

        ' Draws a frame before Timer3 starts ticking.
        Pict1PictC()

        sintNum = 0

        Timer3.Enabled = True

        Pict1.Enabled = False

    End Sub

    Private Sub frmMsg_FormClosing(eventSender As Object, eventArgs As FormClosingEventArgs) Handles Me.FormClosing
        gintCHUDAN = 1
        gintDAME = 0
        Timer3.Enabled = False
        ' Re-enables mdi2020's main menu when the dialog goes away.
        mdi2020.Instance.MainMenu1.Enabled = True

    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        If gintCores > 11 Then
            If T1Thread Is Nothing Then
                ' T1INV runs on the worker thread and hands T1sub back to the UI thread.
                T1Thread = New Threading.Thread(AddressOf T1INV)
                T1Thread.Start()
            Else
                If T1Thread.ThreadState = Threading.ThreadState.Stopped Then
                    T1Thread = New Threading.Thread(AddressOf T1INV)
                    T1Thread.Start()
                End If
            End If
        Else
            'INVOKEがいらない場合
            T1sub()
        End If

        ' A rise in gintNOKORI since the last tick requests a redraw: a stored 10 against a
        ' current 12 sets the flag.
        If frmTenall2.Instance.NokoricountForPaintPic3 < gintNOKORI Then
            BolNeedft2refresh = True
        End If
        frmTenall2.Instance.NokoricountForPaintPic3 = gintNOKORI

    End Sub
    Private Sub T1INV()
        If Me.InvokeRequired Then
            ' BeginInvoke queues T1sub without waiting, so the worker thread finishes at once.
            Me.BeginInvoke(New INV2(AddressOf T1sub))
        Else
            T1sub()
        End If
    End Sub
    Private Delegate Sub INV2()
    Private Delegate Sub INVPict1()

    ''' <summary>
    ''' Timer1 refresh, run on the UI thread (directly or through INV2). The timetable window is
    ''' redrawn only when Timer1/Timer2 asked for it; the learning panel is refreshed every time.
    ''' </summary>
    Private Sub T1sub()
        If BolNeedft2refresh Then
            frmTenall2.Instance.Timer1sub()
            BolNeedft2refresh = False
        End If
        If GBolLearning Then LearnedPanelRefresh()
    End Sub


    Private Sub LearnedPanelRefresh()
        If LearnedSavePath <> "" Then
            If LabelLearnSavePath.Text = "" Then LabelLearnSavePath.Text = LearnedSavePath
        End If


        If GintOptLearns > 0 Then
            ' The label shows one less than wkOptLearns, so with wkOptLearns at 3 it reads 2.
            LabelLoopCount.Text = "残り駒０になるまで繰り返す周回数：　残り：" & CStr(wkOptLearns - 1) & "周"
        End If

        If GintOptLearnStand > 0 Then

            ' With GintOptLearnStand 5 and wkOptLearnStand 4 the difference is 1, so the "current
            ' attempt" text appears; with 2 it reads 5 - 2 - 1 = 2 attempts left.
            If GintOptLearnStand - wkOptLearnStand = 1 Then
                LabelLearnStand.Text = "残り駒に変化がない場合、　現在の試行終了後、諦めて次へ"
            Else
                LabelLearnStand.Text = "残り駒に変化がない場合、　あと　" & CStr(GintOptLearnStand - wkOptLearnStand - 1) & "　試行で諦めて次へ"
            End If
        Else
            LabelLearnStand.Text = ""
        End If


    End Sub
    Private Sub Timer2_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer2.Tick

        ' Stops at 0 instead of going negative; going from 1 to 0 closes the form on this same
        ' tick.
        If gintLIMIT > 0 Then gintLIMIT = gintLIMIT - 1

        Label1.Text = "残り時間 " & gintLIMIT & " 秒"
        If gintLIMIT <= 0 Then
            Timer2.Enabled = False

            gintCHUDAN = 1

            Me.Close()
        Else
            ' Every fifth value (55, 50, …) requests a redraw through the next Timer1 tick.
            If gintLIMIT Mod 5 = 0 Then
                BolNeedft2refresh = True
            End If
        End If
    End Sub
    Private Sub Timer3_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer3.Tick

        T3Sub()
    End Sub

    ''' <summary>
    ''' Progress animation: the next of the 8 frames of SinG/SinK.
    ''' </summary>
    Private Sub T3Sub()
        ' Wraps from 7 back to 0, matching the eight frames.
        sintNum = (sintNum + 1) Mod 8
        If Me.InvokeRequired Then
            Me.BeginInvoke(New INVPict1(AddressOf Pict1PictC))
        Else
            Pict1PictC()
        End If
    End Sub

    Private Sub Pict1PictC()

        ' gflgDO picks between the two frame sets: 0 uses SinG, anything else SinK.
        If gflgDO = 0 Then
            Pict1.Image = SinG(sintNum)
            Pict1.Invalidate()
        Else
            Pict1.Image = SinK(sintNum)
            Pict1.Invalidate()
        End If

    End Sub

    Private Sub Timer4_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer4.Tick
        'ＳＴＯＰＭＳＧ

        WindowState = System.Windows.Forms.FormWindowState.Normal

        ' Unlike Timer2, this countdown does not check for zero first, and it hides the form
        ' before closing it.
        gintLIMIT = gintLIMIT - 1

        Label1.Text = "残り時間 " & gintLIMIT & " 秒"
        If gintLIMIT <= 0 Then
            Timer2.Enabled = False

            gintCHUDAN = 1

            Me.Visible = False

            Me.Close()
        End If

    End Sub

    Private Sub frmMsg_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' Maximizing is undone at once, so the fixed size set in Load holds.
        If WindowState = FormWindowState.Maximized Then WindowState = FormWindowState.Normal

    End Sub

    Private Sub ButtonSavedOpen_Click(sender As Object, e As EventArgs) Handles ButtonSavedOpen.Click
        If Not LearnedSavePath = "" Then
            ' GetDirectoryName takes the folder out of the save path; Process.Start opens that
            ' folder in the shell, and a missing folder is reported in fmLOG instead.
            If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(LearnedSavePath)) Then
                If Not fmLOG.Instance.Visible Then fmLOG.Instance.Show()
                fmLOG.Instance.Text1.Text += vbNewLine & "フォルダが見つかりません。保存先のフォルダが削除されたか、移動された可能性があります。"

            Else
                System.Diagnostics.Process.Start(System.IO.Path.GetDirectoryName(LearnedSavePath))
            End If

        Else
            If Not fmLOG.Instance.Visible Then fmLOG.Instance.Show()
            fmLOG.Instance.Text1.Text += vbNewLine & "保存先が指定されていません。この場合、周回終了後に自動的に保存先が割り当てられます。"
        End If
        ' Focus goes back to the stop button so key presses keep reaching comCHUDAN.
        comCHUDAN.Focus()

    End Sub
End Class

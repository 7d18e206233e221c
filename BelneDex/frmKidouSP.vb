' Startup dialog that lets the user start a new timetable, reopen the last file, pick a file to
' open, pick one from a combo box of recently used files, or close. Recent entries come from saved
' settings. Opening a file fills the shared global path and name variables, loads the file with a
' loader chosen by its extension, and updates the title of mdi2020. SFin holds back combo events
' until Load has filled the list. Timer1 keeps the dialog in front while it is open, and Timer2
' closes it after a combo selection.
Imports VB = Microsoft.VisualBasic

Partial Public Class frmKidouSP
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only at the end of Load, so selection changes raised while the combo is filled
    ''' are ignored.
    ''' </summary>
    Private SFin As Boolean = False

    Private Shared _instance As frmKidouSP

    ''' <summary>
    ''' Returns the cached form, and builds a new one when none exists yet or the previous one has
    ''' been disposed.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmKidouSP
        Get
            If (_instance Is Nothing) OrElse _instance.IsDisposed Then
                _instance = New frmKidouSP
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Needs gstrLastFile to be set beforehand. If that file does not exist, the user is prompted
    ''' and the main Open handler runs instead.
    ''' </summary>
    Private Sub subOpenLastFile()

        If FileExists(gstrLastFile) = True Then
            gstrDataPathName = System.IO.Path.GetDirectoryName(gstrLastFile) + "\"
            gstrDataFileName = System.IO.Path.GetFileName(gstrLastFile)
            gstrDESTPATH = Trim(gstrLastFile)

            'IDEファイルの場合
            If LCase(VB.Right(Trim(gstrDataFileName), 3)) = "ide" OrElse LCase(VB.Right(Trim(gstrDataFileName), 4)) = "idex" Then
                If funGetIdeFile(gstrDESTPATH) = 0 Then
                    mdi2020.Instance.Text = "イデアのＡＩ時間割 2021 Pro 体験版　" & gstrDataFileName
                    MainAndSub.subPutRecentFiles(gstrDataPathName + gstrDataFileName)
                Else
                    ' On a failed load the path is cleared, the mode is reset to 0 and the menus
                    ' are refreshed. Returning early also skips SetREPandTena.
                    mdi2020.Instance.Text = "イデアのＡＩ時間割 2021 Pro 体験版　" & gstrDataFileName & "（エラー）"
                    gstrDESTPATH = ""
                    gintModeFLG = 0
                    'モードメニュー設定
                    subMenuSET()
                    Exit Sub
                End If
            Else
                If subGetiddFILE(gstrDESTPATH, "HCLTSJ") = 0 Then
                    'Ｉ退部活データの場合
                    Mid(gstrDataFileName, Len(gstrDataFileName), 1) = "e"
                    mdi2020.Instance.Text = "イデアのＡＩ時間割 2021 Pro 体験版　" & gstrDataFileName
                    MsgBox("このデータを新たに保存する際には、新しいファイル形式で保存されます。", MsgBoxStyle.OkOnly, "確認")
                End If
                ' Set for every non-IDE file, whatever subGetiddFILE returned.
                gintUpdateFlg = 1
            End If

            If gstrDESTPATH = "" Then
                gstrDataFileName = ""
            Else
                SetREPandTena()
            End If
        Else
            MsgBox("ファイルを指定して開いて下さい")
            mdi2020.Instance.menuOpen_Click(mdi2020.Instance, New System.EventArgs())
        End If

    End Sub

    ''' <summary>
    ''' Item 0 is only the prompt, so only indices above 0 open a file. Timer1 stops so it will not
    ''' pull the dialog forward. Timer2 then closes the dialog on its next tick.
    ''' </summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        If Not SFin Then
            Exit Sub
        End If

        If Combo1.Enabled = False Then
            Exit Sub
        End If

        If Combo1.SelectedIndex > 0 Then
            gstrLastFile = Trim(CMBGetItemString(Combo1, Combo1.SelectedIndex))
            Timer1.Enabled = False
            subOpenLastFile()
            RegSort(0)
            Timer2.Enabled = True
            Exit Sub
        End If

    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_3.Click, _Command1_2.Click, _Command1_1.Click, _Command1_0.Click
        ' Each button's Tag holds its index, 0 to 3. DoEvents lets pending window messages run
        ' before the action.
        Dim Index As Integer = eventSender.Tag
        Select Case Index
            Case 0 '新規
                Application.DoEvents()
                Application.DoEvents()
                mdi2020.Instance.menuShinki_Click(Nothing, New System.EventArgs())
                Me.Close()
                Exit Sub
            Case 1 '直前の時間割を開く
                Application.DoEvents()
                Application.DoEvents()
                subOpenLastFile()
                Me.Close()
                Exit Sub
            Case 2 '指定して開く
                Application.DoEvents()
                Application.DoEvents()
                mdi2020.Instance.menuOpen_Click(Nothing, New System.EventArgs())
                Me.Close()
                Exit Sub
            Case 3 '閉じる
                Application.DoEvents()
                Me.Close()
                Exit Sub
        End Select
    End Sub

    Private Sub frmKidouSP_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.HandleCreated
        ' Gathers the four buttons into an array so they can be used by index.
        ReDim Command1(3)
        Command1(0) = _Command1_0
        Command1(1) = _Command1_1
        Command1(2) = _Command1_2
        Command1(3) = _Command1_3
        ' From here on, a failing statement is skipped, for example a stored count that cannot be
        ' converted.
        On Error Resume Next
        giRecentNumber = GetSetting("belneDexT", "Recent", "Num", 0)

        ' Index 0 is the prompt, and indices 1 to N hold settings keys "1" to "N". A combo index
        ' therefore equals its settings key.
        If giRecentNumber > 0 Then
            '過去に開いた時間割ファイルのリストをコンボボックスに追加する
            Combo1.Items.Add("以前の時間割ファイルを指定")
            Dim I As Integer
            Dim strWk As String
            For I = 1 To giRecentNumber
                strWk = GetSetting("belneDexT", "Recent", CStr(I), "")
                Combo1.Items.Add(strWk)
            Next I
        Else
            'なければ見せない
            Combo1.Visible = False
        End If
        Me.Height = Picture1.Top + Picture1.Height
        Me.Width = Picture1.Width
        CenterToScreen()
        Me.BringToFront()
        ' The reopen button stays disabled when there is no last file to open.
        If gstrLastFile = "" Then
            Command1(1).Enabled = False
        Else
            ToolTip1.SetToolTip(Command1(1), gstrLastFile & "を開きます")

            Command1(1).Enabled = True
        End If

        '音声通知中
        If gintGuideMSGB = 1 Then
            gstrGuideMES(1) = "イデアのＡＩ時間割スクールパックを起動します。初心者用ガイドメッセージ表示がオンになっています。"
            gintGuideFLG = 1
            gintGuideNum = 0
            subGuideMES()
        End If

        SFin = True
    End Sub

    Private Sub frmKidouSP_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stops Timer1 so it no longer brings a closing form to the front.
        Timer1.Enabled = False
    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        'ダイアログの画面の一番前に出てくる
        Me.BringToFront()
    End Sub

    Private Sub Timer2_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer2.Tick
        Me.Close()
    End Sub


    Private Sub frmKidouSP_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Combo1.Items.Count > 0 Then
            Combo1.SelectedIndex = 0
        End If
        Timer1.Enabled = True
    End Sub
End Class

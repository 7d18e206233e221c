' Wizard step that imports the class, room, subject and teacher names from a timetable file and
' applies them when the dialog closes. Each check box enables its own path box and browse button
' and records its state in a selection field. The Next and Back buttons only set modeFLG and close
' the form, so FormClosing does the real work. On finish, FormClosing clears existing data, calls
' sMakeKantan to read each checked category, refreshes lesson state and may open the next wizard
' step. On cancel, it restores the saved menu mode and re-enables the main window.
Option Strict Off
Option Explicit On

Partial Public Class frmSetteiWZ1b
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Control arrays built in Load from the designer controls, so each slot matches the number in
    ''' its control's name and the Tag read by the shared handlers.
    ''' </summary>
    Public ComCSVFile As System.Windows.Forms.Button()
    Public ComMae As System.Windows.Forms.Button()
    Public ComTUGI As System.Windows.Forms.Button()
    Public TextCSVFile As REMOVEcrlfTextBox()

    ''' <summary>
    ''' Carries the close request into FormClosing: 1 while the dialog is open, 0 after Next, 2
    ''' after Back, then the MsgBox result (6 Yes, 7 No, 2 Cancel).
    ''' </summary>
    Dim modeFLG As Integer
    ''' <summary>
    ''' Set to 1 in FormClosing when any of the four counts is still zero after import, which
    ''' replaces the offer of the next step with an information message.
    ''' </summary>
    Dim AtodeFLG As Integer
    ''' <summary>
    ''' Each holds the last CheckState of its check box (1 = checked); sMakeKantan imports only
    ''' categories equal to 1.
    ''' </summary>
    Dim pintClassSEL As Integer
    Dim pintRoomSEL As Integer
    Dim pintLessonSEL As Integer
    Dim pintTeachSEL As Integer

    Private Shared _instance As frmSetteiWZ1b

    Public Shared ReadOnly Property Instance() As frmSetteiWZ1b
        Get
            ' A closed form is disposed, so a fresh one is built when the wizard is opened again.
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmSetteiWZ1b()
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Textbox slots do not follow check box order: 0 is class, 1 is subject, 2 is teacher and 3 is
    ''' room. Each count is zeroed before funGetIdeFile2 reads that category, with a different
    ''' selector string per call.
    ''' </summary>
    Private Sub sMakeKantan()

        If pintClassSEL = 1 Then
            gintClass = 0
            With TextCSVFile(0)
                funGetIdeFile2(.Text, " C   ")
            End With
        End If
        If pintRoomSEL = 1 Then
            gintRoom = 0
            With TextCSVFile(3)
                funGetIdeFile2(.Text, "  R   ")
            End With
        End If
        If pintLessonSEL = 1 Then
            gintLesson = 0
            With TextCSVFile(1)
                funGetIdeFile2(.Text, "   L  ")
            End With
        End If
        If pintTeachSEL = 1 Then
            gintTeach = 0
            With TextCSVFile(2)
                funGetIdeFile2(.Text, "    T ")
            End With
        End If
    End Sub

    ''' <summary>
    ''' The pair starts disabled and is re-enabled only for a checked box, so unchecked and
    ''' indeterminate states both leave it locked.
    ''' </summary>
    Private Sub ChkLesson_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkLesson.CheckStateChanged
        pintLessonSEL = Me.ChkLesson.CheckState
        TextCSVFile(1).Enabled = False
        ComCSVFile(1).Enabled = False
        If Me.ChkLesson.CheckState = 1 Then
            TextCSVFile(1).Enabled = True
            ComCSVFile(1).Enabled = True
            ComCSVFile(1).Focus()
        End If
    End Sub

    Private Sub ChkClass_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkClass.CheckStateChanged
        pintClassSEL = Me.ChkClass.CheckState
        TextCSVFile(0).Enabled = False
        ComCSVFile(0).Enabled = False
        If Me.ChkClass.CheckState = 1 Then
            TextCSVFile(0).Enabled = True
            ComCSVFile(0).Enabled = True
            Me.ComCSVFile(0).Focus()
        End If
    End Sub

    Private Sub ChkRoom_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkRoom.CheckStateChanged
        pintRoomSEL = Me.ChkRoom.CheckState
        TextCSVFile(3).Enabled = False
        ComCSVFile(3).Enabled = False
        If Me.ChkRoom.CheckState = 1 Then
            TextCSVFile(3).Enabled = True
            ComCSVFile(3).Enabled = True
            Me.ComCSVFile(3).Focus()
        End If
    End Sub

    Private Sub ChkTeach_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkTeach.CheckStateChanged
        pintTeachSEL = Me.ChkTeach.CheckState
        TextCSVFile(2).Enabled = False
        ComCSVFile(2).Enabled = False
        If Me.ChkTeach.CheckState = 1 Then
            TextCSVFile(2).Enabled = True
            ComCSVFile(2).Enabled = True
            Me.ComCSVFile(2).Focus()
        End If
    End Sub

    ''' <summary>
    ''' Index comes from the button's Tag, so tags 0 to 3 must match the TextCSVFile slots.
    ''' </summary>
    Private Sub ComCSVFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ComCSVFile_0.Click, _ComCSVFile_1.Click, _ComCSVFile_2.Click, _ComCSVFile_3.Click
        Dim Index As Integer = CInt(eventSender.Tag)
        Dim strFile As String

        strFile = fstrGetPathName(3, Me.TextCSVFile(Index).Text)

        ' An empty result leaves every box unchanged.
        Select Case strFile
            Case ""
            Case Else
                TextCSVFile(Index).Text = strFile
                ' Copies the chosen path into any still-empty box, so picking one file fills all
                ' four. For example, browsing from slot 2 with the other boxes blank sets all four
                ' to the same path.
                If Me.TextCSVFile(0).Text = "" Then Me.TextCSVFile(0).Text = strFile
                If Me.TextCSVFile(1).Text = "" Then Me.TextCSVFile(1).Text = strFile
                If Me.TextCSVFile(2).Text = "" Then Me.TextCSVFile(2).Text = strFile
                If Me.TextCSVFile(3).Text = "" Then Me.TextCSVFile(3).Text = strFile
        End Select

    End Sub

    ''' <summary>
    ''' Only marks the close as Back; FormClosing restores the previous mode.
    ''' </summary>
    Private Sub ComMae_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ComMae_0.Click

        modeFLG = 2

        Me.Close()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Checks each selected category in turn and stops at the first missing or unusable path,
    ''' moving focus to that category's browse button.
    ''' </summary>
    Private Sub ComTUGI_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ComTUGI_2.Click
        Dim Index As Integer = CInt(eventSender.Tag)

        If Me.ChkClass.CheckState = 1 Then
            If TextCSVFile(0).Text = "" Then
                MsgBox("読み込むテキストファイルを指定してください。", 0 + 0, "ファイル名が未入力")
                ComCSVFile(0).Focus()
                Exit Sub
            End If
            ' Runs the leave check directly. While the Next button is active it tests that the
            ' file exists, and a nonzero SelectionLength afterwards is read here as a failed
            ' check.
            Call TextCSVFile_Leave(TextCSVFile(0), New System.EventArgs())
            If TextCSVFile(0).SelectionLength > 0 Then
                Me.ComCSVFile(0).Focus()
                Exit Sub
            End If

        End If

        If Me.ChkLesson.CheckState = 1 Then
            If TextCSVFile(1).Text = "" Then
                MsgBox("読み込むテキストファイルを指定してください。", 0 + 0, "ファイル名が未入力")
                ComCSVFile(1).Focus()
                Exit Sub
            End If
            Call TextCSVFile_Leave(TextCSVFile(1), New System.EventArgs())
            If TextCSVFile(1).SelectionLength > 0 Then
                Me.ComCSVFile(1).Focus()
                Exit Sub
            End If

        End If

        If Me.ChkTeach.CheckState = 1 Then
            If TextCSVFile(2).Text = "" Then
                MsgBox("読み込むテキストファイルを指定してください。", 0 + 0, "ファイル名が未入力")
                ComCSVFile(2).Focus()
                Exit Sub
            End If
            Call TextCSVFile_Leave(TextCSVFile(Index), New System.EventArgs())
            If TextCSVFile(2).SelectionLength > 0 Then
                Me.ComCSVFile(2).Focus()
                Exit Sub
            End If

        End If

        If Me.ChkRoom.CheckState = 1 Then
            If TextCSVFile(3).Text = "" Then
                MsgBox("読み込むテキストファイルを指定してください。", 0 + 0, "ファイル名が未入力")
                ComCSVFile(3).Focus()
                Exit Sub
            End If
            Call TextCSVFile_Leave(TextCSVFile(3), New System.EventArgs())
            If TextCSVFile(3).SelectionLength > 0 Then
                Me.ComCSVFile(3).Focus()
                Exit Sub
            End If
        End If

        ' 0 makes FormClosing apply the import without the Yes/No/Cancel prompt.
        modeFLG = 0

        Me.Close()
        Exit Sub

    End Sub


    ''' <summary>
    ''' Disables the main window and hides the report window for the life of the dialog. The close
    ''' paths turn them back on.
    ''' </summary>
    Private Sub frmSetteiWZ1b_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        '起動時、１５インチディスプレイのときに合わせて設定している
        Me.Height = CInt(280 / GSngSysFntHRatio)
        ' The fixed size is divided by the font ratio. For example, a ratio of 1.25 gives CInt(280
        ' / 1.25) = 224 and CInt(413.33 / 1.25) = 331.
        Me.Width = CInt(413.3333333333333 / GSngSysFntHRatio)

        gintDAME = 1
        AtodeFLG = 0

        ' Keeps the current mode so that Back or No can restore it in FormClosing.
        gintModeBAK = gintModeFLG
        ' フォームの位置を決定
        Call CenterToParent()

        ComCSVFile = New System.Windows.Forms.Button() {Me._ComCSVFile_0, Me._ComCSVFile_1, Me._ComCSVFile_2, Me._ComCSVFile_3}
        ComMae = New System.Windows.Forms.Button() {Me._ComMae_0}
        ' Slots 0 and 1 are empty so that the Next button keeps index 2, as in its control name.
        ComTUGI = New System.Windows.Forms.Button() {Nothing, Nothing, Me._ComTUGI_2}
        TextCSVFile = New REMOVEcrlfTextBox() {Me._TextCSVFile_0, Me._TextCSVFile_1, Me._TextCSVFile_2, Me._TextCSVFile_3}

        mdi2020.Instance.Enabled = False

        frmAutoReport.Instance.Hide()

        modeFLG = 1

        ' Warns when lessons already exist, because renaming the elements affects them.
        If gintJyugyo > 0 Or gintSJyugyo > 0 Then
            MsgBox("授業の登録後に名称の簡単設定を行うと、授業設定も影響を受け、エラー原因となる場合があります。" & vbCr & _
            vbCr & _
            "名称の簡単設定を行った後は、必ず授業の再設定を行ってください。", MsgBoxStyle.Exclamation, "警告：すでに授業が登録されています")
        End If

        Me.FClass.Enabled = True
        Me.FClass.Visible = True
        Me.FClass.Top = 0
        Me.FClass.Left = 0
        ComCSVFile(0).Enabled = False
        TextCSVFile(0).Enabled = False
        ComCSVFile(1).Enabled = False
        TextCSVFile(1).Enabled = False
        ComCSVFile(2).Enabled = False
        TextCSVFile(2).Enabled = False
        ComCSVFile(3).Enabled = False
        TextCSVFile(3).Enabled = False

        ' 　ガイドメッセージの定義

        If MESfrmSetteiWZ1a = 0 Then

            ' Shown only on the first visit. MESfrmSetteiWZ1a stays 1 afterwards, so later
            ' openings skip the automatic guide.
            gstrGuideMES(1) = "授業を構成する四つの要素、「クラス・教室・科目・先生」を登録します。" & vbCr & _
                vbCr & _
                "イデアのＡＩ時間割ファイルから読み込みます。" & vbCr & _
                vbCr & _
                "イデアのＡＩ時間割で作成して保存してある時間割ファイルが必要です。"

            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True

            gintGuideNum = 0
            MESfrmSetteiWZ1a = 1 ' 画面初めてのチェック用変数（自動ガイド表示用）

        End If

    End Sub
    ''' <summary>
    ''' Puts the size back after any resize, so the dialog stays fixed at the Load dimensions.
    ''' </summary>
    Private Sub frmSetteiWZ1b_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

        Me.Height = CInt(280 / GSngSysFntHRatio)
        Me.Width = CInt(413.3333333333333 / GSngSysFntHRatio)

    End Sub

    Private Sub frmSetteiWZ1b_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'メニューバーのメニュー構成を変更する
        Dim c1 As Integer
        Dim c2 As Integer

        If modeFLG = 1 Then

            ' Reached only when the user closes the window directly. Yes (6) falls into the apply
            ' case and No (7) into the revert case below.
            modeFLG = MsgBox("簡単設定の内容を有効にして終了しますか", MsgBoxStyle.YesNoCancel, "簡単設定の終了")

            ' Cancel in the prompt keeps the form open, and modeFLG 1 so that the next close asks
            ' again. Yes and No carry on, like finish and cancel.
            If modeFLG = 2 Then
                eventArgs.Cancel = True
                modeFLG = 1
                Exit Sub
            End If


        End If

        ' The form is hidden before the later prompts so it does not sit behind the message boxes.
        Me.Visible = False

        Select Case modeFLG

            Case 0, 6

                ' gintItteFLG is zeroed only while sItteCLEAR runs and is then restored from c1.
                c1 = gintItteFLG
                gintItteFLG = 0

                Call sItteCLEAR()

                gintItteFLG = c1

                ' Imports after the clear, so the new names replace the old data instead of
                ' joining it.
                Call sMakeKantan()

                ' Lesson total taken before the refresh, used later to decide whether to ask about
                ' deleting lessons.
                c2 = gintJyugyo + gintSJyugyo
                ' 講義未登録に変更

                Call sJSLHRsetALL()
                System.Windows.Forms.Application.DoEvents()


                ' Switches the menu mode before subMenuSET rebuilds the menus. gintUpdateFlg marks
                ' the data as changed.
                gintModeFLG = 2

                Call subMenuSET()

                gintUpdateFlg = 1

            Case 2, 7

                ' Reverts to the mode saved in Load and returns at once, skipping the import
                ' follow-up below.
                gintModeFLG = gintModeBAK

                Call subMenuSET()

                mdi2020.Instance.Enabled = True

                gintDAME = 0

                frmAutoReport.Instance.Show()

                ' 次へボタン対応
                Call frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
                Exit Sub

        End Select

        ' If any category is still empty, for example because it was not ticked and had no earlier
        ' data, the next wizard step is not offered.
        If gintClass = 0 Or gintRoom = 0 Or gintLesson = 0 Or gintTeach = 0 Then

            AtodeFLG = 1

        End If

        If modeFLG = 0 Or modeFLG = 6 Then

            If AtodeFLG = 0 Then

                ' A Yes/No box returns 6 or 7, so modeFLG decides below whether to open the next
                ' wizard step.
                modeFLG = MsgBox("引き続き、授業の簡単設定をおこないますか？", 4, "問い合わせ")

            Else

                MsgBox("設定を終わったあとで、授業の簡単設定を行うと、学年単位に授業を一括登録できます。", 0 + 0, "簡単設定")

                modeFLG = 0

            End If

            ' The main window is enabled before the modal next step is shown with it as owner. The
            ' step chosen depends on whether lessons already exist.
            If modeFLG = 6 Then
                gintDAME = 0
                mdi2020.Instance.Enabled = True
                KYomuFlg = 0
                If gintJyugyo > 0 Or gintSJyugyo > 0 Then
                    frmSetteiWZ2a.Instance.ShowDialog(mdi2020.Instance)
                Else
                    frmSetteiWZ2.Instance.ShowDialog(mdi2020.Instance)
                End If

            Else

                ' Asks only when lessons existed before the import. Yes empties both lesson counts
                ' before refreshing; No keeps them and runs sJSCheck first.
                If c2 > 0 Then

                    Select Case MsgBox("現在登録されている授業を削除しますか", 4, "確認")

                        Case 6 ' はい＝クリア

                            gintJyugyo = 0
                            gintSJyugyo = 0

                            Call sJSLHRsetALL() ' 授業状態のリフレッシュ

                            Call sJSSETALL(False)

                        Case 7 ' いいえ＝クリアしない

                            Call sJSCheck()

                            Call sJSSETALL(False)

                    End Select

                End If

                gintDAME = 0
                mdi2020.Instance.Enabled = True

                frmAutoReport.Instance.Show()

                ' 次へボタン対応
                Call frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)

            End If

        Else

            gintDAME = 0
            mdi2020.Instance.Enabled = True

            frmAutoReport.Instance.Show()

            ' 次へボタン対応
            Call frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)

        End If
        System.Windows.Forms.Application.DoEvents()


    End Sub
    ''' <summary>
    ''' Checks the file only while the active control is a Next button, so moving between fields on
    ''' the form does not raise the error.
    ''' </summary>
    Private Sub TextCSVFile_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TextCSVFile_0.Leave, _TextCSVFile_1.Leave, _TextCSVFile_2.Leave, _TextCSVFile_3.Leave
        Dim Index As Integer = CInt(eventSender.Tag)

        Select Case Index

            Case 0

                If Me.ChkClass.CheckState = 1 And Me.ActiveControl.Name Like "_ComTUGI_*" Then

                    If fileExists(TextCSVFile(Index).Text) = False Then
                        MsgBox("指定された時間割ファイルは、存在しないか現在使用できません。" & _
                        "参照ボタンを使って、別のファイルを指定してください。", 0 + 0, "ファイルのエラー")

                        ' Marks the bad path in its box, which ComTUGI_Click then detects to stop
                        ' the wizard.
                        Text_Sel(TextCSVFile(Index))
                    End If

                End If

            Case 1

                If Me.ChkLesson.CheckState = 1 And Me.ActiveControl.Name Like "_ComTUGI_*" Then

                    If fileExists(TextCSVFile(Index).Text) = False Then
                        MsgBox("指定された時間割ファイルは、存在しないか現在使用できません。" & _
                        "参照ボタンを使って、別のファイルを指定してください。", 0 + 0, "ファイルのエラー")

                        Text_Sel(TextCSVFile(Index))
                    End If

                End If

            Case 2

                If Me.ChkTeach.CheckState = 1 And Me.ActiveControl.Name Like "_ComTUGI_*" Then

                    If fileExists(TextCSVFile(Index).Text) = False Then
                        MsgBox("指定された時間割ファイルは、存在しないか現在使用できません。" & _
                        "参照ボタンを使って、別のファイルを指定してください。", 0 + 0, "ファイルのエラー")

                        Text_Sel(TextCSVFile(Index))
                    End If

                End If

            Case 3

                If Me.ChkRoom.CheckState = 1 And Me.ActiveControl.Name Like "_ComTUGI_*" Then

                    If fileExists(TextCSVFile(Index).Text) = False Then
                        MsgBox("指定された時間割ファイルは、存在しないか現在使用できません。" & _
                        "参照ボタンを使って、別のファイルを指定してください。", 0 + 0, "ファイルのエラー")

                        Text_Sel(TextCSVFile(Index))
                    End If
                End If

        End Select

        ' Lets pending messages run before returning to the caller.
        System.Windows.Forms.Application.DoEvents()


    End Sub

    ''' <summary>
    ''' Load disabled all path controls, and a box checked at design time raises no change event.
    ''' Calling the four handlers here re-enables the pairs whose box is checked and copies the
    ''' initial states into the selection fields.
    ''' </summary>
    Private Sub frmSetteiWZ1b_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Call ChkClass_CheckStateChanged(ChkClass, New System.EventArgs())
        Call ChkRoom_CheckStateChanged(ChkRoom, New System.EventArgs())
        Call ChkLesson_CheckStateChanged(ChkLesson, New System.EventArgs())
        Call ChkTeach_CheckStateChanged(ChkTeach, New System.EventArgs())

    End Sub

End Class

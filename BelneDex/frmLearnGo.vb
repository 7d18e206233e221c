''' <summary>
''' Dialog for the learning options: the number of learns, the learn stand, the learn type and two
''' flags, plus the folder where learned results are saved. A single live instance is handed out
''' through Instance and rebuilt once the old form is disposed. On load, the saved values are read
''' from the per-user settings store into the shared globals and then into the controls. On closing,
''' the controls are written back to the globals and the settings are saved again. The learn stand
''' and the two checkboxes also update their globals as soon as they change.
''' </summary>
Public Class frmLearnGo
#Region "静的シングルトン"

    Private Const SettingLearnedFile01 = "settings\SettingLearnedFile01.aisett"

    'Information Expert パターン
    Private Shared _instance As frmLearnGo
    Public Shared ReadOnly Property Instance() As frmLearnGo
        Get
            ' A closed form is disposed and cannot be shown again, so a disposed instance is
            ' replaced as well as a missing one.
            If _instance Is Nothing OrElse _instance.IsDisposed = True Then
                _instance = New frmLearnGo()
            End If
            Return _instance
        End Get
    End Property

#End Region

    Private Sub frmLearnGo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SettingLoad()

        ' SettingLoad only maps types 1 to 3. This step also maps a stored 0 to RadioButton1, so
        ' one button ends up selected.
        Select Case GintOptLearnType
            Case 0, 1
                RadioButton1.Checked = True
            Case 2
                RadioButton2.Checked = True
            Case 3
                RadioButton3.Checked = True
        End Select

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The label keeps its old path if the dialog is cancelled or the chosen folder does not
        ' exist.
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        If System.IO.Directory.Exists(FolderBrowserDialog1.SelectedPath) Then
            lblDirectoryPath.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub frmLearnGo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        GintOptLearns = CShort(NumOptLearns.Value)
        ' CInt(True) is -1 in VB, so the sum is negated. With RadioButton2 checked: -(1*0 + 2*(-1)
        ' + 3*0) = 2. With no button checked the result is 0.
        GintOptLearnType = CShort(-(1 * CInt(RadioButton1.Checked = True) + 2 * CInt(RadioButton2.Checked = True) + 3 * CInt(RadioButton3.Checked = True)))
        ' LearnedSaveDirectory and LearnedSavePath change only when the label holds an existing
        ' folder. Otherwise the previous directory is saved unchanged.
        If System.IO.Directory.Exists(lblDirectoryPath.Text) Then
            LearnedSaveDirectory = lblDirectoryPath.Text
            ' The saved file name is the fixed prefix followed by the current data file name.
            LearnedSavePath = System.IO.Path.Combine(LearnedSaveDirectory, "駒入れ結果" + gstrDataFileName)
            SettingSave()
        Else
            Try
                SettingSave()
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub SettingSave()

        Try

            ' All values are stored as strings under the "LearnGo" section, keyed by
            ' gconstRegName. Any failure is ignored, so settings can silently go unsaved.
            SaveSetting(gconstRegName, "LearnGo", "SaveDir", LearnedSaveDirectory)
            SaveSetting(gconstRegName, "LearnGo", "Learns", GintOptLearns.ToString)
            SaveSetting(gconstRegName, "LearnGo", "LStand", GintOptLearnStand.ToString)
            SaveSetting(gconstRegName, "LearnGo", "LType", GintOptLearnType.ToString)
            SaveSetting(gconstRegName, "LearnGo", "LSave", GintLearnedSave.ToString)
            SaveSetting(gconstRegName, "LearnGo", "LAnNokori", GintLearnAnNOKORI.ToString)

        Catch ex As Exception
        End Try

    End Sub

    Private Sub SettingLoad()

        Dim strSaveDirPath As String

        Try
            ' The default folder is used only when no SaveDir value exists. The label is filled
            ' only if that folder is present.
            strSaveDirPath = GetSetting(gconstRegName, "LearnGo", "SaveDir", System.Environment.GetFolderPath(System.Environment.SpecialFolder.UserProfile) + "\AppData\Local\TorriRel\イデアのＡＩ時間割 2021 Pro 体験版　\")
            LearnedSaveDirectory = strSaveDirPath
            If System.IO.Directory.Exists(LearnedSaveDirectory) Then lblDirectoryPath.Text = LearnedSaveDirectory

            ' A value that does not parse leaves the global at 0, because TryParse writes 0 on
            ' failure.
            Short.TryParse(GetSetting(gconstRegName, "LearnGo", "Learns", "3"), GintOptLearns)
            Short.TryParse(GetSetting(gconstRegName, "LearnGo", "LStand", "4"), GintOptLearnStand)
            Short.TryParse(GetSetting(gconstRegName, "LearnGo", "LType", "1"), GintOptLearnType)
            Short.TryParse(GetSetting(gconstRegName, "LearnGo", "LSave", "0"), GintLearnedSave)
            Integer.TryParse(GetSetting(gconstRegName, "LearnGo", "LAnNokori", "0"), GintLearnAnNOKORI)

            ' Values outside the control's range keep the designer default, which avoids the
            ' exception that setting Value out of range would raise.
            If GintOptLearns > 0 AndAlso GintOptLearns <= NumOptLearns.Maximum Then
                NumOptLearns.Value = CInt(GintOptLearns)
            End If

            Select Case GintOptLearnType
                Case 1
                    RadioButton1.Checked = True
                Case 2
                    RadioButton2.Checked = True
                Case 3
                    RadioButton3.Checked = True
            End Select

            If GintOptLearnStand > 0 AndAlso GintOptLearnStand <= NumOptLearnStand.Maximum Then
                NumOptLearnStand.Value = CInt(GintOptLearnStand)
            End If

            ' Flags only ever set these checkboxes. A stored 0 leaves the designer state.
            If GintLearnedSave > 0 Then chkLearnedSave.Checked = True
            If GintLearnAnNOKORI > 0 Then chkAnalyzeNokori.Checked = True

        Catch ex As Exception
        End Try

    End Sub

    Private Sub chkLearnedSave_CheckedChanged(sender As Object, e As EventArgs) Handles chkLearnedSave.CheckedChanged
        ' CheckState gives 0 for Unchecked, 1 for Checked and 2 for Indeterminate.
        GintLearnedSave = CShort(chkLearnedSave.CheckState)
        ' Gives an empty label the default folder, so a checked save option has somewhere to
        ' point.
        If lblDirectoryPath.Text = "" Then
            lblDirectoryPath.Text = System.Environment.GetFolderPath(System.Environment.SpecialFolder.UserProfile) + "\AppData\Local\TorriRel\イデアのＡＩ時間割 2021 Pro 体験版　\"
        End If
    End Sub

    Private Sub NumericUpDown2_ValueChanged(sender As Object, e As EventArgs) Handles NumOptLearnStand.ValueChanged
        ' This also fires when SettingLoad sets the control, which keeps the global in step.
        GintOptLearnStand = CShort(NumOptLearnStand.Value)
    End Sub

    Private Sub lblDirectoryPath_TextChanged(sender As Object, e As EventArgs) Handles lblDirectoryPath.TextChanged
        ' The tooltip mirrors the label text.
        ToolTip1.SetToolTip(lblDirectoryPath, lblDirectoryPath.Text)
    End Sub

    Private Sub chkAnalyzeNokori_CheckStateChanged(sender As Object, e As EventArgs) Handles chkAnalyzeNokori.CheckStateChanged
        ' Stores 0, 1 or 2, taken directly from CheckState.
        GintLearnAnNOKORI = CInt(chkAnalyzeNokori.CheckState)
    End Sub
End Class

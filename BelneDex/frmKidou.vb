' Startup dialog that offers a new timetable, reopening the last file, opening another file, or
' cancelling, plus a combo of recent files read from the registry. Choosing a recent file or the
' reopen button runs subOpenLastFile, which sets the shared path globals, loads the file and
' retitles the main window. Timer1 keeps the dialog in front until it closes, and after a combo
' pick Timer2 closes it on its next tick.
Option Strict Off
Option Explicit On
Imports System.IO
Public Class frmKidou

	Private Shared _instance As frmKidou

	Public Shared ReadOnly Property Instance As frmKidou
		Get
			' Closing the form disposes it, so a fresh instance is created whenever the cached one
			' is gone.
			If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmKidou()
			Return _instance
		End Get
	End Property

	Private Sub subOpenLastFile()
		
		If FileExists(gstrLastFile) = True Then
			
			' The trailing separator is needed because folder and file name are joined by plain
			' concatenation below.
			gstrDataPathName = Path.GetDirectoryName(gstrLastFile) & Path.DirectorySeparatorChar
			gstrDataFileName = Path.GetFileName(gstrLastFile)
			gstrDESTPATH = Trim(gstrLastFile)
			
			' Names ending in "ide" or "idex", such as "a.ide", use the current loader; any other
			' name goes through subGetiddFILE.
			If LCase(VB.Right(Trim(gstrDataFileName), 3)) = "ide" Or LCase(VB.Right(Trim(gstrDataFileName), 4)) = "idex" Then
				If funGetIdeFile(gstrDESTPATH) = 0 Then
					mdi2020.Instance.Text = "イデアのＡＩ時間割 2021 Pro 体験版" & "　" & gstrDataFileName
					MainAndSub.subPutRecentFiles(gstrDataPathName & gstrDataFileName)
				Else
					mdi2020.Instance.Text = "イデアのＡＩ時間割 2021 Pro 体験版" & "　" & gstrDataFileName & "（エラー）"
					gstrDESTPATH = ""
					gintModeFLG = 0
					subMenuSET()
					Exit Sub
				End If

			Else
				If subGetiddFILE((gstrDESTPATH), "HCLTSJ") = 0 Then
					' Overwrites the last character of the name with "e", so "plan.idd" is shown
					' as "plan.ide".
					Mid(gstrDataFileName, Len(gstrDataFileName), 1) = "e"
					mdi2020.Instance.Text = "イデアのＡＩ時間割 2021 Pro 体験版" & "　" & gstrDataFileName
					MsgBox("このデータを新たに保存する際には、新しいファイル形式で保存されます。", MsgBoxStyle.OkOnly, "確認")
				Else
					mdi2020.Instance.Text = "イデアのＡＩ時間割 2021 Pro 体験版" & "　" & gstrDataFileName & "（エラー）"
					gstrDESTPATH = ""
					gintModeFLG = 0
					subMenuSET()
					Exit Sub
				End If
				gintUpdateFlg = 1
			End If

			If gstrDESTPATH = "" Then
				gstrDataFileName = ""

			Else
				Call SetREPandTena()
			End If
		Else
			MsgBox("ファイルを指定して開いて下さい")
			mdi2020.Instance.menuOpen_Click(Nothing, New System.EventArgs())

		End If
	End Sub
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
		If Me.Combo1.Enabled = False Then Exit Sub
		' Index 0 is the prompt line added in Load, so only real history entries open a file.
		If Combo1.SelectedIndex > 0 Then
			gstrLastFile = Trim(CMBGetItemString(Combo1, Combo1.SelectedIndex))
			' Timer1 is stopped so the dialog stops forcing itself to the front while the file
			' loads.
			Timer1.Enabled = False
			Call subOpenLastFile()
			Call RegSort(0)

			Timer2.Enabled = True
		End If
	End Sub


	''' <summary>
	''' Each button's Tag picks the action: 0 new, 1 reopen last, 2 open dialog, 3 just close.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_0.Click, _Command1_1.Click, _Command1_2.Click, _Command1_3.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		Select Case Index
			Case 0
				mdi2020.Instance.menuShinki_Click(Me, New System.EventArgs())
				Me.Close()
			Case 1
				Call subOpenLastFile()
				Me.Close()
			Case 2
				mdi2020.Instance.menuOpen_Click(Nothing, New System.EventArgs())
				Me.Close()
			Case 3
				Me.Close()
		End Select
	End Sub

        Private Sub frmKidou_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

            ' A failed registry read or number conversion is skipped rather than stopping the
            ' dialog.
            On Error Resume Next

            giRecentNumber = CShort(GetSetting("belneDexT", "Recent", "Num", "0")) ' レジストリから読み込む

            If giRecentNumber > 0 Then
                Combo1.Items.Add("以前の時間割ファイルを指定")

                ' History entries are stored under keys "1" up to the saved count.
                For i As Integer = 1 To giRecentNumber
                    Dim strHistory As String = GetSetting("belneDexT", "Recent", CStr(i), "")
                    Combo1.Items.Add(strHistory)
                Next i
                ' Disabling the combo first makes SelectedIndexChanged return early, so setting
                ' index 0 opens nothing.
                Combo1.Enabled = False
                If Combo1.Items.Count > 0 Then Combo1.SelectedIndex = 0
                Application.DoEvents()
                Combo1.Enabled = True
            Else
                Me.Combo1.Visible = False
            End If

            ' The form is sized to fit the picture.
            Me.Height = Me.Picture1.Top + Me.Picture1.Height
            Me.Width = Me.Picture1.Width
            CenterToParent()
            Me.BringToFront()
            Timer1.Enabled = True

            ' With no last file recorded, the reopen button is disabled.
            If gstrLastFile = "" Then
                _Command1_1.Enabled = False
            Else
                ToolTip1.SetToolTip(_Command1_1, gstrLastFile & "を開きます")
                _Command1_1.Enabled = True
            End If

            If gintGuideMSGB = 1 Then

                gstrGuideMES(1) = "イデアのＡＩ時間割を起動します。初心者用ガイドメッセージ表示がオンになっています。"
                gintGuideFLG = 1
                gintGuideNum = 0

                Call subGuideMES()
            End If

        End Sub

	Private Sub frmKidou_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Stops the bring-to-front timer so it does not tick on a closed form.
		Timer1.Enabled = False
	End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' Enabled only after a combo pick, so the dialog closes once the file has loaded.
    ''' </summary>
    Private Sub Timer2_Tick(sender As Object, e As EventArgs) Handles Timer2.Tick
        Me.Close()
    End Sub
End Class

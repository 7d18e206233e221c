' A dialog where the user picks a day and a period from two combo boxes, each with a no-class
' entry at index 0. The choice is written back to the shared globals gintSelDD and gintSelHH. Load
' fills both lists from gstrDay and gstrHour and preselects the stored indices. The change
' handlers mark the form as edited and keep the two boxes at index 0 together. The buttons set the
' mode and close, and FormClosing confirms unsaved edits before storing the selection only when
' the mode ends as 1.
Option Strict Off
Option Explicit On
Partial Public Class frmMerDayHourSet
	Inherits System.Windows.Forms.Form
	
	
	
	''' <summary>
	''' Stays 0 unless a button or the closing prompt sets it; only 1 leads to saving.
	''' </summary>
	Private modeFLG As Short 'キャンセルフラグ
	''' <summary>
	''' Set to 1 by any text change in either combo box.
	''' </summary>
	Private updateFLG As Short
	
	
    '------------コンボボックスが操作されたとき
	Private Sub ComboDD_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboDD.TextChanged
		updateFLG = 1
		' The item count check skips the reset while the period list is still empty.
		If ComboDD.SelectedIndex = 0 And ComboHH.SelectedIndex <> 0 And ComboHH.Items.Count > 0 Then
			ComboHH.SelectedIndex = 0
		End If
	End Sub
	
	Private Sub ComboDD_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboDD.Leave
		If ComboDD.SelectedIndex = 0 And ComboHH.SelectedIndex <> 0 Then
			ComboHH.SelectedIndex = 0
		End If
	End Sub
	
	
    '------------コンボボックスが操作されたとき
	Private Sub ComboHH_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboHH.TextChanged
		updateFLG = 1
        If ComboHH.SelectedIndex = 0 And ComboDD.SelectedIndex <> 0 Then
            ComboDD.SelectedIndex = 0
        End If

	End Sub

	Private Sub ComboHH_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboHH.Leave
		If ComboHH.SelectedIndex = 0 And ComboDD.SelectedIndex <> 0 Then
            ComboDD.SelectedIndex = 0
        End If
	End Sub
	
	
    '------------ボタンをクリックした時
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_1.Click, _Command1_2.Click
		' Under Option Strict Off the button's Tag is converted to Short here.
		modeFLG = eventSender.Tag
		Me.Close()
	End Sub
	
    '-----------フォームロード---------------
	Private Sub frmDayHourSet_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim intI As Short
		
		modeFLG = 0
		updateFLG = 0
        ComboDD.Enabled = False


        '-------------コンボボックスの初期化
        ComboDD.Items.Clear()
        ComboDD.Items.Insert(0, "授業無し")
        For intI = 1 To gintDay
            ComboDD.Items.Insert(intI, Trim(gstrDay(intI)))
        Next intI
        ' A stored index past the list leaves no selection; for example, gintSelDD = 5 with three
        ' days gives Count 4.
        If Not gintSelDD >= ComboDD.Items.Count Then
            ComboDD.SelectedIndex = gintSelDD
        End If


        ComboDD.Visible = False
        ComboDD.Enabled = True
        ComboDD.Visible = True

        ComboHH.Enabled = False


        '-------------コンボボックスの初期化
        ComboHH.Items.Clear()
        ComboHH.Items.Insert(0, "授業無し")
        For intI = 1 To gintHour
            ComboHH.Items.Insert(intI, Trim(gstrHour(intI)))
        Next intI
        If Not gintSelHH >= ComboHH.Items.Count Then
            ComboHH.SelectedIndex = gintSelHH
        End If


        ComboHH.Visible = False
        ComboHH.Enabled = True
        ComboHH.Visible = True


        ' Filling and preselecting the lists fire TextChanged, so the flag is cleared again here.
        updateFLG = 0
        CenterToParent()
	End Sub
	
    '------------フォームの終了処理
	Private Sub frmDayHourSet_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		If modeFLG = 0 And updateFLG = 1 Then
			' MsgBox returns 6 for Yes, 7 for No and 2 for Cancel. Cancel keeps the dialog open
			' and mode 0 so that the next close asks again, Yes is turned into mode 1 so the
			' choice is saved, and No leaves 7 so nothing is stored.
			modeFLG = MsgBox("曜日と時限の指定を変更しますか", MsgBoxStyle.YesNoCancel, "終了")
            Select Case modeFLG
                Case 2
                    eventArgs.Cancel = True
                    modeFLG = 0
                    Exit Sub
                Case 6
                    modeFLG = 1
            End Select
        End If

		If modeFLG = 1 Then
			
			' Example: day 2 with period 0 first stores gintSelDD = 2, then the period block
			' resets both to 0, so a half choice is saved as no class.
			If ComboDD.SelectedIndex > 0 Then
				gintSelDD = ComboDD.SelectedIndex
            ElseIf ComboDD.SelectedIndex = 0 Then
                ComboHH.SelectedIndex = 0
                gintSelDD = 0
                gintSelHH = 0
            End If

			If ComboHH.SelectedIndex > 0 Then
				gintSelHH = ComboHH.SelectedIndex
            ElseIf ComboHH.SelectedIndex = 0 Then
                gintSelHH = 0
                gintSelDD = 0
            End If
			
		End If
	End Sub

End Class

' A dialog where the user ticks elective joint or team-taught classes in the global Sentaku table
' and deletes them when the form closes. Load sizes the work arrays and builds one checkbox per
' class. DialogDesign then lays the boxes out in pages through frmSDelchkbox, and the same layout
' reruns on each page turn or font-size change. Closing copies each tick into gintPrnOptSen().FLG.
' When the delete button started the close and the user confirms, it packs the unticked classes
' back into Sentaku and lowers gintSJyugyo.
Option Strict Off
Option Explicit On
Public Class frmSDelete
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Only the value 2 skips the deletion at closing; the delete button sets 1.
	''' </summary>
	Dim closetype As Integer = 2 '0終了　１．保存終了　２．保存なし終了
	
	Dim WidthMax As Integer
    Dim PagePer As Integer
    Dim PageMax As Integer
    Dim PageLow As Integer
    Dim PageNow As Integer
    Dim LowPer As Integer
	' add-2-　授業単位必要
	Dim chkSenPrn3() As System.Windows.Forms.CheckBox
	' add end

    Dim sFin As Boolean = False ' フォーム構築完了フラグ(フォームの再構築防止用)

    ''' <summary>
    ''' A new form is built once the old one has been disposed, because closing disposes the form
    ''' and its checkboxes.
    ''' </summary>
    Private Shared _instance As frmSDelete

    Public Shared ReadOnly Property Instance() As frmSDelete
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmSDelete()
            End If
            Return _instance
        End Get
    End Property
	
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        ' Static guard against this handler running again while it is still busy; On Error Resume
        ' Next lets the code reach the reset of qk even after an error.
        Static qk As Boolean
        If qk Then Exit Sub
        qk = True

        On Error Resume Next
        If gintSJyugyo > 0 Then
            Dim J As Integer
            Dim Strとく As String
            Dim L As Integer

            J = 0
            Strとく = FenteRio.InhInputBox("検索する選択授業名を入力してください" & vbCr & vbCr & "選択授業名に検索文字列が含まれている選択合同展開TT授業を選択します", "選択授業名の検索", "", -1, -1)
            If Trim(Strとく) = "" Then
            Else
                ' A search only ticks boxes and never clears one, so several searches add up;
                ' input of only spaces counts as empty and searches nothing.
                For L = 1 To gintSJyugyo
                    ' Search only ticks classes and never clears them. Input of only spaces is
                    ' treated as empty above and searches nothing.
                    If (InStr(Trim(Sentaku(L).strName), Trim(Strとく)) <> 0) Then
                        J = 1
                        chkSenPrn3(L).CheckState = CheckState.Checked
                    End If
                Next L
                If J = 0 Then
                    MsgBox("[" & Strとく & "]を含む選択合同展開TT授業が見つかりませんでした", MsgBoxStyle.Critical, "選択授業名の検索")
                End If
            End If

        End If

        qk = False
		System.Windows.Forms.Application.DoEvents()
    End Sub
	
	
	Private Sub comSenPrn3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn3_0.Click, _comSenPrn3_1.Click, _comSenPrn3_4.Click
		' The button's Tag holds its index: 0 closes with deletion, 1 closes without it, and 4
		' shows the next page.
		Dim Index As Integer = eventSender.Tag
		Select Case Index
			Case 0
				closetype = 1
				' add-2-　授業単位必要
				Me.Close()
				' add end
			Case 1
				closetype = 2
				Me.Close()
			Case 4
				PreCheckBox(Me, chkSenPrn3, gintSJyugyo)
				PageNow = PageNow + 1
				If PageMax < PageNow Then
					' After the last page the view wraps back to page 1.
					PageNow = 1
				End If
                frmSDelete_Paint(Me)
		End Select
    End Sub

    Private Sub frmSDelete_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' One slot beyond the class count leaves index 1..gintSJyugyo valid for the FLG writes and
		' for the packing done at closing.
		ReDim Preserve gintPrnOptSen(gintSJyugyo + 1)
		
		ReDim Preserve PwkSENTAKU(gintSJyugyo + 1)
		PwkSENTAKU(gintSJyugyo + 1) = New TblAllJYUGYO(True)

        gintFontRatioS = GetSetting("belneDexT", "SIZE", "FontRatioS", 10)
		
        Select Case gintFontRatioS
            Case 7
                _Option4_7.Checked = True
            Case 10
                _Option4_10.Checked = True
            Case 13
                _Option4_13.Checked = True
        End Select
		
		' Sets the rows per column from the font ratio: 7 gives 26, 10 gives 20 and 13 gives 14.
		LowPer = 20 + (2 * (10 - gintFontRatioS))
		PageNow = 1
		
		CheckBoxARM(chkSenPrn3, gintSJyugyo)
        chkSenPrn3(0) = _chkSenPrn3_0

        ' 出力授業
        DialogDesign(Me, 554, 500, 500, 800, chkSenPrn3, _comSenPrn3_4, gintFontRatioS, gintSJyugyo, New Task(Sub() frmSDelchkbox(True)), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)

        ' After resizing
        Me.Controls.AddRange(chkSenPrn3)
        Me.ResumeLayout(False)

        ' The radio buttons were set above while this flag was still False, so
        ' Option4_CheckedChanged ignored them.
        sFin = True
        ' 全ての要素操作を完了してフォーム構築を完了
	End Sub

    Private Sub frmSDelchkbox(ByVal firsttime As Boolean)
        Dim j As Integer
        Dim K As Integer
        ' Only on the first layout, the class at index SelSentaku starts ticked and all others
        ' start clear.
        K = SelSentaku
        For j = 1 To gintSJyugyo
            prnSColorSet(chkSenPrn3(j), j)
            ' The row is the position within the page, modulo LowPer. For example, with PagePer 40
            ' and LowPer 20, j = 23 lands in row 2.
            chkSenPrn3(j).Top = CInt(1 / 15 * (((j - 1) Mod PagePer Mod LowPer) * 280 / LowPer * 20 + 1400) / GSngSysFntHRatio)

            ' The column is the position within the page divided by LowPer. A True comparison
            ' counts as -1, so at ratio 7 the divisor becomes LowPer + 1.
            chkSenPrn3(j).Left = CInt(1 / 15 * (Int(((j - 1) Mod PagePer) / LowPer) * 1700 / (LowPer - (gintFontRatioS = 7)) * 20 + 700) / GSngSysFntHRatio)

            chkSenPrn3(j).Text = Trim(Strings.Left(Sentaku(j).strName, 12))
            ToolTip1.SetToolTip(chkSenPrn3(j), Trim(Sentaku(j).strName))

            ' A box is visible only on its own page. For example, with PagePer 40, j = 41 belongs
            ' to page 2.
            chkSenPrn3(j).Visible = Int((j - 1) / PagePer) + 1 = PageNow
            chkSenPrn3(j).TabIndex = j
            chkSenPrn3(j).Height = CInt(1 / 15 * (280 * gintFontRatioS / 10))
            chkSenPrn3(j).Font = NFontSize(chkSenPrn3(j).Font, chkSenPrn3(0).Font.SizeInPoints * gintFontRatioS / 10)
            ' As in the Left formula, a True comparison is -1, so the width grows by 50 at any
            ' ratio other than 10 and by 330 at ratio 13.
            chkSenPrn3(j).Width = CInt((chkSenPrn3(0).Width * gintFontRatioS / 10 - (gintFontRatioS <> 10) * 50 - (gintFontRatioS = 13) * 280) / GSngSysFntHRatio)
            If firsttime Then
                If j = K Then
                    chkSenPrn3(j).CheckState = CheckState.Checked
                Else
                    chkSenPrn3(j).CheckState = CheckState.Unchecked
                End If
            End If
            ' Names longer than 6 characters lose 2 points of font size, and names longer than 9
            ' characters lose a further 1.5.
            If Len(Trim(Sentaku(j).strName)) > 6 Then
                chkSenPrn3(j).Font = New Font(chkSenPrn3(j).Font.FontFamily, chkSenPrn3(j).Font.SizeInPoints - 2)
                If Len(Trim(Sentaku(j).strName)) > 9 Then
                    chkSenPrn3(j).Font = New Font(chkSenPrn3(j).Font.FontFamily, chkSenPrn3(j).Font.SizeInPoints - 1.5)
                End If
            End If
            chkSenPrn3(j).Enabled = True
            gintPrnOptSen(j).FLG = 1
        Next j

    End Sub

	Private Sub frmSDelete_Paint(ByVal eventSender As System.Object)
        DialogDesign(Me, 554, 500, 500, 800, chkSenPrn3, _comSenPrn3_4, gintFontRatioS, gintSJyugyo, New Task(Sub() frmSDelchkbox(False)), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
	End Sub
	
    Private Sub frmSDelete_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Dim j As Integer
        Dim A As Integer = 0

        For j = 1 To gintSJyugyo
            If chkSenPrn3(j).CheckState = System.Windows.Forms.CheckState.Checked Then
                gintPrnOptSen(j).FLG = 1
                A = A + 1
            Else
                gintPrnOptSen(j).FLG = 0
            End If
        Next

        If closetype <> 2 Then
            ' With nothing ticked, no class is removed: a Yes answer also cancels the close, and a
            ' No answer closes without deleting.
            If (A = 0) Then
                If MsgBox("選択授業が指定されていません。削除を継続しますか？", MsgBoxStyle.YesNo, "削除確認") = MsgBoxResult.Yes Then
                    closetype = 2
                    eventArgs.Cancel = True
                    Exit Sub
                Else
                    Exit Sub
                End If
            Else
                If MsgBoxResult.Cancel = MsgBox("指定の選択合同展開TT授業を削除します", MsgBoxStyle.OkCancel, "削除確認") Then
                    closetype = 2
                End If
            End If
        End If
        If closetype = 2 Then
            Exit Sub
        End If

        ' The counters and the update flag change only on the path that really deletes.
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1
        sItteS(0)
		
		Dim K As Integer = 0

        PwkSENTAKU(0).Initialize()

        ' Packs the unticked classes into slots 1..K in order. For example, with 5 classes where 2
        ' and 4 are ticked, classes 1, 3 and 5 become slots 1 to 3 and K is 3.
        For J = 1 To gintSJyugyo
            If gintPrnOptSen(J).FLG = 0 Then
                K = K + 1
                PwkSENTAKU(K) = tblGoudoClones(Sentaku(J))
            End If
        Next
        ' The loop starts at 0, so slot 0 of Sentaku also receives the freshly initialized record.
        For J = 0 To K
            Sentaku(J) = tblGoudoClones(PwkSENTAKU(J))
        Next
        gintSJyugyo = K

        SentakuPrepareAI()
	End Sub
	
	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_13.CheckedChanged
		If Not sFin Then Exit Sub
        If eventSender.Checked Then
            ' The Tag of each radio button holds its font ratio, 7, 10 or 13.
            Dim Index As Integer = eventSender.Tag
            gintFontRatioS = Index
            SaveSetting("belneDexT", "SIZE", "FontRatioS", gintFontRatioS)
            '文字サイズ変更による再構築
            LowPer = 20 + (2 * (10 - gintFontRatioS))
            ' Recomputes the page count for the new row count: it takes the column count,
            ' Int(gintSJyugyo / LowPer) + 1, turns it into a total width and divides that by the
            ' form width.
            PageMax = Int(((Int(gintSJyugyo / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)
            frmSDelete_Paint(Me)
        End If
    End Sub
	
    Private Sub frmSDelete_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes every box in the array, index 0 included, which is the designer's
        ' _chkSenPrn3_0.
        Array.ForEach(Of CheckBox)(chkSenPrn3, Sub(cbox) cbox.Dispose())
    End Sub
End Class

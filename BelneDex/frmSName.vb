' Runs the dialog that names a 選択・合同・展開 class, meeting or event stored in Sentaku(gintSNameSS),
' and lets the user pick its type and period count. Load reads the mode in gintSNameSFlg and fills
' the combos. Typing sets iMODE to 0, and the buttons set it to 1 or 2; the closing handler then
' acts on it. On the continue path it writes the names, count and per-slot arrays back into
' Sentaku and the shared globals, refreshes frmSJyugyo, and opens frmSTeachSEL as a modal dialog.
Option Strict Off
Option Explicit On
Partial Public Class frmSName
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Close action read by FormClosing: 0 means names were edited and the user must be asked, 1
	''' abandons the edit, and 2 saves it and continues.
	''' </summary>
	Dim iMODE As Integer
	''' <summary>
	''' Refills the reference combo so that item index i maps to Sentaku(i), with item 0 as the
	''' "don't reference" entry.
	''' </summary>
	Private Sub SentakuCHG()
		Dim i As Integer
		Dim K As Integer
		
		Me.ComboS.Enabled = False
		Me.ComboS.Items.Clear()
		Me.ComboS.Items.Insert(0, "参照しない")
		If gintSJyugyo > 0 Then
			' New entries (flag 0) leave out the last slot, which is the one being created. For
			' example, gintSJyugyo = 5 with flag 0 lists Sentaku(1) to Sentaku(4) after item 0.
			K = gintSJyugyo + IIf(gintSNameSFlg = 0, -1, 0)
			For i = 1 To K
				Me.ComboS.Items.Insert(i, Trim(Sentaku(i).strName))
			Next 
		End If
		Me.ComboS.SelectedIndex = 0
		Me.ComboS.Visible = True
		Me.ComboS.Enabled = True
	End Sub
	
	
	''' <summary>
	''' Links the reference label and combo to the checkbox, and copies the referenced type into
	''' ComboZ when the box is turned on.
	''' </summary>
	Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckStateChanged
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			Me._Label1_3.Enabled = True
			Me.ComboS.Enabled = True
			ComboS_SelectedIndexChanged(ComboS, New System.EventArgs())
			' When nothing is referenced yet, jumps to the entry at gintSJyugyo - 1, which for a
			' new entry is the last item listed.
			If Me.ComboS.SelectedIndex = 0 Then Me.ComboS.SelectedIndex = gintSJyugyo - 1
		Else
			Me._Label1_3.Enabled = False
			Me.ComboS.Enabled = False
		End If
	End Sub
	
	''' <summary>
	''' The stored value is the raw CheckState, so 0 means unchecked and 1 means checked.
	''' </summary>
	Private Sub ChkKaigi_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkKaigi.CheckStateChanged
		'「会議科目を授業にカウントしないか」のフラグ
		
		gintKaigiCNT = ChkKaigi.CheckState
	End Sub
	
	Private Sub ComboS_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboS.SelectedIndexChanged
		System.Windows.Forms.Application.DoEvents()
		' Ignores changes made while the combo is disabled, such as those during Load, and ignores
		' a cleared selection.
		If Me.ComboS.Enabled = True And Me.ComboS.SelectedIndex >= 0 Then
			gintSansyo = Me.ComboS.SelectedIndex
			' Item 0 "参照しない" shows the type of the class being edited.
			Dim iRef As Integer = IIf(gintSansyo > 0, gintSansyo, gintSNameSS)
			If Me.ComboZ.Items.Contains(Trim(Sentaku(iRef).JName(0))) Then
				Me.ComboZ.SelectedIndex = Me.ComboZ.Items.IndexOf(Trim(Sentaku(iRef).JName(0)))
			Else
				' A type name that is not in ComboZ falls back to item 1, 同時展開.
				Me.ComboZ.SelectedIndex = 1
			End If
		End If
	End Sub
	
	
	''' <summary>
	''' Re-runs the selection logic when focus leaves, so a type the user changed by hand is brought
	''' back in line with the referenced class.
	''' </summary>
	Private Sub ComboS_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboS.Leave
		ComboS_SelectedIndexChanged(ComboS, New System.EventArgs())
	End Sub
	
	
	''' <summary>
	''' Both buttons are told apart by their Tag. The current type text is stored before the form
	''' closes, so FormClosing sees it.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_1.Click, _Command1_0.Click
		Dim Index As Short = eventSender.Tag
		Sentaku(gintSNameSS).JName(0) = Me.ComboZ.Text
		Select Case Index
			Case 0 '「キャンセル」
				iMODE = 1
				Me.Close()
				
			Case 1 '「次へ」
				iMODE = 2
				Me.Close()
		End Select
	End Sub
	
	Private Sub frmSName_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim I As Integer
        ' Scales the fixed size by the system font ratio. For example, a ratio of 1.25 gives a
        ' height of 288 and a width of 192.
        Me.Height = 360 / GSngSysFntHRatio
        Me.Width = 240 / GSngSysFntHRatio
		gintSansyo = 0
		' Starts in the cancel state, so closing the form without typing anything abandons the
		' edit.
		iMODE = 1
		' Locks the main window while this dialog is open. Only the cancel path in FormClosing
		' turns it back on.
		mdi2020.Instance.Enabled = False
		Me.CenterToParent()
		
		
		_TextName_0.Text = gstrSNAME
		_TextName_1.Text = gstrSNAME1
		_TextName_2.Text = gstrSNAME2
		
		' Fills ComboS before any mode below selects an index in it.
		SentakuCHG() 'データ書き込み
		
		_Label1_3.Enabled = False
		Me.ComboS.Enabled = False
		Me.ComboN.Enabled = False
		Me.ComboN.Items.Clear()
		Me.ComboN.Items.Insert(0, "未設定")
		' Item index equals the period count (1 to 32), and index 0 means not set, so
		' SelectedIndex can be read as the count directly.
		For I = 1 To 32
			Me.ComboN.Items.Insert(I, CStr(I))
		Next 
		Me.ComboZ.Enabled = False
		Me.ComboZ.Items.Clear()
		Me.ComboZ.Items.Insert(0, "")
		Me.ComboZ.Items.Insert(1, "同時展開")
		Me.ComboZ.Items.Insert(2, "男女別展開")
		Me.ComboZ.Items.Insert(3, "ＴＴ(ﾁｰﾑﾃｨｰﾁﾝｸﾞ)")
		Me.ComboZ.Items.Insert(4, "少人数指導")
		Me.ComboZ.Items.Insert(5, "習熟度別")
		Me.ComboZ.Items.Insert(6, "選択")
		Me.ComboZ.Items.Insert(7, "合同")
		Me.ComboZ.Items.Insert(8, "総合")
		Me.ComboZ.Items.Insert(9, "実習")
		Me.ComboZ.Items.Insert(10, "抱き合わせ")
		Me.ComboZ.Items.Insert(11, "会議")
		Me.ComboZ.Items.Insert(12, "研修")
		Me.ComboZ.Items.Insert(13, "行事")
		Me.ComboZ.Items.Insert(14, "その他")
		Me.ComboZ.Visible = True
		Me.ComboZ.Enabled = True
		
		' gintSTANI must lie between 0 and 32 to be a valid index here.
		Me.ComboN.SelectedIndex = gintSTANI
		
		Me.ChkKaigi.Visible = False
		
		' gintSNameSFlg picks the mode: 0 new, 1 change, 8 meeting, 9 new event, 10 event edit.
		' Each mode sets captions, the referenced entry and the type.
		If gintSNameSFlg = 0 Then '新規登録です
			Me.Text = "新規"
			gintKaigiCNT = 0
			_Label1_2.Text = "選択授業名"
			_Label1_1.Text = "選択・合同・展開授業を新たに登録します"
			Me.ComboZ.SelectedIndex = 1
		ElseIf gintSNameSFlg = 1 Then '登録済の選択･合同授業の変更です
			Me.Text = "変更"
			gintKaigiCNT = 0
			_Label1_1.Text = "選択・合同・展開授業の内容を変更します"
			_Label1_2.Text = "選択授業名"
			Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked
			gintSansyo = 1
			'指定授業名を設定
			Me.ComboS.SelectedIndex = gintSNameSS
			Me.ComboS.Enabled = True
			'授業タイプを表示
			If Me.ComboZ.Items.Contains(Trim(Sentaku(gintSNameSS).JName(0))) Then
				Me.ComboZ.SelectedIndex = ComboZ.Items.IndexOf(Trim(Sentaku(gintSNameSS).JName(0)))
			Else
				Me.ComboZ.SelectedIndex = 1
			End If
		ElseIf gintSNameSFlg = 8 Then
			Me.Text = "会議"
			' Setting CheckState fires the handler only when the value changes, so it is called
			' explicitly next to make sure gintKaigiCNT is written.
			Me.ChkKaigi.CheckState = gintKaigiCNT
			Me.ChkKaigi.Visible = True
			ChkKaigi_CheckStateChanged(ChkKaigi, New System.EventArgs())
			_Label1_1.Text = "会議を新たに登録します"
			_Label1_2.Text = "　会議名"
			Me.ComboS.SelectedIndex = gintSNameSS
			Me.ComboS.Enabled = False
			' Index 11 is 会議 and index 13 is 行事 in the list built above.
			Me.ComboZ.SelectedIndex = 11
		ElseIf gintSNameSFlg = 9 Then ' 行事の登録
			Me.Text = "行事の登録"
			_Label1_1.Text = "行事を選択授業として新規登録します"
			_Label1_2.Text = "　行事名"
			Me.ComboS.SelectedIndex = gintSJyugyo
			Me.ComboS.Enabled = False
			Me.ComboZ.SelectedIndex = 13
		ElseIf gintSNameSFlg = 10 Then '行事の修正
			Me.Text = "行事の修正"
			_Label1_1.Text = "選択授業として登録してある行事を修正します"
			_Label1_2.Text = "　行事名"
			Me.ComboS.SelectedIndex = gintSJyugyo
			Me.ComboS.Enabled = False
			Me.ComboZ.SelectedIndex = 13
		End If
		' Brings the label and combo enabled state in line with Check1 whatever the mode did,
		' because the mode code may have enabled ComboS directly.
		Check1_CheckStateChanged(Check1, New System.EventArgs())
		_Option1_0.Checked = True
		Me.ComboN.Enabled = True
	End Sub
	
	''' <summary>
	''' Works out the final iMODE, asking first if names were edited, and then either rolls the edit
	''' back or saves it and moves on to the teacher setup.
	''' </summary>
	Private Sub frmSName_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		
		Dim K As Integer
		Dim i As Integer
		Dim s As String
        Try
            Me.Visible = False

            ' Cancel in the prompt keeps the form open and leaves iMODE at 0, so the next close
            ' asks again.
            If iMODE = 0 Then
                K = MsgBox("続いて先生の設定を行いますか", MsgBoxStyle.YesNoCancel, "選択授業の設定")
                If K = MsgBoxResult.Cancel Then
                    eventArgs.Cancel = True
                    iMODE = 0
                    Me.Visible = True
                    Exit Sub
                End If
                If K = MsgBoxResult.Yes Then
                    iMODE = 2
                End If
                If K = MsgBoxResult.No Then
                    iMODE = 1
                    mdi2020.Instance.Enabled = True
                End If
            End If

            ' Abandon path: returns before the save steps and before SentakuPrepareAI.
            If iMODE = 1 Then '中止です
                mdi2020.Instance.Enabled = True
                sItteModosi()
                Exit Sub
            End If

            If iMODE = 2 Then
                ' Shows the existing periods in frmSJyugyo before the count is changed. The index
                ' is set only if that combo has enough items.
                If Sentaku(gintSNameSS).numMAX > 0 Then
                    sJOutSen(gintSNameSS, 1, Sentaku(gintSNameSS).numMAX, 2) '授業のコマセット
                    frmSJyugyo.Instance.Show()
                    System.Windows.Forms.Application.DoEvents()
                    If frmSJyugyo.Instance.ComboS.Items.Count - 1 >= gintSNameSS Then frmSJyugyo.Instance.ComboS.SelectedIndex = gintSNameSS
                    frmSJyugyo.Instance.grdSJyu_ALL()
                    frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
                End If
                gstrSNAME = _TextName_0.Text
                gstrSNAME1 = _TextName_1.Text
                gstrSNAME2 = _TextName_2.Text
                ' Handles a count typed into ComboN. For example, "3.7" truncates to index 3,
                ' while "40" or "0" falls back to gintSTANI.
                If Me.ComboN.SelectedIndex < 0 Then
                    If Me.ComboN.Text <> "" Then
                        ' Full-width digits are narrowed so Val reads them; non-numeric text reads
                        ' as 0 and falls back to gintSTANI.
                        Dim tSu As Double = Val(StrConv(Me.ComboN.Text, VbStrConv.Narrow))
                        If tSu > 0 And tSu < 33 Then
                            Me.ComboN.SelectedIndex = CShort(Fix(tSu))
                        Else
                            Me.ComboN.SelectedIndex = gintSTANI
                        End If
                    Else
                        Me.ComboN.SelectedIndex = gintSTANI
                    End If
                End If
                gintSTANI = Me.ComboN.SelectedIndex
                Sentaku(gintSNameSS).strName = gstrSNAME
                Sentaku(gintSNameSS).strName1 = CStr(gstrSNAME1.Clone())
                Sentaku(gintSNameSS).strName2 = CStr(gstrSNAME2.Clone())

                Sentaku(gintSNameSS).numMAX = gintSTANI
                ' VB converts True to -1 and False to 0, so -x * CShort(i <= gintSTANI) keeps x
                ' inside the new count and clears it to 0 beyond it.
                For i = 1 To 32
                    ' Empty slots inside the count default to 30. With gintSTANI = 3, intHOPT(2) =
                    ' 0 becomes 30, intHOPT(3) = 15 stays 15, and intHOPT(5) = 15 becomes 0.
                    If i <= gintSTANI And Sentaku(gintSNameSS).intHOPT(i) = 0 Then
                        Sentaku(gintSNameSS).intHOPT(i) = 30
                    Else
                        Sentaku(gintSNameSS).intHOPT(i) = -Sentaku(gintSNameSS).intHOPT(i) * CShort(i <= gintSTANI)
                    End If
                    If i > gintSTANI Then
                        s = Sentaku(gintSNameSS).CRLT(0).jFlg.Clone()
                        ' Mid replaces the i-th character (1-based), so jFlg marks ○ for each
                        ' period inside the count and a full-width blank for each period beyond
                        ' it.
                        Mid(s, i, 1) = "　"
                        Sentaku(gintSNameSS).CRLT(0).jFlg = s.ToCharArray()

                    Else
                        s = Sentaku(gintSNameSS).CRLT(0).jFlg.Clone()
                        Mid(s, i, 1) = "○"
                        Sentaku(gintSNameSS).CRLT(0).jFlg = s.ToCharArray()
                    End If

                    Sentaku(gintSNameSS).intDnum(i) = -Sentaku(gintSNameSS).intDnum(i) * CShort(i <= gintSTANI)
                    Sentaku(gintSNameSS).intHnum(i) = -Sentaku(gintSNameSS).intHnum(i) * CShort(i <= gintSTANI)
                    ' Period and K numbers become the slot number itself inside the count. For
                    ' example, intJnum(2) = 2 when gintSTANI >= 2, and 0 otherwise.
                    Sentaku(gintSNameSS).intJnum(i) = -i * CShort(i <= gintSTANI)
                    Sentaku(gintSNameSS).intKnum(i) = -i * CShort(i <= gintSTANI)

                Next i

                If Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
                    gintSansyo = Me.ComboS.SelectedIndex
                Else
                    gintSansyo = 0
                End If

                ' Records which naming option was chosen, with 0 as the default when no button is
                ' checked.
                If Me._Option1_0.Checked Then '「選択・合同・展開授業名を登録」が選択されていたら
                    gintSNameNFlg = 0
                ElseIf Me._Option1_1.Checked Then '「同じ行の科目名を登録」が選択されていたら
                    gintSNameNFlg = 1
                ElseIf Me._Option1_2.Checked Then '「空白(変更しない)」が選択されていたら
                    gintSNameNFlg = 2
                Else
                    gintSNameNFlg = 0
                End If

                ' frmSJyugyo is refreshed and given the new count before the teacher selection
                ' dialog opens. An OK there becomes this form's DialogResult.
                frmSJyugyo.Instance.Show()
                frmSJyugyo.Instance.SentakuCHG2()

                'ドッキングする授業の指定
                frmSJyugyo.Instance.ComboN.SelectedIndex = gintSTANI
                System.Windows.Forms.Application.DoEvents()
                If frmSTeachSEL.Instance.ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.OK Then
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                End If
            End If

            ' Reached only on the continue path, because the abandon path has already returned.
            SentakuPrepareAI()

            eventArgs.Cancel = False
        Catch ex As Exception

        End Try
    End Sub
	
	
	''' <summary>
	''' Any keystroke marks the names as edited, so closing will ask. A double quote is turned into
	''' an apostrophe, one negative code is replaced by another, and Enter runs the Leave logic.
	''' </summary>
	Private Sub TextName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _TextName_2.KeyPress, _TextName_1.KeyPress, _TextName_0.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Short = eventSender.Tag
		iMODE = 0
		If KeyAscii = 34 Then
			KeyAscii = 39
		ElseIf KeyAscii = -32408 Then 
			KeyAscii = -32410
		ElseIf KeyAscii = 13 Then 
			TextName_Leave(eventSender, New System.EventArgs())
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' For the main name box (Tag 0), copies the new name into an abbreviation box when the stored
	''' abbreviation is blank or matches the stored main name. The comparison uses the Sentaku
	''' values, not the box text.
	''' </summary>
	Private Sub TextName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TextName_2.Leave, _TextName_1.Leave, _TextName_0.Leave
		Dim Index As Short = eventSender.Tag
		iMODE = 0
		If Index = 0 Then
			If (Trim(Sentaku(gintSNameSS).strName1) = "" Or Trim(Sentaku(gintSNameSS).strName1) = Trim(Sentaku(gintSNameSS).strName)) Then
				'略称１に略称０を入れる
				_TextName_1.Text = _TextName_0.Text
			End If
			If (Trim(Sentaku(gintSNameSS).strName2) = "" Or Trim(Sentaku(gintSNameSS).strName2) = Trim(Sentaku(gintSNameSS).strName)) Then
				'略称２に略称０を入れる
				_TextName_2.Text = _TextName_0.Text
			End If
		End If
	End Sub
	
	''' <summary>
	''' Every text change, including the selections made during Load, writes the type straight into
	''' Sentaku.
	''' </summary>
	Private Sub ComboZ_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboZ.TextChanged
		ComboZ_Leave(ComboZ, New System.EventArgs())
	End Sub
	
	Private Sub ComboZ_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboZ.SelectedIndexChanged
	End Sub
	
	''' <summary>
	''' Enter and Escape store the type and are then swallowed, because a KeyChar of 0 is marked
	''' Handled. Quote and code substitutions match those in TextName_KeyPress.
	''' </summary>
	Private Sub ComboZ_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboZ.KeyPress
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            KeyAscii = 0
            ComboZ_Leave(ComboZ, New System.EventArgs())
        ElseIf KeyAscii = 27 Then
            KeyAscii = 0
            ComboZ_Leave(ComboZ, New System.EventArgs())
        ElseIf KeyAscii = 34 Then
            KeyAscii = 39
        ElseIf KeyAscii = -32408 Then
            KeyAscii = -32410
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
	End Sub
	
	Private Sub ComboZ_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboZ.Leave
		Sentaku(gintSNameSS).JName(0) = Me.ComboZ.Text
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
    Shared _instance As frmSName
    ''' <summary>
    ''' Creates a new form when none exists or the last one was disposed by closing, so each opening
    ''' starts from Load again.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmSName
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmSName
            End If
            Return _instance
        End Get
    End Property
End Class

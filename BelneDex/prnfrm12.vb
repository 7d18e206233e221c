' Lets the user choose which classes and teachers to print and in what order, then passes the
' result on to printing or back to a print settings screen. Each class and teacher gets a checkbox
' and a number box, built at load time. The order is kept in prin.gintPrnOptClass2 and
' prin.gintPrnOptTeach2, where iJUN is a rank and FLG a selected flag. Classes hold ranks 1 to
' prin.gintPrnCjunMax; teacher ranks are stored from 1 but shown offset by that count, so teachers
' always follow the classes. Checking, unchecking and typing numbers all go through the R and D
' helpers, which shift the other ranks so they stay unique and gap-free. Closing writes the ranks
' back to Define and builds rank-ordered lists for the next step.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Partial Public Class PrnFrm12
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Returns the one shared form, creating a new one when none exists yet or when the previous
	''' one was disposed after closing.
	''' </summary>
	Public Shared ReadOnly Property Instance() As PrnFrm12
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New PrnFrm12()
            End If
            Return _instance
        End Get
    End Property
    Private Shared _instance As PrnFrm12
	
    ''' <summary>
    ''' Control arrays indexed by teacher number (chkSenPrn1, txtSenPrin1) or class number
    ''' (chkSenPrn2, txtSenPrin2) from 1 up. Slot 0 holds the designer-placed control, and the
    ''' handlers exit early for it.
    ''' </summary>
    Public chkSenPrn1() As System.Windows.Forms.CheckBox
    Public chkSenPrn2() As System.Windows.Forms.CheckBox
    Public comSenPrn1() As System.Windows.Forms.Button
    Public txtSenPrin1() As REMOVEcrlfTextBox
    Public txtSenPrin2() As REMOVEcrlfTextBox
	
	''' <summary>
	''' Height of the class block in layout units (15 units per pixel). It pushes the teacher block
	''' down below the classes.
	''' </summary>
	Dim MeHeight As Integer
	Dim MeWidth As Integer
    ''' <summary>
    ''' How the form was closed. 2 returns to the settings screen without saving and is the default.
    ''' 1 saves and prints. 5 saves and returns to the settings screen.
    ''' </summary>
    Dim closetype As Integer = 2
	''' <summary>
	''' Usable form width in layout units. Load uses it to work out how many 1700-unit columns fit
	''' on one page.
	''' </summary>
	Dim WidthMax As Integer
	
	
	''' <summary>
	''' PageMax is the page count and PageNow the current page, counted from 1. PageLow is the
	''' number of columns per page. PagePerC and PagePerT are the items per page for classes (6 rows
	''' per column) and teachers (12 rows per column).
	''' </summary>
	Dim PageMax As Integer
	Dim PageLow As Integer
	Dim PageNow As Integer
	Dim PagePerC As Integer
	Dim PagePerT As Integer
	
	Dim teaRes As Integer
	
	
	''' <summary>
	''' Moves class iTD from its stored rank to the number typed in its box and shifts the selected
	''' classes in between by one, so ranks stay unique and contiguous. Callers clamp the typed
	''' value first. Example: with A=1, B=2, C=3, typing 1 for C gives A=2, B=3, C=1.
	''' </summary>
	Private Sub gintPrnOptClass2R(ByVal iTD As Integer)
		Dim i As Integer
		Dim iPOsROut As Integer
		Dim iPOeROut As Integer
		' Moving to a smaller number pushes the classes in [new, old) down by one; moving to a
		' larger number pulls those in (old, new] up by one. The strict bound excludes iTD itself,
		' and an equal number changes nothing.
		If prin.gintPrnOptClass2(iTD).iJUN > Val(txtSenPrin2(iTD).Text) Then
			iPOsROut = CInt(Val(txtSenPrin2(iTD).Text))
			iPOeROut = prin.gintPrnOptClass2(iTD).iJUN
			For i = 1 To Define.gintClass
				If prin.gintPrnOptClass2(i).FLG = 1 Then
					If prin.gintPrnOptClass2(i).iJUN >= iPOsROut And prin.gintPrnOptClass2(i).iJUN < iPOeROut Then
						prin.gintPrnOptClass2(i).iJUN = prin.gintPrnOptClass2(i).iJUN + 1
						txtSenPrin2(i).Text = CStr(prin.gintPrnOptClass2(i).iJUN)
					End If
				End If
			Next 
			' iTD's own box already shows the typed value, so only the stored rank is updated
			' here.
			prin.gintPrnOptClass2(iTD).iJUN = iPOsROut
		ElseIf prin.gintPrnOptClass2(iTD).iJUN < Val(txtSenPrin2(iTD).Text) Then 
			iPOsROut = prin.gintPrnOptClass2(iTD).iJUN
			iPOeROut = CInt(Val(txtSenPrin2(iTD).Text))
			For i = 1 To Define.gintClass
                If prin.gintPrnOptClass2(i).FLG = 1 Then
                    If prin.gintPrnOptClass2(i).iJUN > iPOsROut And prin.gintPrnOptClass2(i).iJUN <= iPOeROut Then
                        prin.gintPrnOptClass2(i).iJUN = prin.gintPrnOptClass2(i).iJUN - 1
                        txtSenPrin2(i).Text = CStr(prin.gintPrnOptClass2(i).iJUN)
                    End If
                End If
            Next i
			prin.gintPrnOptClass2(iTD).iJUN = iPOeROut
		End If
	End Sub
	
	''' <summary>
	''' Takes class iTD out of the order: its rank, flag and box are cleared and the classes ranked
	''' after it close the gap. The class count shown as the teacher offset changes, so the teacher
	''' boxes are rewritten.
	''' </summary>
	Private Sub gintPrnOptClass2D(ByVal iTD As Integer)
		Dim i As Integer
		Dim iPOint As Integer
		Dim iJUNMax As Integer
		
		
		iPOint = prin.gintPrnOptClass2(iTD).iJUN
		prin.gintPrnOptClass2(iTD).iJUN = 0
		prin.gintPrnOptClass2(iTD).FLG = 0
		txtSenPrin2(iTD).Text = ""
		iJUNMax = 0
		
		For i = 1 To Define.gintClass
			' Every class ranked at or after the removed one moves up one place. Example: removing
			' rank 2 from 1, 2, 3 leaves the old rank 3 as 2, and the new maximum is 2.
			If iPOint <= prin.gintPrnOptClass2(i).iJUN Then
				If prin.gintPrnOptClass2(i).iJUN > 0 Then
					prin.gintPrnOptClass2(i).iJUN = prin.gintPrnOptClass2(i).iJUN - 1
					txtSenPrin2(i).Text = CStr(prin.gintPrnOptClass2(i).iJUN)
				End If
			End If
			If prin.gintPrnOptClass2(i).iJUN > iJUNMax Then
				iJUNMax = prin.gintPrnOptClass2(i).iJUN
			End If
		Next 
		' The highest remaining rank becomes the new class count, which the check handlers use as
		' the next free number minus one.
		prin.gintPrnCjunMax = iJUNMax
		For i = 1 To Define.gintTeach
			If prin.gintPrnOptTeach2(i).iJUN > 0 Then
				' Under Option Strict Off the string and the integer are added as numbers. For
				' example, teacher rank 2 behind 3 classes shows "5".
				txtSenPrin1(i).Text = Trim(CStr(prin.gintPrnOptTeach2(i).iJUN) + prin.gintPrnCjunMax)
			End If
			
		Next 
		
	End Sub
	
	''' <summary>
	''' Teacher version of the class reorder. The box shows rank plus class count, so gintPrnCjunMax
	''' is subtracted to get the teacher-relative rank. Example: with 3 classes, T1=1 (shown 4) and
	''' T2=2 (shown 5), typing 4 for T2 gives T2=1 and T1=2 (shown 5).
	''' </summary>
	Private Sub gintPrnOptTeach2R(ByVal iTD As Integer)
		Dim i As Integer
		Dim iPOsROut As Integer
		Dim iPOeROut As Integer
		If prin.gintPrnOptTeach2(iTD).iJUN > Val(txtSenPrin1(iTD).Text) - prin.gintPrnCjunMax Then
			iPOsROut = CInt(Val(txtSenPrin1(iTD).Text)) - prin.gintPrnCjunMax
			iPOeROut = prin.gintPrnOptTeach2(iTD).iJUN
			For i = 1 To Define.gintTeach
				If prin.gintPrnOptTeach2(i).FLG = 1 Then
					If prin.gintPrnOptTeach2(i).iJUN >= iPOsROut And prin.gintPrnOptTeach2(i).iJUN < iPOeROut Then
						prin.gintPrnOptTeach2(i).iJUN = prin.gintPrnOptTeach2(i).iJUN + 1
						txtSenPrin1(i).Text = Trim(CStr(prin.gintPrnOptTeach2(i).iJUN) + prin.gintPrnCjunMax)
					End If
				End If
			Next 
			prin.gintPrnOptTeach2(iTD).iJUN = iPOsROut
		ElseIf prin.gintPrnOptTeach2(iTD).iJUN < Val(txtSenPrin1(iTD).Text) - prin.gintPrnCjunMax Then 
			iPOsROut = prin.gintPrnOptTeach2(iTD).iJUN
			iPOeROut = CInt(Val(txtSenPrin1(iTD).Text)) - prin.gintPrnCjunMax
			For i = 1 To Define.gintTeach
                If prin.gintPrnOptTeach2(i).FLG = 1 Then
                    If prin.gintPrnOptTeach2(i).iJUN > iPOsROut And prin.gintPrnOptTeach2(i).iJUN <= iPOeROut Then
                        prin.gintPrnOptTeach2(i).iJUN = prin.gintPrnOptTeach2(i).iJUN - 1
                        txtSenPrin1(i).Text = Trim(CStr(prin.gintPrnOptTeach2(i).iJUN) + prin.gintPrnCjunMax)
                    End If
                End If
            Next i
			prin.gintPrnOptTeach2(iTD).iJUN = iPOeROut
		End If
	End Sub
	
	''' <summary>
	''' Takes teacher iTD out of the order and closes the gap behind it, then recomputes
	''' gintPrnTjunMax. Class ranks are not touched.
	''' </summary>
	Private Sub gintPrnOptTeach2D(ByVal iTD As Integer)
		Dim i As Integer
		Dim iPOint As Integer
        Dim strPOut As String = Nothing
		Dim iJUNMax As Integer
		
		iPOint = prin.gintPrnOptTeach2(iTD).iJUN
		prin.gintPrnOptTeach2(iTD).iJUN = 0
		prin.gintPrnOptTeach2(iTD).FLG = 0
		txtSenPrin1(iTD).Text = ""
		iJUNMax = 0
		For i = 1 To Define.gintTeach
			If iPOint <= prin.gintPrnOptTeach2(i).iJUN Then
				If prin.gintPrnOptTeach2(i).iJUN > 0 Then
					prin.gintPrnOptTeach2(i).iJUN = prin.gintPrnOptTeach2(i).iJUN - 1
					txtSenPrin1(i).Text = CStr(prin.gintPrnOptTeach2(i).iJUN + prin.gintPrnCjunMax)
				End If
			End If
			If prin.gintPrnOptTeach2(i).iJUN > iJUNMax Then
				iJUNMax = prin.gintPrnOptTeach2(i).iJUN
			End If
		Next 
		prin.gintPrnTjunMax = iJUNMax
	End Sub
	
	''' <summary>
	''' Checking a teacher keeps its existing rank or gives it the next free teacher rank;
	''' unchecking removes it through gintPrnOptTeach2D. The control's Tag carries its array index.
	''' </summary>
	Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Shows the warning only once, until a rank is assigned successfully again.
        Static warnedTeach As Integer
        Dim iTD As Integer = CInt(eventSender.Tag)
        If iTD = 0 Then Exit Sub
		If chkSenPrn1(iTD).CheckState = System.Windows.Forms.CheckState.Checked Then
			prin.gintPrnOptTeach2(iTD).FLG = 1
			If prin.gintPrnOptTeach2(iTD).iJUN > 0 Then
				txtSenPrin1(iTD).Text = CStr(prin.gintPrnOptTeach2(iTD).iJUN + prin.gintPrnCjunMax)
			Else
				' When no rank can be added, the message warns that the numbering has a gap and
				' asks the user to clear everything before choosing again.
				If prin.gintPrnTjunMax < Define.gintTeach + prin.gintPrnCjunMax Then
					warnedTeach = 0
					prin.gintPrnTjunMax = prin.gintPrnTjunMax + 1
					prin.gintPrnOptTeach2(iTD).iJUN = prin.gintPrnTjunMax
					txtSenPrin1(iTD).Text = CStr(prin.gintPrnOptTeach2(iTD).iJUN + prin.gintPrnCjunMax)
				Else
					If warnedTeach = 0 Then
						MsgBox("印刷の番号指定に欠番があります。一度全解除をおこなってから指定してください。", MsgBoxStyle.Exclamation, "印刷順のエラー")
                        warnedTeach = 1
                    End If
				End If
			End If
		Else
			gintPrnOptTeach2D(iTD)
		End If
	End Sub
	
	''' <summary>
	''' Class version of the check handler. Adding a class raises the offset for every teacher, so
	''' the teacher boxes are refreshed afterwards.
	''' </summary>
	Private Sub chkSenPrn2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Static warnedClass As Integer
		Dim iTD As Integer = CInt(eventSender.Tag)
        Dim i As Integer
        If iTD = 0 Then Exit Sub
        If chkSenPrn2(iTD).CheckState = System.Windows.Forms.CheckState.Checked Then
			prin.gintPrnOptClass2(iTD).FLG = 1
			If prin.gintPrnOptClass2(iTD).iJUN > 0 Then
				txtSenPrin2(iTD).Text = CStr(prin.gintPrnOptClass2(iTD).iJUN)
			Else
				' Class ranks are capped at the number of classes.
				If prin.gintPrnCjunMax < Define.gintClass Then
					warnedClass = 0
					prin.gintPrnCjunMax = prin.gintPrnCjunMax + 1
					prin.gintPrnOptClass2(iTD).iJUN = prin.gintPrnCjunMax
					txtSenPrin2(iTD).Text = CStr(prin.gintPrnOptClass2(iTD).iJUN)
				Else
					If warnedClass = 0 Then
						MsgBox("印刷の番号指定に欠番があります。一度全解除をおこなってから指定してください。", MsgBoxStyle.Exclamation, "印刷順のエラー")
                        warnedClass = 1
                    End If
				End If
			End If
			' The teacher refresh is skipped while the form is disabled, as it is during Load's
			' layout loop.
			For i = 1 To Define.gintTeach
				If prin.gintPrnOptTeach2(i).iJUN > 0 And Me.Enabled Then
                    txtSenPrin1(i).Text = CStr(prin.gintPrnOptTeach2(i).iJUN + prin.gintPrnCjunMax)
                End If
            Next i
        Else
			gintPrnOptClass2D(iTD)
		End If
	End Sub
	
	''' <summary>
	''' Choosing an entry after the first two (index 1 is the heading inserted by Load) asks for
	''' confirmation. It then checks every class and teacher whose strZoku2 contains the entry text,
	''' ignoring case. Each check runs the check handlers, so the items get ranks in array order.
	''' </summary>
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
		Dim i As Integer
        Dim j As Integer
		Dim SelMode As Integer
        Dim MsgColWK As MsgBoxResult
        ' Load disables the combo while filling it, so setting its initial selection does not
        ' prompt.
        If Combo1.Enabled = True Then
			SelMode = 2
            If Combo1.SelectedIndex > 1 Then
                MsgColWK = MsgBox(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex) & "のクラスと先生を追加します", MsgBoxStyle.OkCancel, "科(ｺﾒﾝﾄ)指定")
                Select Case MsgColWK
                    Case MsgBoxResult.Ok
                        SelMode = 0
                        For i = 1 To Define.gintClass
                            If InStr(1, Define.Class_Renamed(i).strZoku2, Trim(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex)), CompareMethod.Text) > 0 Then
                                chkSenPrn2(i).CheckState = System.Windows.Forms.CheckState.Checked
                                SelMode = 1
                            End If
                        Next i
                        For j = 1 To Define.gintTeach
                            If InStr(1, Define.Teach(j).strZoku2, Trim(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex)), CompareMethod.Text) > 0 Then
                                chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Checked
                                SelMode = 1
                            End If
                        Next j
                    Case MsgBoxResult.Cancel

                End Select
            End If
            End If
        End Sub
	
	''' <summary>
	''' Same as the other combo, but it matches strZoku1 and also sets FLG directly for each match.
	''' </summary>
	Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
		Dim i As Integer
        Dim j As Integer
        Dim MsgColWK As MsgBoxResult
        If Combo2.Enabled = True Then
            If Combo2.SelectedIndex > 1 Then
                MsgColWK = MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "のクラスと先生を追加します", MsgBoxStyle.OkCancel, "学年指定")
                Select Case MsgColWK
                    Case MsgBoxResult.Ok
                        For i = 1 To Define.gintClass
                            If InStr(1, Define.Class_Renamed(i).strZoku1, Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)), CompareMethod.Text) > 0 Then
                                chkSenPrn2(i).CheckState = System.Windows.Forms.CheckState.Checked
                                prin.gintPrnOptClass2(i).FLG = 1
                            End If
                        Next i
                        For j = 1 To Define.gintTeach
                            If InStr(1, Define.Teach(j).strZoku1, Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)), CompareMethod.Text) > 0 Then
                                chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Checked
                                prin.gintPrnOptTeach2(j).FLG = 1
                            End If
                        Next j
                    Case MsgBoxResult.Cancel

                End Select
            End If
            End If
        End Sub
	
	''' <summary>
	''' Opens the help page for this screen.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		MainAndSub.subHELPOpen("html/0508233k.htm")
	End Sub
	
	''' <summary>
	''' Chooses lessons and then classes through two modal dialogs. It then checks every teacher who
	''' teaches a chosen lesson to a chosen class. Ordinary JUGYO entries are matched on their first
	''' CRLT slot only; Sentaku entries are matched on slots 1 to intCRLTMAX.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim i, j As Integer, e As Integer
        ' The selection arrays are cleared and resized to one past each count. Element 0's iNum is
        ' set to zero before each dialog, and a zero still there afterwards ends the procedure
        ' without checking anything.
        prin.gintSELClass = Nothing
        prin.gintSELRoom = Nothing
        prin.gintSELLesson = Nothing
        prin.gintSELTeach = Nothing
        ReDim Preserve prin.gintSELClass(Define.gintClass + 1)
        ReDim Preserve prin.gintSELRoom(Define.gintRoom + 1)
        ReDim Preserve prin.gintSELLesson(Define.gintLesson + 1)
        ReDim Preserve prin.gintSELTeach(Define.gintTeach + 1)
        TENAOSI.sFILFLG(prin.gintSELRoom, Define.gintRoom)
        TENAOSI.sFILFLG(prin.gintSELTeach, Define.gintTeach)
        prin.gintSELLesson(0).iNum = 0
        frmAIL.Instance.ShowDialog(mdi2020.Instance)
        If prin.gintSELLesson(0).iNum = 0 Then
            Exit Sub
        End If
        prin.gintSELClass(0).iNum = 0
        frmAIC.Instance.ShowDialog(mdi2020.Instance)
        If prin.gintSELClass(0).iNum = 0 Then
            Exit Sub
        End If
        For i = 1 To Define.gintClass
            If prin.gintSELClass(i).FLG > 0 Then
                For j = 1 To Define.gintJyugyo
                    If Define.JUGYO(j).CRLT(0).intC = i Then
                        ' The lesson and teacher numbers are range-checked before they are used as
                        ' indexes into gintSELLesson and chkSenPrn1.
                        If 0 < Define.JUGYO(j).CRLT(0).intL And Define.JUGYO(j).CRLT(0).intL <= Define.gintLesson Then
                            If 0 < prin.gintSELLesson(Define.JUGYO(j).CRLT(0).intL).FLG Then '教科選択
                                If 0 < Define.JUGYO(j).CRLT(0).intT And Define.JUGYO(j).CRLT(0).intT <= Define.gintTeach Then
                                    chkSenPrn1(Define.JUGYO(j).CRLT(0).intT).CheckState = System.Windows.Forms.CheckState.Checked
                                End If
                            End If
                        End If
                    End If
                Next j
                For j = 1 To Define.gintSJyugyo
                    For e = 1 To Define.Sentaku(j).intCRLTMAX
                        If Define.Sentaku(j).CRLT(e).intC = i Then
                            If 0 < Define.Sentaku(j).CRLT(e).intL And Define.Sentaku(j).CRLT(e).intL <= Define.gintLesson Then
                                If 0 < prin.gintSELLesson(Define.Sentaku(j).CRLT(e).intL).FLG Then  '教科選択
                                    If 0 < Define.Sentaku(j).CRLT(e).intT And Define.Sentaku(j).CRLT(e).intT <= Define.gintTeach Then
                                        chkSenPrn1(Define.Sentaku(j).CRLT(e).intT).CheckState = System.Windows.Forms.CheckState.Checked
                                    End If
                                End If
                            End If
                        End If
                    Next e
                Next j
            End If
        Next i
        System.Windows.Forms.Application.DoEvents()
    End Sub
	
    ''' <summary>
    ''' Handles the seven buttons by the index held in each Tag.
    ''' </summary>
    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_6.Click, _comSenPrn1_5.Click, _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click
        Dim index As Integer = eventSender.Tag
        Dim wputtrplg As Integer    '出力可能チェックフラグ
        Dim jpx As Integer
        Dim kpx As Integer
        Select Case index
            ' Both output buttons need at least one checked class or teacher. Otherwise a message
            ' is shown and the form stays open.
            Case 0, 6
                '   記録
                For kpx = 1 To Define.gintClass
                    If chkSenPrn2(kpx).CheckState = System.Windows.Forms.CheckState.Checked Then
                        wputtrplg = 1
                    End If
                Next kpx
                For jpx = 1 To Define.gintTeach
                    If chkSenPrn1(jpx).CheckState = System.Windows.Forms.CheckState.Checked Then
                        wputtrplg = 1
                    End If
                Next jpx
                If wputtrplg = 0 Then
                    MsgBox("何も選択されていません。印刷対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "印刷対象を選択してください")
                    Exit Sub
                End If
                ' Index 0 prints (closetype 1). Index 6 saves and returns to the settings screen
                ' (closetype 5).
                If index = 0 Then
                    closetype = 1
                Else
                    closetype = 5
                End If
                Me.Close()
            Case 1
                '   戻る
                closetype = 2
                Me.Close()
            Case 2
                '   全選択
                Array.ForEach(Of CheckBox)(chkSenPrn1, Sub(chb) chb.CheckState = System.Windows.Forms.CheckState.Checked)
                Array.ForEach(Of CheckBox)(chkSenPrn2, Sub(chb) chb.CheckState = System.Windows.Forms.CheckState.Checked)
            Case 3
                '   全解除
                Array.ForEach(Of CheckBox)(chkSenPrn1, Sub(chb) chb.CheckState = System.Windows.Forms.CheckState.Unchecked)
                Array.ForEach(Of CheckBox)(chkSenPrn2, Sub(chb) chb.CheckState = System.Windows.Forms.CheckState.Unchecked)
            Case 4
                '   ページ切り替え
                For jpx = (PageNow - 1) * PagePerC + 1 To PageNow * PagePerC
                    If jpx > Define.gintClass Then Exit For
                    chkSenPrn2(jpx).Visible = False
                    txtSenPrin2(jpx).Visible = False
                Next jpx
                For jpx = (PageNow - 1) * PagePerT + 1 To PageNow * PagePerT
                    If jpx > Define.gintTeach Then Exit For
                    chkSenPrn1(jpx).Visible = False
                    txtSenPrin1(jpx).Visible = False
                Next jpx
                PageNow = PageNow + 1
                If PageMax < PageNow Then
                    PageNow = 1
                End If
                For jpx = (PageNow - 1) * PagePerC + 1 To PageNow * PagePerC
                    If jpx > Define.gintClass Then Exit For
                    chkSenPrn2(jpx).Visible = True
                    txtSenPrin2(jpx).Visible = True
                Next jpx
                For jpx = (PageNow - 1) * PagePerT + 1 To PageNow * PagePerT
                    If jpx > Define.gintTeach Then Exit For
                    chkSenPrn1(jpx).Visible = True
                    txtSenPrin1(jpx).Visible = True
                Next jpx
        End Select
    End Sub
	
	''' <summary>
	''' Builds the control arrays, cleans the saved print order and lays the controls out in pages.
	''' It wires up the events only at the end.
	''' </summary>
	Private Sub fmdcPrnFrm12_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim i As Integer
		Dim j As Integer
		Dim k As Integer
		Dim X As Integer
		Dim Y As Integer
		Dim IX As Integer
		Dim IY As Integer
		Dim WIDTHWK As Integer
		Dim HEIGHTWK As Integer
		Dim XX As Integer
		Dim YY As Integer
        Dim StrPlacement As String
        '   出力対象クラス及び先生入力
        ReDim chkSenPrn1(-1)
        ReDim chkSenPrn2(-1)
        ReDim comSenPrn1(6)
        ReDim txtSenPrin1(-1)
        ReDim txtSenPrin2(-1)
        CntMake.CheckBoxARM(chkSenPrn1, Define.gintTeach)
        ' Slot 0 of each array is pointed at the designer control, which the handlers skip by its
        ' Tag.
        chkSenPrn1(0) = _chkSenPrn1_0
        CntMake.CheckBoxARM(chkSenPrn2, Define.gintClass)
        chkSenPrn2(0) = _chkSenPrn2_0
        CntMake.TextBoxARM(txtSenPrin1, Define.gintTeach)
        txtSenPrin1(0) = _txtSenPrin1_0
        CntMake.TextBoxARM(txtSenPrin2, Define.gintClass)
        txtSenPrin2(0) = _txtSenPrin2_0
        comSenPrn1(0) = _comSenPrn1_0
        comSenPrn1(1) = _comSenPrn1_1
        comSenPrn1(2) = _comSenPrn1_2
        comSenPrn1(3) = _comSenPrn1_3
		comSenPrn1(4) = _comSenPrn1_4
		comSenPrn1(5) = _comSenPrn1_5
        comSenPrn1(6) = _comSenPrn1_6
        ' The order arrays are sized one past the counts. FormClosing uses element 0 of the WK
        ' arrays as a header.
        ReDim prin.gintPrnOptClass2(Define.gintClass + 1)
        ReDim prin.WKintPrnOptClass(Define.gintClass + 1)
        ReDim prin.gintPrnOptTeach2(Define.gintTeach + 1)
        ReDim prin.WKintPrnOptTeach(Define.gintTeach + 1)
        comSenPrn1(5).Visible = False
        '出力順のセットアップを行う（テーブルを作りなおす）
        closetype = 2
        prin.gintPrnTjunMax = 0
        prin.gintPrnCjunMax = 0
        ' Loads each class's saved rank. A rank above the class count, or one already held by an
        ' earlier class, is dropped. WKintPrnOptClass(rank).iNum then maps each rank to its class,
        ' and unranked classes fall into slot 0.
        For i = 1 To Define.gintClass
            prin.gintPrnOptClass2(i).iJUN = Define.Class_Renamed(i).intPRTJun
            If prin.gintPrnOptClass2(i).iJUN > Define.gintClass Then
                prin.gintPrnOptClass2(i).iJUN = 0
                prin.gintPrnOptClass2(i).FLG = 0
            ElseIf i > 1 Then
                For k = 1 To i - 1
                    If prin.gintPrnOptClass2(i).iJUN = prin.gintPrnOptClass2(k).iJUN Then
                        prin.gintPrnOptClass2(i).iJUN = 0
                        prin.gintPrnOptClass2(i).FLG = 0
                    End If
                Next k
            End If
            prin.WKintPrnOptClass(prin.gintPrnOptClass2(i).iJUN).iNum = i
            If prin.gintPrnOptClass2(i).iJUN > 0 Then
                prin.gintPrnCjunMax = prin.gintPrnCjunMax + 1
            End If
        Next i
        ' Walks the ranks from 1 upward; once one rank has no owner, the owners of all later ranks
        ' are cleared. Only an unbroken run 1..n survives, and n becomes gintPrnCjunMax. Example:
        ' with 5 classes ranked 1, 3, 2, -, 5, rank 4 is missing, so the class ranked 5 is cleared
        ' and the count is 3.
        prin.WKintPrnOptClass(0).iJUN = 0
        prin.gintPrnCjunMax = 0
        For i = 1 To Define.gintClass
            If prin.WKintPrnOptClass(i).iNum = 0 Then
                prin.WKintPrnOptClass(0).iJUN = 1
            End If
            If prin.WKintPrnOptClass(0).iJUN = 1 Then
                prin.gintPrnOptClass2(prin.WKintPrnOptClass(i).iNum).iJUN = 0
                prin.gintPrnOptClass2(prin.WKintPrnOptClass(i).iNum).FLG = 0
            Else
                prin.gintPrnCjunMax = i
            End If
        Next i
        ' Teacher ranks outside 1 to gintTeach are dropped, and the rank-to-teacher map is filled
        ' only for positive ranks.
        For i = 1 To Define.gintTeach
            prin.gintPrnOptTeach2(i).iJUN = Define.Teach(i).intPRTJun
            If prin.gintPrnOptTeach2(i).iJUN <= Define.gintTeach Then
                If prin.gintPrnOptTeach2(i).iJUN > 0 Then
                    prin.gintPrnOptTeach2(i).iJUN = prin.gintPrnOptTeach2(i).iJUN
                Else
                    prin.gintPrnOptTeach2(i).iJUN = 0
                    prin.gintPrnOptTeach2(i).FLG = 0
                End If
            Else
                prin.gintPrnOptTeach2(i).iJUN = 0
                prin.gintPrnOptTeach2(i).FLG = 0
            End If
            If prin.gintPrnOptTeach2(i).iJUN > 0 Then
                prin.WKintPrnOptTeach(prin.gintPrnOptTeach2(i).iJUN).iNum = i
            End If
        Next i
        ' Runs the same gap check for teachers, giving gintPrnTjunMax.
        prin.gintPrnTjunMax = 0
        prin.WKintPrnOptTeach(0).iJUN = 0
        For i = 1 To Define.gintTeach
            If prin.WKintPrnOptTeach(i).iNum = 0 Then
                prin.WKintPrnOptTeach(0).iJUN = 1
            End If
            If prin.WKintPrnOptTeach(0).iJUN = 1 Then
                prin.gintPrnOptTeach2(prin.WKintPrnOptTeach(i).iNum).iJUN = 0
                prin.gintPrnOptTeach2(prin.WKintPrnOptTeach(i).iNum).FLG = 0
            Else
                prin.gintPrnTjunMax = i
            End If
        Next i
        ' The combos are disabled while filled so their SelectedIndexChanged handlers skip the
        ' confirmation prompt. A heading item is inserted at index 1 and selected.
        Combo2.Enabled = False
        MainAndSub.sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True
        Combo1.Enabled = False
        MainAndSub.sComb1Set(Combo1, "")
        Combo1.Items.Insert(1, "科(ｺﾒﾝﾄ)指定")
        Combo1.SelectedIndex = 1
        Combo1.Enabled = True
        ' From here to the end of Load, any runtime error is skipped and execution continues with
        ' the next statement.
        On Error Resume Next
        ' Layout values are in units where 15 equal one pixel and are divided by GSngSysFntHRatio
        ' for font scaling. Columns are 1700 units wide, with 1668 units of fixed margin.
        Width = mdi2020.Instance.ClientRectangle.Width - 20 / Define.GSngSysFntHRatio
        WidthMax = 15 * Width
        ' The class block is at most 6 rows of 280 units plus 400 units. The teacher block starts
        ' below it.
        If Define.gintClass > 6 Then
            '       クラス数繰り行が発生する場合
            MeWidth = CInt(Int((WidthMax - 1668) / 1700) * 1700 + 1668)
            MeHeight = 6 * 280 + 400
        Else
            '       繰り上げが発生しない場合
            MeWidth = 4992 + 1668
            MeHeight = Define.gintClass * 280 + 400
        End If
        ' The first size guess comes from the number of 12-row teacher columns.
        If Define.gintTeach > 12 Then
            Width = 1 / 15 * ((Int(Define.gintTeach / 12) + 1) * 1700 + 1668) / Define.GSngSysFntHRatio
            Height = 1 / 15 * (5060 + MeHeight) / Define.GSngSysFntHRatio
        Else
            Width = 8300 / 15 / Define.GSngSysFntHRatio
            Height = 3700 / 15 / Define.GSngSysFntHRatio
        End If
        PageMax = 1
        If 15 * Width < 8000 Then
            Width = 533
            WidthMax = 15 * Width
        End If
        ' When wider than allowed, the width snaps down to a whole number of columns and the form
        ' moves to the top-left corner.
        If 15 * Width > WidthMax Then
            Width = 1 / 15 * (Int((WidthMax - 1668) / 1700) * 1700 + 1668)
            PageMax = CInt(Int(((Int(Define.gintClass / 6) + 1) * 1700 + 1668) / (15 * Width) + 1))
            Top = 0
            Left = 0
        End If
        If 15 * Width > WidthMax Then
            Width = 1 / 15 * (Int((WidthMax - 1668) / 1700) * 1700 + 1668)
            If PageMax < Int(((Int(Define.gintTeach / 12) + 1) * 1700 + 1668) / (15 * Width) + 1) Then
                PageMax = CInt(Int(((Int(Define.gintTeach / 12) + 1) * 1700 + 1668) / (15 * Width) + 1))
            End If
            Top = 0
            Left = 0
        End If
        ' The width is never less than the class block width or 8300 units scaled by the font
        ' ratio.
        If 15 * Width < MeWidth Then
            Width = 1 / 15 * MeWidth
        End If
        If 15 * Width < 8300 / Define.GSngSysFntHRatio Then
            Width = 8300 / 15 / Define.GSngSysFntHRatio
        End If
        WidthMax = 15 * Width
        ' Columns per page. Example: 8300 units at ratio 1 gives Int(6632 / 1700) + 1 = 4 columns,
        ' which makes 24 classes and 48 teachers per page.
        PageLow = CInt(Int((WidthMax - 1668) * Define.GSngSysFntHRatio / 1700) + 1)
        PageNow = 1
        PagePerC = PageLow * 6
        PagePerT = PageLow * 12
        ' The page count is the larger of the class and teacher page counts. Example: 30 classes
        ' at 24 per page gives Int(30 / 24) + 1 = 2 pages.
        If Int(Define.gintTeach / PagePerT) + 1 > Int(Define.gintClass / PagePerC) + 1 Then
            PageMax = CInt(Int(Define.gintTeach / PagePerT) + 1)
        Else
            PageMax = CInt(Int(Define.gintClass / PagePerC) + 1)
        End If
        ' The page button is shown only when there is more than one page. It is placed 200 units
        ' in from the right edge.
        If PageMax > 1 Then
            comSenPrn1(4).Visible = True
            comSenPrn1(4).Enabled = True
            comSenPrn1(4).Left = 1 / 15 * (WidthMax - 200 - 15 * comSenPrn1(4).Width)
        Else
            comSenPrn1(4).Visible = False
            comSenPrn1(4).Enabled = False
        End If
        '   クラス数に応じたボタンの可変表示
        Enabled = False
        For Y = 1 To Define.gintClass
            '       クラスのチェックボックス（印刷指定フラグ）
            If Define.gintCColorFlg = 0 Then
                chkSenPrn2(Y).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn2(Y).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Class_Renamed(Y).lngColor)
            End If
            ' The row is the index within the page mod 6 and the column is the index within the
            ' page divided by 6. Example: class 8 with 24 per page is at row 1, column 1, so Top =
            ' 2 × 280 + 500 = 1060 units and Left = 2 × 1700 − 1000 = 2400 units, before scaling.
            chkSenPrn2(Y).Top = 1 / 15 * ((((Y - 1) Mod PagePerC) Mod 6 + 1) * 280 + 500) / Define.GSngSysFntHRatio
            chkSenPrn2(Y).Left = 1 / 15 * ((Int(((Y - 1) Mod PagePerC) / 6) + 1) * 1700 - 1000) / Define.GSngSysFntHRatio
            chkSenPrn2(Y).Text = Trim(Define.Class_Renamed(Y).strName)
            chkSenPrn2(Y).Visible = Int((Y - 1) / PagePerC) + 1 = PageNow
            chkSenPrn2(Y).TabIndex = Y
            chkSenPrn2(Y).Height = 15 / Define.GSngSysFntHRatio
            chkSenPrn2(Y).Width = 85 / Define.GSngSysFntHRatio
            ' Names of 6 or more characters get a font 2 points smaller, and names of 9 or more
            ' lose another 1.5 points.
            If Len(Trim(Define.Class_Renamed(Y).strName)) >= 6 Then
                chkSenPrn2(Y).Font = FenteRio.NFontSize(chkSenPrn2(Y).Font, chkSenPrn2(Y).Font.SizeInPoints - 2)
                If Len(Trim(Define.Class_Renamed(Y).strName)) >= 9 Then
                    chkSenPrn2(Y).Font = FenteRio.NFontSize(chkSenPrn2(Y).Font, chkSenPrn2(Y).Font.SizeInPoints - 1.5)
                End If
            End If
            txtSenPrin2(Y).Top = 1 / 15 * ((((Y - 1) Mod PagePerC) Mod 6 + 1) * 280 + 500) / Define.GSngSysFntHRatio
            txtSenPrin2(Y).Left = 1 / 15 * ((Int(((Y - 1) Mod PagePerC) / 6) + 1) * 1700 - 1400) / Define.GSngSysFntHRatio
            txtSenPrin2(Y).Visible = Int((Y - 1) / PagePerC) + 1 = PageNow
            txtSenPrin2(Y).TabIndex = Y
            txtSenPrin2(Y).Height = 15 / Define.GSngSysFntHRatio
            txtSenPrin2(Y).Width = 24 / Define.GSngSysFntHRatio
            ' The box is moved to sit right next to the left of its checkbox, replacing the Left
            ' set above.
            txtSenPrin2(Y).Left = chkSenPrn2(Y).Left - txtSenPrin2(Y).Width
            ' A valid rank is shown and marks the class as selected; anything else is cleared. FLG
            ' values 0 and 1 map straight to the Unchecked and Checked states.
            If (prin.gintPrnOptClass2(Y).iJUN > 0) And (prin.gintPrnOptClass2(Y).iJUN <= Define.gintClass) Then
                txtSenPrin2(Y).Text = CStr(prin.gintPrnOptClass2(Y).iJUN)
                prin.gintPrnOptClass2(Y).FLG = 1
            Else
                prin.gintPrnOptClass2(Y).iJUN = 0
                prin.gintPrnOptClass2(Y).FLG = 0
                txtSenPrin2(Y).Text = ""
            End If
            chkSenPrn2(Y).CheckState = prin.gintPrnOptClass2(Y).FLG
        Next Y
        For X = 1 To Define.gintTeach
            '       先生のチェックボックス（印刷指定フラグ）
            If Define.gintTColorFlg = 0 Then
                chkSenPrn1(X).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn1(X).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Teach(X).lngColor)
            End If
            ' Teachers use 12 rows per column and are shifted down by MeHeight so they sit under
            ' the class block.
            chkSenPrn1(X).Top = 1 / 15 * ((((X - 1) Mod PagePerT) Mod 12 + 1) * 280 + 500 + MeHeight) / Define.GSngSysFntHRatio
            chkSenPrn1(X).Left = 1 / 15 * ((Int(((X - 1) Mod PagePerT) / 12) + 1) * 1700 - 1000) / Define.GSngSysFntHRatio
            chkSenPrn1(X).Text = Trim(Define.Teach(X).strName)
            chkSenPrn1(X).Visible = Int((X - 1) / PagePerT) + 1 = PageNow
            chkSenPrn1(X).TabIndex = X
            chkSenPrn1(X).Height = 15 / Define.GSngSysFntHRatio
            chkSenPrn1(X).Width = 85 / Define.GSngSysFntHRatio
            If Len(Trim(Define.Teach(X).strName)) >= 6 Then
                chkSenPrn1(X).Font = FenteRio.NFontSize(chkSenPrn1(X).Font, chkSenPrn1(X).Font.SizeInPoints - 2)
                If Len(Trim(Define.Teach(X).strName)) >= 9 Then
                    chkSenPrn1(X).Font = FenteRio.NFontSize(chkSenPrn1(X).Font, chkSenPrn1(X).Font.SizeInPoints - 1.5)
                End If
            End If
            txtSenPrin1(X).Top = 1 / 15 * ((((X - 1) Mod PagePerT) Mod 12 + 1) * 280 + 500 + MeHeight) / Define.GSngSysFntHRatio
            txtSenPrin1(X).Left = 1 / 15 * ((Int(((X - 1) Mod PagePerT) / 12) + 1) * 1700 - 1400) / Define.GSngSysFntHRatio
            txtSenPrin1(X).Visible = Int((X - 1) / PagePerT) + 1 = PageNow
            txtSenPrin1(X).TabIndex = X
            txtSenPrin1(X).Height = 15 / Define.GSngSysFntHRatio
            txtSenPrin1(X).Width = 24 / Define.GSngSysFntHRatio
            txtSenPrin1(X).Left = chkSenPrn1(X).Left - txtSenPrin1(X).Width
            If (prin.gintPrnOptTeach2(X).iJUN > 0) And (prin.gintPrnOptTeach2(X).iJUN <= Define.gintTeach) Then
                ' A teacher's box shows its rank plus the class count.
                txtSenPrin1(X).Text = CStr(prin.gintPrnOptTeach2(X).iJUN + prin.gintPrnCjunMax)
                prin.gintPrnOptTeach2(X).FLG = 1
            Else
                prin.gintPrnOptTeach2(X).iJUN = 0
                prin.gintPrnOptTeach2(X).FLG = 0
                txtSenPrin1(X).Text = ""
            End If
            chkSenPrn1(X).CheckState = prin.gintPrnOptTeach2(X).FLG
        Next X
        Enabled = True
        ' The guide text is shown only while Define.MESfmdcPrnFrm12 is 0, which is then set to 1.
        If Define.MESfmdcPrnFrm12 = 0 Then
            Define.gstrGuideMES(1) = "チェックを付けて指定します。必ずクラスが先で先生がそれに続きます。あとはチェックをつけた順番にならびます。" & vbCr & vbCr _
                              & "番号を変更して順番を変えることもできますが全体のクラス・先生の順は変更出来ません。" & vbCr & vbCr _
                              & "「全解除」や「全選択」などまとめての処理も可能です。" & vbCr & vbCr _
                              & "コンボボックスから対象のみにチェックを付けることもできます"
            Define.gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            Define.gintGuideNum = 0
            Define.MESfmdcPrnFrm12 = 1
        End If
        CntMake.ReduceTextLength(chkSenPrn2, 16)
        CntMake.ReduceTextLength(chkSenPrn1, 16)
        ' The controls are added and their handlers passed only after the initial texts and check
        ' states have been set.
        Me.Controls.AddRange(chkSenPrn1)
        Handlers.ControlCheckStateChanged(chkSenPrn1, AddressOf chkSenPrn1_CheckStateChanged)
        Me.Controls.AddRange(chkSenPrn2)
        Handlers.ControlCheckStateChanged(chkSenPrn2, AddressOf chkSenPrn2_CheckStateChanged)
        Me.Controls.AddRange(txtSenPrin1)
        Handlers.ControlLeave(txtSenPrin1, AddressOf txtSenPrin1_Leave)
        Handlers.ControlEnter(txtSenPrin1, AddressOf txtSenPrin1_Enter)
        Handlers.ControlKeyPress(txtSenPrin1, AddressOf txtSenPrin1_KeyPress)
        Me.Controls.AddRange(txtSenPrin2)
        Handlers.ControlLeave(txtSenPrin2, AddressOf txtSenPrin2_Leave)
        Handlers.ControlEnter(txtSenPrin2, AddressOf txtSenPrin2_Enter)
        Handlers.ControlKeyPress(txtSenPrin2, AddressOf txtSenPrin2_KeyPress)
    End Sub

    ''' <summary>
    ''' Closing with closetype 2 only goes back to the settings screen. Any other close saves the
    ''' flags and ranks and builds the rank-ordered lists before printing or going back.
    ''' </summary>
    Private Sub fmdcPrnFrm12_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        ' PrnSet2 is used when the first button's text is "HTMLへ"; otherwise gintFileflg chooses
        ' between PrnSet and PrnSet1. Nothing is saved on this path.
        If closetype = 2 Then
            If comSenPrn1(0).Text <> "HTMLへ" Then
                If prin.gintFileflg = 0 Then
                    PrnSet.Instance.Show()
                Else
                    PrnSet1.Instance.Show()
                End If
            Else
                PrnSet2.Instance.Show()
            End If
            Exit Sub
        End If
        ' The flags are synced from the final checkbox states before saving.
        For i = 1 To Define.gintTeach
            If chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                prin.gintPrnOptTeach2(i).FLG = 1
            Else
                prin.gintPrnOptTeach2(i).FLG = 0
            End If
        Next i
        For j = 1 To Define.gintClass
            If chkSenPrn2(j).CheckState = System.Windows.Forms.CheckState.Checked Then
                prin.gintPrnOptClass2(j).FLG = 1
            Else
                prin.gintPrnOptClass2(j).FLG = 0
            End If
        Next j
        ' The ranks are saved back to Define so the next Load starts from them.
        For k = 1 To Define.gintClass
            Define.Class_Renamed(k).intPRTJun = prin.gintPrnOptClass2(k).iJUN
        Next k
        For k = 1 To Define.gintTeach
            Define.Teach(k).intPRTJun = prin.gintPrnOptTeach2(k).iJUN
        Next k
        ' Rebuilds the WK arrays as rank-ordered lists. Entry j is a clone of the item whose rank
        ' is j, with iNum set to that item's index; entries past the count are cleared. Example:
        ' ranks A=2, B=1 give entry 1 = B and entry 2 = A.
        ReDim prin.WKintPrnOptClass(Define.gintClass + 1)
        ReDim prin.WKintPrnOptTeach(Define.gintTeach + 1)

        For j = 1 To Define.gintClass
            If j <= prin.gintPrnCjunMax Then
                For k = 1 To Define.gintClass
                    If prin.gintPrnOptClass2(k).iJUN = j Then
                        prin.WKintPrnOptClass(j) = prin.gintPrnOptClass2(k).Clones
                        prin.WKintPrnOptClass(j).iNum = k
                        Exit For
                    End If
                Next k
            Else
                prin.WKintPrnOptClass(j).FLG = 0
                prin.WKintPrnOptClass(j).iNum = 0
            End If
        Next j
        For i = 1 To Define.gintTeach
            If i <= prin.gintPrnTjunMax Then
                For k = 1 To Define.gintTeach
                    If prin.gintPrnOptTeach2(k).iJUN = i Then
                        prin.WKintPrnOptTeach(i) = prin.gintPrnOptTeach2(k).Clones
                        prin.WKintPrnOptTeach(i).iNum = k
                        Exit For
                    End If
                Next k
            Else
                prin.WKintPrnOptTeach(i).FLG = 0
                prin.WKintPrnOptTeach(i).iNum = 0
            End If
        Next i
        ' Element 0's iNum holds the number of ranked classes or teachers.
        prin.WKintPrnOptClass(0).iNum = prin.gintPrnCjunMax
        prin.WKintPrnOptTeach(0).iNum = prin.gintPrnTjunMax
        ' closetype 1 calls prin.CDLinsatu. Otherwise the settings screen is shown and its preview
        ' is redrawn or its activation code is rerun.
        If closetype = 1 Then
            prin.CDLinsatu()
        Else
            If comSenPrn1(0).Text <> "HTMLへ" Then
                If prin.gintFileflg = 0 Then
                    PrnSet.Instance.Show()
                    PrnSet.Instance.PicPreView_Paint(PrnSet.Instance.PicPreview)
                Else
                    PrnSet1.Instance.Show()
                    PrnSet1.Instance.fmdcPrnSettei1_Activated(PrnSet1.Instance, New System.EventArgs())
                End If
            Else
                PrnSet2.Instance.Show()
            End If
        End If
    End Sub
	
	''' <summary>
	''' Entering an empty box checks its teacher, which gives it the next rank. AcceptButton and
	''' CancelButton are cleared so Enter and Esc reach KeyPress instead of clicking the form's
	''' buttons; Leave restores them. The static flag blocks re-entry.
	''' </summary>
	Private Sub txtSenPrin1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Static inProgress As Boolean
		Dim Index As Integer = CInt(eventSender.Tag)
		If inProgress Then Exit Sub
		inProgress = True

        If txtSenPrin1(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked
        End If
        Me.AcceptButton = Nothing
        Me.CancelButton = Nothing
        MainAndSub.Text_Sel(txtSenPrin1(Index))
		inProgress = False
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	''' <summary>
	''' Enter commits the typed number through the Leave logic. Esc first restores the shown number
	''' from the stored rank, so committing changes nothing. Both keys are swallowed, and focus
	''' moves to the first button, whose real Leave then finds nothing to change.
	''' </summary>
	Private Sub txtSenPrin1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = CInt(eventSender.Tag)
		If KeyAscii = 13 Then
			KeyAscii = 0
			txtSenPrin1_Leave(txtSenPrin1(Index), New System.EventArgs())
			comSenPrn1(0).Focus()
		ElseIf KeyAscii = 27 Then 
			txtSenPrin1(Index).Text = CStr(prin.gintPrnOptTeach2(Index).iJUN + prin.gintPrnCjunMax)
			KeyAscii = 0
			txtSenPrin1_Leave(txtSenPrin1(Index), New System.EventArgs())
            comSenPrn1(0).Focus()
        End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Converting to narrow characters lets full-width digits be read by Val. An empty box unchecks
	''' the teacher, which removes its rank through the check handler.
	''' </summary>
	Private Sub txtSenPrin1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Static inProgress As Boolean
		Dim Index As Integer = CInt(eventSender.Tag)
		If inProgress Then Exit Sub
		inProgress = True
		
		txtSenPrin1(Index).Text = StrConv(txtSenPrin1(Index).Text, VbStrConv.Narrow, 0)
        If txtSenPrin1(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            ' Numbers above gintPrnTjunMax + gintPrnCjunMax are lowered to it. Numbers within the class range
            ' become gintPrnCjunMax + 1, so no teacher is placed ahead of the classes.
            If Val(txtSenPrin1(Index).Text) > prin.gintPrnTjunMax + prin.gintPrnCjunMax Then
                txtSenPrin1(Index).Text = CStr(prin.gintPrnTjunMax + prin.gintPrnCjunMax)
            ElseIf Val(txtSenPrin1(Index).Text) <= prin.gintPrnCjunMax Then
                txtSenPrin1(Index).Text = CStr(prin.gintPrnCjunMax + 1)
            End If
            ' Example: with 3 classes and 4 ranked teachers, typing 9 becomes 7 and typing 2
            ' becomes 4 before the reorder.
            gintPrnOptTeach2R(Index)
        End If
        ' Gives Enter and Esc back to the first two buttons once editing ends.
        Me.AcceptButton = Me.comSenPrn1(0)
        Me.CancelButton = Me.comSenPrn1(1)
        inProgress = False
        System.Windows.Forms.Application.DoEvents()
    End Sub
	
	''' <summary>
	''' Class version of the Enter handler: an empty box checks the class, and the form's Enter and
	''' Esc buttons are suspended while editing.
	''' </summary>
	Private Sub txtSenPrin2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Static inProgress As Boolean
		Dim Index As Integer = CInt(eventSender.Tag)
		If inProgress Then Exit Sub
		inProgress = True
        If txtSenPrin2(Index).Text = "" Then
            chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Checked
        End If
        Me.AcceptButton = Nothing
        Me.CancelButton = Nothing
        MainAndSub.Text_Sel(txtSenPrin2(Index))
		inProgress = False
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	''' <summary>
	''' Class version of the KeyPress handler. Esc restores the stored class rank, which needs no
	''' offset.
	''' </summary>
	Private Sub txtSenPrin2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
		Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
		Dim Index As Integer = CInt(eventSender.Tag)
		If KeyAscii = 13 Then
			KeyAscii = 0
			txtSenPrin2_Leave(txtSenPrin2(Index), New System.EventArgs())
			comSenPrn1(0).Focus()
		ElseIf KeyAscii = 27 Then 
			txtSenPrin2(Index).Text = CStr(prin.gintPrnOptClass2(Index).iJUN)
			KeyAscii = 0
			txtSenPrin2_Leave(txtSenPrin2(Index), New System.EventArgs())
            comSenPrn1(0).Focus()
        End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Commits a typed class number. An empty box unchecks the class. A number above the class
	''' count becomes the count. A number below 1, including non-numeric text that Val reads as 0,
	''' falls back to the current rank, so the reorder does nothing. Example: with 4 ranked classes,
	''' typing 7 becomes 4.
	''' </summary>
	Private Sub txtSenPrin2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Static inProgress As Boolean
		Dim Index As Integer = CInt(eventSender.Tag)
		If inProgress Then Exit Sub
		inProgress = True
		
		txtSenPrin2(Index).Text = StrConv(txtSenPrin2(Index).Text, VbStrConv.Narrow, 0)
        If txtSenPrin2(Index).Text = "" Then
            chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            If Val(txtSenPrin2(Index).Text) > prin.gintPrnCjunMax Then
                txtSenPrin2(Index).Text = CStr(prin.gintPrnCjunMax)
            ElseIf Val(txtSenPrin2(Index).Text) < 1 Then
                txtSenPrin2(Index).Text = CStr(prin.gintPrnOptClass2(Index).iJUN)
            End If
            gintPrnOptClass2R(Index)
        End If
        Me.AcceptButton = Me.comSenPrn1(0)
        Me.CancelButton = Me.comSenPrn1(1)
        inProgress = False
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Disposes every control in the generated arrays, including slot 0, once the form has closed.
    ''' </summary>
    Private Sub fmdcPrnFrm12_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Array.ForEach(Of CheckBox)(chkSenPrn1, Sub(cbox) cbox.Dispose())
        Array.ForEach(Of REMOVEcrlfTextBox)(txtSenPrin1, Sub(tbox) tbox.Dispose())
        Array.ForEach(Of CheckBox)(chkSenPrn2, Sub(cbox) cbox.Dispose())
        Array.ForEach(Of REMOVEcrlfTextBox)(txtSenPrin2, Sub(tbox) tbox.Dispose())
    End Sub
End Class

Option Strict Off
Option Explicit On
''' <summary>
''' 授業の簡単設定. Each grid row is one entry of JKantan.tKantan: 0 lesson name, 1 lesson number,
''' 2 teacher name, 3 teacher number, 4 units (a trailing ② or ③ asks for 2 or 3 consecutive
''' periods), 5 selection group name, 6 selection group number (index into strKSEN, 0 for an
''' ordinary lesson), 7 classes as positions within the grade ("," separates groups, "-" joins
''' classes taught together), 8 lesson name to register, 9 grade. The last grid row is always
''' blank; frmKClassSEL appends its rows just before it. 登録 turns the rows into JUGYO (ordinary
''' lessons, one per class) and Sentaku (selection groups, one per group of classes).
''' </summary>
Public Class frmSetteiWZ2

	Private Shared _instance As frmSetteiWZ2

	Public Shared ReadOnly Property Instance() As frmSetteiWZ2
		Get
			' A disposed form cannot be shown again, so a new one is made.
			If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmSetteiWZ2()
			Return _instance
		End Get
	End Property

	''' <summary>
	''' True once the rows have been registered, so closing does not ask again.
	''' </summary>
	Private blnToroku As Boolean
	''' <summary>
	''' Rows copied by grdjyu_COPY, ten cell texts each.
	''' </summary>
	Private wkClip As New List(Of String())
	''' <summary>
	''' The grid row whose group name TextName shows while it is being edited.
	''' </summary>
	Private intNameRow As Integer = -1

	Private Sub frmSetteiWZ2_VisibleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.VisibleChanged
		Dim i, c As Integer
		' Callers set KYomuFlg to 0 before each opening, so the list starts empty then. The modal
		' form is only hidden by Close, and keeps its rows until that. A new form always starts,
		' since frmKClassSEL needs the blank last row.
		If Not Me.Visible Or (JKantan.KYomuFlg <> 0 And grdJyu.RowCount > 0) Then Exit Sub
		JKantan.KYomuFlg = 1
		blnToroku = False
		JKantan.subClassNenSet()
		JKantan.intKantanMAX = 0
		ReDim JKantan.tKantan(1)
		JKantan.intKsenMAX = 0
		ReDim JKantan.strKSEN(1)
		gstrKJNAME = ""
		TextName.Text = ""
		wkClip.Clear()

		' Only grades that some class carries are offered. fKantanClass reads grades 1 to 16.
		ComboNEN.Items.Clear()
		For i = 1 To 16
			If Trim(gstrNEN(i)) <> "" Then
				For c = 1 To gintClass
					If Trim(Class_Renamed(c).strZoku1) = Trim(gstrNEN(i)) Then
						ComboNEN.Items.Add(Trim(gstrNEN(i)))
						Exit For
					End If
				Next c
			End If
		Next i
		If ComboNEN.Items.Count > 0 Then ComboNEN.SelectedIndex = 0

		grdJyu.RowCount = 0
		frmSetteiWZ2_Paint(Me)

		If MESfrmSetteiWZ2 = 0 Then
			gstrGuideMES(1) = "学年を選んで［授業の追加］をクリックし、先生、科目、クラスの順に指定して授業を一覧に加えます。"
			gstrGuideMES(2) = "一覧の科目・先生・時数・クラス・授業名・学年は直接修正できます。右クリックで行の挿入・複写・削除・分割ができます。" & vbCr & vbCr & "［登録］で一覧の授業をまとめて登録します"
			gintGuideFLG = 2
			gintGuideNum = 0
			MESfrmSetteiWZ2 = 1
		End If
	End Sub

	Private Sub ComboNEN_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboNEN.SelectedIndexChanged
		' frmKClassSEL offers only the classes of this grade.
		JKantan.strKNEN = ComboNEN.Text
	End Sub

	''' <summary>
	''' Opens the teacher, lesson and class choice; frmKClassSEL adds the rows to this grid.
	''' </summary>
	Private Sub ComAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComAdd.Click
		If ComboNEN.SelectedIndex < 0 Then
			MsgBox("学年が設定されたクラスがありません。クラスの詳細設定で学年を指定してください。", MsgBoxStyle.Information, "授業の簡単設定")
			Exit Sub
		End If
		JKantan.strKNEN = ComboNEN.Text
		gstrKJNAME = ""
		' frmKLessonSEL keeps the units of each lesson here.
		ReDim Preserve gintKTANI(gintLesson + 1)
		frmKTeachSEL.Instance.ShowDialog(mdi2020.Instance)
	End Sub

	Private Function fIdx(ByVal objV As Object, ByVal intMax As Integer) As Integer
		Dim i As Integer = CInt(Val("" & objV))
		If i < 1 Or i > intMax Then i = 0
		Return i
	End Function

	''' <summary>
	''' Rebuilds tKantan from the grid. A blank last row is the new-row slot and is skipped; any
	''' other row is kept, and one that lacks a grade, lesson, teacher, units or classes gets
	''' Iflg = 1. Rows without a grade take the grade chosen in ComboNEN.
	''' </summary>
	Public Sub sUpdateKantanN()
		Dim r, n, i, c As Integer
		Dim strW As String

		ReDim JKantan.tKantan(grdJyu.RowCount + 1)
		n = 0
		For r = 0 To grdJyu.RowCount - 1
			If r = grdJyu.RowCount - 1 Then
				strW = ""
				For c = 0 To 9
					strW = strW & Trim("" & grdJyu(c, r).Value)
				Next c
				If strW = "" Then Exit For
			End If
			n = n + 1
			JKantan.tKantan(n).iKamoku = fIdx(grdJyu(1, r).Value, gintLesson)
			JKantan.tKantan(n).iSensei = fIdx(grdJyu(3, r).Value, gintTeach)

			' As in subJyugyoGet: Val reads "4②" as 4, and a lone ② or ③ means 2 or 3.
			strW = Trim(StrConv("" & grdJyu(4, r).Value, vbNarrow))
			JKantan.tKantan(n).sTanni = strW
			JKantan.tKantan(n).iTanni = Val(strW)
			If strW = "②" Then
				JKantan.tKantan(n).iTanni = 2
			ElseIf strW = "③" Then
				JKantan.tKantan(n).iTanni = 3
			End If

			i = CInt(Val("" & grdJyu(6, r).Value))
			If i < 0 Then i = 0
			JKantan.tKantan(n).iSen = i
			If i > 0 Then
				If i > JKantan.intKsenMAX Then
					JKantan.intKsenMAX = i
					ReDim Preserve JKantan.strKSEN(JKantan.intKsenMAX + 1)
				End If
				If Trim("" & grdJyu(5, r).Value) <> "" Then JKantan.strKSEN(i) = Trim("" & grdJyu(5, r).Value)
			End If

			If Trim("" & grdJyu(9, r).Value) = "" Then grdJyu(9, r).Value = JKantan.strKNEN
			JKantan.tKantan(n).iGakunen = 0
			For i = 1 To GintNEN_MAX
				If Trim(gstrNEN(i)) <> "" AndAlso Trim(gstrNEN(i)) = StrConv(Trim("" & grdJyu(9, r).Value), vbWide) Then
					JKantan.tKantan(n).iGakunen = i
					Exit For
				End If
			Next i

			strW = Trim(StrConv("" & grdJyu(7, r).Value, vbNarrow))
			strW = Replace(Replace(strW, "、", ","), "､", ",")
			JKantan.tKantan(n).sWakeback = strW
			' fKantanClass drops positions the grade does not have and tidies the separators.
			JKantan.fKantanClass(strW, JKantan.tKantan(n).iGakunen, JKantan.tKantan(n).iSen)
			JKantan.tKantan(n).sWake = strW

			JKantan.tKantan(n).JyugyoID = Trim("" & grdJyu(8, r).Value)
			If JKantan.tKantan(n).JyugyoID = "" And JKantan.tKantan(n).iKamoku > 0 Then
				JKantan.tKantan(n).JyugyoID = Trim(Lesson(JKantan.tKantan(n).iKamoku).strName)
			End If

			JKantan.tKantan(n).Iflg = 0
			If JKantan.tKantan(n).iGakunen = 0 Or JKantan.tKantan(n).iKamoku = 0 Or JKantan.tKantan(n).iSensei = 0 Or JKantan.tKantan(n).iTanni <= 0 Or JKantan.tKantan(n).sWake = "" Then
				JKantan.tKantan(n).Iflg = 1
			End If
		Next r
		JKantan.intKantanMAX = n
		' tKantan always keeps one spare slot.
		ReDim Preserve JKantan.tKantan(n + 1)
	End Sub

	''' <summary>
	''' Shows tKantan in the grid, one row per entry plus the blank last row. Rows that cannot be
	''' registered are shaded red.
	''' </summary>
	Public Sub frmSetteiWZ2_Paint(ByVal eventSender As Object)
		Dim r, c, intNG As Integer
		Dim lngColor As Integer

		intNG = 0
		grdJyu.RowCount = JKantan.intKantanMAX + 1
		For r = 1 To JKantan.intKantanMAX
			With JKantan.tKantan(r)
				If .iKamoku > 0 And .iKamoku <= gintLesson Then grdJyu(0, r - 1).Value = Trim(Lesson(.iKamoku).strName) Else grdJyu(0, r - 1).Value = ""
				grdJyu(1, r - 1).Value = CStr(.iKamoku)
				If .iSensei > 0 And .iSensei <= gintTeach Then grdJyu(2, r - 1).Value = Trim(Teach(.iSensei).strName) Else grdJyu(2, r - 1).Value = ""
				grdJyu(3, r - 1).Value = CStr(.iSensei)
				grdJyu(4, r - 1).Value = .sTanni
				If .iSen > 0 And .iSen <= JKantan.intKsenMAX Then grdJyu(5, r - 1).Value = Trim(JKantan.strKSEN(.iSen)) Else grdJyu(5, r - 1).Value = ""
				grdJyu(6, r - 1).Value = CStr(.iSen)
				grdJyu(7, r - 1).Value = .sWake
				grdJyu(8, r - 1).Value = .JyugyoID
				grdJyu(9, r - 1).Value = Trim(gstrNEN(.iGakunen))
				If .Iflg = 1 Then
					intNG = intNG + 1
					lngColor = &HC0C0FF
				Else
					lngColor = &H80000005
				End If
			End With
			For c = 0 To 9
				grdJyu(c, r - 1).Style.BackColor = If(lngColor = &H80000005, System.Drawing.SystemColors.Window, System.Drawing.ColorTranslator.FromOle(lngColor))
			Next c
		Next r
		For c = 0 To 9
			grdJyu(c, grdJyu.RowCount - 1).Value = ""
			grdJyu(c, grdJyu.RowCount - 1).Style.BackColor = System.Drawing.SystemColors.Window
		Next c
		LblCount.Text = "授業 " & JKantan.intKantanMAX & " 行" & IIf(intNG > 0, "（未設定のある行 " & intNG & "）", "")
	End Sub

	Private Sub sRefresh()
		sUpdateKantanN()
		frmSetteiWZ2_Paint(Me)
	End Sub

	''' <summary>
	''' A typed lesson or teacher name is looked up as subJyugyoGet does, by name or short name.
	''' </summary>
	Private Sub grdJyu_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdJyu.CellEndEdit
		Dim i, intNo As Integer
		Dim strW As String = Trim("" & grdJyu(e.ColumnIndex, e.RowIndex).Value)
		intNo = 0
		Select Case e.ColumnIndex
			Case 0
				For i = 1 To gintLesson
					If Trim(Lesson(i).strName) = strW Or Trim(Lesson(i).strName1) = strW Then intNo = i : Exit For
				Next i
				grdJyu(1, e.RowIndex).Value = CStr(intNo)
				If intNo = 0 And strW <> "" Then MsgBox("科目「" & strW & "」は登録されていません。", MsgBoxStyle.Information, "授業の簡単設定")
			Case 2
				For i = 1 To gintTeach
					If Trim(Teach(i).strName) = strW Or Trim(Teach(i).strName1) = strW Then intNo = i : Exit For
				Next i
				grdJyu(3, e.RowIndex).Value = CStr(intNo)
				If intNo = 0 And strW <> "" Then MsgBox("先生「" & strW & "」は登録されていません。", MsgBoxStyle.Information, "授業の簡単設定")
		End Select
		' The grid is rebuilt after the edit has finished.
		Me.BeginInvoke(New MethodInvoker(AddressOf sRefresh))
	End Sub

	Private Sub grdJyu_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdJyu.CellMouseDown
		If e.Button <> MouseButtons.Right Or e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
		If Not grdJyu(e.ColumnIndex, e.RowIndex).Selected Then grdJyu.CurrentCell = grdJyu(e.ColumnIndex, e.RowIndex)
		mdi2020.Instance.popupKmenu.Show(Cursor.Position)
	End Sub

	Private Sub grdJyu_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdJyu.CurrentCellChanged
		If grdJyu.CurrentCell Is Nothing Then Exit Sub
		TextName.Text = Trim("" & grdJyu(5, grdJyu.CurrentCell.RowIndex).Value)
	End Sub

	Private Sub TextName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextName.Enter
		intNameRow = -1
		If grdJyu.CurrentCell IsNot Nothing Then intNameRow = grdJyu.CurrentCell.RowIndex
	End Sub

	''' <summary>
	''' Renames the selection group of the row that was current when the name box was entered.
	''' Ordinary lessons have no group name.
	''' </summary>
	Private Sub TextName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextName.Leave
		Dim r, iSen As Integer
		If intNameRow < 0 Or intNameRow >= grdJyu.RowCount Then Exit Sub
		iSen = CInt(Val("" & grdJyu(6, intNameRow).Value))
		If iSen <= 0 Or Trim(TextName.Text) = "" Then
			TextName.Text = Trim("" & grdJyu(5, intNameRow).Value)
			Exit Sub
		End If
		For r = 0 To grdJyu.RowCount - 1
			If CInt(Val("" & grdJyu(6, r).Value)) = iSen Then grdJyu(5, r).Value = Trim(TextName.Text)
		Next r
		sRefresh()
	End Sub

	''' <summary>
	''' The data rows that hold a selected cell, in order; the current row when none is selected.
	''' The blank last row is never included.
	''' </summary>
	Private Function fSelRows() As List(Of Integer)
		Dim lstRow As New List(Of Integer)
		Dim cel As DataGridViewCell
		For Each cel In grdJyu.SelectedCells
			If cel.RowIndex < grdJyu.RowCount - 1 AndAlso Not lstRow.Contains(cel.RowIndex) Then lstRow.Add(cel.RowIndex)
		Next
		If lstRow.Count = 0 AndAlso grdJyu.CurrentCell IsNot Nothing AndAlso grdJyu.CurrentCell.RowIndex < grdJyu.RowCount - 1 Then
			lstRow.Add(grdJyu.CurrentCell.RowIndex)
		End If
		lstRow.Sort()
		Return lstRow
	End Function

	Private Function fCurRow() As Integer
		If grdJyu.CurrentCell Is Nothing Then Return grdJyu.RowCount - 1
		Return grdJyu.CurrentCell.RowIndex
	End Function

	''' <summary>
	''' 新規行挿入: a blank row before the current row, to be filled in by hand.
	''' </summary>
	Public Sub grdjyu_INS()
		Dim r As Integer = fCurRow()
		If r < 0 Then r = 0
		grdJyu.Rows.Insert(r, 1)
		sRefresh()
		grdJyu.CurrentCell = grdJyu(0, r)
	End Sub

	''' <summary>
	''' コピー: keeps the cell texts of the selected rows. popupKmenu offers 貼り付け while cutJFLG
	''' is set.
	''' </summary>
	Public Sub grdjyu_COPY()
		Dim r, c As Integer
		Dim strV() As String
		wkClip.Clear()
		For Each r In fSelRows()
			ReDim strV(9)
			For c = 0 To 9
				strV(c) = "" & grdJyu(c, r).Value
			Next c
			wkClip.Add(strV)
		Next
		If wkClip.Count > 0 Then popupDEF1.cutJFLG = 1
	End Sub

	''' <summary>
	''' 貼り付け: the copied rows take the place of the current row (after the blank row that
	''' 複写行挿入 inserts, they are added).
	''' </summary>
	Public Sub grdjyu_PASTE()
		Dim r, k, c As Integer
		If wkClip.Count = 0 Then Exit Sub
		r = fCurRow()
		If r < 0 Then r = 0
		If r < grdJyu.RowCount - 1 Then grdJyu.Rows.RemoveAt(r)
		grdJyu.Rows.Insert(r, wkClip.Count)
		For k = 0 To wkClip.Count - 1
			For c = 0 To 9
				grdJyu(c, r + k).Value = wkClip(k)(c)
			Next c
		Next k
		sRefresh()
	End Sub

	''' <summary>
	''' 行削除 (and the second half of 切り取り): removes the selected rows.
	''' </summary>
	Public Sub grdjyu_DEL()
		Dim lstRow As List(Of Integer) = fSelRows()
		Dim i As Integer
		For i = lstRow.Count - 1 To 0 Step -1
			grdJyu.Rows.RemoveAt(lstRow(i))
		Next i
		sRefresh()
	End Sub

	''' <summary>
	''' 分割: splits the current row into rows of intN classes each, taken in the order of its class
	''' list. For a selection group the classes of each new row are taught together ("-").
	''' </summary>
	Public Sub grdjyu_BUN(ByVal intN As Integer)
		Dim r, k, c, iSen As Integer
		Dim strCls As New List(Of String)
		Dim strW As String
		Dim strPart() As String
		r = fCurRow()
		If intN <= 0 Or r < 0 Or r >= grdJyu.RowCount - 1 Then Exit Sub
		sUpdateKantanN()
		iSen = JKantan.tKantan(r + 1).iSen
		For Each strW In Split(Replace(JKantan.tKantan(r + 1).sWake, "-", ","), ",")
			If Trim(strW) <> "" Then strCls.Add(Trim(strW))
		Next
		If strCls.Count <= intN Then Exit Sub
		k = 0
		Do While k * intN < strCls.Count
			ReDim strPart(Math.Min(intN, strCls.Count - k * intN) - 1)
			For c = 0 To UBound(strPart)
				strPart(c) = strCls(k * intN + c)
			Next c
			If k > 0 Then
				grdJyu.Rows.Insert(r + k, 1)
				For c = 0 To 9
					grdJyu(c, r + k).Value = grdJyu(c, r).Value
				Next c
			End If
			grdJyu(7, r + k).Value = Join(strPart, IIf(iSen > 0, "-", ","))
			k = k + 1
		Loop
		sRefresh()
	End Sub

	Private Sub ComRead_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComRead.Click
		Dim strFile As String
		If JKantan.intKantanMAX > 0 Then
			If MsgBox("一覧の内容を、読み込むファイルの内容で置き換えます。よろしいですか", MsgBoxStyle.YesNo, "授業の簡単設定") <> MsgBoxResult.Yes Then Exit Sub
		End If
		strFile = fstrGetPathName(4, "")
		If strFile = "" Then Exit Sub
		' subJyugyoGet fills tKantan and adds lessons and teachers the file names but the data lacks.
		JKantan.subJyugyoGet(strFile)
		grdJyu.RowCount = 0
		frmSetteiWZ2_Paint(Me)
	End Sub

	Private Sub ComSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComSave.Click
		Dim strFile As String
		sUpdateKantanN()
		strFile = fstrGetPathName(-4, "授業簡単設定.idx")
		If strFile = "" Then Exit Sub
		JKantan.subJyugyoPut(strFile)
	End Sub

	Private Sub ComToroku_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComToroku.Click
		Dim r, intNG As Integer
		sRefresh()
		intNG = 0
		For r = 1 To JKantan.intKantanMAX
			If JKantan.tKantan(r).Iflg = 1 Then intNG = intNG + 1
		Next r
		If JKantan.intKantanMAX - intNG <= 0 Then
			MsgBox("登録できる授業がありません。学年・科目・先生・時数・クラスを指定してください。", MsgBoxStyle.Information, "授業の簡単設定")
			Exit Sub
		End If
		If intNG > 0 Then
			If MsgBox(intNG & " 行は学年・科目・先生・時数・クラスのいずれかが未設定のため登録しません。登録を続けますか", MsgBoxStyle.YesNo, "授業の簡単設定") <> MsgBoxResult.Yes Then Exit Sub
		End If
		sKantanToroku()
		blnToroku = True
		Me.Close()
	End Sub

	Private Sub ComCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComCancel.Click
		Me.Close()
	End Sub

	''' <summary>
	''' The class at position intPos among the classes of grade intNen, in class order, as
	''' fKantanClass counts them (it reads a grade outside 0 to 16 as 0); 0 when there is none.
	''' </summary>
	Private Function fNenClass(ByVal intNen As Integer, ByVal intPos As Integer) As Integer
		Dim c, n As Integer
		If intNen < 0 Or intNen > 16 Then intNen = 0
		n = 0
		For c = 1 To gintClass
			If Trim(Class_Renamed(c).strZoku1) = gstrNEN(intNen) Then
				n = n + 1
				If n = intPos Then Return c
			End If
		Next c
		Return 0
	End Function

	''' <summary>
	''' Room fallback as in frmSClassSEL: the lesson's room, then the room named like the class,
	''' then the room numbered like the class when there is one.
	''' </summary>
	Private Function fKRoom(ByVal intC As Integer, ByVal intL As Integer) As Integer
		Dim i As Integer
		If Lesson(intL).intRoom > 0 Then Return Lesson(intL).intRoom
		For i = 1 To gintRoom
			If Trim(Class_Renamed(intC).strName) = Trim(Room(i).strName) Then Return i
		Next i
		If intC <= gintRoom Then Return intC
		Return 0
	End Function

	''' <summary>
	''' The consecutive length asked for by the units text: ③ gives 3, ② gives 2, otherwise 1.
	''' </summary>
	Private Function fRen(ByVal strTanni As String) As Integer
		If InStr(strTanni, "③") > 0 Then Return 3
		If InStr(strTanni, "②") > 0 Then Return 2
		Return 1
	End Function

	''' <summary>
	''' Marks intNum periods of row intCR and numbers them. intBase is 10 for lessons and 30 for
	''' selections; base+1, base+2 and base+3 mark the first, middle and last period of a block of
	''' intRen, and later periods of a block share the first one's intJnum (as frmJClassSEL and
	''' frmSClassSEL do). Periods after the last full block stay at base.
	''' </summary>
	Private Sub sSetKoma(ByRef tblJ As TblAllJYUGYO, ByVal intCR As Integer, ByVal intNum As Integer, ByVal intRen As Integer, ByVal intBase As Integer)
		Dim T As Integer
		For T = 1 To intNum
			tblJ.CRLT(intCR).jFlg(T - 1) = "○"c
			tblJ.intJnum(T) = T
			tblJ.intKnum(T) = T
			If intRen <= 1 OrElse T > Int(intNum / intRen) * intRen Then
				tblJ.intHOPT(T) = intBase
			ElseIf T Mod intRen = 1 Then
				tblJ.intHOPT(T) = intBase + 1
			ElseIf T Mod intRen = 0 Then
				tblJ.intHOPT(T) = intBase + 3
				tblJ.intJnum(T) = tblJ.intJnum(T - 1)
			Else
				tblJ.intHOPT(T) = intBase + 2
				tblJ.intJnum(T) = tblJ.intJnum(T - 1)
			End If
		Next T
	End Sub

	Private Sub sAddJugyo(ByVal r As Integer, ByVal intC As Integer)
		Dim intL As Integer = JKantan.tKantan(r).iKamoku
		Dim intNum As Integer = Math.Min(JKantan.tKantan(r).iTanni, 32)
		gintJyugyo = gintJyugyo + 1
		ReDim Preserve JUGYO(gintJyugyo + 1)
		JUGYO(gintJyugyo + 1).Initialize()
		JUGYO(gintJyugyo) = New Define2.TblAllJYUGYO(True)
		JUGYO(gintJyugyo).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
		JUGYO(gintJyugyo).strName = JKantan.tKantan(r).JyugyoID
		JUGYO(gintJyugyo).strName1 = Trim(Lesson(intL).strName1)
		JUGYO(gintJyugyo).strName2 = Trim(Lesson(intL).strName2)
		JUGYO(gintJyugyo).CRLT(0).intC = intC
		JUGYO(gintJyugyo).CRLT(0).intR = fKRoom(intC, intL)
		JUGYO(gintJyugyo).CRLT(0).intL = intL
		JUGYO(gintJyugyo).CRLT(0).intT = JKantan.tKantan(r).iSensei
		JUGYO(gintJyugyo).numMAX = intNum
		sSetKoma(JUGYO(gintJyugyo), 0, intNum, fRen(JKantan.tKantan(r).sTanni), 10)
	End Sub

	''' <summary>
	''' One selection with a row per member {class, lesson, teacher, tKantan row}. Its units and
	''' consecutive length come from the first member's row.
	''' </summary>
	Private Sub sAddSentaku(ByVal strName As String, ByVal lstMember As List(Of Integer()))
		Dim n As Integer
		Dim intNum As Integer = Math.Min(JKantan.tKantan(lstMember(0)(3)).iTanni, 32)
		gintSJyugyo = gintSJyugyo + 1
		ReDim Preserve Sentaku(gintSJyugyo + 1)
		Sentaku(gintSJyugyo) = New TblAllJYUGYO(True)
		Sentaku(gintSJyugyo).intNum = gintSJyugyo
		Sentaku(gintSJyugyo).iOPT = CType(gintKihon.iNM.Clone, Integer(,))
		Sentaku(gintSJyugyo).strName = strName
		Sentaku(gintSJyugyo).strName1 = ""
		Sentaku(gintSJyugyo).strName2 = ""
		Sentaku(gintSJyugyo).numMAX = intNum
		sSetKoma(Sentaku(gintSJyugyo), 0, intNum, fRen(JKantan.tKantan(lstMember(0)(3)).sTanni), 30)
		n = 0
		For Each m As Integer() In lstMember
			' CRLT holds rows 1 to 50.
			If n >= 50 Then Exit For
			n = n + 1
			Sentaku(gintSJyugyo).CRLT(n).intC = m(0)
			Sentaku(gintSJyugyo).CRLT(n).intR = fKRoom(m(0), m(1))
			Sentaku(gintSJyugyo).CRLT(n).intL = m(1)
			Sentaku(gintSJyugyo).CRLT(n).intT = m(2)
			Sentaku(gintSJyugyo).CRLT(n).jFlg = CType(Sentaku(gintSJyugyo).CRLT(0).jFlg.Clone, Char())
			Sentaku(gintSJyugyo).JName(n) = JKantan.tKantan(m(3)).JyugyoID
		Next
		Sentaku(gintSJyugyo).intCRLTMAX = n
	End Sub

	''' <summary>
	''' Registers every complete row. An ordinary row gives one lesson per class of its list. The
	''' rows of one selection group (same grade and group number) give one selection per group of
	''' classes ("1-2,3-4" gives two), holding each member row's lesson and teacher for each of
	''' those classes; several selections of one group are numbered after the group name.
	''' </summary>
	Private Sub sKantanToroku()
		Dim r, r2, k, m, c, intNen, iSen As Integer
		Dim strW, strKey As String
		Dim blnDone(JKantan.intKantanMAX + 1) As Boolean
		Dim lstKey As List(Of String)
		Dim dicMember As Dictionary(Of String, List(Of Integer()))
		Dim lstCls As List(Of String)

		gintUpdateFlg = 1
		For r = 1 To JKantan.intKantanMAX
			If JKantan.tKantan(r).Iflg = 1 Or blnDone(r) Then Continue For
			intNen = JKantan.tKantan(r).iGakunen
			iSen = JKantan.tKantan(r).iSen
			If iSen = 0 Then
				strW = JKantan.tKantan(r).sWake
				JKantan.fKantanClass(strW, intNen, 0)
				For k = 1 To JKantan.TWake(0).iWakeCLS(0)
					For m = 1 To JKantan.TWake(k).iWakeCLS(0)
						c = fNenClass(intNen, JKantan.TWake(k).iWakeCLS(m))
						If c > 0 Then sAddJugyo(r, c)
					Next m
				Next k
			Else
				lstKey = New List(Of String)
				dicMember = New Dictionary(Of String, List(Of Integer()))
				For r2 = r To JKantan.intKantanMAX
					If blnDone(r2) Or JKantan.tKantan(r2).Iflg = 1 Or JKantan.tKantan(r2).iGakunen <> intNen Or JKantan.tKantan(r2).iSen <> iSen Then Continue For
					blnDone(r2) = True
					strW = JKantan.tKantan(r2).sWake
					JKantan.fKantanClass(strW, intNen, iSen)
					For k = 1 To JKantan.TWake(0).iWakeCLS(0)
						lstCls = New List(Of String)
						For m = 1 To JKantan.TWake(k).iWakeCLS(0)
							c = fNenClass(intNen, JKantan.TWake(k).iWakeCLS(m))
							If c > 0 Then lstCls.Add(CStr(c))
						Next m
						If lstCls.Count = 0 Then Continue For
						strKey = String.Join(",", lstCls.ToArray)
						If Not dicMember.ContainsKey(strKey) Then
							lstKey.Add(strKey)
							dicMember.Add(strKey, New List(Of Integer()))
						End If
						For Each strW In lstCls
							c = CInt(strW)
							' A row repeated for the same class, lesson and teacher is kept once.
							If Not dicMember(strKey).Exists(Function(a) a(0) = c And a(1) = JKantan.tKantan(r2).iKamoku And a(2) = JKantan.tKantan(r2).iSensei) Then
								dicMember(strKey).Add(New Integer() {c, JKantan.tKantan(r2).iKamoku, JKantan.tKantan(r2).iSensei, r2})
							End If
						Next
					Next k
				Next r2
				For k = 0 To lstKey.Count - 1
					strW = Trim(JKantan.strKSEN(iSen))
					If lstKey.Count > 1 Then strW = strW & CStr(k + 1)
					sAddSentaku(strW, dicMember(lstKey(k)))
				Next k
			End If
		Next r
		Call MainAndSub.sJSSETALL(False) ' 可変リストの更新
		Call sfrmPaintALL()
	End Sub

	''' <summary>
	''' Ends the wizard as the names wizard does: the main window is enabled again and the guide
	''' is shown.
	''' </summary>
	Private Sub frmSetteiWZ2_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		If Not blnToroku And JKantan.intKantanMAX > 0 And eventArgs.CloseReason = CloseReason.UserClosing Then
			If MsgBox("一覧の授業を登録せずに終了しますか", MsgBoxStyle.YesNo, "授業の簡単設定") <> MsgBoxResult.Yes Then
				eventArgs.Cancel = True
				Exit Sub
			End If
		End If
		gintDAME = 0
		mdi2020.Instance.Enabled = True
		frmAutoReport.Instance.Enabled = True
		frmAutoReport.Instance.Show()
		frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
	End Sub
End Class

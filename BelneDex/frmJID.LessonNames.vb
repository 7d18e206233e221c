' Keeps one reusable form instance, lists the before/after text pairs from Define.gstrAtoB in a
' grid, and rewrites the three name fields of JUGYO entries in bulk. sJIDJset reads the Option1
' radio buttons to choose what happens. It can clear names, build each name from class, room,
' lesson and teacher name parts in an order set by the txtJ boxes, or pass the current name
' through sJIDCHG, which applies every before/after pair as a text replacement. Before any change
' it raises the counters, sets the update flag and calls sItteJ(0).
Imports VB = Microsoft.VisualBasic

Partial Public Class frmJID
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナーで必要です。"
	Public Shared ReadOnly Property Instance() As frmJID
		Get
			' A new form is built when none exists yet or the previous one was closed and
			' disposed.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmJID
			End If
			Return _instance
		End Get
	End Property
#End Region 

#Region " AtoBのgrid処理 "
	Private Sub subgrdAtoB_Paint()
		
		grdAtoB.RowCount = 2
		grdAtoB.ColumnCount = 4
		' Row 0 holds the captions, so pair intI is shown in row intI.
		grdAtoB.RowCount = Define.gintAtoBMAX + 1
		
		' Widths are divided by the system font ratio; with a ratio of 1.5, 120 becomes 80.
		grdAtoB.Columns(0).Width = CInt(7 / Define.GSngSysFntHRatio)
		grdAtoB.Item(0, 0).Value = " "
		grdAtoB.Columns(1).Width = CInt(120 / Define.GSngSysFntHRatio)
		grdAtoB.Item(1, 0).Value = " 変更前"
		grdAtoB.Columns(2).Width = CInt(120 / Define.GSngSysFntHRatio)
		grdAtoB.Item(2, 0).Value = " 変更後"
		grdAtoB.Columns(0).Width = CInt(1 / Define.GSngSysFntHRatio)
		grdAtoB.Columns(3).Visible = False
		
		For intI As Integer = 1 To Define.gintAtoBMAX
			grdAtoB.Item(1, intI).Value = Define.gstrAtoB(intI, 1)
			grdAtoB.Item(2, intI).Value = Define.gstrAtoB(intI, 2)
		Next 
		
		FenteRio.DGVHead(grdAtoB)
		FenteRio.DGVRowH(grdAtoB, 16)
		FenteRio.DGVWrap(grdAtoB)
		System.Windows.Forms.Application.DoEvents()
	End Sub
	Private Sub sJIDCHG(ByRef instrA As String, ByRef OutstrB As String)
		Dim strA As String = Nothing
		
		OutstrB = instrA
		strA = instrA
		For intI As Integer = 1 To Define.gintAtoBMAX
			' Splitting on the trimmed before text and joining with the trimmed after text
			' replaces every occurrence, for example "数学A" with the pair ("A","B") gives "数学B".
			' Pairs apply in table order, so a later pair also sees text produced by an earlier
			' one.
			Dim vntA As Object = VB.Strings.Split(strA, VB.Strings.Trim(Define.gstrAtoB(intI, 1)))
			strA = VB.Strings.Trim(VB.Strings.Join(vntA, VB.Strings.Trim(Define.gstrAtoB(intI, 2))))
		Next 
		OutstrB = strA
	End Sub
	
	Private Sub sJIDJset()
		'What 授業名一括変更処理
		Dim intI As Integer
		Dim strMM As String
		Dim iCCC As Integer
		Dim iRRR As Integer
		Dim iLLL As Integer
		Dim iTTT As Integer
		
		TesuCNT = TesuCNT + 1
		ItteCount = ItteCount + 1
		Define.gintUpdateFlg = 1
		sItteJ(0)
		' Option1(9) clears every entry; Option1(8) clears only the selected entry, and only when
		' giJIDJJ is above 0.
		If Option1(9).Checked = True Then '全て
			For intI = 1 To Define.gintJyugyo
				JUGYO(intI).strName = ""
				JUGYO(intI).strName1 = ""
				JUGYO(intI).strName2 = ""
			Next 
		ElseIf Option1(8).Checked = True AndAlso giJIDJJ > 0 Then 
			
			JUGYO(giJIDJJ).strName = ""
			JUGYO(giJIDJJ).strName1 = ""
			JUGYO(giJIDJJ).strName2 = ""
		Else
			Dim intCHK As Integer = 0
			' Counts the checked parts; the position loop below then runs from 1 to that count
			' plus one.
			For intI = 0 To 4
				If (chkJ(intI).CheckState = System.Windows.Forms.CheckState.Checked) Then
					intCHK = intCHK + 1
				End If
			Next 
			'
			For intI = 1 To Define.gintJyugyo
				' Option1(0) takes every entry; (1) takes blank names; (2) takes the selected
				' entry; (3) takes entries whose first CRLT lesson equals the comboL index; (4)
				' takes names equal to TextT.
				If Option1(0).Checked = True _
					Or (Option1(1).Checked = True And Trim(JUGYO(intI).strName) = "") _
					Or (Option1(2).Checked = True And intI = giJIDJJ) _
					Or (Option1(3).Checked = True And JUGYO(intI).CRLT(0).intL = comboL.SelectedIndex) _
					Or (Option1(4).Checked = True And Trim(JUGYO(intI).strName) = Trim(TextT.Text)) Then
					strMM = ""
					iCCC = JUGYO(intI).CRLT(0).intC
					iRRR = JUGYO(intI).CRLT(0).intR
					iLLL = JUGYO(intI).CRLT(0).intL
					iTTT = JUGYO(intI).CRLT(0).intT
					
					' At position intJ, each part whose txtJ box holds that number is appended.
					' The "0" prefix turns an empty box into 0, which never matches. Example:
					' txtJ(2)="1" and txtJ(3)="2" give the lesson name followed by the teacher
					' name.
					For intJ As Integer = 1 To (intCHK + 1)
						If intJ = CShort("0" & Trim(txtJ(0).Text)) Then
							If _Optjc_0.Checked = True Then
								strMM = strMM & Trim(Class_Renamed(iCCC).strName)
							ElseIf _Optjc_1.Checked = True Then 
								strMM = strMM & Trim(Class_Renamed(iCCC).strName1)
							ElseIf _Optjc_2.Checked = True Then 
								strMM = strMM & Trim(Class_Renamed(iCCC).strName2)
							ElseIf (Optjc(3).Checked = True) Then 
								' Padding with spaces before taking the right two characters still
								' works on one-character names.
								strMM = strMM & Trim(VB.Right("  " & Trim(Class_Renamed(iCCC).strName), 2))
							ElseIf (Optjc(4).Checked = True) Then  
								strMM = strMM & Trim(VB.Right(" " & Trim(Class_Renamed(iCCC).strName), 1))
							End If
						End If
						If intJ = CShort("0" & Trim(txtJ(1).Text)) Then
							If Optjr(0).Checked = True Then
								strMM = strMM & Trim(Room(iRRR).strName)
							ElseIf Optjr(1).Checked = True Then 
								strMM = strMM & Trim(Room(iRRR).strName1)
							ElseIf Optjr(2).Checked = True Then 
								strMM = strMM & Trim(Room(iRRR).strName2)
							ElseIf Optjr(3).Checked = True Then  
								strMM = strMM & Trim(VB.Right("  " & Trim(Room(iRRR).strName), 2))
							ElseIf Optjr(6).Checked = True Then  
								strMM = strMM & prin.fstrMoji(Room(iRRR).strName, 2, 1)
							End If
						End If
						If intJ = CShort("0" & Trim(txtJ(2).Text)) Then
							If Optjl(0).Checked = True Then
								strMM = strMM & Trim(Lesson(iLLL).strName)
							ElseIf Optjl(1).Checked = True Then 
								strMM = strMM & Trim(Lesson(iLLL).strName1)
							ElseIf Optjl(2).Checked = True Then 
								strMM = strMM & Trim(Lesson(iLLL).strName2)
							ElseIf Optjl(6).Checked = True Then  
								strMM = strMM & prin.fstrMoji(Lesson(iLLL).strName, 2, 1)
							ElseIf Optjl(7).Checked = True Then  
								' The appended space gives an empty name a first character, which
								' Trim then drops.
								strMM = strMM & Trim(VB.Left(Trim(Lesson(iLLL).strName) & " ", 1))
							End If
						End If
						If intJ = CShort("0" & Trim(txtJ(3).Text)) Then
							If Optjt(0).Checked = True Then
								strMM = strMM & Trim(Teach(iTTT).strName)
							ElseIf Optjt(1).Checked = True Then 
								strMM = strMM & Trim(Teach(iTTT).strName1)
							ElseIf Optjt(2).Checked = True Then 
								strMM = strMM & Trim(Teach(iTTT).strName2)
							ElseIf Optjt(6).Checked = True Then  
								strMM = strMM & prin.fstrMoji(Teach(iTTT).strName, 2, 1)
							ElseIf Optjt(7).Checked = True Then  
								strMM = strMM & Trim(VB.Left(Trim(Teach(iTTT).strName) & " ", 1))
							End If
						End If
						If intJ = CShort("0" & Trim(txtJ(4).Text)) Then
							strMM = strMM & TextJ.Text
						End If
					Next 
					' All three name fields receive the same built text.
					JUGYO(intI).strName = fileinout.fstrCRcut(strMM, 0)
					JUGYO(intI).strName1 = fileinout.fstrCRcut(strMM, 0)
					JUGYO(intI).strName2 = fileinout.fstrCRcut(strMM, 0)
				ElseIf Option1(5).Checked = True Then 
					sJIDCHG(JUGYO(intI).strName, strMM)
					JUGYO(intI).strName = fileinout.fstrCRcut(strMM, 0)
					JUGYO(intI).strName1 = fileinout.fstrCRcut(strMM, 0)
					JUGYO(intI).strName2 = fileinout.fstrCRcut(strMM, 0)
				End If
			Next 
		End If
	End Sub
#End Region 
End Class

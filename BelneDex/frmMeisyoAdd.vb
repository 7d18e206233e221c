' Loads name lists for classes, rooms, subjects or teachers, chosen by the Meisyou label text,
' from either a timetable file or a text file, and then assigns display colors. The Next button
' checks the chosen file through the Leave handlers, sets pintClassSEL and calls sMakeKantan,
' which passes the file to fileinout loaders and recolors. modeFLG records how the form was left
' (1 on load, 0 after loading, 2 for Back), and FormClosing uses it to restore or advance the
' global mode and re-enable the main window that Load disabled. One instance is kept through the
' shared Instance property.
Option Strict Off
Option Explicit On
Public Class frmMeisyoAdd
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set to 1 in Load, 0 after a successful import and 2 by Back; FormClosing branches on it.
	''' </summary>
	Dim modeFLG As Integer 'NO DUMMY FOR ST
	Dim AtodeFLG As Integer
	
	''' <summary>
	''' 1 selects the timetable-file source and 2 the text-file source; ComTUGI_Click sets it before
	''' sMakeKantan reads it.
	''' </summary>
	Dim pintClassSEL As Integer
	
	Private Shared _instance As frmMeisyoAdd
	
	Public Shared ReadOnly Property Instance() As frmMeisyoAdd
		Get
			' A closed form is disposed, so a new one is built whenever the old one can no longer
			' be shown.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmMeisyoAdd()
			End If
			Return _instance
		End Get
	End Property
	
	Private Sub sMakeKantan()
		Dim i As Integer
		Dim X As String
		Dim intTMP As Integer
		
		' Both counters rise on every call, whatever name type is chosen.
		TesuCNT = TesuCNT + 1
		ItteCount = ItteCount + 1
		
		
		If Trim(Meisyou.Text) = "クラス" Then
			
			' The matching sItte call runs before loading in each of the four branches.
			Call ItteModosi.sItteC(0)
			
			
			Select Case pintClassSEL
				
				
				Case 1
					
					' Case-insensitive extension test: "a.IDEX" fails on the last 3 characters
					' ("dex") but passes on the last 4 ("idex"). Other extensions go through
					' subGetiddFILE and a color reset.
					If LCase(VB.Right(Me.TextJikanFile.Text, 3)) = "ide" Or LCase(VB.Right(Trim(Me.TextJikanFile.Text), 4)) = "idex" Then
						
						X = Me.TextJikanFile.Text
						Call fileinout.funGetIdeFile2(X, " C    ")
					Else
						
						
						intTMP = fileinout.subGetiddFILE(Me.TextJikanFile.Text, " C    ")
						Call MainAndSub.subColCset()
					End If
					
					
				Case 2
					
					Call fileinout.subClassGet(Me.TextCSVFile.Text, 1)
					Call MainAndSub.subColCset()
					
					
			End Select
		End If
		
		
		If Trim(Meisyou.Text) = "教室" Then
			
			Call ItteModosi.sItteR(0)
			
			
			Select Case pintClassSEL
				
				
				Case 1
					
					
					' For rooms, source 1 loads only ide/idex files; any other extension loads
					' nothing.
					If LCase(VB.Right(Me.TextJikanFile.Text, 3)) = "ide" Or LCase(VB.Right(Trim(Me.TextJikanFile.Text), 4)) = "idex" Then
						
						
						X = Me.TextJikanFile.Text
						Call fileinout.funGetIdeFile2(X, "  R   ")
						
					End If
					
					
				Case 2
					
					Call fileinout.subRoomGet(Me.TextCSVFile.Text)
					Call MainAndSub.subColRset()
					
					
			End Select
		End If
		
		
		
		If Trim(Meisyou.Text) = "科目" Then
			
			Call ItteModosi.sItteL(0)
			
			
			Select Case pintClassSEL
				
				
				Case 1
					
					
					If LCase(VB.Right(Me.TextJikanFile.Text, 3)) = "ide" Or LCase(VB.Right(Trim(Me.TextJikanFile.Text), 4)) = "idex" Then
						
						
						X = Me.TextJikanFile.Text
						Call fileinout.funGetIdeFile2(X, "   L  ")
					Else
						
						
						intTMP = fileinout.subGetiddFILE(Me.TextJikanFile.Text, "  L   ")
						Call subColLset()
					End If
					
					
				Case 2
					
					Call fileinout.subKamGet(Me.TextCSVFile.Text)
					
					
					Call subColLset()
					
			End Select
		End If
		
		
		
		If Trim(Meisyou.Text) = "先生" Then
			
			
			Call ItteModosi.sItteT(0)
			
			
			Select Case pintClassSEL
				
				
				
				
				Case 1
					
					If LCase(VB.Right(Me.TextJikanFile.Text, 3)) = "ide" Or LCase(VB.Right(Trim(Me.TextJikanFile.Text), 4)) = "idex" Then
						
						X = Me.TextJikanFile.Text
						Call fileinout.funGetIdeFile2(X, "    T ")
					Else
						
						
						intTMP = fileinout.subGetiddFILE(Me.TextJikanFile.Text, "   T  ")
						Call subColTset()
					End If
					
					
				Case 2
					
					Call fileinout.subTeachGet(Me.TextCSVFile.Text)
					
					Call subColTset()
			End Select
			' Once teachers are loaded, sTanninSet runs for each class from 1 to gintClass; with
			' zero classes it is skipped.
			If gintClass > 0 Then
				For i = 1 To gintClass
					Call sTanninSet(i)
				Next 
			End If
			
		End If
	End Sub
	''' <summary>
	''' Colors lessons in two passes. First, each lesson with a non-empty strZoku2 takes that
	''' value's color slot, and a value not seen before gets the next slot from 1 to 32; after 32
	''' the last slot is reused. Second, each lesson still uncolored takes a slot that advances
	''' whenever the first character of its name differs from the previous uncolored lesson,
	''' wrapping from 32 back to 1. Example: with intColorCNT = 2, uncolored "Ax", "Ay", "Bz" get
	''' slots 3, 3, 4.
	''' </summary>
	Private Sub subColLset()
		
		Dim j As Integer
		Dim i As Integer
		Dim intColorCNT As Integer
		
		intColorCNT = 0
		For j = 0 To 32
			gstrColor(j) = ""
		Next j
		
		'１．先ず、色指定のないデータから色を使い尽す
		For i = 1 To gintLesson
			Lesson(i).lngColor = 0
			If Trim(Lesson(i).strZoku2) <> "" Then
				' Slot 0 is reset to "" and never filled, so a trimmed non-empty value can match
				' only slots 1 to intColorCNT.
				For j = 0 To intColorCNT
					If Trim(Lesson(i).strZoku2) = gstrColor(j) Then
						Lesson(i).lngColor = glngColorTBL(j)
						Exit For
					End If
				Next j
				If Lesson(i).lngColor = 0 Then
					If intColorCNT < 32 Then
						intColorCNT = intColorCNT + 1
					End If
					gstrColor(intColorCNT) = Trim(Lesson(i).strZoku2)
					Lesson(i).lngColor = glngColorTBL(intColorCNT)
				End If
			End If
		Next i
		'２．残りを与える
		Dim strFirst As String
		strFirst = ""
		j = intColorCNT
		For i = 1 To gintLesson
			If Lesson(i).lngColor = 0 Then
				If strFirst <> VB.Left(Lesson(i).strName, 1) Then
					strFirst = VB.Left(Lesson(i).strName, 1)
					j = j + 1
					If j > 32 Then j = 1
				End If
				Lesson(i).lngColor = glngColorTBL(j)
			End If
		Next 
	End Sub
	''' <summary>
	''' Same two-pass coloring as subColLset, applied to Teach entries 1 to gintTeach.
	''' </summary>
	Private Sub subColTset()
		
		Dim j As Integer
		Dim i As Integer
		Dim intColorCNT As Integer
		
		intColorCNT = 0
		For j = 0 To 32
			gstrColor(j) = ""
		Next j
		
		'１．先ず、色指定のないデータから色を使い尽す
		For i = 1 To gintTeach
			Teach(i).lngColor = 0
			If Trim(Teach(i).strZoku2) <> "" Then
				For j = 0 To intColorCNT
					If Trim(Teach(i).strZoku2) = gstrColor(j) Then
						Teach(i).lngColor = glngColorTBL(j)
						Exit For
					End If
				Next j
				If Teach(i).lngColor = 0 Then
					If intColorCNT < 32 Then
						intColorCNT = intColorCNT + 1
					End If
					gstrColor(intColorCNT) = Trim(Teach(i).strZoku2)
					Teach(i).lngColor = glngColorTBL(intColorCNT)
				End If
			End If
		Next i
		'２．残りを与える
		Dim strFirst As String
		strFirst = ""
		j = intColorCNT
		For i = 1 To gintTeach
			If Teach(i).lngColor = 0 Then
				If strFirst <> VB.Left(Teach(i).strName, 1) Then
					strFirst = VB.Left(Teach(i).strName, 1)
					j = j + 1
					If j > 32 Then j = 1
				End If
				Teach(i).lngColor = glngColorTBL(j)
			End If
		Next 
	End Sub
	Private Sub ComCSVFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComCSVFile.Click
		
		Dim stmp As String
		Dim strRetFILENAME As String
		
		
		If Trim(Meisyou.Text) = "教室" Then
			stmp = Me.TextCSVFile.Text
			' Rooms use path kind 9 and everything else kind 8; an empty result leaves the current
			' text unchanged.
			strRetFILENAME = MainAndSub.fstrGetPathName(9, stmp)
		Else
			stmp = Me.TextCSVFile.Text
			strRetFILENAME = MainAndSub.fstrGetPathName(8, stmp)
		End If
		
		If strRetFILENAME <> "" Then
			Me.TextCSVFile.Text = strRetFILENAME
		End If
	End Sub
	
	
	Private Sub ComJikanFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComJikanFile.Click
		
		Dim strRetFILENAME As String
		Dim stmp As String
		stmp = Me.TextJikanFile.Text
		strRetFILENAME = MainAndSub.fstrGetPathName(3, stmp)
		
		If strRetFILENAME <> "" Then
			Me.TextJikanFile.Text = strRetFILENAME
		End If
	End Sub
	
	
	Private Sub ComMae_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ComMae_0.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		
		' 2 makes FormClosing restore the mode saved in Load.
		modeFLG = 2
		Me.Close()
	End Sub
	
	Private Sub ComTUGI_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ComTUGI_0.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		
		If Me._OptClass_1.Checked = True Then
			
			pintClassSEL = 1
			If Me.TextJikanFile.Text = "" Then
				
				MsgBox("読み込む時間割ファイルを指定してください。", 0, "ファイル名が未入力")
				
				
				Me.ComJikanFile.Focus()
				Exit Sub
				
			Else
				' The Leave handler selects the text when the file is missing, so after clearing
				' the selection, a non-zero length on the next check means the file failed. The
				' handler checks only when the active control is _ComTUGI_0, as it is after this
				' click.
				Me.TextJikanFile.SelectionLength = 0
				Call Me.TextJikanFile_Leave(Me.TextJikanFile, New System.EventArgs())
			End If
			If Me.TextJikanFile.SelectionLength > 0 Then
				Me.ComJikanFile.Focus()
				Exit Sub
			End If
			
			
		End If
		
		
		
		If Me._OptClass_2.Checked = True Then
			
			pintClassSEL = 2
			
			
			If Me.TextCSVFile.Text = "" Then
				
				MsgBox("読み込むテキストファイルを指定してください。", 0, "ファイル名が未入力")
				
				
				Me.ComCSVFile.Focus()
				Exit Sub
				
			Else
				Me.TextCSVFile.SelectionLength = 0
				Call Me.TextCSVFile_Leave(Me.TextCSVFile, New System.EventArgs())
			End If
			If Me.TextCSVFile.SelectionLength > 0 Then
				Me.ComCSVFile.Focus()
				Exit Sub
			End If
			
		End If
		
		' 0 makes FormClosing take the branch that switches to mode 2 and marks an update.
		modeFLG = 0
		Call sMakeKantan()
		
		Me.Close()
	End Sub
	
	Private Sub frmMeisyoAdd_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' The base size 474 x 178 is divided by the font ratio; a ratio of 1.0 keeps it as is.
		Me.Height = CInt(178 / GSngSysFntHRatio)
		
		Me.Width = CInt(474 / GSngSysFntHRatio)
		
		gintDAME = 1
		
		AtodeFLG = 0
		
		' FORMを表示させる時は必ずフォームロード時に
		gintModeBAK = gintModeFLG
		
		
		' The main window stays disabled while this dialog is open; FormClosing enables it again.
		mdi2020.Instance.Enabled = False
		
		frmAutoReport.Instance.Hide()
		
		modeFLG = 1
	End Sub
	
	Private Sub frmMeisyoAdd_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
		Dim strPas As String
		Dim x As Integer
		
		' Errors are skipped so that the later steps that restore the main window still run.
		On Error Resume Next
		
		Select Case modeFLG
			Case 2, 7 'メインメニューへの復帰 ? と様子
				gintModeFLG = gintModeBAK
				
				MainAndSub.subMenuSET()
				
				mdi2020.Instance.Enabled = True
				gintDAME = 0
				
				
				frmAutoReport.Instance.Show()
				frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
				
				
			' After an import the global mode becomes 2 and gintUpdateFlg is raised.
			Case 0, 6 '表示ＯＫに変わる
				x = gintJyugyo + gintSJyugyo
				gintModeFLG = 2
				MainAndSub.subMenuSET()
				gintUpdateFlg = 1
		End Select
		' Runs for every modeFLG, including 1 when the window is closed without Next or Back.
		gintDAME = 0
		mdi2020.Instance.Enabled = True
		Call sfrmPaintALL()
		
		frmAutoReport.Instance.Enabled = True
		frmAutoReport.Instance.Show()
		frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
		
	End Sub
	
	
	Private Sub TextCSVFile_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextCSVFile.Leave
		
		' Checks only with the text-file option on and focus moving to Next; leaving for other
		' controls is not checked.
		If Me._OptClass_2.Checked = True And Me.ActiveControl.Name = "_ComTUGI_0" Then
			
			If basCommon.FileExists(Me.TextCSVFile.Text) = False Then
				MsgBox("指定されたテキストデータファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", 0, "ファイルのエラー")
				Text_Sel(Me.TextCSVFile)
			End If
			
		End If
	End Sub
	Private Sub TextJikanFile_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextJikanFile.Leave
		If Me._OptClass_1.Checked = True And Me.ActiveControl.Name = "_ComTUGI_0" Then
			
			If basCommon.FileExists(Me.TextJikanFile.Text) = False Then
				MsgBox("指定された時間割データファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", 0, "ファイルのエラー")
				Text_Sel(Me.TextJikanFile)
			End If
			
		End If
		
		' Lets pending window messages run before control goes back to the caller.
		Application.DoEvents()
	End Sub
End Class

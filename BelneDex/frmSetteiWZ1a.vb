' Runs one wizard step that imports four name lists (classes, lessons, teachers and rooms) from
' text files into the shared Define arrays and gives each entry a display color. Index 0 is class,
' 1 is lesson, 2 is teacher and 3 is room across the TextCSVFile, ComCSVFile and check-box
' handlers. Load disables the main window and fills in stored file paths, and Shown syncs which
' controls are enabled. Next validates each ticked path and Back skips the import. Both then close
' the form, and FormClosing decides from modeFLG whether to run sMakeKantan, recolor and offer the
' next wizard step before re-enabling the main window.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class frmSetteiWZ1a
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Close mode: 1 while the form is open (so closing asks first), 0 after Next and 2 after Back.
	''' FormClosing then overwrites it with MsgBox results (6 Yes, 7 No, 2 Cancel) and branches on
	''' those numbers.
	''' </summary>
	Dim modeFLG As Integer
	''' <summary>
	''' Set to 1 in FormClosing when any of the four lists is empty; the offer to continue to lesson
	''' setup is then replaced by an informational message.
	''' </summary>
	Dim AtodeFLG As Integer
	
	
	''' <summary>
	''' Each holds its check box's CheckState as an integer (0 unticked, 1 ticked), written by the
	''' CheckStateChanged handlers; sMakeKantan loads a list only where the value is 1.
	''' </summary>
	Dim pintClassSEL As Integer
	Dim pintRoomSEL As Integer
	Dim pintLessonSEL As Integer
	Dim pintTeachSEL As Integer
	
	Private Shared _instance As frmSetteiWZ1a
	
	''' <summary>
	''' Creates a new form when none exists or the previous one has been disposed, so callers always
	''' get a usable instance.
	''' </summary>
	Public Shared ReadOnly Property Instance() As frmSetteiWZ1a
		Get
			If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmSetteiWZ1a()
			Return _instance
		End Get
	End Property
	
	''' <summary>
	''' For each ticked list, resets its count, reads its file and recolors it. With chkRoomOP1
	''' ticked, the room count is reset before the class load (which receives the option) and left
	''' as is for the room load; without it, the room count is reset only before the room load.
	''' </summary>
	Private Sub sMakeKantan()
		
		If pintClassSEL = 1 Then
			Define.gintClass = 0
			If chkRoomOP1.CheckState = System.Windows.Forms.CheckState.Checked Then Define.gintRoom = 0
			fileinout.subClassGet(TextCSVFile(0).Text, chkRoomOP1.CheckState)
			subColCRset()
		End If
		
		If pintRoomSEL = 1 Then
			If chkRoomOP1.CheckState <> System.Windows.Forms.CheckState.Checked Then Define.gintRoom = 0
			fileinout.subRoomGet(TextCSVFile(3).Text)
			subColCRset()
		End If
		
		If pintLessonSEL = 1 Then
			Define.gintLesson = 0
			fileinout.subKamGet(TextCSVFile(1).Text)
			subColLset()
		End If
		
		If pintTeachSEL = 1 Then
			Define.gintTeach = 0
			fileinout.subTeachGet(TextCSVFile(2).Text)
			subColTset()
		End If
		
		' Homeroom teachers are assigned per class, 1 to gintClass, only once both classes and
		' teachers exist.
		If Define.gintClass > 0 And Define.gintTeach > 0 Then 'gintRoom確認外した
			Dim i As Integer
			For i = 1 To Define.gintClass
				MainAndSub.sTanninSet(i)
			Next 
		End If
		
	End Sub
	
	
	''' <summary>
	''' Colors classes, then rooms, in two passes each. The first pass matches the trimmed strZoku1
	''' against gstrNEN(1..19) and takes the paired glngNENColor. The second pass gives entries
	''' still at 0 a glngColorTBL color, advancing the index whenever the first character of the
	''' name changes and wrapping after 32. Unmatched "1A", "1B", "2A" get indexes 1, 1, 2.
	''' </summary>
	Private Sub subColCRset()
		Dim i As Integer
		Dim ro As Integer
		Dim myStr As String
		For i = 1 To Define.gintClass
			Define.Class_Renamed(i).lngColor = 0
			If Trim(Define.Class_Renamed(i).strZoku1) <> "" Then
				For ro = 1 To 19
					If Trim(Define.Class_Renamed(i).strZoku1) = Define.gstrNEN(ro) Then
						Define.Class_Renamed(i).lngColor = Define.glngNENColor(ro)
						Exit For
					End If
				Next 
			End If
		Next 
		
		' Empty myStr makes the first uncolored entry start a group, and ro at 0 makes that group
		' use table entry 1.
		myStr = ""
		ro = 0
		For i = 1 To Define.gintClass
			If Define.Class_Renamed(i).lngColor = 0 Then
				If myStr <> VB.Left(Define.Class_Renamed(i).strName, 1) Then
					myStr = VB.Left(Define.Class_Renamed(i).strName, 1)
					ro = ro + 1
					If ro > 32 Then ro = 1
				End If
				Define.Class_Renamed(i).lngColor = Define.glngColorTBL(ro)
			End If
		Next 
		
		For i = 1 To Define.gintRoom
			Define.Room(i).lngColor = 0
			If Trim(Define.Room(i).strZoku1) <> "" Then
				For ro = 1 To 19
					
					If Trim(Define.Room(i).strZoku1) = Define.gstrNEN(ro) Then
						Define.Room(i).lngColor = Define.glngNENColor(ro)
						Exit For
					End If
				Next 
			End If
		Next 
		
		' The group counter restarts, so room colors are numbered independently of class colors.
		myStr = ""
		ro = 0
		For i = 1 To Define.gintRoom
			If Define.Room(i).lngColor = 0 Then
				If myStr <> VB.Left(Define.Room(i).strName, 1) Then
					myStr = VB.Left(Define.Room(i).strName, 1)
					ro = ro + 1
					If ro > 32 Then ro = 1
				End If
				Define.Room(i).lngColor = Define.glngColorTBL(ro)
			End If
		Next 
		
	End Sub
	
	''' <summary>
	''' Colors lessons by strZoku2 first. gstrColor(0..32) records the distinct values seen, and
	''' each new value takes the next slot colMax and color glngColorTBL(colMax). Slot 0 stays blank
	''' and is never matched, because only nonblank values reach the search. Once colMax reaches 32,
	''' every further new value overwrites slot 32. Values "A", "B", "A" get slots 1, 2, 1.
	''' </summary>
	Private Sub subColLset()
		Dim i As Integer
		Dim ro As Integer
		Dim myStr As String
		Dim colMax As Integer
		colMax = 0
		For ro = 0 To 32
			Define.gstrColor(ro) = ""
		Next 
		For i = 1 To Define.gintLesson
			Define.Lesson(i).lngColor = 0
			If Trim(Define.Lesson(i).strZoku2) <> "" Then '属２がなければ色は着けない。
				For ro = 0 To colMax
					If Trim(Define.Lesson(i).strZoku2) = Define.gstrColor(ro) Then
						Define.Lesson(i).lngColor = Define.glngColorTBL(ro)
						Exit For
					End If
				Next 
				If Define.Lesson(i).lngColor = 0 Then
					If colMax < 32 Then colMax = colMax + 1
					Define.gstrColor(colMax) = Trim(Define.Lesson(i).strZoku2)
					Define.Lesson(i).lngColor = Define.glngColorTBL(colMax)
				End If
			End If
		Next 
		
		' Lessons without strZoku2 continue from colMax, so their first-letter groups take colors
		' after the attribute colors: with colMax 3, the first group uses entry 4, and 33 wraps to
		' 1.
		myStr = ""
		ro = colMax
		For i = 1 To Define.gintLesson
			If Define.Lesson(i).lngColor = 0 Then
				If myStr <> VB.Left(Define.Lesson(i).strName, 1) Then
					myStr = VB.Left(Define.Lesson(i).strName, 1)
					ro = ro + 1
					If ro > 32 Then ro = 1
				End If
				Define.Lesson(i).lngColor = Define.glngColorTBL(ro)
			End If
		Next 
	End Sub
	
	''' <summary>
	''' Same scheme as subColLset for teachers. gstrColor is shared, so it is cleared again and the
	''' teacher values replace the lesson ones.
	''' </summary>
	Private Sub subColTset()
		Dim i As Integer
		Dim ro As Integer
		Dim myStr As String
		Dim colMax As Integer
		colMax = 0
		For ro = 0 To 32
			Define.gstrColor(ro) = ""
		Next 
		For i = 1 To Define.gintTeach
			Define.Teach(i).lngColor = 0
			If Trim(Define.Teach(i).strZoku2) <> "" Then '属２がなければ色は着けない。
				For ro = 0 To colMax
					If Trim(Define.Teach(i).strZoku2) = Define.gstrColor(ro) Then
						Define.Teach(i).lngColor = Define.glngColorTBL(ro)
						Exit For
					End If
				Next 
				If Define.Teach(i).lngColor = 0 Then
					If colMax < 32 Then colMax = colMax + 1
					Define.gstrColor(colMax) = Trim(Define.Teach(i).strZoku2)
					Define.Teach(i).lngColor = Define.glngColorTBL(colMax)
				End If
			End If
		Next 
		
		myStr = ""
		ro = colMax
		For i = 1 To Define.gintTeach
			If Define.Teach(i).lngColor = 0 Then
				If myStr <> VB.Left(Define.Teach(i).strName, 1) Then
					myStr = VB.Left(Define.Teach(i).strName, 1)
					ro = ro + 1
					If ro > 32 Then ro = 1
				End If
				Define.Teach(i).lngColor = Define.glngColorTBL(ro)
			End If
		Next 
		
		
	End Sub
	
	Private Sub Check1_Click()
	End Sub
	
	''' <summary>
	''' Each check handler stores the state and enables that list's path box and browse button only
	''' while ticked.
	''' </summary>
	Private Sub ChkLesson_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkLesson.CheckStateChanged
		pintLessonSEL = ChkLesson.CheckState
		TextCSVFile(1).Enabled = False '20111208 仕様変更（簡単設定にてすでに登録されている場合のファイル名表示）
		ComCSVFile(1).Enabled = False
		If ChkLesson.CheckState = System.Windows.Forms.CheckState.Checked Then
			TextCSVFile(1).Enabled = True
			ComCSVFile(1).Enabled = True
		End If
	End Sub
	
	''' <summary>
	''' chkRoomOP1 is enabled only when both the class and room boxes are ticked; ChkRoom's handler
	''' applies the same rule.
	''' </summary>
	Private Sub ChkClass_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkClass.CheckStateChanged
		pintClassSEL = ChkClass.CheckState
		TextCSVFile(0).Enabled = False '20111208 仕様変更（簡単設定にてすでに登録されている場合のファイル名表示）
		ComCSVFile(0).Enabled = False
		chkRoomOP1.Enabled = False
		If ChkClass.CheckState = System.Windows.Forms.CheckState.Checked Then
			TextCSVFile(0).Enabled = True
			ComCSVFile(0).Enabled = True
			If ChkRoom.CheckState = System.Windows.Forms.CheckState.Checked Then
				chkRoomOP1.Enabled = True
			End If
		End If
	End Sub
	
	Private Sub ChkRoom_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkRoom.CheckStateChanged
		pintRoomSEL = ChkRoom.CheckState
		TextCSVFile(3).Enabled = False '20111208 仕様変更（簡単設定にてすでに登録されている場合のファイル名表示）
		ComCSVFile(3).Enabled = False
		chkRoomOP1.Enabled = False
		If ChkRoom.CheckState = System.Windows.Forms.CheckState.Checked Then
			TextCSVFile(3).Enabled = True
			ComCSVFile(3).Enabled = True
			If ChkClass.CheckState = System.Windows.Forms.CheckState.Checked Then
				chkRoomOP1.Enabled = True
			End If
		End If
	End Sub
	
	Private Sub ChkTeach_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkTeach.CheckStateChanged
		pintTeachSEL = ChkTeach.CheckState
		TextCSVFile(2).Enabled = False '20111208 仕様変更（簡単設定にてすでに登録されている場合のファイル名表示）
		ComCSVFile(2).Enabled = False
		If ChkTeach.CheckState = System.Windows.Forms.CheckState.Checked Then
			TextCSVFile(2).Enabled = True
			ComCSVFile(2).Enabled = True
		End If
	End Sub
	
	''' <summary>
	''' The button's Tag selects the list. The room path is fetched with selector 9 and the others
	''' with 8, and an empty return leaves the current text unchanged.
	''' </summary>
	Private Sub ComCSVFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ComCSVFile_0.Click, _ComCSVFile_1.Click, _ComCSVFile_2.Click, _ComCSVFile_3.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		
		Dim myFilename As String
		If Index = 3 Then
			myFilename = MainAndSub.fstrGetPathName(9, TextCSVFile(Index).Text)
		Else
			myFilename = MainAndSub.fstrGetPathName(8, TextCSVFile(Index).Text)
		End If
		If myFilename <> "" Then
			TextCSVFile(Index).Text = myFilename
		End If
		
	End Sub
	
	''' <summary>
	''' modeFLG 2 makes FormClosing skip the apply prompt and restore the previous mode without
	''' importing.
	''' </summary>
	Private Sub ComMae_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ComMae_0.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		
		If Index <> 0 Then Exit Sub
		modeFLG = 2
		Me.Close()
		
	End Sub
	
	''' <summary>
	''' Checks the ticked lists in the order class, lesson, teacher, room. An empty path shows a
	''' message and focuses its browse button. Otherwise the Leave validation runs directly; because
	''' it clears the selection first, a nonzero SelectionLength afterwards means it flagged the
	''' path through Text_Sel.
	''' </summary>
	Private Sub ComTUGI_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ComTUGI_2.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		
		If ChkClass.CheckState = System.Windows.Forms.CheckState.Checked Then
			If TextCSVFile(0).Text = "" Then
				MsgBox("読み込むテキストファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
				Me.ComCSVFile(0).Focus()
				Exit Sub
			End If
			
			TextCSVFile_Leave(TextCSVFile(0), New System.EventArgs())
			If TextCSVFile(0).SelectionLength > 0 Then
				ComCSVFile(0).Focus()
				Exit Sub
			End If
		End If
		If ChkLesson.CheckState = System.Windows.Forms.CheckState.Checked Then
			If TextCSVFile(1).Text = "" Then
				MsgBox("読み込むテキストファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
				Me.ComCSVFile(1).Focus()
				Exit Sub
			End If
			TextCSVFile_Leave(TextCSVFile(1), New System.EventArgs())
			If TextCSVFile(1).SelectionLength > 0 Then
				ComCSVFile(1).Focus()
				Exit Sub
			End If
		End If
		If ChkTeach.CheckState = System.Windows.Forms.CheckState.Checked Then
			If TextCSVFile(2).Text = "" Then
				MsgBox("読み込むテキストファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
				Me.ComCSVFile(2).Focus()
				Exit Sub
			End If
			TextCSVFile_Leave(TextCSVFile(Index), New System.EventArgs())
			If TextCSVFile(2).SelectionLength > 0 Then
				ComCSVFile(2).Focus()
				Exit Sub
			End If
		End If
		If ChkRoom.CheckState = System.Windows.Forms.CheckState.Checked Then
			If TextCSVFile(3).Text = "" Then
				MsgBox("読み込むテキストファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
				Me.ComCSVFile(3).Focus()
				Exit Sub
			End If
			TextCSVFile_Leave(TextCSVFile(3), New System.EventArgs())
			If TextCSVFile(3).SelectionLength > 0 Then
				ComCSVFile(3).Focus()
				Exit Sub
			End If
		End If
		
		' Every ticked path passed, so modeFLG 0 makes FormClosing import without asking.
		modeFLG = 0
		Me.Close()
	End Sub
	
	Private Sub frmSetteiWZ1a_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Control arrays are rebuilt from the designer controls; ComTUGI keeps Nothing at 0 and 1
		' so its only button sits at index 2.
		ComCSVFile = New System.Windows.Forms.Button() {_ComCSVFile_0, _ComCSVFile_1, _ComCSVFile_2, _ComCSVFile_3}
		ComMae = New System.Windows.Forms.Button() {_ComMae_0}
		ComTUGI = New System.Windows.Forms.Button() {Nothing, Nothing, _ComTUGI_2}
		TextCSVFile = New BelneDex.REMOVEcrlfTextBox() {_TextCSVFile_0, _TextCSVFile_1, _TextCSVFile_2, _TextCSVFile_3}
		
		' Size is scaled by the system font ratio, and the Resize handler reapplies it so the size
		' stays fixed.
		Me.Height = CInt(280.0 / Define.GSngSysFntHRatio)
		Me.Width = CInt(413.3333333333333 / Define.GSngSysFntHRatio)
		' gintDAME stays 1 while this wizard is open and is set back to 0 on every path that lets
		' the form close.
		Define.gintDAME = 1
		AtodeFLG = 0
		' The current mode is saved so Back or No can restore it in FormClosing.
		Define.gintModeBAK = Define.gintModeFLG
		Me.CenterToParent()
		
		mdi2020.Instance.Enabled = False
		
		Call frmAutoReport.Instance.Hide()
		Me.modeFLG = 1
		' Warns when lessons are already registered, because new names can break them.
		If Define.gintJyugyo > 0 Or Define.gintSJyugyo > 0 Then
				Call MsgBox("授業の登録後に名称の簡単設定を行うと、授業設定も影響を受け、エラー原因となる場合があります。" & vbCr & vbCr & "名称の簡単設定を行った後は、必ず授業の再設定を行ってください。", MsgBoxStyle.Exclamation, "警告：すでに授業が登録されています")
		End If
		FClass.Enabled = True
		FClass.Visible = True
		FClass.Top = 0
		FClass.Left = 0
		
		' All path controls start disabled; Shown re-enables the ticked ones through the check
		' handlers.
		ComCSVFile(0).Enabled = False
		ComCSVFile(1).Enabled = False
		ComCSVFile(2).Enabled = False
		ComCSVFile(3).Enabled = False
		TextCSVFile(0).Enabled = False
		TextCSVFile(1).Enabled = False
		TextCSVFile(2).Enabled = False
		TextCSVFile(3).Enabled = False
		
		fileinout.subGakujjiniGet() '初期設定してから呼ぶ必要あり
		' Each stored path whose file still exists ticks its box and fills its path text.
		If fileinout.gstrClassFile <> "" Then
			If System.IO.File.Exists(fileinout.gstrClassFile) = True Then 'クラス
				ChkClass.CheckState = System.Windows.Forms.CheckState.Checked
				TextCSVFile(0).Text = fileinout.gstrClassFile
			End If
		End If
		If fileinout.gstrRoomFile <> "" Then
			If System.IO.File.Exists(fileinout.gstrRoomFile) = True Then
				ChkRoom.CheckState = System.Windows.Forms.CheckState.Checked
				TextCSVFile(3).Text = fileinout.gstrRoomFile
			End If
		End If
		If fileinout.gstrLessonFile <> "" Then
			If System.IO.File.Exists(fileinout.gstrLessonFile) = True Then
				ChkLesson.CheckState = System.Windows.Forms.CheckState.Checked
				TextCSVFile(1).Text = fileinout.gstrLessonFile
			End If
		End If
		If fileinout.gstrTeachFile <> "" Then
			If System.IO.File.Exists(fileinout.gstrTeachFile) = True Then
				ChkTeach.CheckState = System.Windows.Forms.CheckState.Checked
				TextCSVFile(2).Text = fileinout.gstrTeachFile
			End If
		End If
		
		' The guide text is shown only the first time, and the flag keeps it from repeating.
		If Define.MESfrmSetteiWZ1a = 0 Then
			Define.gstrGuideMES(1) = "授業を構成する四つの要素、「クラス・教室・科目・先生」を登録します。" & vbCr & vbCr & "エクセルで作成したテキストファイルから読み込みます。" & vbCr & vbCr & "エクセルから出力したファイルが必要です。"
			Define.gintGuideFLG = 1
			frmAutoReport.Instance.Visible = True
			Define.gintGuideNum = 0
			Define.MESfrmSetteiWZ1a = 1
		End If
		
	End Sub
	
	Private Sub frmSetteiWZ1a_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		Me.Height = CInt(280.0 / Define.GSngSysFntHRatio)
		Me.Width = CInt(413.3333333333333 / Define.GSngSysFntHRatio)
	End Sub
	
	Private Sub frmSetteiWZ1a_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim KSU As Integer
		Dim gintj As Integer
		
		' Only a close without Back or Next asks; Yes gives 6 (import) and No gives 7 (discard).
		If Me.modeFLG = 1 Then
			Me.modeFLG = MsgBox("簡単設定の内容を有効にして終了しますか", MsgBoxStyle.YesNoCancel, "簡単設定の終了")
			' Cancel keeps the dialog open, and modeFLG 1 so that the next close asks again. The
			' Cancel button's own 2 never gets here, because it skips this prompt.
			If Me.modeFLG = 2 Then
				eventArgs.Cancel = True
				Me.modeFLG = 1
				Exit Sub
			End If
		End If
		
		' Hidden before the import, which can take a while.
		Me.Visible = False
		
		Select Case Me.modeFLG
			' Back or No: the saved mode is restored and the main window re-enabled without
			' touching any data.
			Case 2, 7
				Define.gintModeFLG = Define.gintModeBAK
				Call MainAndSub.subMenuSET()
				mdi2020.Instance.Enabled = True
				Define.gintDAME = 0
				Call frmAutoReport.Instance.Show()
				Call frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
				Exit Sub
			Case 0, 6
				' gintItteFLG is zeroed only for sItteCLEAR and then restored, so the clear runs
				' with the flag off while the flag's value survives.
				gintj = ItteModosi.gintItteFLG
				ItteModosi.gintItteFLG = 0
				Call ItteModosi.sItteCLEAR()
				ItteModosi.gintItteFLG = gintj
				
				Call sMakeKantan()
				' KSU records the registered lesson count after the import; it later decides
				' whether to ask about deleting those lessons.
				KSU = Define.gintJyugyo + Define.gintSJyugyo
				Call AIgogo.sJSLHRsetALL()
				System.Windows.Forms.Application.DoEvents()
				
				Define.gintModeFLG = 2
				Call MainAndSub.subMenuSET()
				Define.gintUpdateFlg = 1
		End Select
		
		' Any list still empty means the lesson setup step is not offered.
		If Define.gintClass = 0 Or Define.gintRoom = 0 Or Define.gintLesson = 0 Or Define.gintTeach = 0 Then AtodeFLG = 1
		If Me.modeFLG = 0 Or Me.modeFLG = 6 Then
			If AtodeFLG = 0 Then
				' modeFLG is reused for this Yes/No answer: 6 opens the next wizard and 7 falls to
				' the branch that re-enables the main window.
				Me.modeFLG = MsgBox("引き続き、授業の簡単設定をおこないますか？", MsgBoxStyle.YesNo, "問い合わせ")
			Else
				MsgBox("設定を終わったあとで、授業の簡単設定を行うと、学年単位に授業を一括登録できます。", MsgBoxStyle.OkOnly, "簡単設定")
				Me.modeFLG = 0
			End If
			If Me.modeFLG = 6 Then
				Define.gintDAME = 0
				mdi2020.Instance.Enabled = True
				JKantan.KYomuFlg = 0
				If Define.gintJyugyo > 0 Or Define.gintSJyugyo > 0 Then
					' The wizard opened depends on whether lessons are already registered.
					Call frmSetteiWZ2a.Instance.ShowDialog(mdi2020.Instance) '基本設定２
				Else
					Call frmSetteiWZ2.Instance.ShowDialog(mdi2020.Instance)
				End If
			Else
				
				' Yes clears both lesson counts before rebuilding; No runs sJSCheck against the
				' new names before rebuilding.
				If KSU > 0 Then
					Select Case MsgBox("現在登録されている授業を削除しますか", MsgBoxStyle.YesNo, "確認")
						Case MsgBoxResult.Yes
							Define.gintJyugyo = 0
							Define.gintSJyugyo = 0
							Call AIgogo.sJSLHRsetALL()
							Call MainAndSub.sJSSETALL(False)
						Case MsgBoxResult.No
							Call JKantan.sJSCheck()
							Call MainAndSub.sJSSETALL(False)
					End Select
				End If
				Define.gintDAME = 0
				mdi2020.Instance.Enabled = True
				Call frmAutoReport.Instance.Show()
				Call frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
			End If
			
			
		Else
			Define.gintDAME = 0
			mdi2020.Instance.Enabled = True
			Call frmAutoReport.Instance.Show()
			Call frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
		End If
		System.Windows.Forms.Application.DoEvents()
		
	End Sub
	
	''' <summary>
	''' Validates a path only when its list is ticked and focus has moved to the Next button
	''' (ActiveControl name matching "_ComTUGI_*"). Leaving for a browse button or another box never
	''' shows the missing-file message. A failed basCommon.FileExists check shows the message and
	''' calls Text_Sel on the box.
	''' </summary>
	Private Sub TextCSVFile_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TextCSVFile_0.Leave, _TextCSVFile_1.Leave, _TextCSVFile_2.Leave, _TextCSVFile_3.Leave
		Dim Index As Integer = CInt(eventSender.Tag)
		' A selection left by the focus (a box entered selects its text) is not the error signal.
		TextCSVFile(Index).SelectionLength = 0
		
		Select Case Index
			Case 0
				If ChkClass.CheckState = System.Windows.Forms.CheckState.Checked And Me.ActiveControl.Name Like "_ComTUGI_*" Then
					If Not basCommon.FileExists(TextCSVFile(Index).Text) Then
						MsgBox("指定されたテキストデータファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイルのエラー")
						MainAndSub.Text_Sel(TextCSVFile(Index))
					End If
				End If
			Case 1
				If ChkLesson.CheckState = System.Windows.Forms.CheckState.Checked And Me.ActiveControl.Name Like "_ComTUGI_*" Then
					If Not basCommon.FileExists(TextCSVFile(Index).Text) Then
						MsgBox("指定されたテキストデータファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイルのエラー")
						MainAndSub.Text_Sel(TextCSVFile(Index))
					End If
				End If
			Case 2
				If ChkTeach.CheckState = System.Windows.Forms.CheckState.Checked And Me.ActiveControl.Name Like "_ComTUGI_*" Then
					If Not basCommon.FileExists(TextCSVFile(Index).Text) Then
						MsgBox("指定されたテキストデータファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイルのエラー")
						MainAndSub.Text_Sel(TextCSVFile(Index))
					End If
				End If
			Case 3
				If ChkRoom.CheckState = System.Windows.Forms.CheckState.Checked And Me.ActiveControl.Name Like "_ComTUGI_*" Then
					If Not basCommon.FileExists(TextCSVFile(Index).Text) Then
						MsgBox("指定されたテキストデータファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイルのエラー")
						MainAndSub.Text_Sel(TextCSVFile(Index))
					End If
				End If
		End Select
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	''' <summary>
	''' CheckStateChanged fires only on a change, so boxes left unticked during Load never ran their
	''' handler; calling all four handlers here makes the enabled controls and the selection fields
	''' match the current ticks.
	''' </summary>
	Private Sub frmSetteiWZ1a_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
		'20111208 仕様変更（簡単設定にてすでに登録されている場合のファイル名表示）
		ChkClass_CheckStateChanged(ChkClass, New System.EventArgs())
		ChkRoom_CheckStateChanged(ChkRoom, New System.EventArgs())
		ChkLesson_CheckStateChanged(ChkLesson, New System.EventArgs())
		ChkTeach_CheckStateChanged(ChkTeach, New System.EventArgs())
	End Sub
End Class

' Lets the user choose which classes take part in one selection, joint, split, meeting or event
' lesson, the entry Sentaku(gintSNameSS), and sets their order. Load builds one check box and one
' order box per class, hands paging to DialogDesign with frmSClassSELchkbox as its layout
' callback, and in meeting mode first finds or appends a meeting class and room. Checking,
' unchecking and typing into an order box keep the order numbers dense from 1 to intTjunMax
' through gintSenClassR and gintSenClassD. On close, closetype decides the outcome: the edit is
' rolled back, the close is refused once, or the ordered class list is written into the Sentaku
' entry, split into several entries for some lesson kinds, before frmSJyugyo is redrawn.
Option Strict Off
Option Explicit On
Partial Public Class frmSClassSEL
	Inherits System.Windows.Forms.Form
	' クラス設定
	Private closetype As Integer = 2
	Private WidthMax As Integer
	''' <summary>
	''' PageNow is the 1-based page of check boxes on show; class i belongs to page Int((i - 1) /
	''' PagePer) + 1, and both the layout callback and the page button test against it.
	''' </summary>
	Private PageNow As Integer
	Private PageLow As Integer
	Private PageMax As Integer
	''' <summary>
	''' Number of classes on one page; the layout callback also uses it to restart the row and
	''' column grid on each page.
	''' </summary>
	Private PagePer As Integer
	Private teaRes As Integer
	''' <summary>
	''' Highest order number handed out. Because adding appends and removing closes the gap, it also
	''' equals the number of numbered classes.
	''' </summary>
	Private intTjunMax As Integer 'TのMAX

	''' <summary>
	''' Indexes of the meeting class and meeting room that Load finds or creates in meeting mode;
	''' they stay 0 in the other modes.
	''' </summary>
	Private kaigiCC As Integer
	Private kaigiRR As Integer
    ''' <summary>
    ''' Both arrays are indexed by class number 1..gintClass. Index 0 holds the designer's template
    ''' controls, whose width and height the layout callback copies.
    ''' </summary>
    Public chkSenPrn3() As System.Windows.Forms.CheckBox
    Public txtSenPrin() As REMOVEcrlfTextBox

    Private Shared _instance As frmSClassSEL
    ''' <summary>
    ''' Hands out one live form and creates a new one once the previous one is disposed, so a closed
    ''' form is never shown again.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmSClassSEL
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmSClassSEL
            End If
            Return _instance
        End Get
    End Property
	''' <summary>
	''' Moves class iTD from its stored order number to the number typed in its box and shifts the
	''' numbered classes in between by one, so every number stays unique. Moving earlier, classes at
	''' [new, old) go up one: with classes at 1..5, moving 4 to 2 turns 2 into 3 and 3 into 4.
	''' Moving later, classes at (old, new] go down one: moving 2 to 4 turns 3 into 2 and 4 into 3.
	''' An unchanged value does nothing. The caller clamps the typed value to 1..intTjunMax first.
	''' </summary>
	Private Sub gintSenClassR(ByVal iTD As Integer)
		Dim i As Integer
		Dim SJun As Integer
		Dim EJun As Integer
		
		If prin.gintSenClass(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
			'前へずらす
			'1,2,3,6,5,4
			SJun = CInt(Val(txtSenPrin(iTD).Text))
			EJun = prin.gintSenClass(iTD).iJUN
            For i = 1 To Define.gintClass
                If prin.gintSenClass(i).FLG = 1 Then
                    ' The moved class itself holds EJun, so the strict < test leaves it out of the
                    ' shift.
                    If prin.gintSenClass(i).iJUN >= SJun And prin.gintSenClass(i).iJUN < EJun Then
                        prin.gintSenClass(i).iJUN = prin.gintSenClass(i).iJUN + 1
                        txtSenPrin(i).Text = CStr(prin.gintSenClass(i).iJUN)
                    End If
                End If
            Next 
			prin.gintSenClass(iTD).iJUN = SJun
        ElseIf prin.gintSenClass(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then 
			'後ろへずらす
			'1,2,3,6,5,4
            SJun = prin.gintSenClass(iTD).iJUN
            EJun = CInt(Val(txtSenPrin(iTD).Text))
            For i = 1 To Define.gintClass
                If prin.gintSenClass(i).FLG = 1 Then
                    ' The moved class itself holds SJun, so the strict > test leaves it out of the
                    ' shift.
                    If prin.gintSenClass(i).iJUN > SJun And prin.gintSenClass(i).iJUN <= EJun Then
                        prin.gintSenClass(i).iJUN = prin.gintSenClass(i).iJUN - 1
                        txtSenPrin(i).Text = CStr(prin.gintSenClass(i).iJUN)
                    End If
                End If
            Next 
			prin.gintSenClass(iTD).iJUN = EJun
		End If
	End Sub
	''' <summary>
	''' Takes class iTD out of the order and closes the gap. Every class numbered at or above the
	''' removed number moves down one, and intTjunMax is recomputed as the largest number left. With
	''' four classes at 1..4, unchecking the one at 2 turns 3 and 4 into 2 and 3, and intTjunMax
	''' becomes 3.
	''' </summary>
	Private Sub gintSenClassD(ByVal iTD As Integer)
		Dim i As Integer
		Dim wWK As Integer
		'番号消える
		wWK = prin.gintSenClass(iTD).iJUN
		' Cleared before the loop, so the removed class, now 0 and below wWK, is not decremented
		' with the rest.
		prin.gintSenClass(iTD).iJUN = 0
		prin.gintSenClass(iTD).FLG = 0
		txtSenPrin(iTD).Text = ""
		intTjunMax = 0
        For i = 1 To Define.gintClass
            If wWK <= prin.gintSenClass(i).iJUN Then
                prin.gintSenClass(i).iJUN = prin.gintSenClass(i).iJUN - 1
                txtSenPrin(i).Text = CStr(prin.gintSenClass(i).iJUN)
            End If
            If intTjunMax < prin.gintSenClass(i).iJUN Then intTjunMax = prin.gintSenClass(i).iJUN
        Next
	End Sub
	''' <summary>
	''' Builds the LblTeach text from the teacher, lesson and room working lists. Element 0 of each
	''' list holds its count in iNum. Teachers and lessons are paired by position, and C moves one
	''' lesson forward per teacher but stops at the last lesson. The last teacher takes every lesson
	''' from its own position onward. With two teachers and three lessons the text is
	''' T1(L1:R1)、T2(L2:R2、L3:R2).
	''' </summary>
	Private Sub lblPaint()
		Dim i As Integer
        Dim C As Integer = 1
        Dim LblSpase As String
		LblTeach.Text = " "
		LblSpase = ""
        ' The lesson and room lists may not exist yet. They are allocated here so the loop can
        ' read their counts from element 0.
        If prin.WKintPrnOptLesson Is Nothing Then ReDim Preserve prin.WKintPrnOptLesson(Define.gintLesson)
        If prin.WKintPrnOptRoom Is Nothing Then ReDim Preserve prin.WKintPrnOptRoom(Define.gintRoom)
        For i = 1 To prin.WKintPrnOptTeach(0).iNum
            ' A room name is taken only while i is within the room count; past it, LblSpase keeps
            ' the previous teacher's room text.
            If i <= prin.WKintPrnOptRoom(0).iNum Then
                LblSpase = ":" & Trim(Define.Room(prin.WKintPrnOptRoom(i).iNum).strName)
            End If
            If Not i = prin.WKintPrnOptTeach(0).iNum Then
                LblTeach.Text = LblTeach.Text & Trim(Define.Teach(prin.WKintPrnOptTeach(i).iNum).strName) & "(" & Trim(Define.Lesson(prin.WKintPrnOptLesson(C).iNum).strName) & LblSpase & ")"
                LblTeach.Text = LblTeach.Text & "、"
            Else
                If C < prin.WKintPrnOptLesson(0).iNum Then
                    LblTeach.Text = LblTeach.Text & Trim(Define.Teach(prin.WKintPrnOptTeach(i).iNum).strName) & "("
                    For C = i To prin.WKintPrnOptLesson(0).iNum
                        LblTeach.Text = LblTeach.Text & Trim(Define.Lesson(prin.WKintPrnOptLesson(C).iNum).strName)
                        If C < prin.WKintPrnOptLesson(0).iNum Then
                            LblTeach.Text = LblTeach.Text & LblSpase & "、"
                        End If
                    Next 
                    LblTeach.Text = LblTeach.Text & LblSpase & ")"
                Else
                    LblTeach.Text = LblTeach.Text & Trim(Define.Teach(prin.WKintPrnOptTeach(i).iNum).strName) & "(" & Trim(Define.Lesson(prin.WKintPrnOptLesson(C).iNum).strName) & LblSpase & ")"
                End If
            End If
            If C < prin.WKintPrnOptLesson(0).iNum Then
                C = C + 1
            End If
        Next i
    End Sub
	Private Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		
		
		' Attached to every class box by frmSClassSELchkbox, and Tag carries the class index. The
		' template at index 0 is ignored. Checking keeps an order number the class already has, or
		' else appends it as intTjunMax + 1. Unchecking removes it through gintSenClassD.
		Dim index As Integer = CInt(eventSender.Tag)
		On Error Resume Next
		If index > 0 Then
			If chkSenPrn3(index).CheckState = System.Windows.Forms.CheckState.Checked Then
				prin.gintSenClass(index).FLG = 1
				If prin.gintSenClass(index).iJUN > 0 Then
					txtSenPrin(index).Text = CStr(prin.gintSenClass(index).iJUN)
				Else
					' Appending keeps numbers dense: with three classes numbered, checking a
					' fourth gives it 4.
					intTjunMax = intTjunMax + 1
					prin.gintSenClass(index).iJUN = intTjunMax
					txtSenPrin(index).Text = CStr(prin.gintSenClass(index).iJUN)
				End If
			Else
				Call gintSenClassD(index)
			End If
		End If
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
		
		
		' Picking a real grade, an index above 1, asks first and then checks every class whose
		' strZoku1 equals the grade text. Each check numbers its class through the check handler,
		' in class-index order. C starts at 2, so the not-found message appears only after OK with
		' no match; Cancel or the heading entries stay silent.
		Dim i As Integer
        Dim C As Integer = 2
		' Load refills the combo while it is disabled, so those changes return here without
		' prompting.
		If Combo2.Enabled = False Then Exit Sub
		If Combo2.SelectedIndex > 1 And Combo2.Enabled Then
			Select Case MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "のクラスを追加します", MsgBoxStyle.OkCancel, "学年指定")
				Case MsgBoxResult.Ok
                    C = 0
					For i = 1 To Define.gintClass
						If Trim(Define.Class_Renamed(i).strZoku1) = Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
							chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
							C = 1
						End If
					Next 
				Case MsgBoxResult.Cancel
			End Select
		End If
		If C = 0 Then
			MsgBox("指定された学年の属性を持つクラスが見つかりませんでした。クラスの詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
		End If
    End Sub
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Call subHELPOpen("html/05051xwx.htm")
	End Sub
	Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_5.Click, _comSenPrn1_4.Click, _comSenPrn1_3.Click, _comSenPrn1_2.Click, _comSenPrn1_1.Click, _comSenPrn1_0.Click
		
		' Tag picks the action: 0 Done, 1 Cancel, 2 check all, 3 uncheck all, 4 next page. Any
		' other tag does nothing.
		Dim i, iCount As Integer
		Select Case CInt(eventSender.Tag)
			Case 0 '完了
                ' Done needs between 1 and 50 checked classes. This matches the cap of 50 order
                ' slots applied when FormClosing builds the list.
                iCount = 0
				For i = 1 To Define.gintClass
					If chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked Then iCount = iCount + 1
				Next 
				If iCount = 0 Then
					MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
					Exit Sub
				ElseIf iCount > 50 Then 
					MsgBox("選択されているクラスの数が多すぎます。一つの選択授業には５０以下を目安にして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
					Exit Sub
				End If
				' closetype 1 makes FormClosing write the selection back. 2, the field's default,
				' rolls the edit back, so closing by any route other than Done discards it.
				closetype = 1
				Me.Close()
			Case 1 'キャンセル
				Select Case MsgBox("選択授業の登録／変更をキャンセルしますか", MsgBoxStyle.YesNo, "選択授業の新規登録／変更")
					Case MsgBoxResult.Yes
						closetype = 2
						GYOJIFLG = 4
						Me.Close()
					Case MsgBoxResult.No
						' Answering No does not close the form. closetype 3 makes FormClosing
						' refuse the next close attempt once and then reset to 2.
						closetype = 3
				End Select
			Case 2 '全部選択
				For i = 1 To Define.gintClass
					chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
				Next 
			Case 3 '全部解除
				For i = 1 To Define.gintClass
					chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Unchecked
				Next 
			Case 4
				' Hides the current page's controls and shows the next page, wrapping from PageMax
				' back to 1. Exit For guards the short last page: with 90 classes at 40 per page,
				' page 3 covers 81..90.
				For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If i > Define.gintClass Then Exit For
					chkSenPrn3(i).Visible = False
					txtSenPrin(i).Visible = False
				Next 
				PageNow = PageNow + 1
				If PageMax < PageNow Then PageNow = 1
				For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If i > Define.gintClass Then Exit For
					chkSenPrn3(i).Visible = True
					txtSenPrin(i).Visible = True
				Next 
		End Select
	End Sub
	Private Sub frmSClassSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' The order of steps matters here. The class array is enlarged first, then the mode is set
		' up, the controls are created and the combos filled. The templates go into index 0 before
		' DialogDesign lays out the boxes. Existing classes are checked next, ComboZ is synced,
		' and lblPaint runs last.
		Dim j As Integer
		Dim k As Integer
		Dim i As Boolean
        ' One spare slot past gintClass, so meeting mode can append a class without another
        ' resize.
        ReDim Preserve Define.Class_Renamed(Define.gintClass + 1)
		If gintSNameSFlg = 8 Then
			Me.Text = "会議のクラス設定"
			kaigiCC = 0
			kaigiRR = 0
            For j = 1 To Define.gintClass
                ' The meeting class is the first class named like the entry or named 会議 or 会議室;
                ' the room search below uses the same rule.
                i = Trim(Define.Class_Renamed(j).strName) = Trim(Define.Sentaku(gintSNameSS).strName) Or Trim(Define.Class_Renamed(j).strName) = "会議" Or Trim(Define.Class_Renamed(j).strName) = "会議室"
                If i Then
                    kaigiCC = j
                    Exit For
                End If
            Next
            For j = 1 To Define.gintRoom
				i = Trim(Define.Room(j).strName) = Trim(Define.Sentaku(gintSNameSS).strName) Or Trim(Define.Room(j).strName) = "会議" Or Trim(Define.Room(j).strName) = "会議室"
				If i Then
					kaigiRR = j
					Exit For
				End If
			Next 
			' When no class or room matched, a new one is appended, named after the entry. Its
			' options are cloned from gintKihon so the new class or room does not share that
			' array. The change flag is raised, and ClassCHG or RoomCHG refreshes frmSJyugyo's
			' combo. Any exception is dropped by the empty Catch, leaving kaigiCC and kaigiRR as
			' far as they got.
			Try
				i = kaigiCC = 0
				If i Then
                    Define.gintClass = Define.gintClass + 1
					kaigiCC = Define.gintClass
                    ReDim Preserve InClass2020(Define.gintClass + 1)
					Define.Class_Renamed(Define.gintClass) = New Define.tblClass(True)
					Define.Class_Renamed(Define.gintClass).intNum = Define.gintClass
					Define.Class_Renamed(Define.gintClass).strName = Trim(Define.Sentaku(gintSNameSS).strName)
					Define.Class_Renamed(Define.gintClass).strName1 = Trim(Define.Sentaku(gintSNameSS).strName)
					Define.Class_Renamed(Define.gintClass).strName2 = Trim(Define.Sentaku(gintSNameSS).strName)
					Define.Class_Renamed(Define.gintClass).strsCHOOL = Define.gstrGakkoFLG
					Define.Class_Renamed(Define.gintClass).intLEN = 1
					Define.Class_Renamed(Define.gintClass).iOPT.iNM = CType(Define.gintKihon.iNM.Clone(), Integer(,))
                    InClass2020(Define.gintClass) = New Define2.TblIN2020(True)
                    Define.CCHGFlg3 += 1
                    Call ClassCHG(frmSJyugyo.Instance.comboC, 0)
                End If
				i = kaigiRR = 0
				If i Then
                    Define.gintRoom = Define.gintRoom + 1
					kaigiRR = Define.gintRoom
					ReDim Preserve Define.Room(gintRoom + 1)
                    ReDim Preserve InRoom2020(gintRoom + 1)
					Define.Room(gintRoom) = New Define.tblClass(True)
					Define.Room(gintRoom).intNum = Define.gintRoom
					Define.Room(gintRoom).strName = Trim(Define.Sentaku(gintSNameSS).strName)
					Define.Room(gintRoom).strName1 = Trim(Define.Sentaku(gintSNameSS).strName)
					Define.Room(gintRoom).strName2 = Trim(Define.Sentaku(gintSNameSS).strName)
					Define.Room(gintRoom).strsCHOOL = Define.gstrGakkoFLG
					Define.Room(gintRoom).intLEN = 1
					Define.Room(gintRoom).iOPT.iNM = CType(Define.gintKihon.iNM.Clone(), Integer(,))
                    InRoom2020(gintRoom) = New Define2.TblIN2020(True)
                    Define.RCHGFlg3 += 1
                    Call RoomCHG(frmSJyugyo.Instance.comboR, 0)
				End If
			Catch exc As Exception
			End Try
        ElseIf gintSNameSFlg = 9 Or gintSNameSFlg = 10 Then
            Me.Text = "行事のクラスを設定"
            _Option1_0.Checked = True
            Frame1.Visible = False
            Frame2.Visible = False
            Frame3.Visible = False
        Else
			Me.Text = "選択・合同・展開授業のクラス設定"
			_Option1_0.Checked = True
            Frame1.Visible = True
            Frame2.Visible = True
            Frame3.Visible = True
		End If

		Me.SuspendLayout()
		
		Call CntMake.CheckBoxARM(chkSenPrn3, Define.gintClass)
        Call CntMake.TextBoxARM(txtSenPrin, Define.gintClass)
        intTjunMax = 0
		' ReDim without Preserve throws away the previous order data, so every class starts
		' unnumbered before the pre-checks below.
		ReDim gintSenClass(Define.gintClass + 1)
		_comSenPrn1_5.Visible = False
		' Disabled while it is refilled, so its SelectedIndexChanged handler exits and no grade
		' prompt appears.
		Combo2.Enabled = False
		Call sComb2Set(Combo2, "")
		Combo2.Items.Insert(1, "学年指定")
		Combo2.SelectedIndex = 1
		Combo2.Enabled = True
		ComboZ.Enabled = False
		ComboZ.Items.Clear()
		ComboZ.Items.Insert(0, "")
		ComboZ.Items.Insert(1, "同時展開")
		ComboZ.Items.Insert(2, "男女別展開")
		ComboZ.Items.Insert(3, "ＴＴ(ﾁｰﾑﾃｨｰﾁﾝｸﾞ)")
		ComboZ.Items.Insert(4, "少人数指導")
		ComboZ.Items.Insert(5, "習熟度別")
		ComboZ.Items.Insert(6, "選択")
		ComboZ.Items.Insert(7, "合同")
		ComboZ.Items.Insert(8, "総合")
		ComboZ.Items.Insert(9, "実習")
		ComboZ.Items.Insert(10, "抱き合わせ")
		ComboZ.Items.Insert(11, "会議")
		ComboZ.Items.Insert(12, "研修")
		ComboZ.Items.Insert(13, "その他")
		ComboZ.Items.Insert(14, "行事")
		' Option1_9 becomes the starting option, replacing the Option1_0 set above. Frame1's
		' visibility is then decided again: only selection mode, flag 0, shows it.
		_Option1_9.Checked = True
		If gintSNameSFlg = 0 Then
			Frame1.Visible = True
		Else
			Frame1.Visible = False
		End If

        ' Only code 41 changes the layout. Case 1 jumps to the label that follows End Select
        ' anyway.
        Select Case prin.gintPrnBANGO
            Case 1
                GoTo 50
            Case 7
            Case 41
                Command1.Left = 360
                _comSenPrn1_5.Visible = True
            Case 4

        End Select
50:
		' Must come before DialogDesign, because the layout callback copies each class box's size
		' from index 0.
		chkSenPrn3(0) = _chkSenPrn1_0
		txtSenPrin(0) = _txtSenPrin_0

        ' Set to 1 before layout, so the callback's visibility test shows the first page.
        PageNow = 1
        DialogDesign(Me, 554, 554, 500, 2400, chkSenPrn3, _comSenPrn1_4, 10, gintClass, New Task(AddressOf frmSClassSELchkbox), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)
		
		' The 2- and 3-row grid split options are offered only when gintSTANI allows that many.
		If gintSTANI >= 2 Then
			_Option2_1.Enabled = True
		End If
		If gintSTANI >= 3 Then
			_Option2_2.Enabled = True
		End If
		' Reset so the pre-checks number from 1: the meeting class first, then the rows of
		' Sentaku(gintSansyo) in CRLT order. Class numbers out of range are skipped, and a class
		' already checked keeps its single number.
		intTjunMax = 0
		If gintSNameSFlg = 8 Then
			chkSenPrn3(kaigiCC).CheckState = System.Windows.Forms.CheckState.Checked
		End If
		If gintSansyo > 0 Then
            For k = 1 To Define.Sentaku(gintSansyo).intCRLTMAX
                If Define.Sentaku(gintSansyo).CRLT(k).intC > 0 And Define.Sentaku(gintSansyo).CRLT(k).intC <= Define.gintClass Then
                    If chkSenPrn3(Define.Sentaku(gintSansyo).CRLT(k).intC).CheckState = System.Windows.Forms.CheckState.Unchecked Then
                        chkSenPrn3(Define.Sentaku(gintSansyo).CRLT(k).intC).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                End If
            Next
		End If
		' Restores the lesson kind stored in JName(0) when it is one of ComboZ's items. Selecting
		' it also fires TextChanged, which writes the same text back.
		If ComboZ.Items.Contains(Trim(Define.Sentaku(gintSNameSS).JName(0))) Then
			ComboZ.SelectedIndex = ComboZ.Items.IndexOf(Trim(Define.Sentaku(gintSNameSS).JName(0)))
            If gintSNameSFlg = 0 Then
                ' The cases count 同時展開 as 0, one below its index in ComboZ: 2 is ＴＴ and 3 is
                ' 少人数指導.
                Select Case ComboZ.SelectedIndex - 1
                    Case 0, 1, 4, 5, 6, 7, 8, 9, 10, 12
                        _Option1_0.Checked = True
                    Case 2
                        _Option1_3.Checked = True
                    Case 3
                        _Option1_6.Checked = True
                    Case 11
                        'この場合は0と判断する
                    Case Else
                End Select
            Else
                _Option1_0.Checked = True
            End If

			' 行事, ComboZ index 14, forces Option1_0 in every mode.
			If 13 = ComboZ.SelectedIndex - 1 Then
                _Option1_0.Checked = True
			End If
		End If
		
		' Each whole array goes onto the form, index 0 included. The order boxes sit left of their
		' check boxes and are brought to the front so a neighbouring check box does not cover
		' them.
		Call Me.Controls.AddRange(chkSenPrn3)
        Call Me.Controls.AddRange(txtSenPrin)
		For j = 1 To Define.gintClass
			txtSenPrin(j).BringToFront()
		Next 
		Me.Enabled = True
		Me.ResumeLayout(False)
		' From here on ComboZ is visible, and Option1_CheckedChanged rewrites it only while it is.
		ComboZ.Visible = True
		ComboZ.Enabled = True
		Call lblPaint()
	End Sub
	''' <summary>
	''' Layout callback given to DialogDesign. It sets colour, position, caption, page visibility,
	''' order number and handlers for every class. Positions use 20 rows per column, restarting on
	''' each page, and are computed in twips, divided by 15 and by the system font ratio. With
	''' PagePer 60, class 23 is row 2, column 1: top (3*280+2000)/15 ≈ 189 and left (2*1700-1000)/15
	''' = 160, before the ratio.
	''' </summary>
	Private Sub frmSClassSELchkbox()
		Dim i As Integer
		
		For i = 1 To Define.gintClass
            If gintCColorFlg = 0 Then
                chkSenPrn3(i).ForeColor = ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn3(i).ForeColor = ColorTranslator.FromOle(Define.Class_Renamed(i).lngColor)
            End If
			chkSenPrn3(i).Top = CInt(1 / 15 * (((i - 1) Mod PagePer Mod 20 + 1) * 280 + 2000) / Define.GSngSysFntHRatio)
			chkSenPrn3(i).Left = CInt(1 / 15 * ((Int(((i - 1) Mod PagePer) / 20) + 1) * 1700 - 1000) / Define.GSngSysFntHRatio)
			chkSenPrn3(i).Text = Trim(Define.Class_Renamed(i).strName)
			chkSenPrn3(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
			chkSenPrn3(i).TabIndex = i
			chkSenPrn3(i).Width = chkSenPrn3(0).Width
			chkSenPrn3(i).Height = chkSenPrn3(0).Height
			' Captions of 6 or more characters get a tooltip with the full name and a font 2 pt
			' smaller; 9 or more shrink by 1.5 pt more.
			If Len(Trim(Define.Class_Renamed(i).strName)) >= 6 Then
				Call ToolTip1.SetToolTip(chkSenPrn3(i), Trim(Define.Class_Renamed(i).strName))
				chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 2)
				If Len(Trim(Define.Class_Renamed(i).strName)) >= 9 Then
					chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 1.5)
				End If
			End If
			txtSenPrin(i).Top = CInt(1 / 15 * (((i - 1) Mod PagePer Mod 20 + 1) * 280 + 2000) / Define.GSngSysFntHRatio)
			txtSenPrin(i).Width = txtSenPrin(0).Width
			txtSenPrin(i).Left = chkSenPrn3(i).Left - txtSenPrin(i).Width
			txtSenPrin(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
			txtSenPrin(i).TabIndex = i
			txtSenPrin(i).Height = txtSenPrin(0).Height
			' An order number outside 1..gintClass is reset to unnumbered. FLG follows the number,
			' and CheckState is then set from FLG, where 0 is Unchecked and 1 is Checked.
			If gintSenClass(i).iJUN > 0 And gintSenClass(i).iJUN <= Define.gintClass Then
				txtSenPrin(i).Text = CStr(gintSenClass(i).iJUN)
				gintSenClass(i).FLG = 1
			Else
                gintSenClass(i).iJUN = 0
				gintSenClass(i).FLG = 0
                txtSenPrin(i).Text = ""
			End If
			chkSenPrn3(i).CheckState = gintSenClass(i).FLG
			' Removing each handler before adding it keeps one subscription per control even if
			' the callback runs more than once. On the first run the handler is attached only
			' after CheckState is set, so that setting does not renumber anything.
			RemoveHandler txtSenPrin(i).Enter, AddressOf txtSenPrin_Enter
			RemoveHandler txtSenPrin(i).KeyPress, AddressOf txtSenPrin_KeyPress
			RemoveHandler txtSenPrin(i).Leave, AddressOf txtSenPrin_Leave
			AddHandler txtSenPrin(i).Enter, AddressOf txtSenPrin_Enter
			AddHandler txtSenPrin(i).KeyPress, AddressOf txtSenPrin_KeyPress
			AddHandler txtSenPrin(i).Leave, AddressOf txtSenPrin_Leave
			RemoveHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
			AddHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
		Next 
	End Sub
	Private Sub frmSClassSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' First copies every box's check state into FLG, then branches on closetype.
        Dim i, ii, j, jj, iRoom, iJUNMAX As Integer
        For i = 1 To Define.gintClass
			If chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked Then
				gintSenClass(i).FLG = 1
			Else
				gintSenClass(i).FLG = 0
			End If
		Next 
		' Rollback path: sItteModosi runs, the frmSJyugyo grid is rebuilt and repainted, and the
		' main window is enabled again.
		If closetype = 2 Then
			Call sItteModosi()
            frmSJyugyo.Instance.grdSJyu_ALL()
            frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
            mdi2020.Instance.Enabled = True
        ElseIf closetype = 3 Then '分割設定の場合はそのままにする
            eventArgs.Cancel = True
            closetype = 2
            Exit Sub
        Else
            ' Builds the ordered list. Slot k gets a copy of the class whose order number is k,
            ' with iNum set to that class's index. Slots above the count are zeroed, and slot 0
            ' carries the count. If classes 7 and 3 are numbered 1 and 2, slot 1 gets iNum 7 and
            ' slot 2 gets iNum 3.
            ReDim prin.WKintPrnOptClass(Define.gintClass + 1)
            If intTjunMax > 50 Then intTjunMax = 50
            For i = 1 To Define.gintClass
                If i <= intTjunMax Then
                    For j = 1 To Define.gintClass
                        If gintSenClass(j).iJUN = i Then
                            prin.WKintPrnOptClass(i) = gintSenClass(j).Clones
                            prin.WKintPrnOptClass(i).iNum = j
                            Exit For
                        End If
                    Next
                Else
                    prin.WKintPrnOptClass(i).FLG = 0
                    prin.WKintPrnOptClass(i).iNum = 0
                End If
            Next
			' intTjunMaxMAX keeps the largest count seen, and the single-entry path below keeps
			' that many rows.
			If intTjunMax > intTjunMaxMAX Then intTjunMaxMAX = intTjunMax
			prin.WKintPrnOptClass(0).iNum = intTjunMax
			''''ここから更新
			j = 1 'グリッド横分割
			If _Option2_1.Checked Then
                j = 2
			ElseIf _Option2_2.Checked Then 
				j = 3
			End If
							'１クラスを展開しての少人数制授業
			If _Option1_6.Checked Then
				Sentaku(gintSNameSS).numMAX = Sentaku(gintSNameSS).numMAX * prin.WKintPrnOptTeach(0).iNum
                For i = 0 To Sentaku(gintSNameSS).intCRLTMAX
                    Mid(Sentaku(gintSNameSS).CRLT(i).jFlg, 1, Sentaku(gintSNameSS).numMAX) = StrDup(Sentaku(gintSNameSS).numMAX, "○")
                Next i
            End If
			' intHOPT codes: 30 ungrouped, 31 first, 32 middle, 33 last of a group of j rows.
			' Grouped rows take the intJnum of the group's first row. With j = 3 and numMAX 7,
			' rows 1–3 get 31, 32, 33 with intJnum 1, rows 4–6 share intJnum 4, and the leftover
			' row 7 gets 30.
			For i = 1 To Sentaku(gintSNameSS).numMAX
                Sentaku(gintSNameSS).intJnum(i) = i
                Sentaku(gintSNameSS).intKnum(i) = i
                If j <= 1 Then
                    Sentaku(gintSNameSS).intHOPT(i) = 30
                ElseIf i > Int(Sentaku(gintSNameSS).numMAX / j) * j Then
                    Sentaku(gintSNameSS).intHOPT(i) = 30
                Else
                    If j > 1 Then
                        If i Mod j = 1 Then
                            Sentaku(gintSNameSS).intHOPT(i) = 31
                        ElseIf i Mod j = 0 Then
                            Sentaku(gintSNameSS).intHOPT(i) = 33
                            Sentaku(gintSNameSS).intJnum(i) = Sentaku(gintSNameSS).intJnum(i - 1)
                        Else
                            Sentaku(gintSNameSS).intHOPT(i) = 32
                            Sentaku(gintSNameSS).intJnum(i) = Sentaku(gintSNameSS).intJnum(i - 1)
                        End If
                    Else
                        Sentaku(gintSNameSS).intHOPT(i) = 30
                    End If
                End If
            Next i
			' Single-entry path: every chosen class becomes a row of this one entry. It is also
			' used when there are too few classes to split into pairs.
			If _Option1_0.Checked Or _Option1_9.Checked Or intTjunMax < 2 Or (_Option1_1.Checked And intTjunMax < 3) Or (_Option1_5.Checked And intTjunMax < 3) Then
				If Sentaku(gintSNameSS).intCRLTMAX < intTjunMax Then Sentaku(gintSNameSS).intCRLTMAX = intTjunMax
                For i = 1 To Sentaku(gintSNameSS).intCRLTMAX
                    If i <= intTjunMax Then
                        Sentaku(gintSNameSS).CRLT(i).intC = prin.WKintPrnOptClass(i).iNum
                        If gintSNameSFlg = 8 And prin.WKintPrnOptClass(i).iNum = kaigiCC Then
                            Sentaku(gintSNameSS).CRLT(i).intR = kaigiRR
                        End If
                        ' A row without a room falls back to the lesson's room, then to the room
                        ' named like the class, then to the room with the class's index if that
                        ' index is within the room count, and otherwise 0.
                        If Sentaku(gintSNameSS).CRLT(i).intR = 0 Then
                            If Lesson(Sentaku(gintSNameSS).CRLT(i).intL).intRoom > 0 Then
                                Sentaku(gintSNameSS).CRLT(i).intR = Lesson(Sentaku(gintSNameSS).CRLT(i).intL).intRoom
                            Else
                                j = 0
                                For ii = 1 To Define.gintRoom
                                    If Trim(Define.Class_Renamed(Sentaku(gintSNameSS).CRLT(i).intC).strName) = Trim(Define.Room(ii).strName) Then
                                        j = ii
                                        Exit For
                                    End If
                                Next
                                If j = 0 And Sentaku(gintSNameSS).CRLT(i).intC <= Define.gintRoom Then
                                    Sentaku(gintSNameSS).CRLT(i).intR = Sentaku(gintSNameSS).CRLT(i).intC
                                Else
                                    Sentaku(gintSNameSS).CRLT(i).intR = j
                                End If
                            End If
                        End If
                        ' Row 0's jFlg acts as the template for every class row.
                        Sentaku(gintSNameSS).CRLT(i).jFlg = Sentaku(gintSNameSS).CRLT(0).jFlg
                    Else
                        Sentaku(gintSNameSS).CRLT(i).intC = 0
                    End If
                Next
				' Rows above the current count are kept up to intTjunMaxMAX and repeat the
				' previous row's class. Their room falls back to kaigiRR, which is 0 outside
				' meeting mode.
				If intTjunMaxMAX > Sentaku(gintSNameSS).intCRLTMAX Then Sentaku(gintSNameSS).intCRLTMAX = intTjunMaxMAX
				If Sentaku(gintSNameSS).intCRLTMAX > intTjunMax Then
					For i = intTjunMax + 1 To Sentaku(gintSNameSS).intCRLTMAX
						Sentaku(gintSNameSS).CRLT(i).intC = Sentaku(gintSNameSS).CRLT(i - 1).intC
                        If Sentaku(gintSNameSS).CRLT(i).intR = 0 Then
                            If Lesson(Sentaku(gintSNameSS).CRLT(i).intL).intRoom > 0 Then
                                Sentaku(gintSNameSS).CRLT(i).intR = Lesson(Sentaku(gintSNameSS).CRLT(i).intL).intRoom
                            Else
                                j = 0
                                For ii = 1 To Define.gintRoom
                                    If Trim(Define.Class_Renamed(Sentaku(gintSNameSS).CRLT(i).intC).strName) = Trim(Define.Room(ii).strName) Then
                                        j = ii
                                        Exit For
                                    End If
                                Next
                                If j = 0 Then
                                    Sentaku(gintSNameSS).CRLT(i).intR = kaigiRR
                                Else
                                    Sentaku(gintSNameSS).CRLT(i).intR = j
                                End If
                            End If
                        End If
                    Next
				End If
				' A zero teacher or lesson is copied from the previous row, so row 0's values flow
				' down to every row that lacks its own.
				For i = 1 To Sentaku(gintSNameSS).intCRLTMAX
					If Sentaku(gintSNameSS).CRLT(i).intT = 0 Then Sentaku(gintSNameSS).CRLT(i).intT = Sentaku(gintSNameSS).CRLT(i - 1).intT
					If Sentaku(gintSNameSS).CRLT(i).intL = 0 Then Sentaku(gintSNameSS).CRLT(i).intL = Sentaku(gintSNameSS).CRLT(i - 1).intL
				Next
                ' JName per row by gintSNameNFlg: 0 takes the entry name, 1 takes the row's lesson
                ' name, and any other value keeps the row's own trimmed text.
                For i = 1 To Sentaku(gintSNameSS).intCRLTMAX
                    If gintSNameNFlg = 0 Then
                        Sentaku(gintSNameSS).JName(i) = Trim(Sentaku(gintSNameSS).strName)
                    ElseIf gintSNameNFlg = 1 Then
                        Sentaku(gintSNameSS).JName(i) = Trim(Lesson(Sentaku(gintSNameSS).CRLT(i).intL).strName)
                    Else
                        Sentaku(gintSNameSS).JName(i) = Trim(Sentaku(gintSNameSS).JName(i))
                    End If
                 Next
				frmSJyugyo.Instance.grdSJyu.RowCount = intTjunMax + 2
            ElseIf _Option1_3.Checked Or _Option1_6.Checked Then
                ' One entry per class. The entry is cloned into the next ii - 1 slots, names get
                ' 1..ii appended when gintAutoNUM is 0, and each entry holds its class in row 1,
                ' with later rows repeating it. Three classes on entry A give A1, A2 and A3.
                ii = intTjunMax
                ReDim Preserve Sentaku(gintSNameSS + ii + 1)
                For i = gintSNameSS + 1 To gintSNameSS + ii - 1
                    Sentaku(i) = Sentaku(gintSNameSS).Clones
                Next
                For i = 0 To ii - 1
                    If gintAutoNUM = 0 Then
                        Sentaku(gintSNameSS + i).strName = Trim(Sentaku(gintSNameSS + i).strName) & i + 1
                    End If
                    j = i + 1
                    Sentaku(gintSNameSS + i).CRLT(1).intC = prin.WKintPrnOptClass(j).iNum
                    If Sentaku(gintSNameSS + i).CRLT(1).intR = 0 Then
                        iJUNMAX = 0
                        For jj = 1 To Define.gintRoom
                            If Trim(Define.Class_Renamed(Sentaku(gintSNameSS + i).CRLT(1).intC).strName) = Trim(Define.Room(jj).strName) Then
                                iJUNMAX = jj
                                Exit For
                            End If
                        Next
                        If iJUNMAX = 0 And Sentaku(gintSNameSS + i).CRLT(1).intC <= Define.gintRoom Then
                            Sentaku(gintSNameSS + i).CRLT(1).intR = Sentaku(gintSNameSS + i).CRLT(1).intC
                        Else
                            Sentaku(gintSNameSS + i).CRLT(1).intR = iJUNMAX
                        End If
                    End If
                    Sentaku(gintSNameSS + i).CRLT(1).jFlg = Sentaku(gintSNameSS + i).CRLT(0).jFlg.Clone
                    If Sentaku(gintSNameSS + i).intCRLTMAX > 1 Then
                        For j = 2 To Sentaku(gintSNameSS + i).intCRLTMAX
                            Sentaku(gintSNameSS + i).CRLT(j).intC = Sentaku(gintSNameSS + i).CRLT(j - 1).intC
                            If Sentaku(gintSNameSS + i).CRLT(j).intR = 0 Then
                                Sentaku(gintSNameSS + i).CRLT(j).intR = Sentaku(gintSNameSS + i).CRLT(j - 1).intR
                            End If
                        Next j
                    End If
                    For j = 1 To Sentaku(gintSNameSS + i).intCRLTMAX
                        If Sentaku(gintSNameSS + i).CRLT(j).intT = 0 Then Sentaku(gintSNameSS + i).CRLT(j).intT = Sentaku(gintSNameSS + i).CRLT(j - 1).intT
                        If Sentaku(gintSNameSS + i).CRLT(j).intL = 0 Then Sentaku(gintSNameSS + i).CRLT(j).intL = Sentaku(gintSNameSS + i).CRLT(j - 1).intL
                    Next j
                    For j = 1 To Sentaku(gintSNameSS + i).intCRLTMAX
                        If gintSNameNFlg = 0 Then
                            Sentaku(gintSNameSS + i).JName(j) = Trim(Sentaku(gintSNameSS + i).strName)
                        ElseIf gintSNameNFlg = 1 Then
                            Sentaku(gintSNameSS + i).JName(j) = Trim(Lesson(Sentaku(gintSNameSS + i).CRLT(j).intL).strName)
                        Else
                            Sentaku(gintSNameSS + i).JName(j) = Trim(Sentaku(gintSNameSS + i).JName(j))
                        End If
                    Next j
                Next i
                gintSJyugyo = gintSJyugyo + ii - 1
                Call frmSJyugyo.Instance.SentakuCHG2()
            ElseIf _Option1_1.Checked Or _Option1_5.Checked Then
                If Sentaku(gintSNameSS).intCRLTMAX < 2 Then Sentaku(gintSNameSS).intCRLTMAX = 2
                ' Pairs. Int(n / 2 + 0.5) rounds up: 5 classes give 3 entries and 4 give 2. Entry
                ' i takes order positions 2i+1 and 2i+2, and a missing second class copies row 1.
                ' Five classes split as (1,2), (3,4), (5,5).
                ii = CInt(Int(intTjunMax / 2 + 0.5))
                ReDim Preserve Sentaku(gintSNameSS + ii)
                For i = gintSNameSS + 1 To gintSNameSS + ii - 1
                    Sentaku(i) = Sentaku(gintSNameSS).Clones
                Next
                For i = 0 To ii - 1
                    If gintAutoNUM = 0 Then
                        Sentaku(gintSNameSS + i).strName = Trim(Sentaku(gintSNameSS + i).strName) & i + 1
                    End If
                    For j = 1 To 2
                        If i * 2 + j > intTjunMax Then
                            iJUNMAX = i * 2 + j
                            Sentaku(gintSNameSS + i).CRLT(j).intC = Sentaku(gintSNameSS + i).CRLT(j - 1).intC
                            If Sentaku(gintSNameSS + i).CRLT(j).intR = 0 Then
                                Sentaku(gintSNameSS + i).CRLT(j).intR = Sentaku(gintSNameSS + i).CRLT(j - 1).intR
                            End If
                            Sentaku(gintSNameSS + i).CRLT(j).jFlg = Sentaku(gintSNameSS + i).CRLT(0).jFlg
                        Else
                            iJUNMAX = i * 2 + j
                            Sentaku(gintSNameSS + i).CRLT(j).intC = prin.WKintPrnOptClass(iJUNMAX).iNum
                            If Sentaku(gintSNameSS + i).CRLT(j).intR = 0 Then
                                iRoom = 0
                                For jj = 1 To Define.gintRoom
                                    If Trim(Define.Class_Renamed(Sentaku(gintSNameSS + i).CRLT(j).intC).strName) = Trim(Define.Room(jj).strName) Then
                                        iRoom = jj
                                        Exit For
                                    End If
                                Next
                                If iRoom = 0 And Sentaku(gintSNameSS + i).CRLT(j).intC <= Define.gintRoom Then
                                    Sentaku(gintSNameSS + i).CRLT(j).intR = Sentaku(gintSNameSS + i).CRLT(j).intC
                                Else
                                    Sentaku(gintSNameSS + i).CRLT(j).intR = iRoom
                                End If
                            End If
                            Sentaku(gintSNameSS + i).CRLT(j).jFlg = Sentaku(gintSNameSS + i).CRLT(0).jFlg
                        End If
                    Next j
                    If Sentaku(gintSNameSS + i).intCRLTMAX > 2 Then
                        For j = 3 To Sentaku(gintSNameSS + i).intCRLTMAX
                            Sentaku(gintSNameSS + i).CRLT(j).intC = Sentaku(gintSNameSS + i).CRLT(j - 1).intC
                            If Sentaku(gintSNameSS + i).CRLT(j).intR = 0 Then
                                Sentaku(gintSNameSS + i).CRLT(j).intR = Sentaku(gintSNameSS + i).CRLT(j - 1).intR
                            End If
                        Next
                    End If
                    For j = 1 To Sentaku(gintSNameSS + i).intCRLTMAX
                        If Sentaku(gintSNameSS + i).CRLT(j).intT = 0 Then Sentaku(gintSNameSS + i).CRLT(j).intT = Sentaku(gintSNameSS + i).CRLT(j - 1).intT
                        If Sentaku(gintSNameSS + i).CRLT(j).intL = 0 Then Sentaku(gintSNameSS + i).CRLT(j).intL = Sentaku(gintSNameSS + i).CRLT(j - 1).intL
                    Next
                    For j = 1 To Sentaku(gintSNameSS + i).intCRLTMAX
                        If gintSNameNFlg = 0 Then
                            Sentaku(gintSNameSS + i).JName(j) = Trim(Sentaku(gintSNameSS + i).strName)
                        ElseIf gintSNameNFlg = 1 Then
                            Sentaku(gintSNameSS + i).JName(j) = Trim(Lesson(Sentaku(gintSNameSS + i).CRLT(j).intL).strName)
                        Else
                            Sentaku(gintSNameSS + i).JName(j) = Trim(Sentaku(gintSNameSS + i).JName(j))
                        End If
                    Next
                Next i
                gintSJyugyo = gintSJyugyo + ii - 1
                Call frmSJyugyo.Instance.SentakuCHG2()
            ElseIf _Option1_2.Checked Then
                If Sentaku(gintSNameSS).intCRLTMAX < 3 Then Sentaku(gintSNameSS).intCRLTMAX = 3
                ' A True comparison is -1 in VB, so subtracting it adds one when there is a
                ' remainder: 7 classes give 2 + 1 = 3 entries and 6 give 2. Two classes, which the
                ' single-entry test lets through here, give one entry whose third row repeats the
                ' second.
                ii = Int(intTjunMax / 3) - (intTjunMax Mod 3 > 0)
                ReDim Preserve Sentaku(gintSNameSS + ii)
                For i = gintSNameSS + 1 To gintSNameSS + ii - 1
                    Sentaku(i) = Sentaku(gintSNameSS).Clones
                Next
                For i = 0 To ii - 1
                    If gintAutoNUM = 0 Then
                        Sentaku(gintSNameSS + i).strName = Trim(Sentaku(gintSNameSS + i).strName) & i + 1
                    End If
                    For j = 1 To 3
                        If i * 3 + j > intTjunMax Then
                            iJUNMAX = i * 3 + j
                            Sentaku(gintSNameSS + i).CRLT(j).intC = Sentaku(gintSNameSS + i).CRLT(j - 1).intC
                            If Sentaku(gintSNameSS + i).CRLT(j).intR = 0 Then
                                Sentaku(gintSNameSS + i).CRLT(j).intR = Sentaku(gintSNameSS + i).CRLT(j - 1).intR
                            End If
                            Sentaku(gintSNameSS + i).CRLT(j).jFlg = Sentaku(gintSNameSS + i).CRLT(0).jFlg
                        Else
                            iJUNMAX = i * 3 + j
                            Sentaku(gintSNameSS + i).CRLT(j).intC = prin.WKintPrnOptClass(iJUNMAX).iNum
                            If Sentaku(gintSNameSS + i).CRLT(j).intR = 0 Then
                                iRoom = 0
                                For jj = 1 To Define.gintRoom
                                    If Trim(Define.Class_Renamed(Sentaku(gintSNameSS + i).CRLT(j).intC).strName) = Trim(Define.Room(jj).strName) Then
                                        iRoom = jj
                                        Exit For
                                    End If
                                Next
                                If iRoom = 0 And Sentaku(gintSNameSS + i).CRLT(j).intC <= Define.gintRoom Then
                                    Sentaku(gintSNameSS + i).CRLT(j).intR = Sentaku(gintSNameSS + i).CRLT(j).intC
                                Else
                                    Sentaku(gintSNameSS + i).CRLT(j).intR = iRoom
                                End If
                            End If
                            Sentaku(gintSNameSS + i).CRLT(j).jFlg = Sentaku(gintSNameSS + i).CRLT(0).jFlg
                        End If
                    Next j
                    If Sentaku(gintSNameSS + i).intCRLTMAX > 3 Then
                        For j = 4 To Sentaku(gintSNameSS + i).intCRLTMAX
                            Sentaku(gintSNameSS + i).CRLT(j).intC = Sentaku(gintSNameSS + i).CRLT(j - 1).intC
                            If Sentaku(gintSNameSS + i).CRLT(j).intR = 0 Then
                                Sentaku(gintSNameSS + i).CRLT(j).intR = Sentaku(gintSNameSS + i).CRLT(j - 1).intR
                            End If
                        Next
                    End If
                    For j = 1 To Sentaku(gintSNameSS + i).intCRLTMAX
                        If Sentaku(gintSNameSS + i).CRLT(j).intT = 0 Then Sentaku(gintSNameSS + i).CRLT(j).intT = Sentaku(gintSNameSS + i).CRLT(j - 1).intT
                        If Sentaku(gintSNameSS + i).CRLT(j).intL = 0 Then Sentaku(gintSNameSS + i).CRLT(j).intL = Sentaku(gintSNameSS + i).CRLT(j - 1).intL
                    Next
                    For j = 1 To Sentaku(gintSNameSS + i).intCRLTMAX
                        If gintSNameNFlg = 0 Then
                            Sentaku(gintSNameSS + i).JName(j) = Trim(Sentaku(gintSNameSS + i).strName)
                        ElseIf gintSNameNFlg = 1 Then
                            Sentaku(gintSNameSS + i).JName(j) = Trim(Lesson(Sentaku(gintSNameSS + i).CRLT(j).intL).strName)
                        Else
                            Sentaku(gintSNameSS + i).JName(j) = Trim(Sentaku(gintSNameSS + i).JName(j))
                        End If
                    Next
                Next i
                gintSJyugyo = gintSJyugyo + ii - 1
                Call frmSJyugyo.Instance.SentakuCHG2()
            End If
            frmSJyugyo.Instance.grdSJyu_ALL()
            frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
		
		' Reached by both the rollback and the commit paths; a refused close has already returned.
		Call AI2020.SentakuPrepareAI()
        mdi2020.Instance.Enabled = True
        If gintSNameSFlg = 8 And closetype <> 2 Then MsgBox("会議を登録しました。会議の曜日と時間を指定する場合は、選択授業のウインドウで確定授業として配置します", MsgBoxStyle.OkOnly, "登録終了")
    End Sub
	
	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option1_0.CheckedChanged, _Option1_1.CheckedChanged, _Option1_2.CheckedChanged, _Option1_3.CheckedChanged, _Option1_9.CheckedChanged, _Option1_5.CheckedChanged, _Option1_6.CheckedChanged
		' Only a newly checked option acts. Options 0, 1 and 2 select 同時展開, 3 selects ＴＴ, 5
		' selects 男女別展開 and 6 selects 少人数指導; option 9 leaves ComboZ unchanged.
		Dim index As Integer = CInt(eventSender.Tag)
		
		If eventSender.Checked Then
			If ComboZ.Visible Then
                Select Case index
                    Case 0
                        ComboZ.SelectedIndex = 1
                    Case 1
                        ComboZ.SelectedIndex = 1
                    Case 2
                        ComboZ.SelectedIndex = 1
                    Case 3
                        ComboZ.SelectedIndex = 3
                    Case 5
                        ComboZ.SelectedIndex = 2
                    Case 6
                        ComboZ.SelectedIndex = 4
                End Select
					
			End If
		End If
    End Sub
    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim index As Integer = CInt(eventSender.Tag)
        ' Static Klock stops re-entry while the check change and DoEvents raise more events. An
        ' empty box checks its class, which gives it the next number. Accept and Cancel buttons
        ' are cleared so Enter and Esc in the box reach KeyPress; Leave restores them.
        Static Klock As Boolean
        If Klock = True Then Exit Sub
        Klock = True
        With chkSenPrn3(index)
            If txtSenPrin(index).Text = "" Then
                .CheckState = System.Windows.Forms.CheckState.Checked
            End If
            Me.AcceptButton = Nothing
            Me.CancelButton = Nothing
        End With
        Call Text_Sel(txtSenPrin(index))
        Klock = False
        System.Windows.Forms.Application.DoEvents()
    End Sub
	
    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim index As Integer = CInt(eventSender.Tag)
        ' Enter commits through Leave. Esc puts the stored number back and then commits. Both move
        ' focus to Done, and a key set to 0 is marked Handled so the box does not receive it.
        Select Case KeyAscii
            Case 13 'Enter
                KeyAscii = 0
                Call txtSenPrin_Leave(txtSenPrin(index), New System.EventArgs())
                _comSenPrn1_0.Focus()
            Case 27 'Esc
                txtSenPrin(index).Text = CStr(gintSenClass(index).iJUN)
                KeyAscii = 0
                Call txtSenPrin_Leave(txtSenPrin(index), New System.EventArgs())
                _comSenPrn1_0.Focus()
        End Select
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim index As Integer = CInt(eventSender.Tag)
        Static Klock As Boolean
        If Klock = True Then Exit Sub
        Klock = True
        ' Narrow conversion turns full-width digits into half-width ones so Val can read them: ３
        ' becomes 3.
        txtSenPrin(index).Text = StrConv(txtSenPrin(index).Text, VbStrConv.Narrow, 0)
        If txtSenPrin(index).Text = "" Then
            ' Emptying the box unchecks the class, and the check handler then removes it from the
            ' order.
            chkSenPrn3(index).CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            ' Numbers above the count are clamped to the last position. With 4 classes, typing 9
            ' gives 4. Numbers below 1 keep the stored order.
            If Val(txtSenPrin(index).Text) > intTjunMax Then
                txtSenPrin(index).Text = CStr(intTjunMax)
            ElseIf Val(txtSenPrin(index).Text) < 1 Then
                txtSenPrin(index).Text = CStr(gintSenClass(index).iJUN)
            End If
            Call gintSenClassR(index)
		End If
		
		Me.AcceptButton = _comSenPrn1_0
		Me.CancelButton = _comSenPrn1_1
		Klock = False
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	Private Sub ComboZ_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboZ.TextChanged
		
		' Every change of ComboZ's text is stored at once into JName(0) of the entry being edited.
		Call ComboZ_Leave(ComboZ, New System.EventArgs())
	End Sub
	
	Private Sub ComboZ_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboZ.SelectedIndexChanged
	End Sub
    Private Sub ComboZ_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboZ.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            Case 13 'Enter
                'ENTERすると選択されたキーがいなくなることがあるのでEnterを押した時、セットする
                KeyAscii = 0
                Call ComboZ_Leave(ComboZ, New System.EventArgs())
            Case 27
                KeyAscii = 0
                Call ComboZ_Leave(ComboZ, New System.EventArgs())
            ' A double quote typed into ComboZ is replaced by an apostrophe.
            Case 34
                KeyAscii = 39
            Case -32408 'ESCAPE
                KeyAscii = -32410
        End Select
        ''''ここからコントロール毎に作成
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub ComboZ_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboZ.Leave
        Define.Sentaku(gintSNameSS).JName(0) = ComboZ.Text
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub frmSClassSEL_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The check boxes and order boxes built for this form, the index 0 templates included, are
        ' disposed when it closes.
        Array.ForEach(chkSenPrn3,
    Sub(cBX As System.Windows.Forms.CheckBox)
        cBX.Dispose()
    End Sub)
        Array.ForEach(txtSenPrin,
        Sub(tBX As REMOVEcrlfTextBox)
            tBX.Dispose()
        End Sub)
        GC.Collect()
    End Sub

End Class

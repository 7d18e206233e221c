' Runs a three-page wizard that sets up classes and rooms, subjects, and teachers in one pass.
' Each page offers a generated or preset choice, a timetable file, a text file, or nothing for
' now. FClass, FLesson and FTeach are panels shown one at a time. Next and Back swap them and
' record each page's choice in pintClassSEL, pintLessonSEL and pintTeachSEL. The real work happens
' in FormClosing, which reads modeFLG to discard or to call sMakeKantan, and sMakeKantan loads
' data for each recorded choice and marks skipped pages in AtodeFLG. Check box states and the
' grade and class counts persist between runs through GetSetting and SaveSetting.
Option Strict Off
Option Explicit On
Partial Public Class frmSetteiWZ
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Tells FormClosing what to do. It is 1 while the wizard is open, so closing from the window
    ''' asks Yes/No/Cancel; 2 means Back on the first page abandons; 0 means the last Next finished.
    ''' The prompt answers (Yes 6, No 7) are stored here too, so 6 behaves like 0 and 7 like 2.
    ''' </summary>
    Private modeFLG As Integer
    ''' <summary>
    ''' Bit sum of pages left for later, filled by sMakeKantan: 1 for classes, 2 for subjects, 4 for
    ''' teachers. Skipping classes and teachers gives 1 + 4 = 5. Any nonzero value makes FormClosing
    ''' skip the offer to continue into the lesson wizard. Load resets it to 0.
    ''' </summary>
    Private AtodeFLG As Integer
    ''' <summary>
    ''' False until Load has built the control arrays. The guarded handlers return at once while it
    ''' is False, so events raised during construction neither touch the arrays nor save settings.
    ''' </summary>
    Private SFin As Boolean = False
    ''' <summary>
    ''' Option index chosen on the class page: 0 generate from counts, 1 timetable file, 2 text
    ''' file, 3 later. sMakeKantan branches on it. The subject and teacher fields use the same
    ''' numbering, except that 0 on the subject page means preset subject lists.
    ''' </summary>
    Private pintClassSEL As Integer
    Private pintLessonSEL As Integer
    Private pintTeachSEL As Integer
    ''' <summary>
    ''' Backing field for Instance; holds the one live form.
    ''' </summary>
    Private Shared _instance As frmSetteiWZ

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public Shared ReadOnly Property Instance() As frmSetteiWZ
        Get
            ' A new form is created when none exists or the last one was disposed by closing, so
            ' every reopening after a close runs Load again from scratch.
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmSetteiWZ()
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Saves either box's state to its own key (HFNC0 or HFNC1) as soon as it changes. CStr gives
    ''' the state's numeric text, which Load turns back into a CheckState with CShort.
    ''' </summary>
    Private Sub Checkh_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Checkh_1.CheckStateChanged, _Checkh_0.CheckStateChanged
        If SFin = False Then Exit Sub
        ' The Tag set on each control holds its array index. Reading it from an Object relies on
        ' late binding, which Option Strict Off allows.
        Dim Index As Integer = CInt(eventSender.Tag)

        Select Case Index
            Case 0
                SaveSetting("belneDexT", "KNTN", "HFNC0", CStr(Checkh(0).CheckState))
            Case 1
                SaveSetting("belneDexT", "KNTN", "HFNC1", CStr(Checkh(1).CheckState))
        End Select

    End Sub
    ''' <summary>
    ''' Browse button for the text file boxes. The picker is seeded with the box's current text.
    ''' Index 3, the room file, uses picker kind 9, and the other three use kind 8.
    ''' </summary>
    Private Sub ComCSVFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ComCSVFile_2.Click, _ComCSVFile_1.Click, _ComCSVFile_0.Click, _ComCSVFile_3.Click
        Dim Index As Integer = CInt(eventSender.Tag)
        Dim strFNAME As String
        Select Case Index
            Case 3
                strFNAME = MainAndSub.fstrGetPathName(9, TextCSVFile(Index).Text)
            Case Else
                strFNAME = MainAndSub.fstrGetPathName(8, TextCSVFile(Index).Text)
        End Select
        ' An empty result leaves the previous path in place, so cancelling the picker changes
        ' nothing.
        If strFNAME <> "" Then TextCSVFile(Index).Text = strFNAME

    End Sub
    ''' <summary>
    ''' Browse button for the three timetable boxes, one per page. All three use picker kind 3, with
    ''' the same keep-on-empty rule.
    ''' </summary>
    Private Sub ComJikanFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ComJikanFile_2.Click, _ComJikanFile_1.Click, _ComJikanFile_0.Click
        Dim Index As Integer = CInt(eventSender.Tag)

        Dim strFNAME As String = MainAndSub.fstrGetPathName(3, TextJikanFile(Index).Text)
        If strFNAME <> "" Then TextJikanFile(Index).Text = strFNAME

    End Sub
    ''' <summary>
    ''' Back button for each page. Index 0 on the class page ends the wizard with modeFLG 2, which
    ''' FormClosing treats as abandon without asking. Indexes 1 and 2 only swap the visible panel
    ''' back one page, so choices already made stay recorded.
    ''' </summary>
    Private Sub ComMae_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ComMae_2.Click, _ComMae_1.Click, _ComMae_0.Click
        Dim Index As Integer = CInt(eventSender.Tag)

        Select Case Index
            Case 0
                modeFLG = 2
                Me.Close()

            Case 1
                FLesson.Enabled = False
                FLesson.Visible = False
                FClass.Enabled = True
                FClass.Visible = True

            Case 2
                FTeach.Enabled = False
                FTeach.Visible = False
                FLesson.Enabled = True
                FLesson.Visible = True
        End Select

    End Sub
    ''' <summary>
    ''' Next button for each page. Each branch checks the chosen option, writes a summary into that
    ''' page's label, and then shows the next panel. A failed check shows a message, focuses the
    ''' control to fix, and exits, so the current page stays up. The last page closes the form with
    ''' modeFLG 0.
    ''' </summary>
    Private Sub ComTUGI_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ComTUGI_0.Click, _ComTUGI_1.Click, _ComTUGI_2.Click
        Dim Index As Integer = CInt(eventSender.Tag)
        Dim i, intCount As Integer

        Select Case Index
            '簡単設定を実行----------------------------
            Case 0
                ' Generate option. If no grade style is checked, the first one is checked, and the
                ' same goes for class styles, so both the sample and sMakeClassRoom always have
                ' something to combine.
                If OptClass(0).Checked = True Then
                    pintClassSEL = 0
                    If (CheckNen(0).CheckState <> System.Windows.Forms.CheckState.Checked And CheckNen(1).CheckState <> System.Windows.Forms.CheckState.Checked) Then
                        CheckNen(0).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                    If (CheckCLS(0).CheckState <> System.Windows.Forms.CheckState.Checked And CheckCLS(1).CheckState <> System.Windows.Forms.CheckState.Checked And CheckCLS(2).CheckState <> System.Windows.Forms.CheckState.Checked) Then
                        CheckCLS(0).CheckState = System.Windows.Forms.CheckState.Checked
                    End If

                    ' The sample is built in the order sMakeClassRoom uses: grade mark, optional
                    ' separator, class marks. With CheckNen(0) and CheckCLS(0) captions starting
                    ' with 1 and Checkh(0) checked, it reads 1－1. If Checkh(1) is also checked,
                    ' StrConv makes it 1-1.
                    Dim strClassSAMP As String ' 設定されたクラスの最小単位を表示
                    strClassSAMP = ""
                    If CheckNen(0).CheckState = System.Windows.Forms.CheckState.Checked Then strClassSAMP = strClassSAMP & Microsoft.VisualBasic.Left(CheckNen(0).Text, 1) '学年を１，２，３とした場合 
                    If CheckNen(1).CheckState = System.Windows.Forms.CheckState.Checked Then strClassSAMP = strClassSAMP & Microsoft.VisualBasic.Left(CheckNen(1).Text, 1) '学年をⅠ，Ⅱ，Ⅲとした場合 

                    If Checkh(0).CheckState = System.Windows.Forms.CheckState.Checked Then strClassSAMP = strClassSAMP & "－" '学年とクラスの間を’-’で結ぶ
                    If CheckCLS(0).CheckState = System.Windows.Forms.CheckState.Checked Then strClassSAMP = strClassSAMP & Microsoft.VisualBasic.Left(CheckCLS(0).Text, 1) '１，２，３のクラスとした場合
                    If CheckCLS(1).CheckState = System.Windows.Forms.CheckState.Checked Then strClassSAMP = strClassSAMP & Microsoft.VisualBasic.Left(CheckCLS(1).Text, 1) 'Ⅰ，Ⅱ，Ⅲのクラスとした場合
                    If CheckCLS(2).CheckState = System.Windows.Forms.CheckState.Checked Then strClassSAMP = strClassSAMP & Microsoft.VisualBasic.Left(CheckCLS(2).Text, 1) 'A，B，Cのクラスとした場合

                    ' 英数字を半角にする
                    If Checkh(1).CheckState = System.Windows.Forms.CheckState.Checked Then strClassSAMP = StrConv(strClassSAMP, VbStrConv.Narrow)

                    LabelClass.Text = "クラスの設定：クラスを自動設定（例：" & strClassSAMP & ")"

                End If
                ' Timetable option. The box must be filled and must pass the existence check
                ' before the page advances.
                If OptClass(1).Checked = True Then
                    pintClassSEL = 1
                    If TextJikanFile(0).Text = "" Then
                        MsgBox("読み込む時間割ファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
                        ComJikanFile(0).Focus()
                        Exit Sub
                    End If

                    ' The Leave handler is called directly while the Next button is the active
                    ' control, so its file check runs. A selection left in the box afterwards is
                    ' read as the sign that the check failed.
                    TextJikanFile_Leave(TextJikanFile(0), New System.EventArgs())
                    If TextJikanFile(0).SelectionLength > 0 Then
                        ComJikanFile(0).Focus()
                        Exit Sub
                    End If

                    ''設定上、科目と先生にも時間割ファイルが指定されていないかチェック
                    OptLesson(1).Checked = True
                    If TextJikanFile(1).Text = "" Then
                        TextJikanFile(1).Text = TextJikanFile(0).Text
                    End If
                    If TextJikanFile(2).Text = "" Then
                        TextJikanFile(2).Text = TextJikanFile(0).Text
                    End If

                    LabelClass.Text = "クラスの設定：時間割ファイルから読込む（" & TextJikanFile(0).Text & ")"
                End If
                If OptClass(2).Checked = True Then
                    pintClassSEL = 2
                    ' Text file option. It is checked the same way through TextCSVFile_Leave,
                    ' using box 0.
                    If TextCSVFile(0).Text = "" Then
                        MsgBox("読み込むテキストファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
                        ComCSVFile(0).Focus()
                        Exit Sub
                    End If
                    TextCSVFile_Leave(TextCSVFile(0), New System.EventArgs())
                    If TextCSVFile(0).SelectionLength > 0 Then
                        ComCSVFile(0).Focus()
                        Exit Sub
                    End If
                    LabelClass.Text = "クラスの設定：テキストファイルから読込む（" & TextCSVFile(0).Text & ")"
                End If

                ' Nothing is checked for this choice. sMakeKantan later adds 1 to AtodeFLG for it.
                If OptClass(3).Checked = True Then
                    '簡単設定２の画面に
                    pintClassSEL = 3
                    LabelClass.Text = "クラスの設定：あとで入力する（ここではなにもしない)"
                End If
                ' Hides the class panel and puts the subject panel at the top-left corner, the
                ' spot all three panels share.
                FClass.Enabled = False
                FClass.Visible = False
                FLesson.Top = 0
                FLesson.Left = 0
                FLesson.Enabled = True
                FLesson.Visible = True

                '科目----------------------------
            Case 1
                ' Preset list option. The captions of all checked subject boxes are joined with 、
                ' for the label. With none checked, the page does not advance.
                If OptLesson(0).Checked = True Then
                    pintLessonSEL = 0
                    intCount = 0
                    Dim strSETNAME As String

                    strSETNAME = ""
                    For i = 0 To 15

                        ' intCount only needs to be nonzero, but it counts every checked box among
                        ' the 16.
                        If CheckKamoku(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                            intCount = intCount + 1 'チェック個数
                            If strSETNAME <> "" Then strSETNAME = strSETNAME & "、"
                            strSETNAME = strSETNAME & CheckKamoku(i).Text
                        End If

                    Next

                    If intCount = 0 Then
                        MsgBox("読み込む科目名セットをクリックして、チェックをつけてください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
                        CheckKamoku(0).Focus()
                        Exit Sub
                    Else
                        LabelLesson.Text = "科目の設定：科目名セットを読込む（" & strSETNAME & ")"
                    End If

                End If

                If OptLesson(1).Checked = True Then

                    pintLessonSEL = 1
                    ' Index is 1 in this branch, so these are the subject page's boxes. Index + 1
                    ' below is the teacher page's timetable box.
                    If TextJikanFile(Index).Text = "" Then
                        MsgBox("読み込む時間割ファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
                        ComJikanFile(Index).Focus()
                        Exit Sub
                    End If
                    TextJikanFile_Leave(TextJikanFile(Index), New System.EventArgs())
                    If TextJikanFile(Index).SelectionLength > 0 Then
                        ComJikanFile(Index).Focus()
                        Exit Sub
                    End If


                    ''設定上、先生にも時間割ファイルが指定されていないかチェック
                    OptTeach(1).Checked = True
                    If TextJikanFile(Index + 1).Text = "" Then
                        TextJikanFile(Index + 1).Text = TextJikanFile(Index).Text
                    End If

                    LabelLesson.Text = "科目の設定：時間割ファイルから読込む（" & TextJikanFile(1).Text & ")"
                End If

                If OptLesson(2).Checked = True Then

                    pintLessonSEL = 2
                    ' Text file option for subjects, checked through TextCSVFile_Leave with box 1.
                    If TextCSVFile(Index).Text = "" Then
                        MsgBox("読み込むテキストファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
                        ComCSVFile(Index).Focus()
                        Exit Sub
                    End If
                    TextCSVFile_Leave(TextCSVFile(Index), New System.EventArgs())
                    If TextCSVFile(Index).SelectionLength > 0 Then
                        ComCSVFile(Index).Focus()
                        Exit Sub
                    End If
                    LabelLesson.Text = "科目の設定：テキストファイルから読込む（" & TextCSVFile(1).Text & ")"
                End If

                ' Nothing is checked for this choice. sMakeKantan later adds 2 to AtodeFLG.
                If OptLesson(3).Checked = True Then
                    '簡単設定３の画面に
                    pintLessonSEL = 3
                    LabelLesson.Text = "科目の設定：あとで入力する（ここではなにもしない)"

                End If

                ' Leaves the subject panel hidden and brings the teacher panel to the shared
                ' position.
                FLesson.Enabled = True
                FLesson.Visible = False

                FTeach.Top = 0
                FTeach.Left = 0
                FTeach.Enabled = True
                FTeach.Visible = True

            Case 2
                ' OptTeach has nothing in slot 0, so one of the three real options must be picked
                ' before the wizard can finish.
                If Not OptTeach(1).Checked AndAlso Not OptTeach(2).Checked AndAlso Not OptTeach(3).Checked Then
                    MsgBox("先生の名称の簡単設定に対する操作を選択してください。")
                    Exit Sub
                End If

                ' Teacher timetable option, checked like the other pages with Index 2.
                If OptTeach(1).Checked = True Then
                    pintTeachSEL = 1
                    If TextJikanFile(Index).Text = "" Then
                        MsgBox("読み込む時間割ファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
                        ComJikanFile(Index).Focus()
                        Exit Sub
                    End If
                    TextJikanFile_Leave(TextJikanFile(Index), New System.EventArgs())
                    If TextJikanFile(Index).SelectionLength > 0 Then
                        ComJikanFile(Index).Focus()
                        Exit Sub
                    End If

                End If

                If OptTeach(2).Checked = True Then
                    pintTeachSEL = 2
                    If TextCSVFile(Index).Text = "" Then
                        MsgBox("読み込むテキストファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイル名が未入力")
                        ComCSVFile(Index).Focus()
                        Exit Sub
                    End If

                    TextCSVFile_Leave(TextCSVFile(Index), New System.EventArgs())
                    If TextCSVFile(Index).SelectionLength > 0 Then
                        ComCSVFile(Index).Focus()
                        Exit Sub
                    End If
                End If

                ' Choosing later only records the choice. sMakeKantan adds 4 to AtodeFLG for it.
                If OptTeach(3).Checked = True Then pintTeachSEL = 3

                ' modeFLG 0 makes FormClosing skip the Yes/No/Cancel prompt and go straight to
                ' building the data.
                modeFLG = 0
                Me.Close()

        End Select

    End Sub
    ''' <summary>
    ''' Saves each class-style box under CLSC plus its index. Load's defaults leave only the first
    ''' box checked.
    ''' </summary>
    Private Sub CheckCLS_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _CheckCLS_2.CheckStateChanged, _CheckCLS_1.CheckStateChanged, _CheckCLS_0.CheckStateChanged
        If SFin = False Then Exit Sub
        Dim Index As Integer = CInt(eventSender.Tag)

        Select Case Index
            Case 0
                SaveSetting("belneDexT", "KNTN", "CLSC0", CStr(CheckCLS(0).CheckState))
            Case 1
                SaveSetting("belneDexT", "KNTN", "CLSC1", CStr(CheckCLS(1).CheckState))
            Case 2
                SaveSetting("belneDexT", "KNTN", "CLSC2", CStr(CheckCLS(2).CheckState))
        End Select

    End Sub
    ''' <summary>
    ''' Saves each of the 16 subject boxes under KAMC plus its index. When no KAMC key exists yet,
    ''' Load falls back to the USER settings SYOU, TYUU and KOUK for indexes 0 to 2, and to
    ''' unchecked for the rest.
    ''' </summary>
    Private Sub CheckKamoku_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _CheckKamoku_1.CheckStateChanged, _CheckKamoku_9.CheckStateChanged, _CheckKamoku_8.CheckStateChanged, _CheckKamoku_7.CheckStateChanged, _CheckKamoku_6.CheckStateChanged, _CheckKamoku_5.CheckStateChanged, _CheckKamoku_4.CheckStateChanged, _CheckKamoku_3.CheckStateChanged, _CheckKamoku_2.CheckStateChanged, _CheckKamoku_15.CheckStateChanged, _CheckKamoku_14.CheckStateChanged, _CheckKamoku_13.CheckStateChanged, _CheckKamoku_12.CheckStateChanged, _CheckKamoku_11.CheckStateChanged, _CheckKamoku_10.CheckStateChanged, _CheckKamoku_0.CheckStateChanged
        If SFin = False Then Exit Sub
        Dim Index As Integer = CInt(eventSender.Tag)

        Select Case Index
            Case 0
                SaveSetting("belneDexT", "KNTN", "KAMC0", CStr(CheckKamoku(0).CheckState))
            Case 1
                SaveSetting("belneDexT", "KNTN", "KAMC1", CStr(CheckKamoku(1).CheckState))
            Case 2
                SaveSetting("belneDexT", "KNTN", "KAMC2", CStr(CheckKamoku(2).CheckState))
            Case 3
                SaveSetting("belneDexT", "KNTN", "KAMC3", CStr(CheckKamoku(3).CheckState))
            Case 4
                SaveSetting("belneDexT", "KNTN", "KAMC4", CStr(CheckKamoku(4).CheckState))
            Case 5
                SaveSetting("belneDexT", "KNTN", "KAMC5", CStr(CheckKamoku(5).CheckState))
            Case 6
                SaveSetting("belneDexT", "KNTN", "KAMC6", CStr(CheckKamoku(6).CheckState))
            Case 7
                SaveSetting("belneDexT", "KNTN", "KAMC7", CStr(CheckKamoku(7).CheckState))
            Case 8
                SaveSetting("belneDexT", "KNTN", "KAMC8", CStr(CheckKamoku(8).CheckState))
            Case 9
                SaveSetting("belneDexT", "KNTN", "KAMC9", CStr(CheckKamoku(9).CheckState))
            Case 10
                SaveSetting("belneDexT", "KNTN", "KAMC10", CStr(CheckKamoku(10).CheckState))
            Case 11
                SaveSetting("belneDexT", "KNTN", "KAMC11", CStr(CheckKamoku(11).CheckState))
            Case 12
                SaveSetting("belneDexT", "KNTN", "KAMC12", CStr(CheckKamoku(12).CheckState))
            Case 13
                SaveSetting("belneDexT", "KNTN", "KAMC13", CStr(CheckKamoku(13).CheckState))
            Case 14
                SaveSetting("belneDexT", "KNTN", "KAMC14", CStr(CheckKamoku(14).CheckState))
            Case 15
                SaveSetting("belneDexT", "KNTN", "KAMC15", CStr(CheckKamoku(15).CheckState))
        End Select

    End Sub
    ''' <summary>
    ''' Saves the two grade-style boxes under NENC0 and NENC1. Load's defaults check the first and
    ''' clear the second.
    ''' </summary>
    Private Sub CheckNen_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _CheckNen_1.CheckStateChanged, _CheckNen_0.CheckStateChanged
        If SFin = False Then Exit Sub
        Dim Index As Integer = CInt(eventSender.Tag)

        Select Case Index
            Case 0
                SaveSetting("belneDexT", "KNTN", "NENC0", CStr(CheckNen(0).CheckState))
            Case 1
                SaveSetting("belneDexT", "KNTN", "NENC1", CStr(CheckNen(1).CheckState))
        End Select

    End Sub
    ''' <summary>
    ''' The room file box and its browse button are usable only while this box is checked.
    ''' OptClass_CheckedChanged applies the same rule when the text file option is chosen.
    ''' </summary>
    Private Sub Checkroom_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Checkroom.CheckStateChanged
        If Checkroom.CheckState = System.Windows.Forms.CheckState.Checked Then
            TextCSVFile(3).Enabled = True
            ComCSVFile(3).Enabled = True
        Else
            TextCSVFile(3).Enabled = False
            ComCSVFile(3).Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Builds the control arrays, then sizes and centres the form. It disables the main MDI window
    ''' and hides frmAutoReport until FormClosing restores them. Next it loads saved choices and any
    ''' paths from an earlier setup. Last, it replays the option handlers so the enabled controls
    ''' match the checked options.
    ''' </summary>
    Private Sub frmSetteiWZ_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim intNEN As String
        Dim intNO As Integer

        ' The designer creates separate controls; these arrays let every handler reach them by the
        ' index in each Tag. They must exist before SFin becomes True, because every guarded
        ' handler indexes into them.
        CheckCLS = New System.Windows.Forms.CheckBox() {_CheckCLS_0, _CheckCLS_1, _CheckCLS_2}
        CheckKamoku = New System.Windows.Forms.CheckBox() {_CheckKamoku_0, _CheckKamoku_1, _CheckKamoku_2, _CheckKamoku_3, _CheckKamoku_4, _CheckKamoku_5, _CheckKamoku_6, _CheckKamoku_7, _CheckKamoku_8, _CheckKamoku_9, _CheckKamoku_10, _CheckKamoku_11, _CheckKamoku_12, _CheckKamoku_13, _CheckKamoku_14, _CheckKamoku_15}
        CheckNen = New System.Windows.Forms.CheckBox() {_CheckNen_0, _CheckNen_1}
        Checkh = New System.Windows.Forms.CheckBox() {_Checkh_0, _Checkh_1}
        ComCSVFile = New System.Windows.Forms.Button() {_ComCSVFile_0, _ComCSVFile_1, _ComCSVFile_2, _ComCSVFile_3}
        ComJikanFile = New System.Windows.Forms.Button() {_ComJikanFile_0, _ComJikanFile_1, _ComJikanFile_2}
        ComMae = New System.Windows.Forms.Button() {_ComMae_0, _ComMae_1, _ComMae_2}
        ComTUGI = New System.Windows.Forms.Button() {_ComTUGI_0, _ComTUGI_1, _ComTUGI_2}
        OptClass = New System.Windows.Forms.RadioButton() {_OptClass_0, _OptClass_1, _OptClass_2, _OptClass_3}
        OptLesson = New System.Windows.Forms.RadioButton() {_OptLesson_0, _OptLesson_1, _OptLesson_2, _OptLesson_3}
        ' Slot 0 is Nothing, so OptTeach(0) cannot be used. The ForEach at the end skips it.
        OptTeach = New System.Windows.Forms.RadioButton() {Nothing, _OptTeach_1, _OptTeach_2, _OptTeach_3}
        Text1 = New REMOVEcrlfTextBox() {_Text1_0, _Text1_1}
        TextCSVFile = New REMOVEcrlfTextBox() {_TextCSVFile_0, _TextCSVFile_1, _TextCSVFile_2, _TextCSVFile_3}
        TextJikanFile = New REMOVEcrlfTextBox() {_TextJikanFile_0, _TextJikanFile_1, _TextJikanFile_2}

        ' From here on the guarded handlers run, so the check state assignments below also fire
        ' their save handlers. Those handlers write the values just read straight back.
        SFin = True

        ' Size is scaled by Define.GSngSysFntHRatio. Resize reapplies the same values, so the form
        ' keeps this size.
        Me.Height = CInt(273.3333333333333 / Define.GSngSysFntHRatio)
        Me.Width = CInt(413.3333333333333 / Define.GSngSysFntHRatio)
        ' Define.gintDAME stays 1 while the wizard is open and goes back to 0 in FormClosing.
        Define.gintDAME = 1

        AtodeFLG = 0
        ' Keeps the current mode so the abandon path in FormClosing can put it back.
        Define.gintModeBAK = Define.gintModeFLG
        Me.CenterToParent()
        mdi2020.Instance.Enabled = False
        frmAutoReport.Instance.Hide()
        ' Starts at 1, so closing from the window's own button asks the user what to do.
        modeFLG = 1
        '登録済みの情報がある場合の注意
        If Define.gintJyugyo > 0 Or Define.gintSJyugyo > 0 Then
            ' Shown when either lesson count is above zero. It is only a warning, and setup
            ' continues after it.
            MsgBox("授業の登録後に名称の簡単設定を行うと、授業設定も影響を受け、エラー原因となる場合があります。" & vbCr & _
            vbCr & "名称の簡単設定を行った後は、必ず授業の再設定を行ってください。", MsgBoxStyle.Exclamation, "警告：すでに授業が登録されています")
        End If

        FClass.Enabled = True
        FClass.Visible = True
        FClass.Top = 0
        FClass.Left = 0
        ' All three pages start as "later" until an option handler or a Next click changes them.
        pintClassSEL = 3
        pintLessonSEL = 3
        pintTeachSEL = 3

        ' The default grade count is a weighted sum of five USER settings. SYOU 1 with the rest 0
        ' gives 6, and SYOU 1 with TYUU 1 gives 9. A sum of 0 falls back to 3. It is used only
        ' when no NEN key has been saved.
        intNO = CInt(6 * CDbl(GetSetting("belneDexT", "USER", "SYOU", "0")) + 3 * CDbl(GetSetting("belneDexT", "USER", "TYUU", "0")) + 3 * CDbl(GetSetting("belneDexT", "USER", "KOUK", "0")) + 2 * CDbl(GetSetting("belneDexT", "USER", "TANK", "0")) + 4 * CDbl(GetSetting("belneDexT", "USER", "DAIG", "0")))
        If intNO = 0 Then intNO = 3
        intNEN = CStr(intNO)

        ' Saved counts win over the defaults: the computed value for grades, and 10 for classes.
        Text1(0).Text = GetSetting("belneDexT", "KNTN", "NEN", intNEN) '学 年
        Text1(1).Text = GetSetting("belneDexT", "KNTN", "KUM", "10") 'クラス数

        Text1(0).Enabled = True : Text1(1).Enabled = True

        ' CShort turns the saved numeric text back into a CheckState, so default 1 is Checked and
        ' 0 is Unchecked.
        CheckNen(0).CheckState = CShort(GetSetting("belneDexT", "KNTN", "NENC0", "1"))
        CheckNen(1).CheckState = CShort(GetSetting("belneDexT", "KNTN", "NENC1", "0"))
        CheckNen(0).Enabled = True : CheckNen(1).Enabled = True

        CheckCLS(0).CheckState = CShort(GetSetting("belneDexT", "KNTN", "CLSC0", "1"))
        CheckCLS(1).CheckState = CShort(GetSetting("belneDexT", "KNTN", "CLSC1", "0"))
        CheckCLS(2).CheckState = CShort(GetSetting("belneDexT", "KNTN", "CLSC2", "0"))
        CheckCLS(0).Enabled = True : CheckCLS(1).Enabled = True : CheckCLS(2).Enabled = True

        Checkh(0).CheckState = CShort(GetSetting("belneDexT", "KNTN", "HFNC0", "1"))
        Checkh(1).CheckState = CShort(GetSetting("belneDexT", "KNTN", "HFNC1", "0"))
        Checkh(0).Enabled = True : Checkh(1).Enabled = True

        ' The file controls start disabled. The handler replay at the end enables the ones that
        ' belong to the checked option.
        TextJikanFile(0).Enabled = False
        TextCSVFile(0).Enabled = False
        ComJikanFile(0).Enabled = False
        ComCSVFile(0).Enabled = False
        Checkroom.Enabled = False
        TextCSVFile(3).Enabled = False : ComCSVFile(3).Enabled = False

        Checkroom.CheckState = System.Windows.Forms.CheckState.Checked

        ' For the first three subject boxes, the fallback is itself a USER setting, so a 1 stored
        ' there starts the box checked.
        CheckKamoku(0).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC0", GetSetting("belneDexT", "USER", "SYOU", "0")))
        CheckKamoku(1).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC1", GetSetting("belneDexT", "USER", "TYUU", "0")))
        CheckKamoku(2).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC2", GetSetting("belneDexT", "USER", "KOUK", "0")))
        CheckKamoku(3).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC3", "0"))
        CheckKamoku(4).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC4", "0"))
        CheckKamoku(5).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC5", "0"))
        CheckKamoku(6).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC6", "0"))
        CheckKamoku(7).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC7", "0"))
        CheckKamoku(8).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC8", "0"))
        CheckKamoku(9).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC9", "0"))
        CheckKamoku(10).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC10", "0"))
        CheckKamoku(11).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC11", "0"))
        CheckKamoku(12).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC12", "0"))
        CheckKamoku(13).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC13", "0"))
        CheckKamoku(14).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC14", "0"))
        CheckKamoku(15).CheckState = CShort(GetSetting("belneDexT", "KNTN", "KAMC15", "0"))

        FLesson.Enabled = False
        FLesson.Visible = False
        FTeach.Enabled = False
        FTeach.Visible = False

        ' Reads stored setup information. When its flag is 1, each nonempty class, subject or
        ' teacher path selects that page's text file option and fills its box, and a room path
        ' checks Checkroom and fills box 3.
        fileinout.subGakujjiniGet()

        If fileinout.gintGakujiFFLG = 1 Then
            If fileinout.gstrClassFile <> "" Then
                OptClass(2).Checked = True
                TextCSVFile(0).Text = fileinout.gstrClassFile
            End If
            If fileinout.gstrRoomFile <> "" Then
                Checkroom.CheckState = System.Windows.Forms.CheckState.Checked
                TextCSVFile(3).Text = fileinout.gstrRoomFile
            End If

            If fileinout.gstrLessonFile <> "" Then
                OptLesson(2).Checked = True
                TextCSVFile(1).Text = fileinout.gstrLessonFile
            End If
            If fileinout.gstrTeachFile <> "" Then
                OptTeach(2).Checked = True
                TextCSVFile(2).Text = fileinout.gstrTeachFile
            End If
        End If


        ' The guide texts are set only the first time this form loads in a session, tracked by
        ' Define.MESfrmSetteiWZ.
        If Define.MESfrmSetteiWZ = 0 Then
            Define.gstrGuideMES(1) = "授業を構成する四つの要素、「クラス・教室・科目・先生」を登録します。" & vbCr & vbCr & _
            "エクセルで作成したテキストファイルがある場合はテキストファイルからの入力を選びます。"
            Define.gstrGuideMES(2) = "以前の時間割データ（イデアのAI時間割）がある場合は、時間割ファイルからの入力を選びます。" & vbCr & vbCr & _
            "ファイルの準備が無い場合は、自動生成や用意されている科目名セットを指定するか、ここでは何もしないで個別にクラス・教室・科目・先生を登録します。"
            Define.gintGuideFLG = 2
            Define.gintGuideNum = 0

            Define.MESfrmSetteiWZ = 1
        End If

        ' Replays the handler for whichever option is checked. This covers options checked in the
        ' designer while SFin was False, whose events the subject and teacher handlers ignored.
        Array.ForEach(OptClass, Sub(RDB As RadioButton)
                                    If RDB.Checked Then
                                        OptClass_CheckedChanged(RDB, New System.EventArgs)
                                    End If
                                End Sub)
        Array.ForEach(OptLesson, Sub(RDB As RadioButton)
                                     If RDB.Checked Then
                                         OptLesson_CheckedChanged(RDB, New System.EventArgs)
                                     End If
                                 End Sub)
        Array.ForEach(OptTeach, Sub(RDB As RadioButton)
                                    If RDB IsNot Nothing AndAlso RDB.Checked Then
                                        OptTeach_CheckedChanged(RDB, New System.EventArgs)
                                    End If
                                End Sub)

    End Sub
    ''' <summary>
    ''' Reapplies the fixed size after any resize once Load has finished.
    ''' </summary>
    Private Sub frmSetteiWZ_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If SFin = False Then Exit Sub

        Me.Height = CInt(273.3333333333333 / Define.GSngSysFntHRatio)
        Me.Width = CInt(413.3333333333333 / Define.GSngSysFntHRatio)

    End Sub
    ''' <summary>
    ''' Runs on every close. For modeFLG 1 it first asks Yes/No/Cancel and stores the answer, and
    ''' Cancel reopens the form. Values 2 and 7 discard and restore the previous mode. Values 0 and
    ''' 6 rebuild data through sMakeKantan, then either offer the lesson wizard or ask whether to
    ''' delete existing lessons.
    ''' </summary>
    Private Sub frmSetteiWZ_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Index As Integer
        Dim i As Integer

        ' The form is hidden first so it stays out of view during the message boxes and data
        ' loads. It is shown again only when the close is cancelled.
        Me.Visible = False

        If modeFLG = 1 Then '終わる前に問い合わせ
            ' MsgBoxResult gives Yes 6, No 7 and Cancel 2, so the answer falls straight into the
            ' Select below. Yes builds the data and No discards.
            modeFLG = MsgBox("簡単設定の内容を有効にして終了しますか", MsgBoxStyle.YesNoCancel, "簡単設定の終了")
            '処理をモードごとに
            If modeFLG = MsgBoxResult.Cancel Then
                'キャンセル
                eventArgs.Cancel = True
                ' Set back to 1 so a later close asks again.
                modeFLG = 1
                Me.Visible = True
                Exit Sub
            End If
        End If

        Select Case modeFLG
            Case 2, 7 '再編集を取りやめての終了
                ' Puts back the mode saved in Load and re-enables the main window and
                ' frmAutoReport. Exit Sub skips the rest because nothing was built.
                Define.gintModeFLG = Define.gintModeBAK

                MainAndSub.subMenuSET() '設定画面の使用可／不可
                mdi2020.Instance.Enabled = True
                Define.gintDAME = 0
                frmAutoReport.Instance.Enabled = True
                frmAutoReport.Instance.Show()
                frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
                Exit Sub

            Case 0, 6 '入力により，先生データを作成して終了
                ' Saves ItteModosi.gintItteFLG, runs sItteCLEAR with the flag at 0, and then
                ' restores it, so the clear runs under flag 0 without losing the earlier value.
                Index = ItteModosi.gintItteFLG
                ItteModosi.gintItteFLG = 0
                ItteModosi.sItteCLEAR()
                ItteModosi.gintItteFLG = Index
                ' Replaces class, room, subject and teacher data according to the three page
                ' selections.
                sMakeKantan() '一括生成

                ' The lesson total is taken here, before sJSLHRsetALL. It is used below to decide
                ' whether to offer deleting registered lessons.
                i = Define.gintJyugyo + Define.gintSJyugyo
                AIgogo.sJSLHRsetALL()
                System.Windows.Forms.Application.DoEvents()

                ' Switches Define.gintModeFLG to 2 before subMenuSET refreshes which setting
                ' screens are usable.
                Define.gintModeFLG = 2 '年間行事の設定に

                MainAndSub.subMenuSET() '設定画面の使用可／不可
                Define.gintUpdateFlg = 1

        End Select

        ' Runs only after a build. If no page was skipped (AtodeFLG 0), the user is asked whether
        ' to continue, and Yes (6) opens a lesson wizard. If any page was skipped, a hint is shown
        ' unless guide messages are off, and modeFLG becomes 0 so the branch without the wizard
        ' runs.
        If modeFLG = 0 Or modeFLG = 6 Then '戻り先設定 
            If AtodeFLG = 0 Then
                modeFLG = MsgBox("引き続き、授業の簡単設定をおこないますか？", MsgBoxStyle.YesNo, "問い合わせ")
            Else
                If Define.gintGuideMSG = 0 Then MsgBox("設定を終わったあとで、授業の簡単設定を行うと、学年単位に授業を一括登録できます。", MsgBoxStyle.OkOnly, "簡単設定")
                modeFLG = 0
            End If

            If modeFLG = 6 Then '授業データ作成
                JKantan.KYomuFlg = 0
                ' With lessons already registered, frmSetteiWZ2a is shown, and a Cancel result
                ' rechecks the lessons and refreshes the lists. With none registered, frmSetteiWZ2
                ' is shown.
                If Define.gintJyugyo > 0 Or Define.gintSJyugyo > 0 Then
                    If (frmSetteiWZ2a.Instance.ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel) Then
                        '戻り
                        JKantan.sJSCheck()
                        MainAndSub.sJSSETALL(False) ' 可変リストの更新
                    End If
                    mdi2020.Instance.Enabled = True
                Else
                    frmSetteiWZ2.Instance.ShowDialog(mdi2020.Instance)
                End If
            Else
                ' i holds the lesson total from before the build. When it is above zero, Yes
                ' zeroes both lesson counts and No rechecks the kept lessons. The lists are
                ' refreshed either way.
                If i > 0 Then
                    Select Case MsgBox("現在登録されている授業を削除しますか", MsgBoxStyle.YesNo, "確認")
                        Case MsgBoxResult.Yes
                            Define.gintJyugyo = 0
                            Define.gintSJyugyo = 0
                            AIgogo.sJSLHRsetALL()
                            MainAndSub.sJSSETALL(False) ' 可変リストの更新

                        Case MsgBoxResult.No
                            JKantan.sJSCheck()
                            MainAndSub.sJSSETALL(False) ' 可変リストの更新

                    End Select
                End If
                ' Lifts the lock set in Load, then re-enables frmAutoReport, repaints it and puts
                ' it behind other windows.
                Define.gintDAME = 0
                mdi2020.Instance.Enabled = True
                frmAutoReport.Instance.Enabled = True
                frmAutoReport.Instance.Show()
                frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
                frmAutoReport.Instance.SendToBack()
            End If
        Else
            Define.gintDAME = 0
            mdi2020.Instance.Enabled = True
            frmAutoReport.Instance.Enabled = True
            frmAutoReport.Instance.Show()
            frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
            frmAutoReport.Instance.SendToBack()
        End If
        ' Processes pending window messages before the close completes.
        System.Windows.Forms.Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Disables every control on the class page, then enables only the group for the chosen option
    ''' and moves focus there. Unchecking fires this too, but the Checked test makes it act only for
    ''' the newly checked button.
    ''' </summary>
    Private Sub OptClass_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _OptClass_0.CheckedChanged, _OptClass_1.CheckedChanged, _OptClass_2.CheckedChanged, _OptClass_3.CheckedChanged
        If eventSender.Checked Then
            Dim Index As Integer = CInt(eventSender.Tag)

            pintClassSEL = Index

            Text1(0).Enabled = False
            Text1(1).Enabled = False
            CheckNen(0).Enabled = False
            CheckNen(1).Enabled = False
            CheckCLS(0).Enabled = False
            CheckCLS(1).Enabled = False
            CheckCLS(2).Enabled = False
            Checkh(0).Enabled = False
            Checkh(1).Enabled = False
            Checkroom.Enabled = False
            TextJikanFile(0).Enabled = False
            TextCSVFile(0).Enabled = False
            ComJikanFile(0).Enabled = False
            ComCSVFile(0).Enabled = False
            TextCSVFile(3).Enabled = False
            ComCSVFile(3).Enabled = False

            Select Case Index

                Case 0
                    Text1(0).Enabled = True
                    Text1(1).Enabled = True
                    CheckNen(0).Enabled = True
                    CheckNen(1).Enabled = True
                    CheckCLS(0).Enabled = True
                    CheckCLS(1).Enabled = True
                    CheckCLS(2).Enabled = True
                    Checkh(0).Enabled = True
                    Checkh(1).Enabled = True
                    ' Generate option: the counts, grade styles, class styles and both Checkh
                    ' boxes become editable.
                    Text1(0).Focus()

                Case 1
                    TextJikanFile(0).Enabled = True
                    ComJikanFile(0).Enabled = True
                    ' Focus moves only while the class panel is visible.
                    If FClass.Visible = True Then ComJikanFile(0).Focus()
                Case 2
                    TextCSVFile(0).Enabled = True
                    ComCSVFile(0).Enabled = True
                    Checkroom.Enabled = True
                    ' Room controls follow Checkroom, matching Checkroom_CheckStateChanged.
                    If Checkroom.CheckState = System.Windows.Forms.CheckState.Checked Then
                        TextCSVFile(3).Enabled = True
                        ComCSVFile(3).Enabled = True
                    Else
                        TextCSVFile(3).Enabled = False
                        ComCSVFile(3).Enabled = False
                    End If
                    If FClass.Visible = True Then ComCSVFile(0).Focus()
                Case 3
                    ComTUGI(0).Focus()
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Same pattern for the subject page. Option 0 enables all 16 preset boxes, 1 the timetable
    ''' box, 2 the text file box, and 3 only focuses Next.
    ''' </summary>
    Private Sub OptLesson_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _OptLesson_0.CheckedChanged, _OptLesson_1.CheckedChanged, _OptLesson_2.CheckedChanged, _OptLesson_3.CheckedChanged
        If SFin = False Then Exit Sub
        If eventSender.Checked Then
            Dim Index As Integer = CInt(eventSender.Tag)

            pintLessonSEL = Index
            Dim i As Integer
            For i = 0 To 15
                CheckKamoku(i).Enabled = False
            Next i
            TextJikanFile(1).Enabled = False
            TextCSVFile(1).Enabled = False
            ComJikanFile(1).Enabled = False
            ComCSVFile(1).Enabled = False

            Select Case Index
                Case 0
                    For i = 0 To 15
                        CheckKamoku(i).Enabled = True
                    Next i
                    CheckKamoku(0).Focus()

                Case 1
                    TextJikanFile(1).Enabled = True
                    ComJikanFile(1).Enabled = True
                    If FLesson.Visible = True Then ComJikanFile(1).Focus()

                Case 2
                    TextCSVFile(1).Enabled = True
                    ComCSVFile(1).Enabled = True
                    If FLesson.Visible = True Then ComCSVFile(1).Focus()
                Case 3
                    ComTUGI(1).Focus()
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for the teacher page, which only has options 1 to 3. Focus moves only while the
    ''' teacher panel is visible.
    ''' </summary>
    Private Sub OptTeach_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _OptTeach_1.CheckedChanged, _OptTeach_2.CheckedChanged, _OptTeach_3.CheckedChanged
        If SFin = False Then Exit Sub
        If eventSender.Checked Then
            Dim Index As Integer = CInt(eventSender.Tag)

            pintTeachSEL = Index
            TextJikanFile(2).Enabled = False
            TextCSVFile(2).Enabled = False
            ComJikanFile(2).Enabled = False
            ComCSVFile(2).Enabled = False

            Select Case Index
                Case 0

                Case 1
                    TextJikanFile(2).Enabled = True
                    ComJikanFile(2).Enabled = True
                    If FTeach.Visible = True Then ComJikanFile(2).Focus()

                Case 2
                    TextCSVFile(2).Enabled = True
                    ComCSVFile(2).Enabled = True
                    If FTeach.Visible = True Then ComCSVFile(2).Focus()
                Case 3
                    ComTUGI(2).Focus()
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Enter runs the Leave validation at once. The key is then passed on unchanged, and only a NUL
    ''' key is marked handled.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Text1_1.KeyPress, _Text1_0.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = CInt(eventSender.Tag)

        If KeyAscii = 13 Then Text1_Leave(Text1(Index), New System.EventArgs())

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Converts wide characters to narrow, then accepts only 1 to 24 and saves the value under NEN
    ''' or KUM. For example, ３ becomes 3 and is saved. 30 classes shows a message, resets the box to
    ''' 24 and selects it without saving. A grade count out of range is only selected, not reset.
    ''' </summary>
    Private Sub Text1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Text1_1.Leave, _Text1_0.Leave
        Dim Index As Integer = CInt(eventSender.Tag)
        Text1(Index).Text = StrConv(Text1(Index).Text, VbStrConv.Narrow)
        Select Case Index
            Case 0
                If IsNumeric(Text1(0).Text) = True Then
                    ' Val must be above 0 and below 25, so whole numbers 1 through 24 pass.
                    If Val(Text1(0).Text) > 0 And Val(Text1(0).Text) < 25 Then
                        'ＳＥ
                        SaveSetting("belneDexT", "KNTN", "NEN", Text1(0).Text)
                    Else
                        MsgBox("学年数は１～２４で指定してください。自動設定できるのは、１～２４学年までです。")
                        Text1_Sel(0)
                    End If
                Else
                    MsgBox("学年数は数字で入力してください")
                    Text1_Sel(0)
                End If

            Case 1
                If IsNumeric(Text1(1).Text) = True Then
                    If Val(Text1(1).Text) > 0 And Val(Text1(1).Text) < 25 Then
                        'ＳＥ
                        SaveSetting("belneDexT", "KNTN", "KUM", Text1(1).Text)
                    Else
                        MsgBox("学級数は１～２４の範囲で指定してください。自動設定できるのは、学年あたり、１～２４学級までです。" & vbCrLf & _
                            "あとで、「設定と表示」-「クラス」と「教室」で必要な数を追加登録してください。")
                        Text1(1).Text = "24"
                        Text1_Sel(1)
                    End If
                Else
                    MsgBox("学級数は数字で入力してください")
                    Text1_Sel(1)
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Selects all the text, when there is any, and focuses the box so the user can retype it.
    ''' </summary>
    Private Sub Text1_Sel(ByVal Index As Integer)
        If Text1(Index).Text <> "" Then
            Text1(Index).SelectionStart = 0 : Text1(Index).SelectionLength = Len(Text1(Index).Text)
        End If
        Text1(Index).Focus()
    End Sub
    ''' <summary>
    ''' Existence check for the text file boxes on the three pages. On failure it shows a message
    ''' and passes the box to MainAndSub.Text_Sel. The Next handlers call this directly and then
    ''' read the box's selection to learn the result.
    ''' </summary>
    Private Sub TextCSVFile_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TextCSVFile_2.Leave, _TextCSVFile_1.Leave, _TextCSVFile_0.Leave, _TextCSVFile_3.Leave
        Dim Index As Integer = CInt(eventSender.Tag)

        Select Case Index
            Case 0
                ' The file check runs only when the matching text-file option is chosen and focus
                ' is on a Next button, so moving to another field on the page raises no message.
                ' Index 3 passes through with no check here.
                If OptClass(2).Checked = True And Me.ActiveControl.Name Like "_ComTUGI_*" Then
                    If Not basCommon.FileExists((TextCSVFile(Index).Text)) Then
                        MsgBox("指定されたテキストデータファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイルのエラー")
                        MainAndSub.Text_Sel(TextCSVFile(Index))
                    End If
                End If
            Case 2
                If OptTeach(2).Checked = True And Me.ActiveControl.Name Like "_ComTUGI_*" Then
                    If Not basCommon.FileExists((TextCSVFile(Index).Text)) Then
                        MsgBox("指定されたテキストデータファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイルのエラー")
                        MainAndSub.Text_Sel(TextCSVFile(Index))
                    End If
                End If
            Case 1
                If OptLesson(2).Checked = True And Me.ActiveControl.Name Like "_ComTUGI_*" Then
                    If Not basCommon.FileExists((TextCSVFile(Index).Text)) Then
                        MsgBox("指定されたテキストデータファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイルのエラー")
                        MainAndSub.Text_Sel(TextCSVFile(Index))
                    End If
                End If
        End Select
        ' Processes pending messages before control returns to the caller.
        System.Windows.Forms.Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Existence check for the three timetable boxes, by index 0, 1 or 2 for the class, subject and
    ''' teacher pages. Each runs only when that page's timetable option is checked and a Next button
    ''' is the active control.
    ''' </summary>
    Private Sub TextJikanFile_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TextJikanFile_2.Leave, _TextJikanFile_1.Leave, _TextJikanFile_0.Leave
        Dim Index As Integer = CInt(eventSender.Tag)

        Select Case Index
            Case 0
                If OptClass(1).Checked = True And Me.ActiveControl.Name Like "_ComTUGI_*" Then
                    If Not basCommon.FileExists(TextJikanFile(Index).Text) Then
                        MsgBox("指定された時間割データファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイルのエラー")
                        MainAndSub.Text_Sel(TextJikanFile(Index))
                    End If
                End If
            Case 1
                If OptLesson(1).Checked = True And Me.ActiveControl.Name Like "_ComTUGI_*" Then
                    If Not basCommon.FileExists(TextJikanFile(Index).Text) Then
                        MsgBox("指定された時間割データファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイルのエラー")
                        MainAndSub.Text_Sel(TextJikanFile(Index))
                    End If
                End If
            Case 2
                If OptTeach(1).Checked = True And Me.ActiveControl.Name Like "_ComTUGI_*" Then
                    If Not basCommon.FileExists(TextJikanFile(Index).Text) Then
                        MsgBox("指定された時間割データファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", MsgBoxStyle.OkOnly, "ファイルのエラー")
                        MainAndSub.Text_Sel(TextJikanFile(Index))
                    End If
                End If
        End Select
        System.Windows.Forms.Application.DoEvents()

    End Sub
    ''' <summary>
    ''' Called from FormClosing. For each page it zeroes the matching Define count and reloads data
    ''' for the recorded choice, or adds that page's bit to AtodeFLG when the choice is 3. It then
    ''' calls MainAndSub.sTanninSet for every class. Class and room counts are zeroed together
    ''' because the class page also produces rooms.
    ''' </summary>
    Friend Sub sMakeKantan()
        Dim i As Integer
        Dim j As Integer
        Dim strFNAME As String

        Select Case pintClassSEL '1ページ目
            Case 0
                Define.gintClass = 0 'クラス数を決定
                Define.gintRoom = 0 '教室数を決定
                sMakeClassRoom()
                MainAndSub.subColCRset()
            Case 1
                Define.gintClass = 0 'クラス数を決定
                Define.gintRoom = 0 '教室数を決定
                ' A path ending in ide, or in idex after trimming, in any letter case, goes to
                ' funGetIdeFile2, and whatever strFNAME holds afterwards is written back to the
                ' box. Any other path goes to subGetiddFILE, followed by subColCRset. So a.IDE
                ' takes the first branch and a.txt the second. Each page passes its own selector
                ' string.
                If (LCase(Microsoft.VisualBasic.Right(TextJikanFile(0).Text, 3)) = "ide") OrElse (LCase(Microsoft.VisualBasic.Right(Trim(TextJikanFile(0).Text), 4)) = "idex") Then
                    strFNAME = TextJikanFile(0).Text                             'イデファイル
                    fileinout.funGetIdeFile2(strFNAME, " CR   ")     '時間割ファイルから必要分読込
                    TextJikanFile(0).Text = strFNAME
                Else
                    i = fileinout.subGetiddFILE(TextJikanFile(0).Text, " C    ")   'デフォルトファイルから必要分読込

                    MainAndSub.subColCRset()
                End If
            Case 2
                Define.gintClass = 0 'クラス数を決定
                Define.gintRoom = 0 '教室数を決定
                ' Reads the class text file, then the room file only while Checkroom is checked.
                fileinout.subClassGet(TextCSVFile(0).Text, 1)
                If Checkroom.CheckState = System.Windows.Forms.CheckState.Checked Then fileinout.subRoomGet(TextCSVFile(3).Text)
                MainAndSub.subColCRset()
            Case 3
                AtodeFLG = 1
        End Select

        Select Case pintLessonSEL '2ページ目
            Case 0
                Define.gintLesson = 0 '科目数を決定
                ' Each checked preset box loads a .dat file named after its caption from
                ' Define.gstrAplPath. gintLesson is zeroed once before the loop, not once per
                ' file.
                For i = 0 To 15
                    If CheckKamoku(i).CheckState = System.Windows.Forms.CheckState.Checked Then fileinout.subKamGet(Define.gstrAplPath & CheckKamoku(i).Text & ".dat")
                Next i
                MainAndSub.subColLset()
            Case 1
                Define.gintLesson = 0 '科目数を決定
                ' Same extension test as the class page, using the subject timetable box.
                If (LCase(Microsoft.VisualBasic.Right(TextJikanFile(1).Text, 3)) = "ide") OrElse (LCase(Microsoft.VisualBasic.Right(Trim(TextJikanFile(1).Text), 4)) = "idex") Then
                    strFNAME = TextJikanFile(1).Text
                    fileinout.funGetIdeFile2(strFNAME, "   L  ")
                    TextJikanFile(1).Text = strFNAME
                Else
                    i = fileinout.subGetiddFILE(TextJikanFile(1).Text, "  L   ")
                    MainAndSub.subColLset()
                End If
            Case 2
                Define.gintLesson = 0 '科目数を決定
                fileinout.subKamGet(TextCSVFile(1).Text)
                MainAndSub.subColLset()
            Case 3
                ' Adds to whatever the class page set, so skipping both classes and subjects gives
                ' 1 + 2 = 3.
                AtodeFLG = AtodeFLG + 2
        End Select

        Select Case pintTeachSEL '3ページ目
            ' No action for 0, which the teacher page never offers.
            Case 0
            Case 1
                Define.gintTeach = 0

                ' Same extension test as the class page, using the teacher timetable box.
                If (LCase(Microsoft.VisualBasic.Right(TextJikanFile(2).Text, 3)) = "ide") OrElse (LCase(Microsoft.VisualBasic.Right(Trim(TextJikanFile(2).Text), 4)) = "idex") Then
                    strFNAME = TextJikanFile(2).Text
                    fileinout.funGetIdeFile2(strFNAME, "    T ")
                    TextJikanFile(2).Text = strFNAME
                Else
                    i = fileinout.subGetiddFILE(TextJikanFile(2).Text, "   T  ")
                    MainAndSub.subColTset()
                End If

            Case 2
                Define.gintTeach = 0

                fileinout.subTeachGet(TextCSVFile(2).Text)
                MainAndSub.subColTset()
            Case 3
                AtodeFLG = AtodeFLG + 4
        End Select

        '学活時間の設定
        If Define.gintClass > 0 Then
            ' Runs sTanninSet for each class number from 1 to gintClass. With no classes the guard
            ' above skips it.
            For j = 1 To Define.gintClass
                MainAndSub.sTanninSet(j)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Generates classes and rooms from the counts and styles on the class page, then loads special
    ''' rooms from 特別教室.dat in the application path. Because of On Error Resume Next, any failing
    ''' step is skipped and the next one runs.
    ''' </summary>
    Private Sub sMakeClassRoom()

        On Error Resume Next
        Dim intGAK As Integer
        Dim intKUM As Integer
        Dim strHHH As String
        Dim intNNN As Integer
        Dim intCCC As Integer

        ' Val stops at the first character that is not part of a number, so empty text gives 0.
        intGAK = CInt(Val(Text1(0).Text))
        intKUM = CInt(Val(Text1(1).Text))

        ' The separator is the full-width dash, the same one the sample label uses.
        If Checkh(0).CheckState = System.Windows.Forms.CheckState.Checked Then
            strHHH = "－"
        Else
            strHHH = ""
        End If
        ' Grade-style mask: the first box gives 1, the second 2, and both give 3.
        intNNN = 0
        If CheckNen(0).CheckState = System.Windows.Forms.CheckState.Checked Then intNNN = 1
        If CheckNen(1).CheckState = System.Windows.Forms.CheckState.Checked Then intNNN = intNNN + 2
        ' Class-style mask: the three boxes give 1, 2 and 4, so checking the first and third gives
        ' 5.
        intCCC = 0
        If CheckCLS(0).CheckState = System.Windows.Forms.CheckState.Checked Then intCCC = intCCC + 1
        If CheckCLS(1).CheckState = System.Windows.Forms.CheckState.Checked Then intCCC = intCCC + 2
        If CheckCLS(2).CheckState = System.Windows.Forms.CheckState.Checked Then intCCC = intCCC + 4
        ' Six grades with the TYUU and KOUK settings both 1 select subMakeClassRoomTK. GetSetting
        ' returns text, and Option Strict Off lets it compare with 1 as a number. Both calls pass
        ' the state of Checkh(1) and True.
        If intGAK = 6 And GetSetting("belneDexT", "USER", "TYUU", 0) = 1 And GetSetting("belneDexT", "USER", "KOUK", 0) = 1 Then
            MainAndSub.subMakeClassRoomTK(intGAK, intKUM, strHHH, intNNN, intCCC, _Checkh_1.Checked, True)
        Else
            MainAndSub.subMakeClassRoom(intGAK, intKUM, strHHH, intNNN, intCCC, _Checkh_1.Checked, True)
        End If
        fileinout.subRoomGet(Define.gstrAplPath & "特別教室.dat")

        On Error GoTo 0
    End Sub

End Class

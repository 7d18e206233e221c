' Lets the user tick subjects from a paged grid of generated check boxes and give each ticked
' subject an order number in the text box beside it, then passes that order on when the form
' closes. The shared gintSenLesson array holds, for each subject index, a selection flag FLG and
' an order iJUN. Ticking appends the subject at intTjunMax + 1, unticking removes it and closes
' the gap, and typing a number moves it while shifting the others. Load builds the control arrays,
' and layout runs through DialogDesigner.DialogDesign with frmTSLessonSELchkbox as its callback.
' The closetype field, set by the buttons, decides in FormClosing whether the close is cancelled,
' only refreshes frmSJyugyo, or writes the order into Sentaku and opens frmTSTeachSEL.
Option Strict Off
Option Explicit On

	
Partial Public Class frmTSLessonSEL
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' How FormClosing treats the close: 1 after Next, 2 for cancel, 3 to cancel the close once.
	''' The default of 2 sends a close from the title bar down the cancel path.
	''' </summary>
	Private closetype As Integer = 2
	''' <summary>
	''' LowPer is the number of rows per column. It follows the font ratio: 7 gives 26, 10 gives 20
	''' and 13 gives 14. PageNow is the 1-based page that is showing.
	''' </summary>
	Dim WidthMax, PagePer, PageMax, PageLow, PageNow, LowPer As Integer
	
	Dim teaRes As Integer
	''' <summary>
	''' Highest order number given so far. The next ticked subject with no order gets this plus one.
	''' </summary>
	Dim intTjunMax As Integer
	
	''' <summary>
	''' Indexed by subject number from 1 to gintLesson. Element 0 is the designer template whose
	''' font, height and width scale all the others.
	''' </summary>
	Public txtSenPrin() As BelneDex.REMOVEcrlfTextBox
	Public chkSenPrn1() As System.Windows.Forms.CheckBox
	
    Private sFin As Boolean = sFin
    Private Shared _instance As frmTSLessonSEL

    ''' <summary>
    ''' A new form is built whenever the earlier one has been disposed, for example after Close.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmTSLessonSEL
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmTSLessonSEL
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Moves subject iTD to the order now typed in its box and shifts the ticked subjects in
    ''' between by one. Example: A..D hold 1..4 and D gets 2, so iFrom=2 and iTO=4; B and C become 3
    ''' and 4, and D becomes 2. The caller must already have clamped the typed value to
    ''' 1..intTjunMax.
    ''' </summary>
    Private Sub gintSenlessonR(ByVal iTD As Integer)
		Dim i As Integer
		Dim iFrom As Integer
		Dim iTO As Integer
        '-----科目の順番の移動-----
        '-----上へ移動-----
        If gintSenLesson(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
            iFrom = CInt(Val(txtSenPrin(iTD).Text))
            iTO = gintSenLesson(iTD).iJUN
            For i = 1 To Define.gintLesson
                If gintSenLesson(i).FLG = 1 Then
                    ' The range tests leave iTD itself out of the shift, because its old order
                    ' sits on the open end of the range.
                    If gintSenLesson(i).iJUN >= iFrom And gintSenLesson(i).iJUN < iTO Then
                        gintSenLesson(i).iJUN = gintSenLesson(i).iJUN + 1
                        txtSenPrin(i).Text = gintSenLesson(i).iJUN
                    End If
                End If
            Next i
            gintSenLesson(iTD).iJUN = iFrom

            '-----下へ移動-----
        ElseIf gintSenLesson(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then
            iFrom = gintSenLesson(iTD).iJUN
            iTO = CInt(Val(txtSenPrin(iTD).Text))
            For i = 1 To Define.gintLesson
                If gintSenLesson(i).FLG = 1 Then
                    If gintSenLesson(i).iJUN > iFrom And gintSenLesson(i).iJUN <= iTO Then
                        gintSenLesson(i).iJUN = gintSenLesson(i).iJUN - 1
                        txtSenPrin(i).Text = gintSenLesson(i).iJUN
                    End If
                End If
            Next i
            gintSenLesson(iTD).iJUN = iTO
        End If
    End Sub

	''' <summary>
	''' Takes iTD out of the order, moves every later order down by one, and rebuilds intTjunMax as
	''' the largest order left. Example: orders 1, 2, 3 with 2 removed become 1, 2, and intTjunMax
	''' is 2. Unordered subjects hold 0 and are untouched as long as the removed order was at least
	''' 1.
	''' </summary>
	Private Sub gintSenlessonD(ByVal iTD As Integer)
		Dim i As Integer
		Dim iFrom As Integer
		'----- 科目の順番の切り落とし -----
		iFrom = gintSenLesson(iTD).iJUN
		gintSenLesson(iTD).iJUN = 0
		'-----科目活用No.の取り消し-----
		gintSenLesson(iTD).FLG = 0
		'-----科目番号の表示を消す-----
        txtSenPrin(iTD).Text = ""
		'-----間をつめる-----
		Dim intTjunMaxReturn As Integer = 0
		For i = 1 To Define.gintLesson
			If iFrom <= gintSenLesson(i).iJUN Then
                gintSenLesson(i).iJUN = gintSenLesson(i).iJUN - 1
                txtSenPrin(i).Text = gintSenLesson(i).iJUN
			End If
            If gintSenLesson(i).iJUN > intTjunMaxReturn Then
                intTjunMaxReturn = gintSenLesson(i).iJUN
            End If
        Next i
        intTjunMax = intTjunMaxReturn
    End Sub

	''' <summary>
	''' Wired to every generated check box in frmTSLessonSELchkbox, and the Tag gives the subject
	''' index. Setting CheckState anywhere in this class runs this handler, so search, select all,
	''' pre-ticking and layout all give out orders here.
	''' </summary>
	Private Sub chkSenPrn1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        '-----ボックスの状態により順序の設定-----
        Dim Index As Integer = CInt(eventSender.Tag)
		If Index = 0 Then Exit Sub
        If chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
            gintSenLesson(Index).FLG = 1
            If gintSenLesson(Index).iJUN > 0 Then
                '既に順番が決まっている科目
                txtSenPrin(Index).Text = gintSenLesson(Index).iJUN
            Else
                '順序の設定の設定が未
                intTjunMax = intTjunMax + 1
                gintSenLesson(Index).iJUN = intTjunMax
                txtSenPrin(Index).Text = gintSenLesson(Index).iJUN
            End If
        Else
            '台帳に記載されていない科目が変更された場合
            Call gintSenlessonD(Index)
        End If
    End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        MainAndSub.subHELPOpen("html/05051xwx.htm")
    End Sub

	''' <summary>
	''' Ticks each subject whose trimmed name contains the trimmed input. It never unticks. Boxes
	''' that are already ticked raise no event and keep their order, and newly ticked ones are
	''' appended in index order. The Static flag blocks a second search while the input box is open.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		Static searching As Boolean
		Dim ws As String
		Dim i As Integer
		If searching = True Then Exit Sub
		searching = True
		
		' Any failing statement from here on is skipped rather than raised.
		On Error Resume Next
		Dim wsdefault As String
		Dim flg As Integer
		If gintLesson > 0 Then
			flg = 0
			wsdefault = ""
			ws = FenteRio.InhInputBox("検索する科目名称を入力してください" & vbCr & vbCr & "名称に検索文字列が含まれる科目にチェックをつけます", "科目名称の検索", wsdefault, -1, -1)
			If ws <> "" Then
				For i = 1 To Define.gintLesson
					If InStr(Trim(Lesson(i).strName), Trim(ws)) <> 0 Then
						flg = 1
						chkSenPrn1(i).CheckState = System.Windows.Forms.CheckState.Checked
						
					End If
				Next i
				If flg = 0 Then
					MsgBox("[" & ws & "]" & "を含む科目が見つかりませんでした", MsgBoxStyle.Critical, "科目名称の検索")
				End If
			End If
		End If
		searching = False
		
	End Sub

    ''' <summary>
    ''' Tag chooses the action: 0 Next, 1 Cancel, 2 select all, 3 clear all, 4 next page.
    ''' </summary>
    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_5.Click, _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click
		Dim Flg, Index As Integer
		Dim it As Integer 'ページ番号
		Index = eventSender.Tag
		Select Case Index
			Case 0 '科目選択表示（次へ）
				Flg = 0
				For it = 1 To gintLesson
                    If chkSenPrn1(it).CheckState = System.Windows.Forms.CheckState.Checked Then
                        Flg = Flg + 1
                    End If
				Next it
				If Flg = 0 Then
					MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                    Exit Select
				End If
				' Matches the clamp of intTjunMax to 50 in FormClosing.
				If Flg > 50 Then
                    MsgBox("選択されている科目の数が多すぎます。一つの時間には５０以下を選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                    Exit Select
				End If
                closetype = 1
                Me.Close()
            Case 1 '科目選択ｷｬﾝｾﾙ
                ' Yes leads to the cancel path in FormClosing. No leaves the form open.
                Select Case MsgBox("科目やクラスの設定を行わずに選択授業の登録を終わりますか", MsgBoxStyle.YesNo, "選択授業の新規登録")
                    Case MsgBoxResult.Yes, MsgBoxResult.Ok
                        closetype = 2
                        Me.Close()
                    Case MsgBoxResult.No
                        ' closetype 3 makes FormClosing cancel the close that the button's
                        ' DialogResult starts, then fall back to 2.
                        closetype = 3
                        Exit Sub  'mod 2007/06/13 Return→Exit Sub 再表示する際CHK押下を無効とする
                End Select
                Exit Select
            ' Each tick goes through chkSenPrn1_CheckStateChanged, so subjects with no order are
            ' numbered in index order, and clearing all removes each order in turn.
            Case 2 '科目の全選択
                For it = 1 To gintLesson
                    chkSenPrn1(it).CheckState = System.Windows.Forms.CheckState.Checked
                Next it
            Case 3 '科目の全解除
                For it = 1 To gintLesson
                    chkSenPrn1(it).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next it
            ' Hides the current page and shows the next one, wrapping from PageMax back to 1.
            ' Example: with PagePer 40 and PageNow 1, subjects 1-40 are hidden and 41-80 shown,
            ' stopping at gintLesson.
            Case Is = 4
                Dim q As Integer
                For q = (PageNow - 1) * PagePer + 1 To (PageNow * PagePer)
                    If q > gintLesson Then
                        Exit For
                    End If
                    chkSenPrn1(q).Visible = False
                    txtSenPrin(q).Visible = False
                Next q
                PageNow = PageNow + 1
                If PageMax < PageNow Then
                    PageNow = 1
                End If

                For q = (PageNow - 1) * PagePer + 1 To (PageNow * PagePer)
                    If q > gintLesson Then
                        Exit For
                    End If
                    chkSenPrn1(q).Visible = True
                    txtSenPrin(q).Visible = True
                Next q
        End Select
    End Sub


    ''' <summary>
    ''' Order matters: the arrays and a zeroed gintSenLesson must exist before layout. Layout must
    ''' run before enabling and pre-ticking, and the controls join the form last.
    ''' </summary>
    Private Sub frmTSLessonSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim ClW, uA As Integer

        '月ごとに科目の順序を記憶 追加 2018/05/08
        Dim iTsn As Integer


        intTjunMax = 0
        CntMake.CheckBoxARM(chkSenPrn1, Define.gintLesson)
        CntMake.TextBoxARM(txtSenPrin, Define.gintLesson)
        txtSenPrin(0) = _txtSenPrin_0
        chkSenPrn1(0) = _chkSenPrn1_0
        ' ReDim without Preserve clears every flag and order, which agrees with intTjunMax = 0
        ' above. gintSenTeach keeps its contents.
        ReDim gintSenLesson(Define.gintLesson + 2 - 1)
        ReDim Preserve gintSenTeach(Define.gintTeach + 2 - 1)

        _comSenPrn1_5.Visible = False
        ' Only gintPrnBANGO 41 shows _comSenPrn1_5 and moves Command1. The other listed values
        ' keep the default layout.
        Select Case gintPrnBANGO
            Case 1, 7
            Case 4
            Case 41
                Command1.Left = 360
                _comSenPrn1_5.Visible = True
        End Select

        '文字サイズ処理を追加 2014/02/22
        Define.gintFontRatioL = CShort(GetSetting("belneDexT", "SIZE", "FontRatioL", 10))

        ' Checking a radio button here already fires Option4_CheckedChanged, which saves the ratio
        ' and lays out once before the Paint call below.
        Select Case Define.gintFontRatioL
            Case 7
                _Option4_7.Checked = True
            Case 10
                _Option4_10.Checked = True
            Case 13
                _Option4_13.Checked = True
        End Select


        ' Example: ratio 7 gives 20 + 6 = 26 rows, and ratio 13 gives 20 - 6 = 14.
        LowPer = 20 + 2 * (10 - Define.gintFontRatioL)

        'マルチページ対応 追加 2014/02/22
        PageNow = 1

        ' The layout callback sets each CheckState from FLG, which is all 0 at this point.
        Call frmTSLessonSEL_Paint(Me)

        'n科目の削除不可 mod 2014/02/22
        '-----誤削除防止（選択科目なし）-----
        If gintJyugyo = 0 Then
            Dim ctl As Object

            ' With gintJyugyo 0, everything is disabled first, and only subjects for which fCLhave
            ' returns 1 for a class of the matching tNen row are enabled again.
            For Each ctl In txtSenPrin : ctl.Enabled = False : Next
            For Each ctl In chkSenPrn1 : ctl.Enabled = False : Next

            '-----台帳に科目（クラス）が設置されていたなら-----
            For ClW = 1 To 19
                ' Looks for the tNen row whose CC equals the class of the first CRLT entry of
                ' Sentaku(gintSNameSS). If none matches, iTsn stays 0 and row 0 is used.
                If tNen(ClW).CC = Define.Sentaku(gintSNameSS).CRLT(1).intC Then
                    iTsn = ClW '月ごとに科目の順序を記憶 追加 2018/05/08
                    Exit For
                End If
            Next ClW
            '-----選択科目をモニターONに-----
            For uA = 1 To gintLesson
                For ClW = 1 To tNen(iTsn).iCC(0)
                    If JKantan.fCLhave(tNen(iTsn).iCC(ClW), uA) = 1 Then
                        txtSenPrin(uA).Enabled = True
                        chkSenPrn1(uA).Enabled = True
                    End If
                Next ClW
            Next uA
        End If

        '-----誤挿入防止-----
        Dim nn As Integer
        nn = 0
        For uA = 1 To Define.gintLesson
            If txtSenPrin(uA).Enabled = True Then
                nn = nn + 1
            End If
        Next uA
        ' When fewer than 4 text boxes are enabled, every subject is enabled again.
        If nn < 4 Then
            For uA = 1 To Define.gintLesson
                txtSenPrin(uA).Enabled = True
                chkSenPrn1(uA).Enabled = True
            Next uA
        End If

        '-----指定されている科目がチェック-----
        If gintSansyo > 0 Then
            ' Ticks the subjects of the referenced entry in CRLT order, so they are numbered in
            ' that sequence. Example: intL 5 then 2 gives subject 5 order 1 and subject 2 order 2.
            ' Only unticked boxes are changed, so each fires the handler once.
            For nn = 1 To Define.Sentaku(gintSansyo).intCRLTMAX
                If chkSenPrn1(Define.Sentaku(gintSansyo).CRLT(nn).intL).CheckState = System.Windows.Forms.CheckState.Unchecked Then
                    chkSenPrn1(Define.Sentaku(gintSansyo).CRLT(nn).intL).CheckState = System.Windows.Forms.CheckState.Checked
                End If
            Next nn
        End If
        'マルチページに対応 mod 2014/02/22
        '------科目選択フォームの作成-----

        CntMake.ReduceTextLength(chkSenPrn1, 16) 'コントロールの生成より前から見た目の幅が縮小されないように,文字列幅算出方法を変更 2013/04/12
        ' Generated controls join the form only after they have been sized and placed.
        Me.Controls.AddRange(chkSenPrn1)
        Me.Controls.AddRange(txtSenPrin)

    End Sub

	''' <summary>
	''' Layout callback. For each subject it sets colour, position, page visibility, fonts and sizes
	''' scaled by gintFontRatioL / 10, the order text and the handlers. It runs again on every font
	''' change.
	''' </summary>
	Private Sub frmTSLessonSELchkbox()

        Dim SenlMaru As Integer

        For SenlMaru = 1 To gintLesson
            '-----科目の設定-----
            '１８０度受験者側から見ても表示 ﾁｪｯｸﾎﾞｯｸｽの場所
            If gintLColorFlg = 0 Then

                '1465fix　色分け指定がない時は黒にする
                chkSenPrn1(SenlMaru).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)

            Else

                chkSenPrn1(SenlMaru).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(SenlMaru).lngColor)

            End If


            'ここから
            chkSenPrn1(SenlMaru).Top = ((((((SenlMaru - 1) Mod PagePer Mod LowPer) * 280) / LowPer) * 20) + 1000) * 0.06666666666666667 / GSngSysFntHRatio
            ' Column = Int(((n-1) Mod PagePer)/LowPer). CShort(True) is -1, so ratio 7 divides by
            ' LowPer - 1. Example: LowPer 20 and n=25 give column 1, so 1700 + 600 = 2300 twips,
            ' which is about 153 px before the ratio.
            chkSenPrn1(SenlMaru).Left = (((((Int((((SenlMaru - 1) Mod PagePer) / LowPer))) * 1700) / (LowPer + CShort(gintFontRatioL = 7))) * 20) + 600) * 0.06666666666666667 / GSngSysFntHRatio
        
        'ここまで
            chkSenPrn1(SenlMaru).Text = Trim(Lesson(SenlMaru).strName)
        'マルチページに対応 mod 2014/02/22
        chkSenPrn1(SenlMaru).Visible = (Int((SenlMaru - 1) / PagePer) + 1) = PageNow
        chkSenPrn1(SenlMaru).TabIndex = SenlMaru
        chkSenPrn1(SenlMaru).Font = FenteRio.NFontSize(chkSenPrn1(SenlMaru).Font, chkSenPrn1(0).Font.SizeInPoints * gintFontRatioL / 10)
        chkSenPrn1(SenlMaru).Height = chkSenPrn1(0).Height * gintFontRatioL / 10
        'マルチページに対応　文字サイズに伴い幅を調整 追加 2014/02/22
        chkSenPrn1(SenlMaru).Width = (15 * chkSenPrn1(0).Width * gintFontRatioL / 10 - CShort(gintFontRatioL <> 10) * 50 - CShort(gintFontRatioL = 13) * 280) * 0.06666666666666667
        
        'コントロールの生成より前から見た目の幅が縮小されないように,文字列幅算出方法を変更 2013/04/12 START
        'なが〜い科目のときの特別処理
        If Len(Trim(Lesson(SenlMaru).strName)) >= 6 Then
            ToolTip1.SetToolTip(chkSenPrn1(SenlMaru), Trim(Lesson(SenlMaru).strName))
            chkSenPrn1(SenlMaru).Font = FenteRio.NFontSize(chkSenPrn1(SenlMaru).Font, chkSenPrn1(SenlMaru).Font.SizeInPoints - 2)
            If Len(Trim(Lesson(SenlMaru).strName)) >= 9 Then
                chkSenPrn1(SenlMaru).Font = FenteRio.NFontSize(chkSenPrn1(SenlMaru).Font, chkSenPrn1(SenlMaru).Font.SizeInPoints - 1.5)
            End If
        End If
        'コントロールの生成より前から見た目の幅が縮小されないように,文字列幅算出方法を変更 2013/04/12 END
        '-----入力域の設定-----
        txtSenPrin(SenlMaru).Font = FenteRio.NFontSize(txtSenPrin(SenlMaru).Font, txtSenPrin(0).Font.SizeInPoints * gintFontRatioL / 10)
        txtSenPrin(SenlMaru).Height = txtSenPrin(0).Height * gintFontRatioL / 10
        'マルチページに対応　文字サイズに伴い幅を調整 追加 2014/02/22
        txtSenPrin(SenlMaru).Width = txtSenPrin(0).Width * (10 + gintFontRatioL) / 20
        '１８０度受験者側から見ても表示　テキストボックスの場所
        txtSenPrin(SenlMaru).Top = ((((((SenlMaru - 1) Mod PagePer Mod LowPer) * 280) / LowPer) * 20) + 1000) * 0.06666666666666667 / GSngSysFntHRatio
        ' The text box sits directly left of its check box.
        txtSenPrin(SenlMaru).Left = chkSenPrn1(SenlMaru).Left - txtSenPrin(SenlMaru).Width
        'マルチページに対応 mod 2014/02/22
        txtSenPrin(SenlMaru).Visible = (Int((SenlMaru - 1) / PagePer) + 1) = PageNow
        txtSenPrin(SenlMaru).TabIndex = SenlMaru

        ' Removing before adding keeps a single subscription each when layout runs again.
        RemoveHandler txtSenPrin(SenlMaru).Enter, AddressOf txtSenPrin_Enter
        RemoveHandler txtSenPrin(SenlMaru).KeyPress, AddressOf txtSenPrin_KeyPress
        RemoveHandler txtSenPrin(SenlMaru).Leave, AddressOf txtSenPrin_Leave

        ' Orders outside 1..gintLesson are reset to 0 and shown as empty.
        If gintSenLesson(SenlMaru).iJUN > 0 And gintSenLesson(SenlMaru).iJUN <= Define.gintLesson Then
            txtSenPrin(SenlMaru).Text = gintSenLesson(SenlMaru).iJUN
        Else
            gintSenLesson(SenlMaru).iJUN = 0
            txtSenPrin(SenlMaru).Text = ""
        End If
        '入力域へのキー操作の対応
        AddHandler txtSenPrin(SenlMaru).Enter, AddressOf txtSenPrin_Enter
        AddHandler txtSenPrin(SenlMaru).KeyPress, AddressOf txtSenPrin_KeyPress
        AddHandler txtSenPrin(SenlMaru).Leave, AddressOf txtSenPrin_Leave

        '選択科目ｸﾘｯｸ時のｵﾌﾟｼｮﾝ機能の実現

        RemoveHandler chkSenPrn1(SenlMaru).CheckStateChanged, AddressOf chkSenPrn1_CheckStateChanged
        AddHandler chkSenPrn1(SenlMaru).CheckStateChanged, AddressOf chkSenPrn1_CheckStateChanged
        ' FLG 0 or 1 maps to Unchecked or Checked. The handler is already attached here, so a
        ' change gives out or removes an order.
        chkSenPrn1(SenlMaru).CheckState = gintSenLesson(SenlMaru).FLG
    Next SenlMaru
End Sub

	Private Sub frmTSLessonSEL_Paint(ByVal eventSender As System.Object)
        ' Sends the form, the template and the page button, with the counts and paging fields, to
        ' the shared layout along with the callback.
        Call DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, gintFontRatioL, gintLesson, New Task(AddressOf frmTSLessonSELchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
    End Sub

	Private Sub frmTSLessonSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim idx As Integer
        Try

            ' Cancels this one close and falls back to 2, so the next close goes ahead.
            If closetype = 3 Then
                'フォーム閉じるイベントをキャンセル
                eventArgs.Cancel = True
                closetype = 2
                Exit Sub
            End If

            If frmSJyugyo.Instance.Visible = False Then
                frmSJyugyo.Instance.Show()
            End If

            ' Lets the newly shown frmSJyugyo handle pending messages before the bookkeeping
            ' below.
            System.Windows.Forms.Application.DoEvents()
            '-----科目順序の入出-----
            Dim Index As Integer
            Dim i As Integer
            ' FLG is copied again from the boxes in case it is out of step.
            For Index = 1 To Define.gintLesson
                '----- テストは行わない -----
                If chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
                    gintSenLesson(Index).FLG = 1
                Else
                    gintSenLesson(Index).FLG = 0
                End If
            Next Index

            '-----科目受付の場合-----
            If closetype = 2 Then
                frmSJyugyo.Instance.grdSJyu_ALL()
                frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
                mdi2020.Instance.Enabled = True

            Else
                ' Builds the list by position: element k holds a copy of the subject with order k,
                ' and iNum is its index. Example: subject 3 with order 1 and subject 7 with order
                ' 2 give WK(1).iNum=3 and WK(2).iNum=7.
                ReDim WKintPrnOptTeach(Define.gintLesson + 2 - 1)
                If intTjunMax > 50 Then intTjunMax = 50

                For Index = 1 To Define.gintLesson
                    If Index <= intTjunMax Then
                        For i = 1 To Define.gintLesson
                            If gintSenLesson(i).iJUN = Index Then
                                WKintPrnOptTeach(Index) = gintSenLesson(i).Clones
                                WKintPrnOptTeach(Index).iNum = i
                                Exit For
                            End If
                        Next i
                    Else
                        WKintPrnOptTeach(Index).FLG = 0
                        WKintPrnOptTeach(Index).iNum = 0
                    End If
                Next Index

                If intTjunMax > Define.intTjunMaxMAX Then
                    Define.intTjunMaxMAX = intTjunMax
                End If
                WKintPrnOptTeach(0).iNum = intTjunMax
                ' The slot count only grows here.
                If Sentaku(gintSNameSS).intCRLTMAX < intTjunMax Then
                    Sentaku(gintSNameSS).intCRLTMAX = intTjunMax    '国語＆数学同一クラス＆集計の場合の処理 mod 2012/04/13
                End If

                ReDim gintSenTeach(Define.gintTeach + 2 - 1)
                gintSenTeach(0).iNum = 0

                ' Same tNen lookup as in Load. If nothing matches, idx stays 0.
                For i = 1 To 19
                    If Define.tNen(i).CC = Define.Sentaku(gintSNameSS).CRLT(1).intC Then '変更デフォルトCから変更
                        '----- 台帳に科目（クラス）が設置されていたなら -----
                        idx = i
                        Exit For
                    End If
                Next i

                '参照
                i = 0
                ' i counts the teachers flagged from the referenced entry, and the class teachers
                ' are used only when it stays 0.
                If gintSansyo > 0 Then
                    '----- １つの科目を対象にしているとき -----
                    For Index = 1 To Sentaku(gintSansyo).intCRLTMAX
                        If Sentaku(gintSansyo).CRLT(Index).intT > 0 And Sentaku(gintSansyo).CRLT(Index).intT <= Define.gintTeach Then
                            gintSenTeach(Sentaku(gintSansyo).CRLT(Index).intT).FLG = 1
                            i = i + 1
                        End If
                    Next Index
                End If

                '参照の有る無し関係なく、クラスを選択したらクラス、学年、学校を採用

                'クラス採用処理
                For Index = 1 To Sentaku(gintSNameSS).intCRLTMAX
                    If Index <= intTjunMax Then
                        ' Names of the chosen subjects are appended in order to whatever the entry
                        ' already holds.
                        Sentaku(gintSNameSS).strName = Trim(Sentaku(gintSNameSS).strName) & Trim(Lesson(WKintPrnOptTeach(Index).iNum).strName)
                        Sentaku(gintSNameSS).strName1 = Trim(Sentaku(gintSNameSS).strName1) & Trim(Lesson(WKintPrnOptTeach(Index).iNum).strName1)
                        Sentaku(gintSNameSS).strName2 = Trim(Sentaku(gintSNameSS).strName2) & Trim(Lesson(WKintPrnOptTeach(Index).iNum).strName2)
                        Sentaku(gintSNameSS).CRLT(Index).intL = WKintPrnOptTeach(Index).iNum
                        Sentaku(gintSNameSS).CRLT(Index).jFlg = Sentaku(gintSNameSS).CRLT(0).jFlg

                        '教科数 科目の最大数を３つとする
                        JKantan.sNLThave(idx, WKintPrnOptTeach(Index).iNum)

                        '参照された教員がないとき
                        If i = 0 Then

                            ' Numbers each class teacher not yet flagged with the next sequence
                            ' value in iNum, iJUN and iCNT. Resetting i afterwards lets later
                            ' subjects reach this branch again, and the FLG test stops a teacher
                            ' from being numbered twice.
                            For i = 1 To tNen(idx).iTT(0)
                                If gintSenTeach(tNen(idx).iTT(i)).FLG = 0 Then
                                    gintSenTeach(tNen(idx).iTT(i)).FLG = 1
                                    gintSenTeach(0).iNum = gintSenTeach(0).iNum + 1
                                    gintSenTeach(tNen(idx).iTT(i)).iNum = gintSenTeach(0).iNum
                                    gintSenTeach(tNen(idx).iTT(i)).iJUN = gintSenTeach(0).iNum
                                    gintSenTeach(tNen(idx).iTT(i)).iCNT = gintSenTeach(0).iNum
                                End If
                            Next i

                            i = 0


                        End If

                    Else
                        ' Slots past the count are set to 0 here, and the loop below refills them.
                        Sentaku(gintSNameSS).CRLT(Index).intL = 0
                    End If

                Next Index


                '--- 空にする---2018/01/15
                If Sentaku(gintSNameSS).intCRLTMAX > intTjunMax Then
                    ' Each trailing slot copies the one before it, so all of them repeat the last
                    ' chosen subject. Example: count 3 and intCRLTMAX 5 give slots 4 and 5 the
                    ' subject of slot 3.
                    For Index = intTjunMax + 1 To Sentaku(gintSNameSS).intCRLTMAX
                        Sentaku(gintSNameSS).CRLT(Index).intL = Sentaku(gintSNameSS).CRLT(Index - 1).intL
                    Next
                End If

                '------

                Me.Visible = False

                'Fix 4622 最後の教科にしている時に４を選択できないバグ
                frmSJyugyo.Instance.grdSJyu.RowCount = intTjunMax + 2

                frmSJyugyo.Instance.grdSJyu_ALL()
                frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
                ' Shown modally with mdi2020 as owner, so this handler waits until the teacher
                ' selection closes.
                frmTSTeachSEL.Instance.ShowDialog(mdi2020.Instance)
            End If
        Catch ex As Exception
            ' Any error ends the close quietly without cancelling it.
            Exit Sub
        End Try
    End Sub

	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_13.CheckedChanged
		
		' Runs only for the newly checked button. The button being unchecked also raises the
		' event.
		If eventSender.Checked Then
			
			' The Tag holds the ratio itself: 7, 10 or 13.
			Dim Index As Integer = CInt(eventSender.Tag)
			
			gintFontRatioL = Index
			
			SaveSetting("belneDexT", "SIZE", "FontRatioL", gintFontRatioL)
			
			LowPer = 20 + 2 * (10 - gintFontRatioL)
			
			'マルチページに対応　PageMaxを再計算 追加 2014/02/22
			PageMax = Int(((Int(gintLesson / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)
			
			Call frmTSLessonSEL_Paint(Me)
			
		End If
	End Sub

	''' <summary>
	''' An empty box ticks the subject, so it receives the next order. Clearing AcceptButton and
	''' CancelButton lets Enter and Escape reach KeyPress, and Leave restores them. The Static flag
	''' stops re-entry while the tick runs its handlers.
	''' </summary>
	Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static entering As Boolean
        Dim Index As Integer = CInt(eventSender.Tag)

        If entering = True Then Exit Sub
        entering = True

        If txtSenPrin(Index).Text = "" Then
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Checked
        End If
        Me.AcceptButton = Nothing
        Me.CancelButton = Nothing
        Call MainAndSub.Text_Sel(txtSenPrin(Index))
        entering = False

    End Sub

	Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = CInt(eventSender.Tag)

        ' Enter commits through Leave. The later Leave from the focus move finds the order
        ' unchanged, so nothing shifts.
        If KeyAscii = 13 Then
            KeyAscii = 0
            Call txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            _comSenPrn1_0.Focus()
        ElseIf KeyAscii = 27 Then
            ' Escape puts back the stored order before committing.
            txtSenPrin(Index).Text = CStr(gintSenLesson(Index).iJUN)
            KeyAscii = 0
            Call txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            _comSenPrn1_0.Focus()
        End If

        ' A zeroed key is marked handled, so no character is typed.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

	Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static leaving As Boolean
        Dim Index As Integer = CInt(eventSender.Tag)

        If leaving = True Then Exit Sub
        leaving = True

        ' Full-width digits become half-width, so Val can read them.
        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow)

        If txtSenPrin(Index).Text = "" Then
            ' An empty box unticks the subject, which removes its order and closes the gap.
            chkSenPrn1(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
        Else
            ' Numbers past the highest order are clamped. With 5 checked, typing 9 gives 5, and
            ' 0 or text that is not a number gives 1, as in frmTSTeachSEL.
            If Val(txtSenPrin(Index).Text) > intTjunMax Then
                txtSenPrin(Index).Text = CStr(intTjunMax)
            ElseIf Val(txtSenPrin(Index).Text) < 1 Then
                txtSenPrin(Index).Text = "1"
            End If
            Call gintSenlessonR(Index)
        End If

        ' Restores the buttons cleared in txtSenPrin_Enter.
        Me.AcceptButton = _comSenPrn1_0
        Me.CancelButton = _comSenPrn1_1
        leaving = False

    End Sub

	'フォーム終了時に全てのコントロールを開放する
	Private Sub  frmTSLessonSEL_FormClosed(sender As Object, e As FormClosedEventArgs)  Handles Me.FormClosed
        ' Disposes every generated control, including the template at index 0.
        Array.ForEach(Of CheckBox)(chkSenPrn1, Sub(ByVal cBX As CheckBox) cBX.Dispose())
        Array.ForEach(Of BelneDex.REMOVEcrlfTextBox)(txtSenPrin, Sub(ByVal tBX As BelneDex.REMOVEcrlfTextBox) tBX.Dispose())
    End Sub

End Class

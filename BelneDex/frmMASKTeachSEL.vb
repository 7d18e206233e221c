' Lets the user choose which teachers are masked, with one checkbox per entry of the shared Teach
' array at indices 1 to gintTeach. Load builds the checkbox array, fills the grade and
' subject/comment combos and reads the saved font ratio. It then calls DialogDesign with a task
' that lays the boxes out through frmMASKTeachSELchkbox. Each checkbox change writes optMASK at
' once and repaints, unless BlockPALL holds the repaint back during bulk changes; closing writes
' every check state back to optMASK again. sFin stays False until Load has finished, so handlers
' raised during setup do nothing.
Option Strict Off
Option Explicit On

Public Class frmMASKTeachSEL
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to 1 or 2 by the Tag 0 and Tag 1 buttons just before the form closes; it defaults to 2.
    ''' </summary>
    Dim closetype As Integer = 2
    Dim WidthMax As Integer  '横スクロールバーの範囲
    Dim PagePer As Integer  '表示するページの行数
    Dim PageMax As Integer  '表示できる最大のページ数
    Dim PageLow As Integer  'スクロールバーの移動量(単位行ごと)
    Dim PageNow As Integer  'フレームの右上に現在のページを表示
    Dim LowPer As Integer  '１行４列で行数をどこまで広げるか
    Private teaRes As Integer  'リサイズしてコントロールを再配置する
    Dim intTjunMax As Integer  '先生の最大順位
    ''' <summary>
    ''' Teachers use indices 1 to gintTeach; index 0 is the template whose font, height and width
    ''' scale every other box.
    ''' </summary>
    Public chkSenPrn3() As System.Windows.Forms.CheckBox  '新しいチェックボックスを作成する
    ''' <summary>
    ''' Becomes True only at the end of Load, so events raised while the controls are being filled
    ''' are ignored.
    ''' </summary>
    Private sFin As Boolean = False
    ''' <summary>
    ''' While True, per-box changes skip sfrmPaintALL, so a bulk change repaints once at the end.
    ''' </summary>
    Private BlockPALL As Boolean = False  '全更新を抑止


    ''' <summary>
    ''' Attached by AddHandler in frmMASKTeachSELchkbox rather than Handles; the sender's Tag holds
    ''' the teacher index.
    ''' </summary>
    Private Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer
        If sFin = False Then Exit Sub
        Index = CInt(eventSender.Tag)
        If Index = 0 Then Exit Sub
        If chkSenPrn3(Index).CheckState = 1 Then
            Teach(Index).optMASK = 1
        Else
            Teach(Index).optMASK = 0
        End If
        If BlockPALL = False Then Call sfrmPaintALL()
    End Sub

    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        Dim i As Integer
        If sFin = False Then Exit Sub
        If Combo1.Enabled = False Then Exit Sub
        ' Index 1 is the "科(ｺﾒﾝﾄ)指定" prompt inserted in Load, so only entries after it trigger a
        ' search.
        If Combo1.SelectedIndex > 1 Then
            Select Case MsgBox(CMBGetItemString(Combo1, Combo1.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "科(ｺﾒﾝﾄ)指定")
                Case MsgBoxResult.Ok
                    BlockPALL = True
                    For i = 1 To gintTeach
                        ' Case-insensitive substring match against strZoku2, so an item appearing
                        ' anywhere in the attribute matches. Boxes are only ever checked here,
                        ' never cleared, which adds to the current selection.
                        If InStr(1, Teach(i).strZoku2, Trim(CMBGetItemString(Combo1, Combo1.SelectedIndex)), CompareMethod.Text) > 0 Then
                            chkSenPrn3(i).CheckState = 1
                        End If
                    Next
                    BlockPALL = False
                    Call sfrmPaintALL()
                Case MsgBoxResult.Cancel
            End Select
        End If
    End Sub

    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        Dim j, i As Integer
        If sFin = False Then Exit Sub
        If Combo2.Enabled = False Then Exit Sub
        ' 2 means no message, 0 means confirmed but no teacher matched, and 1 means at least one
        ' teacher matched; Cancel leaves it at 2.
        j = 2
        If Combo2.SelectedIndex > 1 _
            And Combo2.Enabled = True Then
            Select Case MsgBox(CMBGetItemString(Combo2, Combo2.SelectedIndex) & "の先生を追加します", MsgBoxStyle.OkCancel, "学年指定")
                Case MsgBoxResult.Ok
                    j = 0
                    BlockPALL = True
                    For i = 1 To gintTeach
                        If InStr(1, Teach(i).strZoku1, Trim(CMBGetItemString(Combo2, Combo2.SelectedIndex)), CompareMethod.Text) > 0 Then
                            chkSenPrn3(i).CheckState = 1
                            j = 1
                        End If
                    Next i
                    BlockPALL = False
                    Call sfrmPaintALL()
                Case MsgBoxResult.Cancel
            End Select
        End If
        If j = 0 Then
            MsgBox("指定された学年の属性を持つ先生が見つかりませんでした。先生の詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
        End If

    End Sub

    Public Shared ReadOnly Property Instance() As frmMASKTeachSEL
        Get
            ' Creates a new form when none exists or the previous one was disposed on close.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmMASKTeachSEL
            End If
            Return _instance
        End Get
    End Property

    Private Shared _instance As frmMASKTeachSEL

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        subHELPOpen("html/05066bg1.htm")
    End Sub

	Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click, _comSenPrn1_5.Click
		Dim MaxPage As Integer
		Dim Max As Integer
		Dim Min As Integer
		
		' Dispatches on the button's Tag: 0 and 1 close, 2 checks all, 3 clears all, and 4 moves
		' to the next page.
		Select Case CInt(eventSender.Tag)
			Case 0
                closetype = 1
                Me.Close()
			Case 1
                closetype = 2
                Me.Close()
			Case 2  '全項目選択
                BlockPALL = True
                Max = gintTeach
                For Min = 1 To Max
                    chkSenPrn3(Min).CheckState = 1
                Next Min
                BlockPALL = False
                Call sfrmPaintALL()
			Case 3  '全項目非選択
                BlockPALL = True
                Max = gintTeach
                For Min = 1 To Max
                    chkSenPrn3(Min).CheckState = 0
                Next Min
                BlockPALL = False
                Call sfrmPaintALL()
			Case 4  '表示ページ切り替え
                ' Example: with PagePer 40 and PageNow 2, boxes 41 to 80 are hidden and PageNow
                ' becomes 3. If PageMax is 2 it wraps to 1 and boxes 1 to 40 are shown; Exit For
                ' stops on a short last page.
                Max = (PageNow - 1) * PagePer + 1
                MaxPage = PageNow * PagePer
                For Min = Max To MaxPage
                    If Min > gintTeach Then Exit For
                    chkSenPrn3(Min).Visible = False
                Next Min
                PageNow = PageNow + 1
                If PageMax < PageNow Then PageNow = 1
                Max = (PageNow - 1) * PagePer + 1
                MaxPage = PageNow * PagePer
                For Min = Max To MaxPage
                    If Min > gintTeach Then Exit For
                    chkSenPrn3(Min).Visible = True
                Next Min
                Application.DoEvents()
		End Select
		Application.DoEvents()
	End Sub

	Private Sub frmMTeachSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Width = mdi2020.Instance.Width - 300

        intTjunMax = 0
        'チェックボックスを作成する
        _comSenPrn1_5.Visible = False
        ' Builds the checkbox array sized from gintTeach before anything lays it out.
        Call CheckBoxARM(chkSenPrn3, gintTeach)  '新規にチェックボックスを作成
        ' The combo is disabled while it is filled, so its SelectedIndexChanged handler exits
        ' early.
        Combo2.Enabled = False
        Call sComb2Set(Combo2, "")  '学年のコンボボックスの表示内容を設定
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True
        Combo1.Enabled = False
        Call sComb1Set(Combo1, "")  '科・コメントのコンボボックスの表示内容を設定
        Combo1.Items.Insert(1, "科(ｺﾒﾝﾄ)指定")
        Combo1.SelectedIndex = 1
        Combo1.Enabled = True
        ' Read from the registry with a default of 10; only the values 7, 10 and 13 select a radio
        ' button.
        gintFontRatioT = CShort(GetSetting("belneDexT", "SIZE", "FontRatioT", "10"))
        Select Case gintFontRatioT
            Case 7
                _Option4_7.Checked = True
            Case 10
                _Option4_10.Checked = True
            Case 13
                _Option4_13.Checked = True
        End Select
        ' Rows per column: ratio 10 gives 20, ratio 7 gives 26 and ratio 13 gives 14.
        LowPer = 20 + (2 * (10 - gintFontRatioT))
        ' Only value 41 changes anything, moving the help button and showing the fifth command
        ' button.
        Select Case gintPrnBANGO
            Case 1, 4
            Case 7
            Case 41
                Command1.Left = 360
                _comSenPrn1_5.Visible = True
            Case Else
        End Select
        PageNow = 1  'Page番号初期設定
        Call DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn3, _comSenPrn1_4, gintFontRatioT, gintTeach, _
                          New Task(Sub() frmMASKTeachSELchkbox()), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)

        ' The generated checkboxes become children of the form only here, after DialogDesign has
        ' run.
        Me.Controls.AddRange(chkSenPrn3)

		sFin = True
        Me.Enabled = True
        Me.ResumeLayout(False)
	End Sub
	Private Sub frmMASKTeachSELchkbox()
		Dim i As Integer

        For i = 1 To gintTeach  '生成したカ数分（カテゴリは先生の名前）
            If gintTColorFlg = 0 Then
                chkSenPrn3(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn3(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(i).lngColor)
            End If
            ' Row = ((i-1) Mod PagePer) Mod LowPer, converted from twips to pixels by /15 and then
            ' scaled. Example: LowPer 20 and i=3 give row 2, so 2*280/20*20+750 = 1310, then /15 ≈
            ' 87 before division by GSngSysFntHRatio.
            chkSenPrn3(i).Top = CInt(1 / 15 * ((((((i - 1) Mod PagePer) Mod LowPer) * 280) / LowPer) * 20 + 750) / GSngSysFntHRatio)
            ' Column = Int(((i-1) Mod PagePer)/LowPer); CShort(True) is -1, so ratio 7 divides by
            ' LowPer-1. Example: i=25 and LowPer 20 give column 1, so 1700/20*20+700 = 2400, then
            ' /15 = 160.
            chkSenPrn3(i).Left = CInt(1 / 15 * ((Int(((i - 1) Mod PagePer) / LowPer) * 1700) / (LowPer + CShort(gintFontRatioT = 7)) * 20 + 700) / GSngSysFntHRatio)  '空白１７００，文字長さ７程度
            chkSenPrn3(i).Text = Trim(Teach(i).strName)
            ' Page of box i is Int((i-1)/PagePer)+1; only boxes on PageNow are shown.
            chkSenPrn3(i).Visible = (((Int(((i - 1) / PagePer)) + 1) = PageNow))
            chkSenPrn3(i).TabIndex = i  'タブ順でi番目にする
            chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, (chkSenPrn3(0).Font.SizeInPoints * gintFontRatioT) / 10)
            chkSenPrn3(i).Height = CInt(chkSenPrn3(0).Height * gintFontRatioT / 10)
            ' CShort(True) is -1, so each subtraction widens the box. Example: base 100 at ratio
            ' 13 gives 130+50+200 = 380.
            chkSenPrn3(i).Width = CInt((((chkSenPrn3(0).Width * gintFontRatioT) / 10) - (CShort((gintFontRatioT <> 10)) * 50)) - (CShort((gintFontRatioT = 13)) * 200))
            ' Names of 6 or more characters get a tooltip and a font 2 points smaller; 9 or more
            ' take off 1.5 points more.
            If Len(Trim(Teach(i).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn3(i), Trim(Teach(i).strName))  '文字数によってフォントを小さく
                chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, (chkSenPrn3(i).Font.SizeInPoints) - 2)
                If Len(Trim(Teach(i).strName)) >= 9 Then
                    chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, (chkSenPrn3(i).Font.SizeInPoints) - 1.5)
                End If
            End If
            ' Detaching before setting CheckState from optMASK keeps the handler from firing on
            ' load. Reattaching afterwards keeps exactly one handler across repeated layout
            ' passes.
            RemoveHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
            chkSenPrn3(i).CheckState = Teach(i).optMASK
            AddHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
        Next i
    End Sub

    ''' <summary>
    ''' Not wired to the Paint event; Option4_CheckedChanged calls it to rerun the layout after a
    ''' font change.
    ''' </summary>
    Private Sub frmMTeachSEL_Paint(ByVal eventSender As System.Object)
        Call DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn3, _comSenPrn1_4, gintFontRatioT, gintTeach, _
                          New Task(Sub() frmMASKTeachSELchkbox()), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)

    End Sub
	
	Private Sub frmMTeachSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim i As Integer
		Dim cnt As Integer

        'チェックのある先生のマスクをONにする
        cnt = 0
        ' Writes back every box, including changes made while BlockPALL suppressed the per-box
        ' handler.
        For i = 1 To gintTeach
            If chkSenPrn3(i).CheckState = 1 Then
                Teach(i).optMASK = 1
                cnt = cnt + 1
            Else
                Teach(i).optMASK = 0
            End If
        Next
	End Sub

    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_10.CheckedChanged, _Option4_7.CheckedChanged, _Option4_13.CheckedChanged
        If sFin = False Then Exit Sub
        If eventSender.Checked Then
            ' The radio button's Tag carries the ratio, 7, 10 or 13, which is persisted for the
            ' next Load.
            Dim value As Integer = CInt(eventSender.Tag)
            gintFontRatioT = value
            SaveSetting("belneDexT", "SIZE", "FontRatioT", CStr(gintFontRatioT))
            LowPer = 20 + (2 * (10 - gintFontRatioT))
            ' Example: 100 teachers, LowPer 20 and Width 1000 give (5+1)*1700/20*20+1668 = 11868,
            ' divided by 15000 ≈ 0.79, so PageMax = Int(1.79) = 1.
            PageMax = Int(((((Int(gintTeach / LowPer) + 1) * 1700) / LowPer) * 20 + 1668) / (15 * Me.Width) + 1)
            Call frmMTeachSEL_Paint(Me)
        End If
    End Sub

    Private Sub frmMTeachSEL_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes every checkbox, index 0 included, so the array must be rebuilt by the next
        ' Load.
        System.Array.ForEach(chkSenPrn3,
           Sub(cBX As CheckBox)
               cBX.Dispose()
           End Sub)
    End Sub

End Class

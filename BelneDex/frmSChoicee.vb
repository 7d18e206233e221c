' Shows one checkbox per entry in Sentaku and lets the user tick which selection, joint, split and
' TT lessons to process, with ticking helpers by lesson, by grade attribute and by name search.
' Load builds the control arrays and fills both combos. It reads the saved font ratio and hands
' layout to DialogDesigner.DialogDesign, passing frmSChoicechkbox as a Task. SFin stays False
' until Load ends, so the change handlers ignore events raised while the controls are filled. On
' closing, every tick is copied into gintPrnOptSen, and closetype decides whether the selected
' count in slot 0 is kept or zeroed.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmSChoicee
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Indexed by font ratio, so Option4(7), Option4(10) and Option4(13) hold the three size
	''' buttons and the other slots stay Nothing.
	''' </summary>
	Public Option4() As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Slot r matches Sentaku(r) and gintPrnOptSen(r); slot 0 holds the designer checkbox, whose
    ''' font and size scale every other box.
    ''' </summary>
    Public chkSenPrn3() As System.Windows.Forms.CheckBox
    Public comSenPrn1() As System.Windows.Forms.Button
    Public comSenPrn3() As System.Windows.Forms.Button
    ''' <summary>
    ''' The OK button (Tag 0) sets 1; FormClosing may turn it back to 2, and 2 makes the selected
    ''' count zero.
    ''' </summary>
    Private closetype As Integer = 2 ' 1=決定 2=取り消し
    Dim WidthMax As Integer    '１行の表示個数。フォントサイズ指定より設定
    Dim PagePer As Integer ' １ページあたりの表示数（現在の表示範囲）
    Dim PageMax As Integer
    Dim PageLow As Integer '２ページ目以降の表示開始位置
    Dim PageNow As Integer ' 現在表示中のページ
    ''' <summary>
    ''' Set to 20 + 2 * (10 - ratio), so ratio 7 gives 26, ratio 10 gives 20 and ratio 13 gives 14
    ''' boxes per column.
    ''' </summary>
    Dim LowPer As Integer '行の最小フォントサイズでの表示数（表示件数の上限)


    '***************************************************
    '　処理中許可フラグ（起動時処理、コンボ室変更処理）
    '***************************************************
    Dim SFin As Boolean = False  '処理中（自分で書き換え直す)

    Private Shared _instance As frmSChoicee

    ''' <summary>
    ''' Returns one shared form and builds a new one only when none exists or the last one was
    ''' disposed.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmSChoicee
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmSChoicee()
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Lesson i sits at Combo1 index i + 1, because "科目指定" is inserted at index 1 after the
    ''' lessons. Picking index 3 therefore matches rows whose intL is 2.
    ''' </summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        '      科目指定          O
        If SFin = False Then Exit Sub
        '－－－－－－－－－－－－－－－－－
        If Combo1.Enabled = False Then Exit Sub
        If Me.Visible = False Then Exit Sub
        '2014/09/05
        Dim m As Integer = 2 'OK
        If Combo1.SelectedIndex > 1 Then
            Select Case MsgBox(FenteRio.CMBGetItemString(Combo1, Combo1.SelectedIndex) & "の科目を含む選択・合同・展開・ＴＴ授業を追加します", MsgBoxStyle.OkCancel, "科目指定")
                Case VB.MsgBoxResult.Ok
                    m = 0
                    For j As Integer = 1 To gintSJyugyo
                        For i As Integer = 1 To Sentaku(j).intCRLTMAX
                            If Sentaku(j).CRLT(i).intL = Combo1.SelectedIndex - 1 Then
                                chkSenPrn3(j).CheckState = System.Windows.Forms.CheckState.Checked
                                m = 1
                                ' Leaves only the row loop; the outer loop goes on to the next
                                ' entry.
                                Exit For

                            End If
                        Next
                    Next

                Case VB.MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        If m = 0 Then MsgBox("指定された科目を含む選択・合同・展開・ＴＴ授業は見つかりませんでした。", MsgBoxStyle.Information, "科目指定")

    End Sub

    ''' <summary>
    ''' Ticks every entry that has a row whose class strZoku1 equals the chosen text. Index 1 is the
    ''' inserted "学年指定" label, so only later items search.
    ''' </summary>
    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        '     学年指定      O
        If SFin = False Then Exit Sub
        '－－－－－－－－－－－－－－－－－
        If Combo2.Enabled = False Then Exit Sub
        If Me.Visible = False Then Exit Sub
        '－－－－－－－－－－－－－－－－－－－
        '－－－－－－－－－－－－－－－－－－－

        Dim m As Integer = 2
        If Combo2.SelectedIndex > 1 Then
            Select Case MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "のクラスを含む選択・合同・展開・ＴＴ授業を追加します", MsgBoxStyle.OkCancel, "学年指定")
                Case VB.MsgBoxResult.Ok
                    m = 0
                    For j As Integer = 1 To gintSJyugyo
                        For i As Integer = 1 To Sentaku(j).intCRLTMAX
                            If Trim(Class_Renamed(Sentaku(j).CRLT(i).intC).strZoku1) = Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
                                chkSenPrn3(j).CheckState = System.Windows.Forms.CheckState.Checked
                                m = 1
                            End If
                        Next 'intCRLTMAX
                    Next
                Case VB.MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If
        If m = 0 Then MsgBox("指定された学年属性のクラスが選択授業の中に見つかりませんでした。", MsgBoxStyle.Information, "学年指定")
        '－－－－－－－－－－－－－－－－
    End Sub


    ''' <summary>
    ''' The Static bexit blocks a second run while the input box is open. Under On Error Resume Next
    ''' a failing line is skipped, so bexit is still reset at the end.
    ''' </summary>
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        '検索

        Static bexit As Boolean
        If bexit = True Then Exit Sub
        bexit = True
        On Error Resume Next

        If gintSJyugyo > 0 Then
            Dim wk As String
            Dim j As Integer
            j = 0
            wk = FenteRio.InhInputBox("検索する選択授業名を入力してください" & vbCr & vbCr & "選択授業名に検索文字列が含まれている選択合同展開TT授業を選択します", "選択授業名の検索", "", -1, -1)
            ' An empty answer skips the search, so InStr is never given an empty pattern here.
            If wk <> "" Then
                For i As Integer = 1 To gintSJyugyo
                    If InStr(Trim(Sentaku(i).strName), Trim(wk)) <> 0 Then
                        ' Strikeout marks entries that frmSChoicechkbox disabled, so the search
                        ' never ticks them.
                        If chkSenPrn3(i).Font.Strikeout = False Then
                            j = 1
                            chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
                        End If
                    End If
                Next i
                If j = 0 Then
                    MsgBox("処理対象の中に[" & wk & "]を含む選択合同展開TT授業が見つかりませんでした", MsgBoxStyle.Critical, "選択授業名の検索")
                End If
            End If
        End If
        bexit = False
        Application.DoEvents()

    End Sub

    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_3.Click, _comSenPrn1_2.Click
        ' Tag 2 ticks only enabled boxes; Tag 3 clears every box, disabled ones included.
        Select Case CInt(eventSender.Tag)
            Case 2
                '「全選択」
                For i As Integer = 1 To Define.gintSJyugyo
                    If chkSenPrn3(i).Enabled = True Then chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
                Next

            Case 3
                '「全解除」
                For i As Integer = 1 To Define.gintSJyugyo
                    chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next
        End Select
    End Sub

    Private Sub comSenPrn3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn3_0.Click, _comSenPrn3_1.Click, _comSenPrn3_4.Click
        Select Case CInt(eventSender.Tag)
            Case 0
                closetype = 1
                Me.Close()
            Case 1
                closetype = 2
                Me.Close()
            ' Next page, wrapping to 1. With PagePer 20, 45 entries and PageMax 3, page 2 hides
            ' 1–20 and shows 21–40; page 3 shows 41–45, stopping at gintSJyugyo.
            Case 4
                Dim j As Integer = (PageNow - 1) * PagePer + 1
                Dim jmax As Integer = PageNow * PagePer
                For i As Integer = j To jmax
                    If i > Define.gintSJyugyo Then Exit For
                    chkSenPrn3(i).Visible = False
                Next
                PageNow += 1
                If PageMax < PageNow Then PageNow = 1
                j = (PageNow - 1) * PagePer + 1
                jmax = PageNow * PagePer
                For i As Integer = j To jmax
                    If i > Define.gintSJyugyo Then Exit For
                    chkSenPrn3(i).Visible = True
                Next
        End Select
    End Sub


    Private Sub frmSChoicee_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        ' Upper bound 13 so the font ratio itself can index the array.
        ReDim Option4(13)
        Option4.SetValue(Me._Option4_7, 7)
        Option4.SetValue(Me._Option4_10, 10)
        Option4.SetValue(Me._Option4_13, 13)
        ReDim chkSenPrn3(-1)
        ReDim comSenPrn1(3)
        '2003/10/06追加
        ReDim comSenPrn3(4)
        comSenPrn1.SetValue(Me._comSenPrn1_2, 2)
        comSenPrn1.SetValue(Me._comSenPrn1_3, 3)
        comSenPrn3.SetValue(Me._comSenPrn3_0, 0)
        comSenPrn3.SetValue(Me._comSenPrn3_1, 1)
        comSenPrn3.SetValue(Me._comSenPrn3_4, 4)
        CntMake.CheckBoxARM(chkSenPrn3, gintSJyugyo)
        ' Slot 0 is filled after CheckBoxARM, so the array must already hold slot 0 at that point.
        chkSenPrn3.SetValue(Me._chkSenPrn3_0, 0)
        'add end ----------------------------------------

        Me.Combo2.Enabled = False
        '2004/02/24-2004/02/16----------------------------
        sComb2Set(Combo2, "")
        ' The label goes in at index 1 and is selected while Enabled is False and SFin is False,
        ' so no search runs.
        Me.Combo2.Items.Insert(1, "学年指定")
        Me.Combo2.SelectedIndex = 1
        Combo2.Enabled = True
        '-----------------------------------------

        '2004/02/24-2004/02/16----------------------------
        Me.Combo1.Enabled = False
        Me.Combo1.Items.Clear()
        Me.Combo1.Items.Insert(0 _
       , "")
        For i = 1 To gintLesson
            '2003/09/06add----------------------------
            Me.Combo1.Items.Insert(i _
       , Trim(Lesson(i).strName))
        Next i

        ' Inserted after the lessons, pushing lesson i from index i to index i + 1.
        Me.Combo1.Items.Insert(1 _
     , "科目指定")
        Me.Combo1.SelectedIndex = 1
        Combo1.Enabled = True
        '-----------------------------------------
        'UPGRADE_WARNING: GetSetting は新しい動作を持っています。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEDAF088CC7"' をクリックしてください。
        gintFontRatioS = CShort(GetSetting("belneDexT", "SIZE", "FontRatioS", "10"))
        Dim boolwk As Boolean
        ' The setting defaults to "10"; any value other than 7, 10 or 13 leaves no size button
        ' checked instead of indexing a Nothing slot.
        boolwk = gintFontRatioS = 13 Or gintFontRatioS = 10 Or gintFontRatioS = 7
        If boolwk = True Then
            Option4(gintFontRatioS).Checked = True
        End If
        LowPer = 20 + 2 * (10 - gintFontRatioS)
        PageNow = 1
        DialogDesigner.DialogDesign(Me, 554, 500, 1000, 1400, chkSenPrn3, _comSenPrn3_4, gintFontRatioS, gintSJyugyo, New Task(AddressOf frmSChoicechkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)

        Me.Controls.AddRange(CType(chkSenPrn3, Control()))
        ' Set last, so every selection made above is ignored by the handlers.
        SFin = True

    End Sub

    ''' <summary>
    ''' Lays out and classifies each entry: position from page and column, text cut to 12 characters
    ''' with the full name as tooltip, size scaled from slot 0, then enabled or struck out from its
    ''' CRLT rows and giSChoiceFLG.
    ''' </summary>
    Private Sub frmSChoicechkbox()
        Dim i As Integer
        Dim j, k As Integer

        For r As Integer = 1 To gintSJyugyo
            prnSColorSet(chkSenPrn3(r), r)
            ' Row is (r-1) Mod PagePer Mod LowPer. With LowPer 20 and r = 3 the row is 2, and 2 *
            ' 280 / 20 * 20 + 1200 = 1760, then / 15 ≈ 117 before dividing by GSngSysFntHRatio.
            chkSenPrn3(r).Top = 1 / 15 * (((r - 1) Mod PagePer Mod LowPer) * 280 / LowPer * 20 + 1200) / GSngSysFntHRatio
            ' Column is Int(((r-1) Mod PagePer) / LowPer). CShort(True) is -1, so at ratio 7 the
            ' divisor is LowPer - 1, that is 25.
            chkSenPrn3(r).Left = 1 / 15 * (Int(((r - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + CShort(gintFontRatioS = 7)) * 20 + 500) / GSngSysFntHRatio
            chkSenPrn3(r).Text = Trim(Microsoft.VisualBasic.Left(Sentaku(r).strName, 12))
            ToolTip1.SetToolTip(chkSenPrn3(r), Trim((Sentaku(r).strName)))
            ' Visible only when the entry's page, Int((r-1)/PagePer)+1, equals PageNow.
            chkSenPrn3(r).Visible = Int((r - 1) / PagePer) + 1 = PageNow
            chkSenPrn3(r).TabIndex = r
            chkSenPrn3(r).Height = 15 * gintFontRatioS / 10
            chkSenPrn3(r).CheckState = System.Windows.Forms.CheckState.Unchecked
            chkSenPrn3(r).Font = NFontSize(chkSenPrn3(r).Font, chkSenPrn3(0).Font.SizeInPoints * gintFontRatioS / 10)
            chkSenPrn3(r).Height = chkSenPrn3(0).Height * gintFontRatioS / 10
            ' CShort(True) = -1, so subtracting it adds width: ratio 7 gives W*0.7+50 and ratio 13
            ' gives W*1.3+330, where W is the template width.
            chkSenPrn3(r).Width = chkSenPrn3(0).Width * gintFontRatioS / 10 - CShort(gintFontRatioS <> 10) * 50 - CShort(gintFontRatioS = 13) * 280
            ' 1 after a complete row, possibly reset to 0 by the period check; -1 when an
            ' incomplete row ends the scan. Each later complete row sets it to 1 again, so the
            ' last one decides.
            j = 0
            For k = 1 To Sentaku(r).intCRLTMAX
                If Sentaku(r).CRLT(k).intL <= gintLesson Then
                    ' A complete row needs C and L above 0, R above 0 unless gSPFlg2 is 5, and T
                    ' above 0 unless gSPFlg is 5.
                    If Sentaku(r).CRLT(k).intC > 0 And (Sentaku(r).CRLT(k).intR > 0 Or gSPFlg2 = 5) And Sentaku(r).CRLT(k).intL > 0 And (Sentaku(r).CRLT(k).intT > 0 Or gSPFlg = 5) Then
                        j = 1
                        Dim hansu As Integer = 0
                        chkSenPrn3(r).Enabled = True
                        ' Mode 6 clears j on any "○" at a position whose intDnum is 0. Mode 5
                        ' counts such marks and clears j only when all numMAX positions are
                        ' marked.
                        For i = 1 To Sentaku(r).numMAX
                            If giSChoiceFLG = 6 And Sentaku(r).intDnum(i) = 0 Then
                                ' jFlg is a character array, turned into a string so Mid can read
                                ' position i (1-based).
                                If Mid(New String(Sentaku(r).CRLT(k).jFlg), i, 1) = "○" Then
                                    j = 0
                                    Exit For
                                End If
                            ElseIf giSChoiceFLG = 5 And Sentaku(r).intDnum(i) = 0 Then
                                If Mid(New String(Sentaku(r).CRLT(k).jFlg), i, 1) = "○" Then
                                    hansu += 1
                                End If
                            End If
                        Next i
                        If giSChoiceFLG = 5 And hansu = Sentaku(r).numMAX Then
                            j = 0
                        End If
                    Else
                        j = -1
                        chkSenPrn3(r).Enabled = False
                        Exit For
                    End If
                End If
            Next k
            ' Names longer than 6 characters lose 2 points; those longer than 9 lose another 1.5.
            If Trim(chkSenPrn3(r).Text).Length > 6 Then
                chkSenPrn3(r).Font = NFontSize(chkSenPrn3(r).Font, chkSenPrn3(r).Font.SizeInPoints - 2)
                If Trim(chkSenPrn3(r).Text).Length > 9 Then chkSenPrn3(r).Font = NFontSize(chkSenPrn3(r).Font, chkSenPrn3(r).Font.SizeInPoints - 1.5)
            End If

            ' Mode 6 strikes and disables entries with j = 1; mode 5 strikes and disables those
            ' with j of 0 or -1; all others are enabled without strikeout.
            If j = 1 Then
                If giSChoiceFLG = 6 Then
                    chkSenPrn3(r).Font = CFontStrike(chkSenPrn3(r).Font, True)
                    chkSenPrn3(r).Enabled = False
                Else
                    chkSenPrn3(r).Font = CFontStrike(chkSenPrn3(r).Font, False)
                    chkSenPrn3(r).Enabled = True
                End If
            Else
                If giSChoiceFLG = 5 Then
                    chkSenPrn3(r).Font = CFontStrike(chkSenPrn3(r).Font, True)
                    chkSenPrn3(r).Enabled = False
                Else
                    chkSenPrn3(r).Font = CFontStrike(chkSenPrn3(r).Font, False)
                    chkSenPrn3(r).Enabled = True
                End If
            End If
        Next r

    End Sub
    ''' <summary>
    ''' Has no Handles clause; Option4_CheckedChanged calls it to lay the form out again after a
    ''' size change.
    ''' </summary>
    Private Sub frmSChoicee_Paint(ByVal eventSender As System.Object)

        DialogDesigner.DialogDesign(Me, 554, 500, 1000, 1400, chkSenPrn3, _comSenPrn3_4, gintFontRatioS, gintSJyugyo, New Task(AddressOf frmSChoicechkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
    End Sub

    Private Sub frmSChoicee_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Cancel：イベントを発生させるキャンセル（初期値False）
        'CloseReason：フォームが閉じる理由を示す値
        '　UserClosing：コントロールメニューボックスやタイトルバーの閉じるボタンをクリック
        '　FormOwnerClosing：親フォームが閉じる場合
        Dim i As Integer
        Try


            ' Slot 0 keeps the count of ticked entries, and slots 1 to gintSJyugyo keep 1 or 0 per
            ' entry.
            gintPrnOptSen(0).iNum = 0
            For i = 1 To gintSJyugyo
                If chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                    gintPrnOptSen(i).FLG = 1
                    gintPrnOptSen(0).iNum += 1
                Else
                    gintPrnOptSen(i).FLG = 0
                End If
            Next

            If closetype <> 2 Then

                If gintPrnOptSen(0).iNum = 0 Then
                    ' With nothing ticked, Cancel closes the form as a cancel, while OK keeps it
                    ' open so the user can tick again.
                    If MsgBoxResult.Cancel = MsgBox("選択合同展開ＴＴ授業が選択されていません。指定し直すときはＯＫをクリックしてください。", MsgBoxStyle.OkCancel, "確認") Then

                        closetype = 2
                    Else
                        eventArgs.Cancel = True
                        ' Reset so a later close from the title bar counts as a cancel unless OK
                        ' is pressed again.
                        closetype = 2
                    End If
                ElseIf MsgBoxResult.Cancel = MsgBox("指定の選択合同展開ＴＴ授業を処理します", MsgBoxStyle.OkCancel, "確認") Then
                    closetype = 2
                End If
            End If
            If closetype = 2 Then
                ' Only the count is zeroed; the FLG values written above stay as they were.
                gintPrnOptSen(0).iNum = 0
            Else

            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_13.CheckedChanged

        '文字サイズの選択
        If SFin = False Then Exit Sub
        '－－－－－－－－－－－－－－－－－
        If eventSender.Checked Then
            ' Tag holds 7, 10 or 13 and is converted late-bound, which Option Strict Off permits.
            Dim Index As Integer = eventSender.Tag
            gintFontRatioS = Index
            'UPGRADE_WARNING: SaveSetting は新しい動作を持っています。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEDAF088CC7"' をクリックしてください。
            SaveSetting("belneDexT", "SIZE", "FontRatioS", CStr(gintFontRatioS))
            LowPer = 20 + 2 * (10 - gintFontRatioS)
            ' With 45 entries at ratio 10 (LowPer 20): (Int(45/20)+1) * 1700 / 20 * 20 + 1668 =
            ' 6768. At a width of 500, 6768 / 7500 + 1 gives PageMax 1.
            PageMax = Int(((Int(gintSJyugyo / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)
            frmSChoicee_Paint(Me)

        End If
    End Sub

    Private Sub frmSChoicee_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes every checkbox in the array, slot 0 included, when the form closes.
        Array.ForEach(chkSenPrn3, Sub(cbox) cbox.Dispose())
    End Sub
End Class

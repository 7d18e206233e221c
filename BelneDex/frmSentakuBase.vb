' A base selection dialog that shows one checkbox per entry of the global Sentaku table, arranged
' in columns and pages, and writes the checked states back into gintPrnOptSen. On load, Loading
' derives each entry's grade-group key and display order, then hands layout to
' DialogDesigner.DialogDesign, passing frmSentakuBasechkbox as the routine that places the
' checkboxes; AfterLoading runs afterwards. The page fields are shared by ConsiderSize, the layout
' routine, the font-size options and the page-switch button. Closing copies each checkbox state
' into the FLG field. Empty overridable hooks let derived forms add work.
Option Strict Off
Option Explicit On
Partial Public Class frmSentakuBase
	Inherits System.Windows.Forms.Form

	'  選択画面を閉じたときのタイプ (1 = 実行, 2 = 取消)
	Friend closetype As Integer = 2

    ''' <summary>
    ''' Page layout state: LowPer is rows per column, PageLow columns per page, PagePer checkboxes
    ''' per page (PageLow * LowPer), PageMax the page count and PageNow the current page, counted
    ''' from 1.
    ''' </summary>
    Friend WidthMax As Integer
    Friend PagePer As Integer
    Friend PageMax As Integer
    Friend PageLow As Integer
    Friend PageNow As Integer
    Friend LowPer As Integer

    Private strTitle As String = ""

    ''' <summary>
    ''' Slot 0 holds the designer checkbox, whose height, width and font scale all others; slots 1
    ''' to gintSJyugyo hold one checkbox per entry.
    ''' </summary>
    Public chkSenPrn3() As CheckBox

    Public Property TitleText As String
        Get
            Return strTitle
        End Get
        Set(value As String)
            ' An empty value is ignored, so the previous title and caption stay.
            If value <> "" Then
                strTitle = value
                Me.Text = value
            End If
        End Set
    End Property

    Public Overridable Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

    End Sub

    Private Sub comSenPrn3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn3_0.Click, _comSenPrn3_1.Click, _comSenPrn3_4.Click
        ' The button's Tag picks the action; Option Strict Off allows this late-bound conversion.
        Dim intIndex As Integer = eventSender.Tag
        Select Case intIndex
            Case 0 '実行ボタンが押されたとき

                closetype = 1
                DialogResult = DialogResult.OK
                Me.Close()
            Case 1 '取消ボタンが押されたとき

                closetype = 2
                DialogResult = DialogResult.Cancel
                Me.Close()
            Case 4 '表示頁切替
                Dim i As Integer
                ' With PagePer 40 and PageNow 2, boxes 41 to 80 are hidden, stopping early past
                ' the last entry; after the last page the next page wraps to 1.
                For i = ((PageNow - 1) * PagePer + 1) To (PageNow * PagePer)
                    If i > gintSJyugyo Then Exit For
                    chkSenPrn3(i).Visible = False
                Next
                PageNow += 1
                If PageMax < PageNow Then PageNow = 1
                For i = ((PageNow - 1) * PagePer + 1) To (PageNow * PagePer)
                    If i > gintSJyugyo Then Exit For
                    chkSenPrn3(i).Visible = True
                Next
        End Select
    End Sub
    Public Overridable Sub Loading()
        ReDim Preserve gintPrnOptSen(gintSJyugyo + 1)
        CntMake.CheckBoxARM(chkSenPrn3, gintSJyugyo)
        ' Slot 0 is set to the designer checkbox so it can serve as the size and font template.
        chkSenPrn3(0) = _chkSenPrn3_0


        '必要な処理、コントロール位置を設定する

        Me.SuspendLayout()

        '*****ここから追加******

        Try
            Dim ClassList(20) As Integer
            Dim nenCrCnt As Integer

            Dim penF As Boolean
            Dim pen, I As Integer

            Me.Enabled = False
            gintFontRatioS = CShort(GetSetting(gconstRegName, "SIZE", "FontRatioS", 10))
            ' Ratio 7 gives 26 rows per column, 10 gives 20, 13 gives 14.
            LowPer = 20 + 2 * (10 - gintFontRatioS)
            gintPrnTjunMax = gintSJyugyo
            For pen = 0 To gintSJyugyo

                gintPrnOptSen(pen).iJUN = pen
                gintPrnOptSen(pen).iCNT = 0
                gintPrnOptSen(pen).iNum = 0

                Array.Clear(ClassList, 0, ClassList.Length)


                For I = 1 To Sentaku(pen).intCRLTMAX

                    ' Only class numbers from 1 to gintClass are looked up; the class's trimmed
                    ' strZoku1 is matched against gstrNEN(1..19) to mark its group.
                    penF = (Sentaku(pen).CRLT(I).intC > 0 And Sentaku(pen).CRLT(I).intC <= gintClass)

                    If penF = True Then
                        For nenCrCnt = 1 To 19
                            If Trim(Class_Renamed(Sentaku(pen).CRLT(I).intC).strZoku1) = gstrNEN(nenCrCnt) Then
                                ClassList(nenCrCnt) = 1
                                Exit For
                            End If
                        Next
                    End If

                Next
                ' iCNT becomes the lowest marked group times 100 plus the count of further marked
                ' groups, for example groups 3 and 5 give 301; it stays 0 when none match.
                For nenCrCnt = 1 To 19
                    If ClassList(nenCrCnt) = 1 Then
                        If gintPrnOptSen(pen).iCNT = 0 Then
                            gintPrnOptSen(pen).iCNT = nenCrCnt * 100
                        Else
                            gintPrnOptSen(pen).iCNT += 1
                        End If
                    End If
                Next
            Next


            Dim A, p As Integer


            ' iNum numbers entries 1, 2, 3 in ascending iCNT from 100 to 1615, ties in index
            ' order; entries with key 0, a group above 16 or more than 15 extra groups keep iNum
            ' 0, and entry 0 is never numbered.
            A = 0
            For I = 100 To 1600 Step 100
                For p = 0 To 15
                    For pen = 1 To gintSJyugyo
                        If gintPrnOptSen(pen).iCNT = I + p Then
                            A += 1
                            gintPrnOptSen(pen).iNum = A
                        End If
                    Next
                Next p
            Next I

            '文字設定はここ

            Select Case gintFontRatioS
                Case 7
                    _Option4_7.Checked = True
                Case 10
                    _Option4_10.Checked = True
                Case 13
                    _Option4_13.Checked = True
            End Select
            PageNow = 1

            Me.Enabled = True
            DialogDesigner.DialogDesign(Me, 554, 500, 1400, 2100, chkSenPrn3, _comSenPrn3_4, gintFontRatioS, gintSJyugyo, New Task(AddressOf frmSentakuBasechkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
            ' The checkboxes join the form only after DialogDesign has run.
            Me.Controls.AddRange(chkSenPrn3)

            Me.ResumeLayout(True)
            '*****ここまで追加******

        Catch ex As Exception

        End Try
    End Sub
    Public Overridable Sub AfterLoading()


    End Sub
    Private Sub frmSSort_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        ' Loading runs first so an AfterLoading override sees the built checkboxes.
        Loading()


        AfterLoading()
    End Sub

    Public Overridable Sub ConsiderSize()
        ' True is -1 in VB arithmetic. Ratio 10 gives 1700 / GSngSysFntHRatio; ratio 7 adds (26 -
        ' 15) * 20 = 220 to the scaled 1190; ratio 13 adds 14 * 20 = 280 to the scaled 2210.
        Dim chkWidth As Integer = (1700 / GSngSysFntHRatio / 10 * gintFontRatioS) - (LowPer + (gintFontRatioS = 7) * 15) * 20 * (gintFontRatioS <> 10)

        '1まとまり横幅　1700 * (gintFontRatioS / 10), 表示エリアの横方向左方 20, 1まとまり内の左右桁間隔 (計1700 * (gintFontRatioS / 10) の中で左右20ずつ以外が桁間隔)
        If mdi2020.Instance.Width < 554 Then
            ' A main window narrower than 554 gets a fixed limit of 7610 and a fixed form width of
            ' 601.
            WidthMax = 7610    'ウィンドウの幅の計算()
            ' Columns start at gintSJyugyo \ LowPer + 1 (100 entries, 20 rows gives 6) and drop
            ' until they fit WidthMax, never below 1.
            PageLow = Int(gintSJyugyo / LowPer) + 1 '100以下あるみたいな場合用
            While (PageLow * chkWidth) > WidthMax AndAlso PageLow > 0
                PageLow -= 1
            End While
            If PageLow <= 0 Then PageLow = 1
            Me.Width = 601  'ウィンドウの幅の計算()次の行で完成する幅の調整用
        Else
            WidthMax = mdi2020.Instance.Width * 15 - 700    'ウィンドウの幅の計算()
            PageLow = Int(gintSJyugyo / LowPer) + 1 '100以下あるみたいな場合用
            While (PageLow * chkWidth) > WidthMax AndAlso PageLow > 0
                PageLow -= 1
            End While
            If PageLow <= 0 Then PageLow = 1

            ' The width holds PageLow columns plus one spare column and a 700 margin, divided by
            ' 15 back to pixels.
            Me.Width = ((PageLow * chkWidth) + (chkWidth) + 700) / 15   'ウィンドウの幅の計算()
        End If
        WidthMax = Me.Width * 15    'ウィンドウの幅の計算()
        PagePer = PageLow * LowPer  'ウィンドウの幅の計算()
        ' 45 entries at 40 per page give 2 pages.
        PageMax = (gintSJyugyo - 1) \ PagePer + 1
    End Sub
    Public Overridable Sub frmSentakuBase_Paint(ByVal eventSender As System.Object)
        If Not Me.Enabled Then Exit Sub
        DialogDesigner.DialogDesign(Me, 554, 500, 1400, 2100, chkSenPrn3, _comSenPrn3_4, gintFontRatioS, gintSJyugyo, New Task(AddressOf frmSentakuBasechkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
    End Sub

    Public Overridable Sub Closes()
        Try
            Dim pen As Integer
            For pen = 1 To gintSJyugyo
                ' Only slots 1 to gintSJyugyo are saved: 1 if checked, else 0.
                If chkSenPrn3(pen).CheckState = CheckState.Checked Then gintPrnOptSen(pen).FLG = 1 Else gintPrnOptSen(pen).FLG = 0
            Next

        Catch ex As Exception

        End Try
    End Sub
    Private Sub frmSentakuBasechkbox()
        Dim pen As Integer
        For pen = 1 To gintSJyugyo
            prnSColorSet(chkSenPrn3(pen), pen)
            ' 20あ行を横に並べる
            chkSenPrn3(pen).Top = (0.06666666666666667 * (280 * ((pen - 1) Mod PagePer Mod LowPer) / LowPer * 20 + 1400) / GSngSysFntHRatio)
            ' Row (pen - 1) Mod PagePer Mod LowPer sets Top and column ((pen - 1) Mod PagePer) \
            ' LowPer sets Left; the 1/15 factor converts back to pixels.
            chkSenPrn3(pen).Left = (0.06666666666666667 * (Int(((pen - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (gintFontRatioS = 7)) * 20 + 700) / GSngSysFntHRatio)
            chkSenPrn3(pen).Text = Trim(Sentaku(pen).strName)
            ' Box 41 with PagePer 40 is on page 2, so it shows only when PageNow is 2.
            chkSenPrn3(pen).Visible = Int((pen - 1) / PagePer) + 1 = PageNow
            chkSenPrn3(pen).TabIndex = pen
            ' The handler is detached while SomeActionOfchkbox runs so its changes raise no event,
            ' and removing before adding keeps one subscription when layout repeats on each paint.
            RemoveHandler chkSenPrn3(pen).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
            SomeActionOfchkbox(pen)
            AddHandler chkSenPrn3(pen).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
            chkSenPrn3(pen).Height = chkSenPrn3(0).Height * gintFontRatioS / 10
            chkSenPrn3(pen).Font = NFontSize(chkSenPrn3(0).Font, ((chkSenPrn3(0).Font.SizeInPoints * gintFontRatioS / 10)))
            ' With ratio 13 the width is (15 * w * 1.3 + 50 + 280) / 15, since both comparisons
            ' are -1.
            chkSenPrn3(pen).Width = (0.06666666666666667 * ((15 * chkSenPrn3(0).Width * gintFontRatioS / 10) - (gintFontRatioS <> 10) * 50 - (gintFontRatioS = 13) * 280))
            ' Names longer than 6 characters lose 1.8 points; longer than 9, another 1.2.
            If Len(Trim(Sentaku(pen).strName)) > 6 Then
                chkSenPrn3(pen).Font = NFontSize(chkSenPrn3(pen).Font, chkSenPrn3(pen).Font.SizeInPoints - 1.8)
                If Len(Trim(Sentaku(pen).strName)) > 9 Then chkSenPrn3(pen).Font = NFontSize(chkSenPrn3(pen).Font, chkSenPrn3(pen).Font.SizeInPoints - 1.2)
            End If
            ' Every FLG is set to 1 on each layout pass; Closes later stores the real states.
            gintPrnOptSen(pen).FLG = 1
        Next
    End Sub

    Public Overridable Sub SomeActionOfchkbox(cntS As Integer)

    End Sub

    Private Sub frmSSort_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            ' States are saved here, before FormClosed disposes the checkboxes.
            Closes()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_13.CheckedChanged
        '選択したオプションに応じて文字の大きさを変える
        If eventSender.Checked Then
            ' The option's Tag carries the ratio 7, 10 or 13, which is also saved to the registry.
            Dim Index As Integer = eventSender.Tag
            gintFontRatioS = Index
            SaveSetting(gconstRegName, "SIZE", "FontRatioS", gintFontRatioS)
            LowPer = 20 + 2 * (10 - gintFontRatioS)
            ' With ratio 10 and GSngSysFntHRatio 1, LowPer is 20 and PageLow is Int(5 + 10) = 15,
            ' so PagePer is 300.
            PageLow = Int((LowPer - 10) * GSngSysFntHRatio / 2 + 10 * GSngSysFntHRatio)
            PagePer = PageLow * LowPer
            PageMax = (gintSJyugyo - 1) \ PagePer + 1
            ' The layout is redrawn at once with the new sizes.
            frmSentakuBase_Paint(Me)
        End If
    End Sub
    Private Sub frmSSort_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Every slot, including the designer checkbox in slot 0, is disposed.
        Array.ForEach(Of CheckBox)(chkSenPrn3, Sub(ByVal cBX As CheckBox) cBX.Dispose())
    End Sub
End Class

' Lets the user tick which Sentaku entries (indexes 1 to gintSJyugyo) to print, paging the
' checkboxes when there are too many for one view. Load sizes the checkbox array, passes
' PrnFrm3chkbox to DialogDesign for layout, and restores each tick from gintPrnOptSentaku. Buttons
' only set closetype and close the form. FormClosing then does the work: it saves ticks back
' unless cancelled, calls CDLinsatu only for a print close, and re-shows PrnSet or PrnSet1
' according to gintFileflg.
Option Strict Off
Option Explicit On

Public Class PrnFrm3
    ''' <summary>
    ''' Close reason read by FormClosing: 1 print, 2 cancel, 5 save ticks without printing. Load
    ''' resets it to 2, so closing by the window frame counts as cancel.
    ''' </summary>
    Dim closetype As Integer = 2
    Dim WidthMax As Integer
    Dim PageNow As Integer
    Dim PageLow As Integer
    Dim PageMax As Integer
    ''' <summary>
    ''' Checkboxes per page; PageNow is the 1-based shown page and wraps to 1 after PageMax. All
    ''' three are passed to DialogDesign in Load.
    ''' </summary>
    Dim PagePer As Integer

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        '******************************************************************
        '　名称/処理内容    : HELPリンク処理
        '
        '　宣言            : Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        '
        '　ぺージ指定
        '******************************************************************
        subHELPOpen("html/05082374.htm") 'HELPメニュー画面へ
    End Sub

    Private Sub comSenPrn3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn3_0.Click, _comSenPrn3_1.Click, _comSenPrn3_2.Click, _comSenPrn3_3.Click, _comSenPrn3_4.Click, _comSenPrn3_5.Click    'コマンドボタンクリック
        Dim K As Integer
        Dim J As Integer
        ' The button's Tag (0 to 5) selects the action.
        Select Case CInt(eventSender.Tag)
            Case 0
                '印刷処理
                For K = 1 To gintSJyugyo
                    If chkSenPrn3(K).CheckState = System.Windows.Forms.CheckState.Checked Then
                        J = 1
                    End If
                Next K
                ' J stays 0 only when no box is ticked, which blocks a print close with nothing
                ' selected.
                If J = 0 Then
                    MsgBox("何も選択されていません。印刷対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "印刷対象を選択してください")
                    Exit Sub
                End If
                closetype = 1
                Me.Close()
            Case 1
                'キャンセル
                closetype = 2
                Me.Close()
            Case 2
                'すべてチェックする
                For K = 1 To gintSJyugyo
                    chkSenPrn3(K).CheckState = System.Windows.Forms.CheckState.Checked
                Next K
            Case 3
                '選択解除
                For K = 1 To gintSJyugyo
                    chkSenPrn3(K).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next K
            Case 4
                '表示頁切替
                For K = (PageNow - 1) * PagePer + 1 To (PageNow) * PagePer
                    If K > gintSJyugyo Then
                        Exit For
                    End If
                    chkSenPrn3(K).Visible = False
                Next
                PageNow = PageNow + 1
                If PageMax < PageNow Then
                    PageNow = 1
                End If
                For K = (PageNow - 1) * PagePer + 1 To (PageNow) * PagePer
                    If K > gintSJyugyo Then
                        Exit For
                    End If
                    chkSenPrn3(K).Visible = True
                Next
            Case 5
                closetype = 5
                Me.Close()
        End Select
    End Sub

    Private Sub fmdcPrnFrm3_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load    '初期処理
        ' Preserve keeps earlier ticks across openings; only indexes 1 to gintSJyugyo are read.
        ReDim Preserve gintPrnOptSentaku(gintSJyugyo + 1)
        ReDim chkSenPrn3(0)
        ' Button 5 is not in this array, though the click handler still covers it.
        comSenPrn3 = New Button() {_comSenPrn3_0, _comSenPrn3_1, _comSenPrn3_2, _comSenPrn3_3, _comSenPrn3_4}
        closetype = 2
        Call CheckBoxARM(chkSenPrn3, gintSJyugyo)
        ' Element 0 is the designer checkbox, whose Height and Width PrnFrm3chkbox copies to every
        ' other box.
        chkSenPrn3(0) = _chkSenPrn3_0
        Me.Text = gstrPrnCapName
        comSenPrn3(0).Text = gstrComCapName
        PageNow = 1
        Call DialogDesign(Me, 554, 500, 500, 800, chkSenPrn3, _comSenPrn3_4, 10, gintSJyugyo,
             New Threading.Tasks.Task(Sub() Me.PrnFrm3chkbox()), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)
        ' The flag becomes 1 here, so the guide message appears only on the first load.
        If MESfmdcPrnFrm3 = 0 Then
            gstrGuideMES(1) = "チェックを付けて対象の選択授業を指定します。" + "「全解除」や「全選択」などまとめての処理も可能です"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfmdcPrnFrm3 = 1
        End If

        ' Added after layout so the boxes appear already placed and ticked.
        Me.Controls.AddRange(chkSenPrn3)
    End Sub
    Private Sub PrnFrm3chkbox()
        Dim K As Integer
        For K = 1 To gintSJyugyo
            If gintSColorFlg = 0 Then
                chkSenPrn3(K).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn3(K).ForeColor = System.Drawing.ColorTranslator.FromOle(Sentaku(K).lngColor)
            End If
            ' With i = (K-1) Mod PagePer, each column holds 20 rows. Row is i Mod 20 and column is
            ' Int(i/20), each scaled by 1/15 and the font ratio. For K=25 and PagePer 40, i=24
            ' gives row 4 (top (5*280+500)/15 ≈ 126.7) and column 1 (left (2*1700-1000)/15 = 160).
            chkSenPrn3(K).Top = 0.06666666666666667 * (((K - 1) Mod PagePer Mod 20 + 1) * 280 + 500) / GSngSysFntHRatio
            chkSenPrn3(K).Left = 0.06666666666666667 * ((Int(((K - 1) Mod PagePer) / 20.0) + 1) * 1700 - 1000) / GSngSysFntHRatio
            chkSenPrn3(K).Text = Trim(Sentaku(K).strName)
            ' Visible only when K falls on the current page.
            chkSenPrn3(K).Visible = CBool((Int((K - 1) / PagePer) + 1) = PageNow)

            chkSenPrn3(K).TabIndex = K
            chkSenPrn3(K).Height = chkSenPrn3(0).Height
            chkSenPrn3(K).Width = chkSenPrn3(0).Width - 1
            ' A stored 0 or 1 maps to Unchecked or Checked.
            chkSenPrn3(K).CheckState = gintPrnOptSentaku(K)
            ' Names of 6 or more characters drop 2 points; names of 9 or more drop a further 1.5
            ' points, 3.5 in all.
            If Len(Trim(Sentaku(K).strName)) >= 6 Then
                chkSenPrn3(K).Font = NFontSize(chkSenPrn3(K).Font, chkSenPrn3(K).Font.SizeInPoints - 2)
                If Len(Trim(Sentaku(K).strName)) >= 9 Then
                    chkSenPrn3(K).Font = NFontSize(chkSenPrn3(K).Font, chkSenPrn3(K).Font.SizeInPoints - 1.5)
                End If
            End If
        Next K
    End Sub

    Private Sub fmdcPrnFrm3_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing    '終了
        Dim K As Integer

        Me.Visible = False
        If closetype = 2 Then
            If gintFileflg = 0 Then
                PrnSet.Instance.Show()
            Else
                PrnSet1.Instance.Show()
                Application.DoEvents()
                ' Activated is called directly so PrnSet1 refreshes after being shown again.
                Call PrnSet1.Instance.fmdcPrnSettei1_Activated(PrnSet1.Instance, New System.EventArgs())
            End If
        Else

            ' Ticks are written back as 0/1 for both print and save-only closes.
            For K = 1 To gintSJyugyo
                If chkSenPrn3(K).CheckState = System.Windows.Forms.CheckState.Checked Then
                    gintPrnOptSentaku(K) = 1
                Else
                    gintPrnOptSentaku(K) = 0
                End If
            Next K
            If closetype <> 5 Then
                CDLinsatu()
            End If
            If gintFileflg = 0 Then
                PrnSet.Instance.Show()
            Else
                PrnSet1.Instance.Show()
                Application.DoEvents()
                Call PrnSet1.Instance.fmdcPrnSettei1_Activated(PrnSet1.Instance, New System.EventArgs())
            End If
        End If
    End Sub

    Private Sub fmdcPrnFrm3_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes every element, including the designer checkbox in slot 0.
        Array.ForEach(chkSenPrn3, Sub(cbox) cbox.Dispose())
    End Sub

    Private Shared _instance As PrnFrm3
    Public Shared ReadOnly Property Instance As PrnFrm3
        Get
            ' A closed form is disposed, so the next access builds a fresh one.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New PrnFrm3
            End If
            Return _instance
        End Get
    End Property
End Class

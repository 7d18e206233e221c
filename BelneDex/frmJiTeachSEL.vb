' Lets the user pick one teacher to supervise a self-study period, showing every teacher as a
' paged grid of radio buttons. Load builds the button array and hands frmJiTeachSELchkbox to
' DialogDesigner as the layout callback; that callback places each button and uses fClasscheck and
' AIgogo.fChkTeacher to disable or colour it. The buttons, the name search and the font-size
' options all work on this one array. FormClosing reads the first checked button into
' Define.JisyuTTH and, only when closetype is 1, runs TENAOSI.subMakeJisyu.
Option Strict Off
Option Explicit On
Partial Public Class frmJiTeachSEL
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Decides how FormClosing treats a close: 1 applies the choice, 2 closes without applying, 3
    ''' cancels the close once and resets to 2. Starting at 2 means closing by any path other than
    ''' the buttons applies nothing.
    ''' </summary>
    Dim closetype As Integer = 2
    Dim WidthMax As Integer
    Dim PagePer As Integer
    Dim PageMax As Integer
    Dim PageLow As Integer
    Dim PageNow As Integer
    Dim LowPer As Integer
    Dim teaRes As Integer
    Dim intTjunMax As Integer

    Private Shared _instance As frmJiTeachSEL

    ''' <summary>
    ''' Returns the single shared form and builds a fresh one when none exists yet or the previous
    ''' one has been disposed after closing.
    ''' </summary>
    Public Shared ReadOnly Property Instance As frmJiTeachSEL
        Get
            If (_instance Is Nothing) OrElse _instance.IsDisposed Then
                _instance = New frmJiTeachSEL
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Returns 1 if teacher TT is tied to class JisyuCC, otherwise 0. It first checks element 0 of
    ''' each JUGYO entry, a pass skipped when JisyuTT or gintJyugyo is 0. It then checks each
    ''' Sentaku group, a pass skipped when TT or gintSJyugyo is 0.
    ''' </summary>
    Private Function fClasscheck(ByRef TT As Integer) As Integer

        Dim retuV As Integer
        Dim I As Integer
        Dim J As Integer
        Dim Z As Integer
        Dim C As Integer

        retuV = 0
        If Define.JisyuTT = 0 Or Define.gintJyugyo = 0 Then
        Else
            For J = 1 To Define.gintJyugyo
                If Define.JUGYO(J).CRLT(0).intT = TT Then '授業数日には日は顧問設定されている
                    If Define.JUGYO(J).CRLT(0).intC = Define.JisyuCC Then
                        retuV = 1 : GoTo EXIT_Function
                    End If
                End If
            Next
        End If

        If TT = 0 Or Define.gintSJyugyo = 0 Then
        Else
            For I = 1 To Define.gintSJyugyo
                For Z = 1 To Define.Sentaku(I).intCRLTMAX
                    If Define.Sentaku(I).CRLT(Z).intT = TT Then
                        ' A group with more than 6 entries only matches on the class in TT's own
                        ' entry. A smaller group matches if any of its entries has class JisyuCC.
                        If Define.Sentaku(I).intCRLTMAX > 6 Then
                            If Define.Sentaku(I).CRLT(Z).intC = Define.JisyuCC Then
                                retuV = 1 : GoTo EXIT_Function
                            End If
                        Else
                            For C = 1 To Define.Sentaku(I).intCRLTMAX
                                If Define.Sentaku(I).CRLT(C).intC = Define.JisyuCC Then
                                    retuV = 1 : GoTo EXIT_Function
                                End If
                            Next
                        End If
                    End If
                Next
            Next
        End If

        GoTo EXIT_Function
EXIT_Function:
        fClasscheck = retuV
        Exit Function
    End Function

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        MainAndSub.subHELPOpen("html/05045m9e.htm")
    End Sub
    Dim SearchBusy As Boolean

    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click

        '検索 入力された文字列の含まれる先生を検索して該当の先生のｵﾌﾟｼｮﾝを行う
        Dim intFind As Integer
        Dim J As Integer

        ' SearchBusy blocks a second search while the input box or DoEvents lets another click through.
        ' Resume Next lets the run reach the reset of SearchBusy.
        If SearchBusy Then
            Exit Sub
        End If
        SearchBusy = True
        On Error Resume Next
        '--------------------------------------------------------------------------------
        'V1.12.2 2010/12/10 INSERT START< 先生の検索が必要
        '--------------------------------------------------------------------------------
        If Define.gintTeach > 0 Then
            'V1.04 2007/03/21 先生の入力用のテキストをオープン(INSERT START)
            Dim kn As String = FenteRio.InhInputBox("検索する先生名称を入力してください" & vbCr & vbCr & "名称に検索文字列が含まれる最初に見つけた先生を選択します", "先生名称の検索", "", -1, -1)
            'V1.04 2007/03/21 先生の入力用のテキストをオープン(INSERT END)
            intFind = 0
            ' An empty entry, including a cancelled input box, skips the search with no message.
            If kn <> "" Then
                For J = 1 To Define.gintTeach
                    ' Both strings are trimmed and any substring matches; a name "ABCD" with input
                    ' "BC" gives InStr 2, so it matches. Disabled teachers are skipped, so a busy
                    ' teacher is never chosen by search.
                    If InStr(Trim(Define.Teach(J).strName), Trim(kn)) > 0 AndAlso Me.chkSenPrn1(J).Enabled Then
                        intFind = 1 : Me.chkSenPrn1(J).Checked = True : Exit For
                    End If
                Next J

                If intFind = 0 Then
                    MsgBox("[" & kn & "]を含む先生が見つかりませんでした", MsgBoxStyle.Critical, "先生名称の検索")
                End If
            End If
        End If
        '--------------------------------------------------------------------------------
        'V1.12.2 2010/12/10 INSERT END>
        '--------------------------------------------------------------------------------

        SearchBusy = False
        Application.DoEvents()

    End Sub


    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_4.Click
        '処理選択

        Select Case CInt(eventSender.Tag)
            Case 0
                closetype = 1
                Me.Close()
            Case 1
                ' Declining sets closetype 3, and FormClosing cancels the close that the
                ' button's DialogResult starts, then falls back to 2.
                Select Case MsgBox("自習監督の設定を取りやめます", MsgBoxStyle.YesNo, "キャンセル")
                    Case MsgBoxResult.Ok, MsgBoxResult.Yes
                        closetype = 2
                        Me.Close()
                    Case MsgBoxResult.Cancel, MsgBoxResult.No
                        closetype = 3
                End Select
            Case 4  '次の表示ページに突入する場合
                Dim I As Integer
                ' With PagePer 40 on page 2, buttons 41 to 80 are hidden, stopping early past
                ' gintTeach. The page then becomes 3, wraps to 1 if PageMax is below 3, and
                ' buttons 1 to 40 are shown.
                For I = ((Me.PageNow - 1) * Me.PagePer) + 1 To (Me.PageNow * Me.PagePer)
                    If I > Define.gintTeach Then
                        Exit For
                    End If
                    Me.chkSenPrn1(I).Visible = False
                Next I
                Me.PageNow = Me.PageNow + 1
                If Me.PageMax < Me.PageNow Then Me.PageNow = 1
                For I = ((Me.PageNow - 1) * Me.PagePer) + 1 To (Me.PageNow * Me.PagePer)
                    If I > Define.gintTeach Then
                        Exit For
                    End If
                    Me.chkSenPrn1(I).Visible = True
                Next I
                Application.DoEvents()
        End Select
        Application.DoEvents()
    End Sub

    Private Sub frmJiTeachSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ''V1.12.0 2010/12/07 INSERT START<
        ReDim Preserve prin.gintSenTeach(Define.gintTeach + 1)
        ''V1.12.0 2010/12/07 INSERT END<

        Option4 = New System.Windows.Forms.RadioButton() {Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _Option4_7, Nothing, Nothing, _Option4_10, Nothing, Nothing, _Option4_13}
        chkSenPrn1 = New System.Windows.Forms.RadioButton() {}
        comSenPrn1 = New System.Windows.Forms.Button() {_comSenPrn1_0, _comSenPrn1_1, Nothing, Nothing, _comSenPrn1_4}
        ' '' ''V1.12.0 2010/12/07 INSERT START<
        CntMake.RadioButtonARM(chkSenPrn1, Define.gintTeach)
        ' '' ''V1.12.0 2010/12/07 INSERT END<

        chkSenPrn1(0) = _chkSenPrn1_0

        ' Reads the saved font ratio, 10 if none is stored. Only 7, 10 and 13 check an option,
        ' since other indices in Option4 are Nothing.
        Define.gintFontRatioT = CShort(GetSetting("belneDexT", "SIZE", "FontRatioT", "10"))
        If Define.gintFontRatioT = 13 Or Define.gintFontRatioT = 10 Or Define.gintFontRatioT = 7 Then
            Option4(Define.gintFontRatioT).Checked = True
        End If

        ' Sets the rows per column: ratio 10 gives 20, 7 gives 26 and 13 gives 14.
        Me.LowPer = 20 + 2 * (10 - Define.gintFontRatioT)
        Me.PageNow = 1

        DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, Define.gintFontRatioT, Define.gintTeach, New Task(AddressOf frmJiTeachSELchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
        Me.Controls.AddRange(chkSenPrn1)
    End Sub

    '先生のチェックボックス作成
    Private Sub frmJiTeachSELchkbox()

        Dim I As Integer
        For I = 1 To Define.gintTeach
            ' The row is the index within the page, Mod LowPer. It is scaled in twips and divided
            ' by 15 to get pixels. With LowPer 20, row 5 gives 5*300/20*20+750 = 2250 twips, 150
            ' px before the system font ratio.
            chkSenPrn1(I).Top = CInt(1 / 15 * ((((I - 1) Mod Me.PagePer Mod Me.LowPer) * 300 / Me.LowPer) * 20 + 750) / Define.GSngSysFntHRatio)
            ' The column is the index within the page divided by LowPer. Under Option Strict Off,
            ' True counts as -1, so at ratio 7 the column pitch divides by LowPer-1 instead of
            ' LowPer.
            chkSenPrn1(I).Left = CInt(1 / 15 * (Int(((I - 1) Mod Me.PagePer) / Me.LowPer) * 1700 / (Me.LowPer + (Define.gintFontRatioT = 7)) * 20 + 700) / Define.GSngSysFntHRatio)
            chkSenPrn1(I).Text = Trim(Define.Teach(I).strName)

            ' Only the current page is visible; with PagePer 40, button 41 belongs to page 2.
            chkSenPrn1(I).Visible = (Int((I - 1) / PagePer) + 1 = PageNow)
            chkSenPrn1(I).TabIndex = I
            chkSenPrn1(I).Font = FenteRio.NFontSize(chkSenPrn1(I).Font, chkSenPrn1(0).Font.SizeInPoints() * Define.gintFontRatioT / 10)
            chkSenPrn1(I).Height = CInt(chkSenPrn1(0).Height * Define.gintFontRatioT / 10)
            ' True is -1 here, so any ratio but 10 adds 50 twips and ratio 13 adds 200 more. With
            ' a base width of 100 at ratio 13 that gives (1950+50+200)/15, about 147 px.
            chkSenPrn1(I).Width = CInt(1 / 15 * (15 * chkSenPrn1(0).Width * Define.gintFontRatioT / 10 - (Define.gintFontRatioT <> 10) * 50 - (Define.gintFontRatioT = 13) * 200))

            '自習で空いている先生のみチェックボックスに表示する
            If Define2.InTeach2020(I).DDHH(Define.JisyuDD)(Define.JisyuHH).intNum(0) > 0 Or Define.Teach(I).iOPT.iNM(Define.JisyuDD, Define.JisyuHH) > 1 Then
                chkSenPrn1(I).Enabled = False
                ToolTip1.SetToolTip(chkSenPrn1(I), "不可")
            ElseIf fClasscheck(I) = 1 Then '対象ｸﾗｽの授業を受け持っている先生の場合
                If AIgogo.fChkTeacher(I, Define.JisyuDD, Define.JisyuHH) = 0 Then
                    chkSenPrn1(I).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80C000)  '支度は可だが対象クラスの受持がある
                    ToolTip1.SetToolTip(chkSenPrn1(I), "可・対象クラスの受け持ちあり")
                Else
                    chkSenPrn1(I).ForeColor = System.Drawing.ColorTranslator.FromOle(&H10C0FF)  'オプションの定数を超過している
                    ToolTip1.SetToolTip(chkSenPrn1(I), "対象クラスの受け持ちあり・オプションの指定時数を超過")
                End If
            Else
                If AIgogo.fChkTeacher(I, Define.JisyuDD, Define.JisyuHH) = 0 Then
                    ToolTip1.SetToolTip(chkSenPrn1(I), "可")  '支度は可能
                Else
                    chkSenPrn1(I).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)  'オプションの定数を超過している
                    ToolTip1.SetToolTip(chkSenPrn1(I), "オプションの指定時数を超過")
                End If
            End If
        Next I
    End Sub

    ''' <summary>
    ''' No Handles clause, so it runs only when called, as from Option4_CheckedChanged, to re-size
    ''' prin.gintSenTeach and lay the buttons out again.
    ''' </summary>
    Private Sub frmJiTeachSEL_Paint(ByVal eventSender As Object)
        ReDim Preserve prin.gintSenTeach(Define.gintTeach + 1)

        DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, Define.gintFontRatioT, Define.gintTeach, New Task(AddressOf frmJiTeachSELchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
    End Sub


    Private Sub frmJiTeachSEL_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim I As Integer
        Dim iM As Integer
        Dim iT As Integer
        Dim iA As Integer
        Dim iO As Integer
        Dim [iS] As Integer
        Dim iZ As Integer
        Dim iJ As Integer

        ' The first checked teacher wins, and JisyuTTH is reset and set again on every close,
        ' including a cancelled one.
        Define.JisyuTTH = 0
        For I = 1 To Define.gintTeach
            If Me.chkSenPrn1(I).Checked = True Then
                Define.JisyuTTH = (I)
                Exit For
            End If
        Next
        If closetype = 2 Then
            Exit Sub
        ElseIf closetype = 3 Then
            eventArgs.Cancel = True : closetype = 2 : Exit Sub
        End If

        If Define.JisyuTTH = 0 Then
            MsgBox("何も選択されていません。自習監督する先生をクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
            eventArgs.Cancel = True 'ただし、ｷｬﾝｾﾙかOKかを選択すると閉じてしまう
            Exit Sub
        End If

        'V1.16.1 2011/03/25 INSERT START (1) 時間指定の増設条件の変更が反映されない件
        iM = Define.gintMASK.iNM(0, 0) : Define.gintMASK.iNM(0, 0) = 0
        iT = Define.gintTeachMASK : Define.gintTeachMASK = 0
        iA = Define.gintABC : Define.gintABC = 0
        iO = Define.gintONAJI : Define.gintONAJI = 0
        [iS] = Define.gintOPTMAX : Define.gintOPTMAX = 0
        iZ = Define.gintOPTREN : Define.gintOPTREN = 0
        iJ = Define.gintOPT1JKN : Define.gintOPT1JKN = 0
        'V1.16.1 2011/03/25 INSERT END

        Call TENAOSI.subMakeJisyu()

        'V1.16.1 2011/03/25 INSERT START (1) 時間指定の増設条件の変更が反映されない件
        Define.gintMASK.iNM(0, 0) = iM
        Define.gintTeachMASK = iT
        Define.gintABC = iA
        Define.gintONAJI = iO
        Define.gintOPTMAX = [iS]
        Define.gintOPTREN = iZ
        Define.gintOPT1JKN = iJ
        'V1.16.1 2011/03/25 INSERT END
    End Sub

    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_13.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged

        ' CheckedChanged also fires on the option being unchecked, so only the newly checked one
        ' acts. Its Tag carries the ratio 7, 10 or 13.
        If eventSender.Checked Then
            Define.gintFontRatioT = CInt(eventSender.Tag)
            SaveSetting("belneDexT", "SIZE", "FontRatioT", CStr(Define.gintFontRatioT))
            Me.LowPer = 20 + 2 * (10 - Define.gintFontRatioT)
            ' Columns times column pitch in twips, plus a margin, over the form width in twips.
            ' For 45 teachers at ratio 10 on a 554 px form: 3*1700/20*20+1668 = 6768, divided by
            ' 8310, plus 1, truncates to one page.
            Me.PageMax = CInt(Int(((Int(Define.gintTeach / Me.LowPer) + 1) * 1700 / Me.LowPer * 20 + 1668) / (15 * Me.Width) + 1))

            frmJiTeachSEL_Paint(Me)
        End If
    End Sub

    Private Sub frmJiTeachSEL_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Disposes every button in the array, slot 0 included, as the form closes.
        Array.ForEach(chkSenPrn1, Sub(rbtn) rbtn.Dispose())
    End Sub
End Class

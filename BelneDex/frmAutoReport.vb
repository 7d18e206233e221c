' Shows a status window inside the main MDI form with the open timetable file, its basic settings,
' registration counts, mask state, placement counts, auto-backup status and a guide to the next
' step. Nearly everything shown comes from shared global variables; the form writes back only a
' few flags and counters. Load wraps the designer labels into the Label1 to Label3 arrays. Shown
' sets sFin and runs the resize and paint routines once. After that, Timer1 recounts and repaints
' on each tick until FormClosing stops it. TextChanged handlers grow the form when a label
' outgrows its frame.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class frmAutoReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Label arrays stay Nothing until Load fills them from the designer labels, so any code that
    ''' indexes them must run after Load.
    ''' </summary>
    Public Label1() As System.Windows.Forms.Label
    Public Label2() As System.Windows.Forms.Label
    Public Label3() As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()
    End Sub

    Private Shared _instance As frmAutoReport
    ''' <summary>
    ''' Builds a new form on first use and again after the previous one was closed and disposed, so
    ''' callers never get a disposed form.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmAutoReport
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmAutoReport
            End If
            Return _instance
        End Get
    End Property


    ''' <summary>
    ''' Fills Label3(2) with the next step, taking the first matching case in order. Missing basic
    ''' settings come first, then missing registrations, then missing lessons, then the state of the
    ''' placement counts.
    ''' </summary>
    Private Sub sGuideMake()
        '20200906ガイドの改訂（循環参照回避)

        'マニュアルに沿ったガイドの表示「状況２」
        Dim strMS As String
        Dim strGuide(16) As String
        Label3(2).Text = "状況２"
        ' Or evaluates both sides, but that is harmless here because they are plain comparisons.
        If gintDay = 0 Or gintHour = 0 Then
            Label3(2).Text = "状況２:時間割ファイルを開くか新規に作成します"
        ElseIf gintClass = 0 Or gintRoom = 0 Or gintLesson = 0 Or gintTeach = 0 Then
            strMS = "状況２:"
            Dim intCNT As Integer = 0
            ' Clearing matters because intCNT restarts at 0 each call and only slots 1 to intCNT
            ' are read. Slot 0 and slots above 4 are never used.
            Array.Clear(strGuide, 0, strGuide.Length)
            If gintClass = 0 Then intCNT += 1 : strGuide(intCNT) = "クラス"
            If gintRoom = 0 Then intCNT += 1 : strGuide(intCNT) = "教室"
            If gintLesson = 0 Then intCNT += 1 : strGuide(intCNT) = "科目"
            If gintTeach = 0 Then intCNT += 1 : strGuide(intCNT) = "先生"
            If intCNT = 4 Then
                Label3(2).Text = "状況２:クラス、教室、科目、先生などが未設定です。名称の簡単設定を行うか、個別に登録を行います"
            Else
                ' Joins the missing names with "、" and adds "など" for more than one. For example,
                ' if only class and teacher are missing, the label reads "状況２:クラス、先生などが未設定です。
                ' 登録を行います".
                For j As Integer = 1 To intCNT
                    strMS = strMS & strGuide(j)
                    If j < intCNT Then strMS = strMS & "、"
                Next
                If intCNT > 1 Then strMS = strMS & "など"
                Label3(2).Text = strMS & "が未設定です。 登録を行います"
            End If
        ElseIf gintJyugyo = 0 Then
            Label3(2).Text = "状況２:授業が未設定です。授業の簡単設定、授業および選択・合同・展開授業の登録を行います"
        ElseIf gintKOMA = (gintNOKORI) And (gintKOMA <> (0)) Then
            Label3(2).Text = "状況２:曜日や時限を指定する授業を、確定授業として配置します。また、授業の登録内容をクラス別授業確認などで確認します"
        ElseIf gintKOMA < (gintNOKORI * 2) And gintKOMA <> 0 Then
            Label3(2).Text = "状況２:授業の登録内容をクラス別授業確認などで確認します。確認後、作成を行います"
        ElseIf gintNOKORISJ >= 0 And gintNOKORISJ <> gintNOKORI And gintMatteFLG = 0 Then
            Label3(2).Text = "状況２:授業や選択・合同・展開・TT授業の登録内容を確認します。確認後、作成を行います"
        ElseIf gintKOMA > (gintNOKORI * 3) And gintNOKORI <> 0 And gintKOMA <> 0 Then
            Label3(2).Text = "状況２:オプションを確認しＡＩ手直しを使用して残り駒の駒入れを行います"
        ElseIf gintNOKORI = 0 And gintKOMA <> 0 Then
            Label3(2).Text = "状況２:駒入れ終了。ＡＩ手直しを使って、授業の配置を変更できます"
        End If
    End Sub

    ''' <summary>
    ''' Label index order follows the designer names, so Label2(6) is the mask line and Label3(2) is
    ''' the guide line.
    ''' </summary>
    Private Sub frmAutoReport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Label1 = New System.Windows.Forms.Label() {_Label1_0, _Label1_1, _Label1_2}

        Label2 = New System.Windows.Forms.Label() {_Label2_0, _Label2_1, _Label2_2, _Label2_3, _Label2_4, _Label2_5, _Label2_6}

        Label3 = New System.Windows.Forms.Label() {_Label3_0, _Label3_1, _Label3_2}

    End Sub

    ''' <summary>
    ''' Resize ignores events until sFin is True, because the label arrays may not exist yet.
    ''' Calling Resize directly after setting sFin applies the widths that were skipped during
    ''' startup.
    ''' </summary>
    Private Sub frmAutoReport_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Shown
        Me.Top = 0
        Me.Left = 0
        With mdi2020.Instance
            .menuView.Checked = True
        End With
        frmAutoReportFLG = True
        Timer1.Enabled = True
        sFin = True

        'ウィンドウの　表示内容を最新のものにする
        frmAutoReport_Resize(Me, New System.EventArgs())
        frmAutoReport_Paint(Me)

    End Sub

    ''' <summary>
    ''' Not wired to the Paint event; Shown and each Timer1 tick call it. It rebuilds every label
    ''' from the globals. intNO records the first missing item (10 for basic settings, 1 to 4 for
    ''' class, room, subject, teacher) so 状況１ shows one message.
    ''' </summary>
    Public Sub frmAutoReport_Paint(ByVal eventSender As System.Object)

        Dim strMSG As String = ""

        Dim intNO As Integer

        intNO = 0     '20200904なんでこれが必要だったのか低解像度全Windows10の謎向上のためとりあえず変更せずテストしてみる


        ' The name is shown as path plus file name joined directly, so the path is expected to end
        ' with a separator.
        If gstrDataFileName = "" And gstrDataPathName = "" Then
            Label1(0).Text = "ファイル名：新規"
        Else
            Label1(0).Text = "ファイル名：" & gstrDataPathName & gstrDataFileName
        End If


        If gstrJName = "" Then
            Label1(1).Text = "　時間割名：未設定"
        Else
            Label1(1).Text = "　時間割名：" & Trim(gstrJName)
        End If

        ' The OLE Automation zero date counts as never saved, as does a value that is not a date.
        If (Not IsDate(gSavedDate)) Or (gSavedDate = DateTime.FromOADate(0)) Then
            Label1(2).Text = "　保存日付：未保存"
        Else
            Label1(2).Text = "　保存日付：" & String.Format("{0:yyyy/MM/dd}", gSavedDate) & "　" & String.Format("{0:HH:mm:ss}", gSavedTime)
        End If

        If gintDay = 0 Or gintHour = 0 Then
            ' OLE colour 240 has only the red byte set, so unset items appear red. The &H80000012
            ' value is a system colour reference and restores normal text colour.
            Label2(0).ForeColor = ColorTranslator.FromOle(240)
            Label2(0).Text = "　基本設定：未設定 [ファイル]-[新規]で設定"
            intNO = 10
            strMSG = "時間割ファイルを開いて読み込むか新規に設定して下さい"
        Else
            Label2(0).ForeColor = ColorTranslator.FromOle(CInt(&H80000012))
            ' With "{0:##}" a zero would print as nothing, but this branch runs only when both
            ' values are nonzero.
            Label2(0).Text = "　基本設定：　" & String.Format("{0:##}日　×", gintDay) & String.Format("{0:##}時限", gintHour)
        End If

        If gintClass = 0 Then
            Label2(1).ForeColor = ColorTranslator.FromOle(240)
            Label2(1).Text = "クラス設定：未設定 登録して下さい"
            ' Like the checks below, this one fills the message only when nothing earlier has set
            ' it, so the basic-settings message stays. Room, subject and teacher only fill the message
            ' when nothing earlier has set it.
            If intNO = 0 Then
                intNO = 1
                strMSG = "クラス未登録。メニュー[設定と表示]-[クラス]か[設定と表示]-[名称の簡単設定]で登録"
            End If
        Else
            Label2(1).ForeColor = ColorTranslator.FromOle(CInt(&H80000012))
            Label2(1).Text = "クラス設定：　" & String.Format("{0:##} クラス", gintClass)
        End If

        If gintRoom = 0 Then
            Label2(2).ForeColor = ColorTranslator.FromOle(240)
            Label2(2).Text = "　教室設定：未設定 登録して下さい"
            If intNO = 0 Then
                intNO = 2
                strMSG = "教室未登録。メニュー[設定と表示]-[教室]か[設定と表示]-[名称の簡単設定]で登録"
            End If
        Else
            Label2(2).ForeColor = ColorTranslator.FromOle(CInt(&H80000012))
            Label2(2).Text = "　教室設定：　" & String.Format("{0:##} 教室", gintRoom)
        End If

        If gintLesson = 0 Then
            Label2(3).ForeColor = ColorTranslator.FromOle(240)
            Label2(3).Text = "　科目設定：未設定 登録して下さい"
            If intNO = 0 Then
                intNO = 3
                strMSG = "科目未登録。メニュー[設定と表示]-[科目]か[設定と表示]-[名称の簡単設定]で登録"
            End If
        Else
            Label2(3).ForeColor = ColorTranslator.FromOle(CInt(&H80000012))
            Label2(3).Text = "　科目設定：　" & String.Format("{0:##} 科目", gintLesson)
        End If

        If gintTeach = 0 Then
            Label2(4).ForeColor = ColorTranslator.FromOle(240)
            Label2(4).Text = "　先生設定：未設定 登録して下さい"
            If intNO = 0 Then
                intNO = 4
                strMSG = "先生未登録。メニュー[設定と表示]-[先生]か[設定と表示]-[名称の簡単設定]で登録"
            End If
        Else
            Label2(4).ForeColor = ColorTranslator.FromOle(CInt(&H80000012))
            Label2(4).Text = "　先生設定：　" & String.Format("{0:##} 人", gintTeach)
        End If

        If gintJyugyo = 0 And gintSJyugyo = 0 Then
            Label2(5).ForeColor = ColorTranslator.FromOle(240)
            ' The wording depends on whether the main form's lesson menu is enabled.
            If mdi2020.Instance.menuJyugyo.Enabled = True Then
                Label2(5).Text = "　授業:　未設定 登録して下さい"
            Else
                Label2(5).Text = "　授業:　未設定 ｸﾗｽ等の登録が必須"
            End If


        Else
            Label2(5).ForeColor = ColorTranslator.FromOle(CInt(&H80000012))
            Label2(5).Text = "　授業: " & String.Format("基本 {0:##} +　", gintJyugyo) & String.Format("選択 {0:##}", gintSJyugyo)
        End If

        ' When gintMASK.iNM(0, 1) is nonzero, every text adds "提案マスク" in front. The three other
        ' flags choose which masks are listed, e.g. teacher and class nonzero with subject zero
        ' gives the teacher-and-class text.
        If gintMASK.iNM(0, 1) = 0 Then
            If gintTeachMASK = 0 And gintClassMASK = 0 And gintLessonMASK = 0 Then
                Label2(6).Text = "マスク設定：　設定なし"
            ElseIf gintClassMASK = 0 And gintLessonMASK = 0 Then
                Label2(6).Text = "マスク設定：　先生マスクが有効"
            ElseIf gintTeachMASK = 0 And gintLessonMASK = 0 Then
                Label2(6).Text = "マスク設定：　クラスマスクが有効"
            ElseIf gintLessonMASK = 0 Then
                Label2(6).Text = "マスク設定：　先生マスクとクラスマスクが有効"
            ElseIf gintClassMASK = 0 Then
                Label2(6).Text = "マスク設定：　先生マスクと科目マスクが有効"
            ElseIf gintTeachMASK = 0 Then
                Label2(6).Text = "マスク設定：　科目マスクとクラスマスクが有効"
            Else
                Label2(6).Text = "マスク設定：　先生マスクと科目マスクとクラスマスクが有効"
            End If
        Else
            If gintTeachMASK = 0 And gintTeachMASK = 0 And gintClassMASK = 0 And gintLessonMASK = 0 Then
                Label2(6).Text = "マスク設定：　提案マスクが有効"
            ElseIf gintClassMASK = 0 And gintLessonMASK = 0 Then
                Label2(6).Text = "マスク設定：　提案マスクと先生マスクが有効"
            ElseIf gintTeachMASK = 0 And gintLessonMASK = 0 Then
                Label2(6).Text = "マスク設定：　提案マスクとクラスマスクが有効"
            ElseIf gintLessonMASK = 0 Then
                Label2(6).Text = "マスク設定：　提案マスクと先生マスクとクラスマスクが有効"
            ElseIf gintClassMASK = 0 Then
                Label2(6).Text = "マスク設定：　提案マスクと先生マスクと科目マスクが有効"
            ElseIf gintTeachMASK = 0 Then
                Label2(6).Text = "マスク設定：　提案マスクと科目マスクとクラスマスクが有効"
            Else
                Label2(6).Text = "マスク設定：　提案マスクと先生マスクと科目マスクとクラスマスクが有効"
            End If

        End If

        If gintJyugyo = 0 And gintSJyugyo = 0 Then
            Label3(0).Text = "　授業が未設定です登録して下さい"
        Else
            ' "{0:##,##0}" adds thousands separators and prints 0 as "0", e.g. 1234 becomes
            ' "1,234".
            Label3(0).Text = "授業駒数: " & String.Format("{0:##,##0}　(残り駒 ", gintKOMA) & String.Format("{0:##,##0})", gintNOKORI)
        End If

        '20200611残り駒計算仕直し
        If gintNOKORISJ <> gintNOKORI Then sJSSETNOKORI()
        ' gintMatteFLG takes part here. When the warning is not shown, the flag flips between 0
        ' and 2 on each call. So after a flip to 2, the warning can show again only after the
        ' following call resets it to 0.
        If gintNOKORISJ >= 0 And gintNOKORISJ <> gintNOKORI And gintMatteFLG = 0 Then
            Label3(1).Text = "状況１: 授業または選択授業の不完全なものが残り駒として認識されています。[未設定ﾁｪｯｸ]で確認してください"
        Else
            If gintMatteFLG = 2 Then
                gintMatteFLG = 0
            Else
                gintMatteFLG = 2
            End If
            If mdi2020.Instance.menuFile.Text = "自動バックアップ中" Then
                Label3(1).Text = "状況１：自動バックアップ中です"
            Else
                ' With nothing missing, the label only reports whether gintUpdateFlg marks unsaved
                ' changes; otherwise it shows the message chosen above.
                Select Case intNO
                    Case 0
                        If gintUpdateFlg = 0 Then
                            Label3(1).Text = "状況１"
                        Else
                            Label3(1).Text = "状況１：変更がありました"
                        End If
                    Case Else
                        Label3(1).Text = "状況１：" & strMSG
                End Select
            End If
        End If

        '設定を見て記載内容をチェックーーー20/08/12 自動バックアップチェック
        If gintSaveAuto > 0 Then
            LabelSettingAs.Text = " " & gintSaveAuto & " 分ごと　及び任意のタイミングでバックアップ実行"
        Else
            LabelSettingAs.Text = "任意のタイミングでのみバックアップ実行"
        End If

        ' -1 means no backup has run, 0 the last one failed, and 1 it succeeded. Any other value
        ' leaves the previous text and only resets the colour.
        Select Case GIntSaveAutoSuccessful
            Case -1
                LabelStatusAS.Text = "未実行"
                LabelStatusAS.ForeColor = Color.Black
            Case 0
                LabelStatusAS.Text = GDaySaveAutoFailed.ToString("MM月dd日　HH時mm分ss秒") & "　にバックアップ失敗"
                LabelStatusAS.ForeColor = Color.Red
            Case 1
                LabelStatusAS.Text = GDaySaveAutoSuccessful.ToString("MM月dd日　HH時mm分ss秒") & "　にバックアップ成功"
                LabelStatusAS.ForeColor = Color.Black
            Case Else
                LabelStatusAS.ForeColor = Color.Black
        End Select


        ' An empty save path leaves the label's earlier text in place.
        If gstrSavePath <> "" Then
            LabelPathAS.Text = gstrSavePath
        End If


        sGuideMake()

    End Sub
    ''' <summary>
    ''' Set in Shown; until then Resize returns at once.
    ''' </summary>
    Dim sFin As Boolean = False
    ''' <summary>
    ''' Stretches the labels to their container widths minus a fixed margin. Label2(6) is not
    ''' resized here.
    ''' </summary>
    Private Sub frmAutoReport_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If sFin = False Then Exit Sub
        Label1(0).Width = Me.Width - 22
        Label1(1).Width = Me.Width - 22
        Label1(2).Width = Me.Width - 22
        Label2(0).Width = Frame2.Width - 12
        Label2(1).Width = Frame2.Width - 12
        Label2(2).Width = Frame2.Width - 12
        Label2(3).Width = Frame2.Width - 12
        Label2(4).Width = Frame2.Width - 12
        Label2(5).Width = Frame2.Width - 12
        Label3(0).Width = Frame3.Width - 12
        Label3(1).Width = Frame3.Width - 12
        Label3(2).Width = Frame3.Width - 12
    End Sub

    ''' <summary>
    ''' The timer is stopped first so no tick repaints a closing form. Then the main form's view
    ''' menu check and frmAutoReportFLG are cleared to match.
    ''' </summary>
    Private Sub frmAutoReport_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing


        Timer1.Enabled = False
        mdi2020.Instance.menuView.Checked = False
        frmAutoReportFLG = False
    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        ' Static, so it persists between ticks and makes a tick that starts while another is still
        ' running return at once. Every exit path must reset it, including the early return below.
        Static bIsOnTick As Boolean = False
        If bIsOnTick Then
            Return
        End If
        bIsOnTick = True

        ' These counters advance on every tick that is not re-entrant, even when the form is
        ' hidden or gintDAME stops the rest.
        gintTeianCNT += 1
        gintTeianCNT2 += 1

        If gintDAME >= 1 Or Me.Visible = False Then bIsOnTick = False : Return

        sCountKOMA()
        frmAutoReport_Paint(Me)
        If gintGuideMSGB = 1 Then subGuideMES()
        ' Re-enables the main form only when gintEnableFLG asks for it, then clears the request so
        ' it happens once.
        If gintEnableFLG = 1 And mdi2020.Instance.Enabled = False Then mdi2020.Instance.Enabled = True : gintEnableFLG = 0
        bIsOnTick = False
    End Sub

    Private Sub frmAutoReport_StyleChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.StyleChanged
        ' Caps the size scaled by GSngSysFntHRatio. With a ratio of 1.25 the width threshold is
        ' 280 and the width becomes CInt(268.8) = 269.
        If Me.Width > 350 / GSngSysFntHRatio Then Me.Width = CInt(336 / GSngSysFntHRatio)
        If Me.Height > 320 / GSngSysFntHRatio Then Me.Height = CInt(309 / GSngSysFntHRatio)
        Me.Top = 0
        Me.Left = 0
    End Sub

    Private Sub _Label3_0_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Label3_0.TextChanged
        ' Grows the form by four times the overflow. For example, PreferredWidth 200, Left 8 and
        ' Frame3 width 190 overflow by 18, so the form widens by 72.
        If (Frame3.Width < _Label3_0.PreferredWidth + _Label3_0.Left) Then
            Me.Width = Me.Width + (_Label3_0.PreferredWidth - Frame3.Width + _Label3_0.Left) * 4
        End If
    End Sub


    Private Sub _Label2_5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Label2_5.TextChanged
        If (Frame2.Width < _Label2_5.PreferredWidth + _Label2_5.Left) Then
            Me.Width = Me.Width + (_Label2_5.PreferredWidth - Frame2.Width + _Label2_5.Left) * 4
        End If
    End Sub

    Private Sub _Label2_6_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Label2_6.TextChanged
        ' Unlike the width handlers, this adds the overflow once, Height plus Bottom minus the
        ' frame height.
        If (Frame2.Height < _Label2_6.Height + _Label2_6.Bottom) Then
            Me.Height = Me.Height + (_Label2_6.Height + _Label2_6.Bottom - Frame2.Height)
        End If
    End Sub

End Class

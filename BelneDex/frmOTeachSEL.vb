' A Windows Forms dialog for picking one teacher for the lesson row being edited, from a paged
' grid of generated check boxes. Load builds the control arrays, reads the saved font ratio and
' passes the layout fields, with a task wrapping frmOTeachSELchkbox, to DialogDesigner. The
' buttons set closetype and close the form, and FormClosing reads it to cancel, to just repaint
' the lesson grid, or to write the chosen teacher back through TENAOSI. The size options save a
' new ratio and redo the layout.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Public Class frmOTeachSEL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passes the chosen action from the buttons to FormClosing: 1 applies and reopens lesson
    ''' selection, 11 applies only, 2 repaints without applying, -1 cancels one close. It starts at
    ''' 2, so closing from the title bar takes the no-change path.
    ''' </summary>
    Dim closetype As Integer = 2
    Dim WidthMax, PagePer, PageMax As Integer
    Dim PageLow, PageNow, LowPer As Integer
    Dim teaRes As Integer
    '人数最初
    Dim intTjunMax As Integer '-------------TEACHER

    Private Shared _instance As frmOTeachSEL
    ''' <summary>
    ''' Hands out one shared form and makes a new one once the old one is disposed after closing.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmOTeachSEL
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmOTeachSEL
            End If
            Return _instance
        End Get
    End Property

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Call MainAndSub.subHELPOpen("html/05045m9e.htm")
    End Sub

    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_4.Click, _comSenPrn1_2.Click, _comSenPrn1_1.Click, _comSenPrn1_0.Click
        ' The button's Tag chooses the action, and no button uses Tag 3.
        Select Case CInt(eventSender.Tag)
            Case 0
                closetype = 1
                Me.Close()
            Case 1
                Select Case VB.MsgBox("先生などの設定を行わずに授業の登録を終わりますか", MsgBoxStyle.YesNo, "行編集")
                    Case MsgBoxResult.Ok, MsgBoxResult.Yes
                        closetype = 2
                        Me.Close()
                    Case MsgBoxResult.Cancel, MsgBoxResult.No
                        ' The form stays open here, so closetype stays -1 until the next close
                        ' attempt, which FormClosing cancels.
                        closetype = -1
                End Select
            Case 2
                closetype = 11
                Me.Close()
            Case 4
                ' Hides the current page's boxes and shows the next page's, wrapping past PageMax
                ' to page 1. With PagePer 40, going from page 2 hides boxes 41 to 80 (capped at
                ' gintTeach) and shows 81 to 120.
                Dim intF, intL, intFstep As Integer
                '表示を一旦消して
                intFstep = PageNow - 1
                intF = intFstep * PagePer + 1
                intL = PageNow * PagePer
                For j As Integer = intF To intL
                    If j > Define.gintTeach Then Exit For
                    Me.chkSenPrn1(j).Visible = False
                Next j
                PageNow = PageNow + 1
                If PageMax < PageNow Then PageNow = 1
                intFstep = PageNow - 1
                intF = intFstep * PagePer + 1
                intL = PageNow * PagePer
                For j As Integer = intF To intL
                    If j > Define.gintTeach Then Exit For
                    Me.chkSenPrn1(j).Visible = True
                Next j
        End Select
    End Sub

    Private Sub frmOTeachSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        intTjunMax = 0 '-------------TEACHER
        ' Slots match the font ratios 7, 10 and 13, so Option4(ratio) selects the right button.
        ReDim Option4(13)
        Option4(7) = _Option4_7 : Option4(10) = _Option4_10 : Option4(13) = _Option4_13
        ' The array is emptied, RadioButtonARM then fills slots 1 to gintTeach, and slot 0 gets
        ' the designer box that frmOTeachSELchkbox uses as its font and size template.
        ReDim chkSenPrn1(-1) '----------TEACHER
        ReDim comSenPrn1(4)
        comSenPrn1(0) = _comSenPrn1_0 : comSenPrn1(1) = _comSenPrn1_1 : comSenPrn1(2) = _comSenPrn1_2 : comSenPrn1(4) = _comSenPrn1_4
        On Error Resume Next
        Call CntMake.RadioButtonARM(chkSenPrn1, Define.gintTeach)
        chkSenPrn1(0) = _chkSenPrn1_0
        'フォントのサイズで分岐
        Define.gintFontRatioT = CShort(GetSetting(gconstRegName, "SIZE", "FontRatioT", 10))
        Select Case Define.gintFontRatioT
            Case 13, 10, 7
                Me.Option4(Define.gintFontRatioT).Checked = True
            Case Else
                '何もしない
        End Select
        '依存変数の計算係数
        LowPer = 20 + 2 * (10 - Define.gintFontRatioT)
        PageNow = 1
        '画面の大きさによってはみ出る部分をフレームに移すのとのこのフレームの表示非表示を制御
        Call frmOTeachSEL_Paint(Me)
        '行ボタンの作成
        Call Me.Controls.AddRange(Me.chkSenPrn1)
    End Sub
    Private Sub frmOTeachSELchkbox()
        '時間がかかる項目

        Const PICTOP As Integer = 750

        Dim i As Integer

        '行ボタンの設定
        For i = 1 To Define.gintTeach
            If Define.gintTColorFlg = 0 Then
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Teach(i).lngColor)
            End If
            '行ボタンの設定()
            chkSenPrn1(i).Top = CInt(1 / 15 * (((i - 1) Mod PagePer Mod LowPer) * 300 / LowPer * 20 + PICTOP) / Define.GSngSysFntHRatio)
            ' The column is (i-1) Mod PagePer divided by LowPer. Because True is -1, ratio 7
            ' divides by LowPer-1. With i 23 and LowPer 20 the column is 1, so 2400 twips, or 160
            ' pixels.
            chkSenPrn1(i).Left = CInt(1 / 15 * (VB.Int(((i - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (Define.gintFontRatioT = 7)) * 20 + 700) / Define.GSngSysFntHRatio)
            chkSenPrn1(i).Text = Trim(Define.Teach(i).strName)
            ' Only boxes on the current page are shown.
            chkSenPrn1(i).Visible = (VB.Int((i - 1) / PagePer) + 1 = PageNow)
            chkSenPrn1(i).TabIndex = i '授業
            chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(0).Font.SizeInPoints * Define.gintFontRatioT / 10)
            chkSenPrn1(i).Height = chkSenPrn1(0).Height * Define.gintFontRatioT / 10
            ' True is -1, so these terms add 50 twips when the ratio is not 10 and another 200 at
            ' ratio 13.
            chkSenPrn1(i).Width = CInt(1 / 15 * (15 * chkSenPrn1(0).Width * Define.gintFontRatioT / 10 - (Define.gintFontRatioT <> 10) * 50 - (Define.gintFontRatioT = 13) * 200))
            ' Long names get a tooltip and a smaller font: 2 points less from 6 characters and
            ' another 1.5 from 9.
            If Len(Trim(Define.Teach(i).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn1(i), Trim(Define.Teach(i).strName))
                chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 2)
                If Len(Trim(Define.Teach(i).strName)) >= 9 Then
                    chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 1.5)
                End If
            End If
            ' Preselects the teacher that is currently set.
            If Define.sjCRLT.intT = i Then
                chkSenPrn1(i).Checked = True
            End If
        Next
    End Sub
    Private Sub frmOTeachSEL_Paint(ByVal eventSender As System.Object)
        ' The task is created without starting it, and DialogDesigner gets it along with the
        ' paging fields.
        DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, Define.gintFontRatioT, Define.gintTeach, New System.Threading.Tasks.Task(AddressOf frmOTeachSELchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
    End Sub

    Private Sub frmOTeachSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancels this one close and returns to the default so that the next close goes ahead.
        If closetype = -1 Then
            eventArgs.Cancel = True
            closetype = 2
        Else
            Dim TRC, i As Integer
            TRC = 0
            ' The first checked box wins. If none is checked, intT keeps its earlier value.
            For i = 1 To Define.gintTeach
                If chkSenPrn1(i).Checked Then
                    Define.sjCRLT.intT = i
                    Exit For
                End If
            Next i
            If closetype = 2 Then '行編集終了のとき
                If Define.sjEditFlg.iSJFlg = 0 Then
                    frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True) 'えいや表示
                Else
                    frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)  'えいや表示
                End If
                mdi2020.Instance.Enabled = True
            Else
                ' Zero means no teacher is set, so the close is refused.
                If Define.sjCRLT.intT = 0 Then
                    VB.MsgBox("何も選択されていません。対象の先生をクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                    eventArgs.Cancel = True '取りやめ
                Else
                    If Define.sjEditFlg.iSJFlg = 0 Then
                        ' Flag 0 updates the JUGYO row through sJchange, and otherwise the Sentaku
                        ' entry through sSchange, passing the old and new teacher with code 4.
                        TENAOSI.sJchange(Define.sjEditFlg.iJJ, 4, Define.JUGYO(Define.sjEditFlg.iJJ).CRLT(0).intT, Define.sjCRLT.intT)
                        frmJyugyo.Instance.grdJyu_ALL() '表示
                    Else
                        TENAOSI.sSchange(Define.sjEditFlg.iSS, 4, Define.Sentaku(Define.sjEditFlg.iSS).CRLT(Define.sjEditFlg.iJJ).intT, Define.sjCRLT.intT, Define.sjEditFlg.iJJ)
                        frmSJyugyo.Instance.grdSJyu_ALL() '表示
                    End If
                    Call MainAndSub.sJSSETALL(False)
                    Call MainAndSub.sfrmPaintALL()
                    ' Hides the form before the lesson dialog opens modally over mdi2020.
                    Me.Visible = False
                    If closetype = 1 Then frmOLessonSEL.Instance.ShowDialog(mdi2020.Instance)
                End If
            End If
        End If

    End Sub

    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_10.CheckedChanged, _Option4_13.CheckedChanged, _Option4_7.CheckedChanged
        If eventSender.Checked Then
            ' Tag carries the ratio 7, 10 or 13.
            Dim mLanguage As Integer = eventSender.Tag
            Define.gintFontRatioT = mLanguage
            SaveSetting(gconstRegName, "SIZE", "FontRatioT", Define.gintFontRatioT)
            '依存変数の計算係数
            LowPer = 20 + 2 * (10 - Define.gintFontRatioT)
            ' Page count is the total width in twips of all the columns plus a 1668-twip margin,
            ' divided by the form width in twips, plus one.
            PageMax = Int(((Int(Define.gintTeach / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)
            Call frmOTeachSEL_Paint(Me)
        End If
    End Sub
    ''' <summary>
    ''' このフォームで生成したものを
    ''' メモリ上から削除します
    ''' </summary>
    Private Sub frmOTeachSEL_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes every box in the array, including the designer template in slot 0.
        Array.ForEach(chkSenPrn1, Sub(cbox) cbox.Dispose())
    End Sub

End Class

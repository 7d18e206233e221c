' Shows every lesson as a radio button laid out in columns and pages, lets the user pick one, and
' on closing writes the choice into the lesson entry being edited. The buttons set closetype and
' then close. FormClosing branches on closetype: -1 cancels the close once, 2 leaves without
' changing anything, and any other value requires a selection and applies it. The layout is
' rebuilt from the font ratio (7, 10 or 13, kept with SaveSetting) each time the ratio changes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class frmOLessonSEL
	Inherits System.Windows.Forms.Form
    Public Option4() As System.Windows.Forms.RadioButton
    Public chkSenPrn1() As System.Windows.Forms.RadioButton
    Public comSenPrn1() As System.Windows.Forms.Button
    ''' <summary>
    ''' Defaults to 2, so a close that no button started, such as the window's close box, takes the
    ''' path that changes nothing.
    ''' </summary>
    Dim closetype As Integer = 2

    Private WidthMax As Integer
    Private PagePer As Integer
    Private PageMax As Integer
    Private PageLow As Integer
    Private PageNow As Integer
    ''' <summary>
    ''' Rows per column; at most this many buttons stack vertically before a new column starts.
    ''' </summary>
    Private LowPer As Integer
    Dim teaRes As Integer : Dim intTjunMax As Integer

#Region " 初期化 "
    Private Shared _instance As frmOLessonSEL
    Public Shared ReadOnly Property Instance() As frmOLessonSEL
        Get
            ' A disposed form cannot be shown again, so a fresh one is built and callers always
            ' get a usable form.
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmOLessonSEL
            Return _instance
        End Get
    End Property
#End Region
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        subHELPOpen("html/05045m9e.htm")
    End Sub

    Private Sub comSenPrn1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_4.Click
        ' The Tag picks the action: 0 and 2 select and close, 1 leaves without a selection after
        ' confirming, and 4 turns the page.
        Select Case CInt(eventSender.Tag)
            Case Is = 0 : closetype = 1 : Me.Close() '
            Case Is = 1
                Select Case MsgBox("科目やクラスの設定を行わずに授業の登録を終わりますか", MsgBoxStyle.YesNo, "行編集")
                    Case MsgBoxResult.Ok, MsgBoxResult.Yes : closetype = 2 : Me.Close()
                    ' Does not close; the next close attempt is cancelled once and closetype
                    ' returns to 2.
                    Case MsgBoxResult.Cancel, MsgBoxResult.No : closetype = -1
                End Select

            Case Is = 2 : closetype = 11 : Me.Close() '
            Case Is = 4
                Dim i As Integer
                ' Hides the current page's range, e.g. PagePer 40 and PageNow 2 give 41 to 80,
                ' clipped at gintLesson.
                For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If i > gintLesson Then Exit For
                    chkSenPrn1(i).Visible = False
                Next
                PageNow = PageNow + 1
                ' Wraps from the last page back to the first.
                If PageMax < PageNow Then PageNow = 1
                For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If i > gintLesson Then Exit For
                    chkSenPrn1(i).Visible = True
                Next i
        End Select
    End Sub

    Private Sub frmOLessonSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Indexed by the font ratio itself, so Option4(gintFontRatioL) reaches the matching
        ' button; other slots stay Nothing.
        Option4 = New System.Windows.Forms.RadioButton() {Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _Option4_7, Nothing, Nothing, _Option4_10, Nothing, Nothing, _Option4_13}
        chkSenPrn1 = New System.Windows.Forms.RadioButton() {}
        comSenPrn1 = New System.Windows.Forms.Button() {_comSenPrn1_0, _comSenPrn1_1, _comSenPrn1_2, Nothing, _comSenPrn1_4}

        RadioButtonARM(chkSenPrn1, gintLesson)

        ' Slot 0 is the designer button whose font, height and width every lesson button is scaled
        ' from; lessons use slots 1 to gintLesson.
        chkSenPrn1(0) = _chkSenPrn1_0
        gintFontRatioL = GetSetting("belneDexT", "SIZE", "FontRatioL", 10)
        ' Any other stored ratio checks no option but still drives the layout.
        If gintFontRatioL = 13 Or gintFontRatioL = 10 Or gintFontRatioL = 7 Then Option4(gintFontRatioL).Checked = True
        ' Ratio 7 gives 26 rows, 10 gives 20 and 13 gives 14.
        LowPer = 20 + 2 * (10 - gintFontRatioL)
        PageNow = 1
        frmOLessonSEL_Paint(Me)

        Me.Controls.AddRange(chkSenPrn1)
    End Sub

    Private Sub frmOLessonSELchkbox()
        Dim i As Integer
        For i = 1 To gintLesson
            If gintLColorFlg = 0 Then chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012) Else chkSenPrn1(i).ForeColor = ColorTranslator.FromOle(Lesson(i).lngColor)
            ' The row is the position within the page modulo LowPer; with LowPer 20 and row 3:
            ' 300*3/20*20+750 = 1650 twips, 110 pixels before the font ratio division.
            chkSenPrn1(i).Top = 1 / 15 * (300 * ((i - 1) Mod PagePer Mod LowPer) / LowPer * 20 + 750) / GSngSysFntHRatio
            ' Comparisons are -1 when True, so at ratio 7 the column divisor becomes LowPer-1.
            chkSenPrn1(i).Left = 1 / 15 * (Int(((i - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (gintFontRatioL = 7)) * 20 + 700) / GSngSysFntHRatio
            chkSenPrn1(i).Text = Trim(Lesson(i).strName)
            chkSenPrn1(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            chkSenPrn1(i).TabIndex = i
            chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(0).Font.SizeInPoints * gintFontRatioL / 10)
            chkSenPrn1(i).Height = chkSenPrn1(0).Height * gintFontRatioL / 10
            ' Each True comparison is -1, so this adds 50 twips at ratios 7 and 13, and a further
            ' 280 at 13.
            chkSenPrn1(i).Width = 1 / 15 * (15 * chkSenPrn1(0).Width * gintFontRatioL / 10 - (gintFontRatioL <> 10) * 50 - (gintFontRatioL = 13) * 280)
            ' Long names get a tooltip and a smaller font: 2 points less from six characters, 3.5
            ' less from nine.
            If Len(Trim(Lesson(i).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn1(i), Trim(Lesson(i).strName))
                chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 2)
                If Len(Trim(Lesson(i).strName)) >= 9 Then chkSenPrn1(i).Font = NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 1.5)
            End If
            ' Pre-checks the lesson already chosen.
            If sjCRLT.intL = i Then chkSenPrn1(i).Checked = True
        Next
    End Sub
    Private Sub frmOLessonSEL_Paint(ByVal eventSender As Object)
        DialogDesigner.DialogDesign(Me, 554, 500, 1000, 800, chkSenPrn1, _comSenPrn1_4, gintFontRatioL, gintLesson, New Task(Sub() frmOLessonSELchkbox()), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
    End Sub

    Private Sub frmOLessonSEL_FormClosing(ByVal eventSender As Object, ByVal eventArgs As FormClosingEventArgs) Handles MyBase.FormClosing
        If closetype = -1 Then eventArgs.Cancel = True : closetype = 2 : Exit Sub

        Dim i As Integer
        For i = 1 To gintLesson
            ' If nothing is checked, sjCRLT.intL keeps whatever value it had before.
            If chkSenPrn1(i).Checked Then sjCRLT.intL = i : Exit For
        Next

        ' Repaints the calling grid and re-enables the main window without applying any selection.
        If closetype = 2 Then
            If sjEditFlg.iSJFlg = 0 Then frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True) Else frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
            mdi2020.Instance.Enabled = True
            Exit Sub
        End If


        ' Assigning 1 to Cancel converts to True because Option Strict is off.
        If sjCRLT.intL = 0 Then _
            MsgBox("何も選択されていません。対象の科目をクリックして選択してください。", vbOKOnly, "対象を選択してください") : eventArgs.Cancel = 1 : Exit Sub


        If sjEditFlg.iSJFlg = 0 Then
            sJchange(sjEditFlg.iJJ, 3, JUGYO(sjEditFlg.iJJ).CRLT(0).intL, sjCRLT.intL) : frmJyugyo.Instance.grdJyu_ALL()
        Else
            sSchange(sjEditFlg.iSS, 3, Sentaku(sjEditFlg.iSS).CRLT(sjEditFlg.iJJ).intL, sjCRLT.intL, sjEditFlg.iJJ) : frmSJyugyo.Instance.grdSJyu_ALL()
        End If
        sJSSETALL(False)
        sfrmPaintALL()

        ' Hidden before the class dialog opens; closetype 11 applies the selection but opens no
        ' dialog.
        Me.Visible = 0

        If closetype = 1 Then frmOClassSEL.Instance.ShowDialog(mdi2020.Instance)
    End Sub
    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_13.CheckedChanged
        If eventSender.Checked Then
            ' Each option's Tag holds its ratio, 7, 10 or 13.
            Dim Index As Integer = eventSender.Tag
            gintFontRatioL = Index
            SaveSetting("belneDexT", "SIZE", "FontRatioL", gintFontRatioL)
            LowPer = 20 + 2 * (10 - gintFontRatioL)
            ' Columns times column width plus margin, over the form width in twips: 50 lessons,
            ' LowPer 20, width 554 give (3*1700+1668)/8310+1, so 1 page.
            PageMax = Int(((Int(gintLesson / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)
            frmOLessonSEL_Paint(Me)
        End If
    End Sub

    Private Sub frmOLessonSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Also disposes the designer button in slot 0.
        Array.ForEach(chkSenPrn1, Sub(cbox) cbox.Dispose())
    End Sub
End Class

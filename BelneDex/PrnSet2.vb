Option Strict Off
Option Explicit On

Public Class PrnSet2

    Private Sub PrnSet2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        CheckFRAME.CheckState = IIf(gintFRAME = 0, CheckState.Unchecked, CheckState.Checked)
        ' The size goes into <font size="..."> of every page; "+0" is the default.
        ComboSize.Items.Clear()
        ComboSize.Items.AddRange(New Object() {"-2", "-1", "+0", "+1", "+2", "+3"})
        If gstrHTMLSize <> "" AndAlso Not ComboSize.Items.Contains(gstrHTMLSize) Then ComboSize.Items.Add(gstrHTMLSize)
        ComboSize.SelectedItem = gstrHTMLSize
        TextHome.Text = gstrHTMLHome

        If MESfmdcPrinSettei2 = 0 Then
            gstrGuideMES(1) = "時間割をHTMLファイルに書き出します。" & vbCr & vbCr & "出力する時間割のボタンをクリックして、出力対象の選択と出力順の設定のあと、出力先のファイル名を指定して下さい"
            gintGuideFLG = 1
            gintGuideNum = 0
            MESfmdcPrinSettei2 = 1
        End If
    End Sub

    ''' <summary>
    ''' The Tag is the report number: 15 class, 14 teacher and 20 room timetables. The caption
    ''' "HTMLへ" tells the selection form to come back here on cancel, and CDLinsatu writes the HTML
    ''' file for these numbers when the selection is confirmed.
    ''' </summary>
    Private Sub comHTML_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comHTML_15.Click, _comHTML_14.Click, _comHTML_20.Click
        gintPrnBANGO = CInt(eventSender.Tag)
        gstrComCapName = "HTMLへ"
        ' CDLinsatu takes the HTML branch only when printing, not previewing.
        gintPrinter = True
        Me.Close()
        Select Case gintPrnBANGO
            Case 15
                gstrPrnCapName = "クラス時間割HTML出力（対象を選択）"
                PrnFrm2.Instance.Show()
            Case 14
                gstrPrnCapName = "先生時間割HTML出力（対象を選択）"
                PrnFrm1.Instance.Show()
            Case 20
                gstrPrnCapName = "教室時間割HTML出力（対象を選択）"
                PrnFrm5.Instance.Show()
        End Select
    End Sub

    Private Sub ComClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComClose.Click
        Me.Close()
    End Sub

    Private Sub PrnSet2_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        gintFRAME = IIf(CheckFRAME.CheckState = CheckState.Checked, 1, 0)
        SaveSetting("belneDexT", "Print" & gstrPrtReg, "FRAME", CStr(gintFRAME))
        If ComboSize.SelectedIndex >= 0 Then gstrHTMLSize = CStr(ComboSize.SelectedItem)
        gstrHTMLHome = Trim(TextHome.Text)
        Call subSetHTMLReg()
    End Sub

    Private Shared _instance As PrnSet2
    Public Shared ReadOnly Property Instance As PrnSet2
        Get
            ' A closed form is disposed, so a new instance is made on the next access.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New PrnSet2
            End If
            Return _instance
        End Get
    End Property
End Class

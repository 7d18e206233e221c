' Lets the user pick one room for the lesson being edited, from a paged set of option controls
' held in chkSenPrn1. Load builds the controls and hands frmORoomSELchkbox to the dialog designer
' for layout, and the buttons either confirm, finish without a room, or turn the page. The
' closetype field carries the button's outcome into FormClosing. FormClosing stores the selected
' room index in Define.sjCRLT.intR and, on confirm, applies it to the lesson or selection data and
' repaints. Both closing paths that are not cancelled re-enable the main window.
Imports System.Math

Public Class frmORoomSEL
    ''' <summary>
    ''' Outcome read by FormClosing: 1 applies the selection, 2 closes without applying, -1 refuses
    ''' the next close once. The default of 2 means closing by the window box skips applying.
    ''' </summary>
    Private closetype As Integer = 2
    Private WidthMax As Integer
    Private MaxLtime As Integer
    Private fMaxLtime As Integer
    Private PageNow As Integer
    Private PageLow As Integer
    Private PageMax As Integer
    Private PagePer As Integer
    Private teaRes As Integer
    Private intTjunMax As Integer
    Private kaigiCC As Integer
    Private kaigiRR As Integer

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        MainAndSub.subHELPOpen("html/05045m9e.htm")
    End Sub

    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_2.Click, _comSenPrn1_1.Click, _comSenPrn1_4.Click
        ' Buttons are told apart by their Tag: 0 and 2 confirm, 1 asks before finishing without a
        ' room, 4 pages forward.
        Select Case CInt(eventSender.Tag)
            Case 0, 2
                closetype = 1
                Me.Close()
            Case 1
                Dim res As MsgBoxResult = MsgBox("教室の設定を行わずに授業の登録を終わりますか", MsgBoxStyle.YesNo, "行編集")
                Select Case res
                    Case MsgBoxResult.Ok, MsgBoxResult.Yes
                        closetype = 2
                        Me.Close()
                    ' Answering No leaves the form open but sets -1, so the next close attempt is
                    ' cancelled once and closetype falls back to 2.
                    Case MsgBoxResult.Cancel, MsgBoxResult.No
                        closetype = -1
                End Select
            Case 4
                Dim j As Integer
                ' Hides the boxes of the current page, then shows the next one. With PagePer 40
                ' and PageNow 2, indexes 41 to 80 are toggled, stopping at Define.gintRoom.
                For j = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If j > Define.gintRoom Then Exit For
                    chkSenPrn1(j).Visible = False
                Next j
                PageNow = PageNow + 1
                ' Paging past the last page wraps back to page 1.
                If PageMax < PageNow Then PageNow = 1
                For j = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If j > Define.gintRoom Then Exit For
                    chkSenPrn1(j).Visible = True
                Next j
                Application.DoEvents()
        End Select
        Application.DoEvents()
    End Sub

    Private Sub frmORoomSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ReDim chkSenPrn1(0)
        ReDim comSenPrn1(4)
        CntMake.RadioButtonARM(chkSenPrn1, Define.gintRoom)
        chkSenPrn1(0) = _chkSenPrn1_0
        comSenPrn1(0) = _comSenPrn1_0
        comSenPrn1(1) = _comSenPrn1_1
        comSenPrn1(2) = _comSenPrn1_2
        ' There is no button for slot 3, so it is left empty.
        comSenPrn1(3) = Nothing
        comSenPrn1(4) = _comSenPrn1_4
        PageNow = 1
        ' The layout routine is handed over wrapped in a Task. It divides by PagePer, so the
        ' designer must have set PagePer before that routine runs.
        DialogDesigner.DialogDesign(Me, 554, 500, 500, 500, chkSenPrn1, _comSenPrn1_4, 10, Define.gintRoom, New System.Threading.Tasks.Task(AddressOf frmORoomSELchkbox), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)
        Me.Controls.AddRange(chkSenPrn1)
    End Sub


    ''
    ''   教室データのチェックボックスを表示する関数
    ''
    Private Sub frmORoomSELchkbox()

        Dim i As Integer
        For i = 1 To Define.gintRoom
            If Define.gintCColorFlg = 0 Then
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn1(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.Room(i).lngColor)
            End If

            ' Rows are 300 units apart, with 20 per column and columns 1700 apart, all scaled by
            ' 1/15 and the font ratio. For i=23 with PagePer at least 23: Top = (3*300+500)/15 ≈
            ' 93.3 and Left = (1700+700)/15 = 160, each divided by the ratio.
            chkSenPrn1(i).Top = 0.06666666666666667 * ((((i - 1) Mod PagePer) Mod 20 + 1) * 300 + 500) / Define.GSngSysFntHRatio
            chkSenPrn1(i).Left = 0.06666666666666667 * (Int(((i - 1) Mod PagePer) / 20) * 1700 + 1700 - 1000) / Define.GSngSysFntHRatio

            chkSenPrn1(i).Text = Trim(Define.Room(i).strName)
            ' With PagePer 40, i=41 gives Int(40/40)+1 = 2, so it shows only on page 2.
            chkSenPrn1(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            chkSenPrn1(i).TabIndex = i
            chkSenPrn1(i).Width = _chkSenPrn1_0.Width
            chkSenPrn1(i).Height = _chkSenPrn1_0.Height
            ' Names of six or more characters get a tooltip and shrink by 2 points. Names of nine
            ' or more shrink by a further 1.5 points.
            If Len(Trim(Define.Room(i).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn1(i), Trim(Define.Room(i).strName))
                chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 2)
                If Len(Trim(Define.Room(i).strName)) >= 9 Then
                    chkSenPrn1(i).Font = FenteRio.NFontSize(chkSenPrn1(i).Font, chkSenPrn1(i).Font.SizeInPoints - 1.5)
                End If
            End If
            ' Pre-selects the room already stored for this edit.
            If Define.sjCRLT.intR = i Then
                chkSenPrn1(i).Checked = True
            End If
        Next
    End Sub

    Private Sub frmORoomSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If closetype = -1 Then
            eventArgs.Cancel = True
            closetype = 2
            Exit Sub
        End If
        Dim i As Integer
        Dim select_res As Integer = 0
        ' The first checked box wins. If none is checked, intR keeps its earlier value.
        For i = 1 To Define.gintRoom
            If chkSenPrn1(i).Checked = True Then
                Define.sjCRLT.intR = i
                Exit For
            End If
        Next
        ' The skip path still records any checked room, but it only repaints and returns without
        ' calling the change routines.
        If closetype = 2 Then
            If Define.sjEditFlg.iSJFlg = 0 Then
                frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
            Else
                frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
            End If
            mdi2020.Instance.Enabled = True
            Exit Sub
        End If
        ' Confirming with no room recorded keeps the form open.
        If Define.sjCRLT.intR = 0 Then
            MsgBox("何も選択されていません。対象の教室をクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
            eventArgs.Cancel = True
            Exit Sub
        End If
        ' iSJFlg 0 edits an ordinary lesson; any other value edits a selection entry, indexed by
        ' iSS and iJJ.
        If Define.sjEditFlg.iSJFlg = 0 Then
            Call TENAOSI.sJchange(Define.sjEditFlg.iJJ, 2, Define.JUGYO(Define.sjEditFlg.iJJ).CRLT(0).intR, Define.sjCRLT.intR)
            frmJyugyo.Instance.grdJyu_ALL()
        Else
            Call TENAOSI.sSchange(Define.sjEditFlg.iSS, 2, Define.Sentaku(Define.sjEditFlg.iSS).CRLT(Define.sjEditFlg.iJJ).intR, Define.sjCRLT.intR, Define.sjEditFlg.iJJ)
            frmSJyugyo.Instance.grdSJyu_ALL()
        End If
        MainAndSub.sJSSETALL(False)
        Call MainAndSub.sfrmPaintALL()
        mdi2020.Instance.Enabled = True
    End Sub

    Private Shared _instance As frmORoomSEL
    Public Shared ReadOnly Property Instance() As frmORoomSEL
        Get
            ' A new form is created whenever the previous one has been disposed after closing.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmORoomSEL
            End If

            Return _instance
        End Get
    End Property

    Private Sub frmORoomSEL_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Array.ForEach(chkSenPrn1, Sub(cbox) cbox.Dispose())
    End Sub
End Class

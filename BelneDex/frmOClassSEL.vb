' Lets the user pick one class from paged radio buttons, one per class, and on close writes that
' class into the lesson being edited. Load fills the button arrays and passes frmOCLassSELchkbox
' to DialogDesigner as a layout task. That task places, labels, colours and pre-checks each
' button. The command buttons set closetype and close the form. FormClosing reads closetype to
' cancel the close, only repaint, or apply the choice through sJchange or sSchange and then
' possibly open the room form.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Graphics
Partial Public Class frmOClassSEL
    Inherits System.Windows.Forms.Form

    Public chkSenPrn1() As System.Windows.Forms.RadioButton
    Public comSenPrn1() As System.Windows.Forms.Button

    ''' <summary>
    ''' Besides the listed values, -1 makes FormClosing cancel one close. Tag 2 sets 11, which
    ''' applies the choice like 1 but does not open the room form.
    ''' </summary>
    Dim closetype As Integer = 2 '終了区分 0 = 早退 , 1 = でた選択  , 2=終了 ,
    Dim WidthMax As Integer
    Private MaxLtime As Integer
    Private fMaxLtime As Integer
    Private PageNow As Integer
    Private PageLow As Integer
    Private PageMax As Integer
    Private PagePer As Integer
    Private teaRes As Integer
    Private intTjunMax As Integer
    Dim kaigiCC As Integer
    Dim kaigiRR As Integer

    Public Shared ReadOnly Property Instance() As frmOClassSEL
        Get
            ' Closing disposes the form, so a new one is built instead of returning the disposed
            ' instance.
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmOClassSEL()
            Return _instance
        End Get
    End Property
    Private Shared _instance As frmOClassSEL
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Call subHELPOpen("html/05045m9e.htm")
    End Sub


    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_4.Click


        Select Case CInt(eventSender.Tag)
            Case 0 '複数クラスも選択
                closetype = 1
                Me.Close()
            Case 1 'キャンセル
                ' On No, Close is not called and closetype stays -1, so the next close attempt is
                ' cancelled once and reset to 2.
                Select Case MsgBox("クラスや教室の設定を行わずに授業の登録を終わりますか", vbYesNo, "行編集")

                    Case MsgBoxResult.Ok, MsgBoxResult.Yes
                        closetype = 2
                        Me.Close()
                    Case MsgBoxResult.Cancel, MsgBoxResult.No
                        closetype = -1
                End Select

            Case 2 'すこれとは複数クラスとも限らない'登録用
                closetype = 11
                Me.Close()

            Case 4 '先頭改頁
                Dim J As Integer
                ' Hides the current page, advances with wrap, then shows the new page. With
                ' PagePer 20 and gintClass 45, page 3 covers 41 to 60 but stops at 45, and the
                ' next press returns to page 1.
                For J = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If J > gintClass Then Exit For
                    chkSenPrn1(J).Visible = False
                Next

                PageNow = PageNow + 1
                If PageMax < PageNow Then PageNow = 1
                For J = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If J > gintClass Then Exit For
                    chkSenPrn1(J).Visible = True
                Next J


        End Select
    End Sub

    Private Sub frmOClassSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Slot 3 stays Nothing because no button uses tag 3.
        ReDim Me.comSenPrn1(4)
        Me.comSenPrn1(0) = Me._comSenPrn1_0
        Me.comSenPrn1(1) = Me._comSenPrn1_1
        Me.comSenPrn1(2) = Me._comSenPrn1_2
        Me.comSenPrn1(4) = Me._comSenPrn1_4

        CntMake.RadioButtonARM(Me.chkSenPrn1, gintClass)
        ' Slot 0 is the designer template whose height is copied. Classes use indices 1 to
        ' gintClass.
        Me.chkSenPrn1(0) = Me._chkSenPrn1_0

        PageNow = 1

        ' PagePer and PageMax are read by the paging and layout code but are not assigned anywhere
        ' else in this form.
        Call DialogDesigner.DialogDesign((Me), 554, 500, 500, 500, chkSenPrn1, Me._comSenPrn1_4, 10, gintClass, New System.Threading.Tasks.Task(New Action(AddressOf frmOCLassSELchkbox)), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)

        Me.Controls.AddRange(Me.chkSenPrn1)
    End Sub

    Private Sub frmOCLassSELchkbox()
        Dim Z As Integer

        For Z = 1 To gintClass

            If gintCColorFlg = 0 Then
                Me.chkSenPrn1(Z).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                Me.chkSenPrn1(Z).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(Z).lngColor)
            End If

            ' Within a page, 20 buttons go down each column. With PagePer 40 and Z 25, offset 24
            ' gives row 4, column 1, so Top is 2000/15/GSngSysFntHRatio and Left is
            ' 2400/15/GSngSysFntHRatio.
            Me.chkSenPrn1(Z).Top = CInt(0.06666666666666667 * (((((Z - 1) Mod PagePer) Mod 20) + 1) * 300 + 500) / GSngSysFntHRatio) '2070/10/27 .F
            Me.chkSenPrn1(Z).Left = CInt(0.06666666666666667 * ((VB.Int(((Z - 1) Mod PagePer) / 20) + 1) * 1700 - 1000) / GSngSysFntHRatio) '2070/10/30

            Me.chkSenPrn1(Z).Text = Trim(Class_Renamed(Z).strName) '2017/01/19 
            ' Z 25 with PagePer 20 gives Int(24/20)+1 = 2, so it shows only on page 2.
            Me.chkSenPrn1(Z).Visible = VB.Int((Z - 1) / PagePer) + 1 = PageNow
            Me.chkSenPrn1(Z).TabIndex = Z

            Me.chkSenPrn1(Z).Height = Me._chkSenPrn1_0.Height

            ' Names of 6 or more characters get a tooltip and drop 2 points. At 9 or more they
            ' drop a further 1.5, 3.5 in all.
            If Len(Trim(Class_Renamed(Z).strName)) >= 6 Then
                Me.ToolTip1.SetToolTip(Me.chkSenPrn1(Z), (Trim(Class_Renamed(Z).strName)))
                Me.chkSenPrn1(Z).Font = NFontSize(Me.chkSenPrn1(Z).Font, Me.chkSenPrn1(Z).Font.SizeInPoints - 2)

                If Len(Trim(Class_Renamed(Z).strName)) >= 9 Then Me.chkSenPrn1(Z).Font = NFontSize(Me.chkSenPrn1(Z).Font, Me.chkSenPrn1(Z).Font.SizeInPoints - 1.5)

            End If

            ' Pre-selects the class already stored for this lesson.
            If sjCRLT.intC = Z Then Me.chkSenPrn1(Z).Checked = True

        Next Z

    End Sub

    Private Sub frmOClassSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Z As Integer


        If closetype = -1 Then
            eventArgs.Cancel = True
            closetype = 2
            Exit Sub
        End If


        '2018/11/10
        For Z = 1 To gintClass
            ' The first checked button wins. If none is checked, sjCRLT.intC keeps its earlier
            ' value.
            If chkSenPrn1(Z).Checked = True Then
                sjCRLT.intC = Z
                Exit For
            End If
        Next Z
        Dim CK As Integer = 0
        ' Only repaints and re-enables the main window; nothing is applied, even if sjCRLT.intC
        ' was just updated.
        If closetype = 2 Then '終了区分 0 = 早退 , 1 = でた選択  , 2=終了
            If sjEditFlg.iSJFlg = 0 Then
                frmJyugyo.Instance.frmJyugyo_Paint(frmJyugyo.Instance, True)
            Else
                frmSJyugyo.Instance.frmSJyugyo_Paint(frmSJyugyo.Instance)
            End If
            mdi2020.Instance.Enabled = True
            Exit Sub
        End If

        ' Zero means no class; cancelling keeps the form open for a choice.
        If sjCRLT.intC = 0 Then
            MsgBox("何も選択されていません。対象のクラスをクリックして選択してください。", , "対象を選択してください")

            eventArgs.Cancel = True
            Exit Sub
        End If

        '先生毎
        If sjEditFlg.iSJFlg = 0 Then
            ' Passes the old and new class. iSJFlg 0 edits JUGYO row iJJ; otherwise it edits
            ' Sentaku row iSS at slot iJJ.
            sJchange(sjEditFlg.iJJ, 1, JUGYO(sjEditFlg.iJJ).CRLT(0).intC, sjCRLT.intC)
            frmJyugyo.Instance.grdJyu_ALL()
        Else
            sSchange(sjEditFlg.iSS, 1, Sentaku(sjEditFlg.iSS).CRLT(sjEditFlg.iJJ).intC, sjCRLT.intC, sjEditFlg.iJJ)
            frmSJyugyo.Instance.grdSJyu_ALL()
        End If

        Call sJSSETALL(False)
        Call sfrmPaintALL()
        ' Hidden first so the room form opens modally over mdi2020 without this form showing.
        Me.Visible = False
        If closetype = 1 Then
            frmORoomSEL.Instance.ShowDialog(mdi2020.Instance)
        End If


        mdi2020.Instance.Enabled = True
    End Sub

    Private Sub frmOClassSEL_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Slot 0 is the designer button, so it is disposed here along with the others.
        For Each cbox As System.Windows.Forms.RadioButton In chkSenPrn1
            cbox.Dispose()
        Next
    End Sub
End Class

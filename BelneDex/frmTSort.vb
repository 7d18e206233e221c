Option Strict Off
Option Explicit On

Public Class frmTSort
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts as cancel, so closing by the title bar or Esc discards the new order; only the finish
    ''' button sets 1.
    ''' </summary>
    Private closetype As Integer = 2

    Dim WidthMax As Integer
    Dim PageNow As Integer
    Dim PageLow As Integer
    Dim PageMax As Integer
    Dim PagePer As Integer

    Public chkSenPrn3() As System.Windows.Forms.CheckBox
    Public txtSenPrin() As REMOVEcrlfTextBox
    Private Shared _instance As frmTSort

    Public Shared ReadOnly Property Instance As frmTSort
        Get
            ' A disposed form cannot be shown again, so a fresh one is built after each close.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmTSort
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Moves teacher iTD to the position typed in its box and shifts the teachers between the old and
    ''' new position by one. Example: moving position 4 to 2 turns positions 2 and 3 into 3 and 4.
    ''' </summary>
    Private Sub gintPrnOptSENR(ByVal iTD As Integer)

        Dim i, j, k As Integer

        If prin.gintPrnOptSen(iTD).iJUN > Val(txtSenPrin(iTD).Text) Then
            '前へ入れるとき
            i = CInt(Val(txtSenPrin(iTD).Text))
            j = prin.gintPrnOptSen(iTD).iJUN
            For k = 1 To Define.gintTeach
                ' Only teachers with FLG 1 are shifted; TSortChkbox sets FLG 1 for every teacher.
                If prin.gintPrnOptSen(k).FLG = 1 Then
                    If prin.gintPrnOptSen(k).iJUN >= i And prin.gintPrnOptSen(k).iJUN < j Then
                        prin.gintPrnOptSen(k).iJUN = prin.gintPrnOptSen(k).iJUN + 1
                        txtSenPrin(k).Text = prin.gintPrnOptSen(k).iJUN
                    End If
                End If
            Next k
            prin.gintPrnOptSen(iTD).iJUN = i
        ElseIf prin.gintPrnOptSen(iTD).iJUN < Val(txtSenPrin(iTD).Text) Then
            '後ろへ入れるとき
            i = prin.gintPrnOptSen(iTD).iJUN
            j = CInt(Val(txtSenPrin(iTD).Text))
            For k = 1 To Define.gintTeach
                If prin.gintPrnOptSen(k).FLG = 1 Then
                    If prin.gintPrnOptSen(k).iJUN > i And prin.gintPrnOptSen(k).iJUN <= j Then
                        prin.gintPrnOptSen(k).iJUN = prin.gintPrnOptSen(k).iJUN - 1
                        txtSenPrin(k).Text = prin.gintPrnOptSen(k).iJUN
                    End If
                End If
            Next k
            prin.gintPrnOptSen(iTD).iJUN = j
        Else
            '同じ時は何もしない
        End If

        ' Must run before the renumbering below, because it places each teacher at index iJUN.
        For k = 1 To Define.gintTeach
            Define.wkTeach(prin.gintPrnOptSen(k).iJUN) = Define.wkTeach2(k).Clones
        Next

        ' After this, iJUN always equals its index and wkTeach2 holds the current order, so the
        ' next move starts from a clean order.
        For k = 1 To Define.gintTeach
            Define.wkTeach2(k) = Define.wkTeach(k).Clones
            prin.gintPrnOptSen(k).iJUN = k
        Next

        ' Re-lays out the controls, so each box's name and number follow the new order.
        frmTSort_Paint(Me)

    End Sub
    Private Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag
        Dim iTD As Integer

        ' Resetting the state below raises this event again; the flag stops that nested call from
        ' moving the teacher a second time.
        Static LockFlg As Boolean

        If LockFlg Then
            Exit Sub
        End If

        LockFlg = True

        iTD = Index
        '先頭へ
        If _Option1_0.Checked = True Then
            txtSenPrin(iTD).Text = "1"
            txtSenPrin_Leave(txtSenPrin(iTD), New System.EventArgs())
            '一つ前へ
        ElseIf _Option1_1.Checked = True Then
            ' At position 1 this gives 0, which the Leave handler turns into 1. Past the last
            ' teacher, it turns into the last position.
            txtSenPrin(iTD).Text = CStr(CShort(txtSenPrin(iTD).Text) - 1)
            txtSenPrin_Leave(txtSenPrin(iTD), New System.EventArgs())
            '一つ後ろへ
        ElseIf _Option1_2.Checked = True Then
            txtSenPrin(iTD).Text = CStr(CShort(txtSenPrin(iTD).Text) + 1)
            txtSenPrin_Leave(txtSenPrin(iTD), New System.EventArgs())
            '末尾へ
        ElseIf _Option1_3.Checked = True Then
            txtSenPrin(iTD).Text = CStr(Define.gintTeach)
            txtSenPrin_Leave(txtSenPrin(iTD), New System.EventArgs())
        End If

        ' Every box is kept in this state, so the next click changes the state again and raises
        ' this event.
        chkSenPrn3(iTD).CheckState = System.Windows.Forms.CheckState.Indeterminate

        LockFlg = False

    End Sub
    Private Sub comSenPrn3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag
        Select Case Index

            Case 0
                closetype = 1
                Me.Close()

            Case 1
                closetype = 2
                Me.Close()

            Case 4
                Dim from1 As Integer
                Dim to1 As Integer

                ' Example with PagePer 20 and PageNow 2: teachers 21 to 40.
                from1 = (PageNow - 1) * PagePer + 1
                to1 = PageNow * PagePer

                For x = from1 To to1
                    If x > Define.gintTeach Then
                        Exit For
                    End If

                    chkSenPrn3(x).Visible = False
                    txtSenPrin(x).Visible = False
                Next x

                PageNow = PageNow + 1
                ' Wraps from the last page back to page 1.
                If PageMax < PageNow Then
                    PageNow = 1
                End If

                from1 = (PageNow - 1) * PagePer + 1
                to1 = PageNow * PagePer

                For x = from1 To to1
                    If x > Define.gintTeach Then
                        Exit For
                    End If

                    chkSenPrn3(x).Visible = True
                    txtSenPrin(x).Visible = True
                Next x


        End Select
    End Sub


    Private Sub frmTSort_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The dialog is shown again from the same instance: each opening starts as cancel.
        closetype = 2


        ' Resizing to gintTeach + 1 keeps indexes 0 to gintTeach valid for the loops below.
        ReDim Preserve prin.gintPrnOptSen(Define.gintTeach + 1)
        ReDim Preserve Define.wkTeach(Define.gintTeach + 1)
        ReDim Preserve Define.wkTeach2(Define.gintTeach + 1)


        Me.SuspendLayout()

        ' Removing before adding keeps exactly one handler if this runs more than once.
        RemoveHandler _comSenPrn3_0.Click, AddressOf comSenPrn3_Click
        RemoveHandler _comSenPrn3_1.Click, AddressOf comSenPrn3_Click
        RemoveHandler _comSenPrn3_4.Click, AddressOf comSenPrn3_Click

        AddHandler _comSenPrn3_0.Click, AddressOf comSenPrn3_Click
        AddHandler _comSenPrn3_1.Click, AddressOf comSenPrn3_Click
        AddHandler _comSenPrn3_4.Click, AddressOf comSenPrn3_Click

        CntMake.CheckBoxARM(chkSenPrn3, Define.gintTeach)
        CntMake.TextBoxARM(txtSenPrin, Define.gintTeach)

        ' Index 0 holds the designer controls; TSortChkbox takes its base font size from
        ' chkSenPrn3(0).
        chkSenPrn3(0) = _chkSenPrn3_0
        txtSenPrin(0) = _txtSenPrin_0
        ' An empty or too large entry is sent to this position, the last one.
        prin.gintPrnTjunMax = Define.gintTeach

        For i = 0 To Define.gintTeach
            ' The dialog works only on copies; Teach is overwritten only when the dialog
            ' is closed with the finish button.
            Define.wkTeach(i) = Define.Teach(i).Clones
            Define.wkTeach2(i) = Define.Teach(i).Clones
            prin.gintPrnOptSen(i).iJUN = i
        Next

        PageNow = 1
        DialogDesigner.DialogDesign(Me, 554, 500, 500, 800, chkSenPrn3, _comSenPrn3_4, 10, Define.gintTeach, New System.Threading.Tasks.Task(Sub() TSortChkbox()), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)

        Me.Controls.AddRange(chkSenPrn3)
        Me.Controls.AddRange(txtSenPrin)

        For i = 1 To Define.gintTeach
            txtSenPrin(i).BringToFront()
        Next

        Me.Enabled = True
        Me.ResumeLayout(False)

    End Sub

    Private Sub TSortChkbox()

        Dim j As Integer

        For iTD = 1 To Define.gintTeach
            ' j is the slot on the current page; 20 slots per column.
            j = (iTD - 1) Mod PagePer

            If Define.gintTColorFlg = 0 Then
                chkSenPrn3(iTD).ForeColor = System.Drawing.ColorTranslator.FromOle(-2147483630)
            Else
                chkSenPrn3(iTD).ForeColor = System.Drawing.ColorTranslator.FromOle(Define.wkTeach(iTD).lngColor)
            End If

            ' Twips divided by 15 give pixels. Example: slot 0 gives (280 + 900) / 15 = 78.7,
            ' before the font ratio.
            chkSenPrn3(iTD).Top = (1 / 15) * (280 * ((j Mod 20) + 1) + 900) / Define.GSngSysFntHRatio
            ' Example: slot 25 is in column 2, giving (2 * 1700 - 1000) / 15 = 160.
            chkSenPrn3(iTD).Left = (1 / 15) * ((Int(j / 20) + 1) * 1700 - 1000) / Define.GSngSysFntHRatio
            chkSenPrn3(iTD).Text = Trim(Microsoft.VisualBasic.Left(Define.wkTeach(iTD).strName, 12))
            chkSenPrn3(iTD).Visible = Int((iTD - 1) / PagePer) + 1 = PageNow
            chkSenPrn3(iTD).TabIndex = iTD
            chkSenPrn3(iTD).Width = 87 / Define.GSngSysFntHRatio
            chkSenPrn3(iTD).Height = 16 / Define.GSngSysFntHRatio
            chkSenPrn3(iTD).CheckState = System.Windows.Forms.CheckState.Indeterminate

            RemoveHandler chkSenPrn3(iTD).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
            AddHandler chkSenPrn3(iTD).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged

            ' Names of 6 or more characters get a font 2 points smaller, and 9 or more another 1.5
            ' points, to fit the 12 shown characters.
            If Len(Trim(Define.wkTeach(iTD).strName)) >= 6 Then
                chkSenPrn3(iTD).Font = FenteRio.NFontSize(chkSenPrn3(iTD).Font, chkSenPrn3(0).Font.SizeInPoints - 2)
                If Len(Trim(Define.wkTeach(iTD).strName)) >= 9 Then
                    chkSenPrn3(iTD).Font = FenteRio.NFontSize(chkSenPrn3(iTD).Font, chkSenPrn3(iTD).Font.SizeInPoints - 1.5)
                End If
            End If

            txtSenPrin(iTD).Top = (1 / 15) * (280 * ((j Mod 20) + 1) + 900) / Define.GSngSysFntHRatio
            txtSenPrin(iTD).Visible = Int((iTD - 1) / PagePer) + 1 = PageNow
            txtSenPrin(iTD).TabIndex = iTD
            txtSenPrin(iTD).Height = 16
            txtSenPrin(iTD).Width = 24 / Define.GSngSysFntHRatio
            ' The number box sits directly left of its teacher name.
            txtSenPrin(iTD).Left = chkSenPrn3(iTD).Left - txtSenPrin(iTD).Width

            txtSenPrin(iTD).Text = CStr(prin.gintPrnOptSen(iTD).iJUN)

            RemoveHandler txtSenPrin(iTD).Enter, AddressOf txtSenPrin_Enter
            RemoveHandler txtSenPrin(iTD).KeyPress, AddressOf txtSenPrin_KeyPress
            RemoveHandler txtSenPrin(iTD).Leave, AddressOf txtSenPrin_Leave

            AddHandler txtSenPrin(iTD).Enter, AddressOf txtSenPrin_Enter
            AddHandler txtSenPrin(iTD).KeyPress, AddressOf txtSenPrin_KeyPress
            AddHandler txtSenPrin(iTD).Leave, AddressOf txtSenPrin_Leave

            prin.gintPrnOptSen(iTD).FLG = 1

        Next

    End Sub

    ''' <summary>
    ''' Not the Paint event; it re-runs the layout and TSortChkbox.
    ''' </summary>
    Private Sub frmTSort_Paint(ByVal eventSender As System.Object)

        DialogDesigner.DialogDesign(Me, 554, 500, 500, 800, chkSenPrn3, _comSenPrn3_4, 10, Define.gintTeach, New System.Threading.Tasks.Task(Sub() TSortChkbox), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)

    End Sub
    Private Sub frmTSort_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim iTD As Integer

        For iTD = 1 To Define.gintTeach
            If chkSenPrn3(iTD).CheckState = System.Windows.Forms.CheckState.Checked Then
                prin.gintPrnOptSen(iTD).FLG = 1
            Else
                prin.gintPrnOptSen(iTD).FLG = 0
            End If
        Next iTD

        ' Cancel exits here, before the undo step and before Teach is written.
        If closetype = 2 Then Exit Sub


        ' The counters are raised before sItteT(0) runs.
        TesuCNT += 1

        ItteCount += 1
        Define.gintUpdateFlg = 1

        sItteT(0)
        ItteCountMAX = ItteCount

        For iTD = 0 To Define.gintTeach
            Define.Teach(iTD) = Define.wkTeach(iTD).Clones
        Next
    End Sub

    Private Sub txtSenPrin_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag
        Static Lockflg As Boolean

        If Lockflg = True Then Exit Sub

        Lockflg = True

        Text_Sel(txtSenPrin(Index))

        Lockflg = False
        '強制的に画面に描画する
        System.Windows.Forms.Application.DoEvents()

    End Sub
    Private Sub txtSenPrin_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag

        If KeyAscii = 13 Then
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            _comSenPrn3_0.Focus()
        ElseIf KeyAscii = 27 Then
            ' Since iJUN equals the row index after every move, this restores the box's own number
            ' and the Leave below moves nothing.
            txtSenPrin(Index).Text = CStr(prin.gintPrnOptSen(Index).iJUN)
            KeyAscii = 0
            txtSenPrin_Leave(txtSenPrin(Index), New System.EventArgs())
            _comSenPrn3_0.Focus()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        ' A handled key with code 0 is not put into the text.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub txtSenPrin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag

        Static LockFlg As Boolean
        If LockFlg = True Then Exit Sub
        LockFlg = True


        ' Full-width digits are turned into half-width ones so Val can read them.
        txtSenPrin(Index).Text = StrConv(txtSenPrin(Index).Text, VbStrConv.Narrow, 0)

        If txtSenPrin(Index).Text = "" Then txtSenPrin(Index).Text = CStr(prin.gintPrnTjunMax)

        If Val(txtSenPrin(Index).Text) > Define.gintTeach Then txtSenPrin(Index).Text = CStr(prin.gintPrnTjunMax)
        ' Val gives 0 for text that is not a number, so such text moves the teacher to the front.
        If Val(txtSenPrin(Index).Text) <= 0 Then txtSenPrin(Index).Text = "1"

        gintPrnOptSENR(Index)

        LockFlg = False
        '強制的に画面に描画する
        System.Windows.Forms.Application.DoEvents()
    End Sub

    Private Sub frmTSort_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Array.ForEach(Of CheckBox)(chkSenPrn3, Sub(cBX As CheckBox)
                                                   cBX.Dispose()
                                               End Sub)
        Array.ForEach(Of REMOVEcrlfTextBox)(txtSenPrin, Sub(tBX As REMOVEcrlfTextBox)
                                                            tBX.Dispose()
                                                        End Sub)

        GC.Collect()

    End Sub

End Class

' Handles the form's option-button groups and text boxes, storing each chosen button's Tag with
' SaveSetting and rebuilding a preview after each change. Every handler except TextJ_KeyPress and
' comboL_SelectedIndexChanged returns at once until SFin is true, so events raised before that do
' nothing. PreViewmake picks one of two preview routines by giJIDJS. The TextLetter boxes pair
' with the Optss buttons through a shared Tag index: entering a box checks its button, and leaving
' it checks the entry is a count from 1 to 9 before storing it in senLetters, saving and
' previewing.
Option Strict Off
Option Explicit On
Partial Public Class frmJID
    Inherits System.Windows.Forms.Form
    '************************************************
    '****
    Private Sub Optsc_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Optsc_13.CheckedChanged, _Optsc_11.CheckedChanged, _Optsc_4.CheckedChanged, _Optsc_3.CheckedChanged, _Optsc_0.CheckedChanged, _Optsc_1.CheckedChanged, _Optsc_2.CheckedChanged
        If Not SFin Then Exit Sub

        ' CheckedChanged fires both for the button losing its check and for the one gaining it, so
        ' this test lets one selection save and preview once rather than twice.
        If eventSender.Checked Then
            ' The index comes from the control's Tag, converted late-bound under Option Strict
            ' Off, not from the control's name.
            Dim Index As Integer = eventSender.Tag
            ' Changes made while the form is hidden still refresh the preview but leave the stored
            ' choice untouched.
            If Visible Then SaveSetting("belneDexT", "JID", "OptSC", Index)

            PreViewmake()
        End If
    End Sub
    '****
    Private Sub Optsl_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Optsl_13.CheckedChanged, _Optsl_7.CheckedChanged, _Optsl_6.CheckedChanged, _Optsl_0.CheckedChanged, _Optsl_1.CheckedChanged, _Optsl_2.CheckedChanged, _Optsl_12.CheckedChanged
        If Not SFin Then Exit Sub
        If eventSender.Checked Then
            Dim Index As Integer = eventSender.Tag
            If Visible Then SaveSetting("belneDexT", "JID", "OptSL", Index)

            PreViewmake()
        End If

    End Sub
    '****
    Private Sub Optsr_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Optsr_13.CheckedChanged, _Optsr_12.CheckedChanged, _Optsr_2.CheckedChanged, _Optsr_1.CheckedChanged, _Optsr_0.CheckedChanged, _Optsr_6.CheckedChanged, _Optsr_3.CheckedChanged
        If Not SFin Then Exit Sub
        If eventSender.Checked Then
            Dim Index As Integer = eventSender.Tag
            If Visible Then SaveSetting("belneDexT", "JID", "OptSR", Index)

            PreViewmake()
        End If
    End Sub
    '****
    Private Sub Optss_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Optss_4.CheckedChanged, _Optss_0.CheckedChanged, _Optss_3.CheckedChanged, _Optss_1.CheckedChanged, _Optss_2.CheckedChanged, _Optss_5.CheckedChanged
        If Not SFin Then Exit Sub

        If eventSender.Checked Then
            Dim Index As Integer = eventSender.Tag
            If Visible Then SaveSetting("belneDexT", "JID", "OptSS", Index)

            PreViewmake()

            ' Focusing the box raises TextLetter_Enter, which checks this same button again and
            ' reloads the box from senLetters.
            If Visible Then TextLetter(Index).Focus()
        End If

    End Sub
    '****
    Private Sub Optss_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _Optss_4.KeyPress, _Optss_0.KeyPress, _Optss_3.KeyPress, _Optss_1.KeyPress, _Optss_2.KeyPress, _Optss_5.KeyPress
        If Not SFin Then Exit Sub
        ' Any key pressed on one of these buttons moves focus to its box; the character is written
        ' back unchanged, so it passes through unless its code is 0.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim Index As Integer = eventSender.Tag

        TextLetter(Index).Focus()
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True

    End Sub
    '****
    Private Sub Optst_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Optst_13.CheckedChanged, _Optst_12.CheckedChanged, _Optst_2.CheckedChanged, _Optst_1.CheckedChanged, _Optst_0.CheckedChanged, _Optst_6.CheckedChanged, _Optst_7.CheckedChanged
        If Not SFin Then Exit Sub
        '************************************************
        If eventSender.Checked Then
            Dim Index As Integer = eventSender.Tag
            If Visible Then SaveSetting("belneDexT", "JID", "OptST", Index)

            PreViewmake()
        End If
    End Sub
    '****
    Private Sub TextJ_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextJ.TextChanged
        If Not SFin Then Exit Sub
        PreViewmake()
    End Sub

    Private Sub TextJ_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextJ.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Return and Escape become 0 so the handled flag below stops them.
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            KeyAscii = 0
        ElseIf KeyAscii = System.Windows.Forms.Keys.Escape Then
            KeyAscii = 0
        ElseIf KeyAscii = 34 Then
            KeyAscii = 39
        ElseIf KeyAscii = -32408 Then
            KeyAscii = -32410
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    '****
    Private Sub TextLetter_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TextLetter_2.TextChanged, _TextLetter_5.TextChanged, _TextLetter_4.TextChanged, _TextLetter_1.TextChanged, _TextLetter_0.TextChanged, _TextLetter_3.TextChanged
        If Not SFin Then Exit Sub

        Dim Index As Integer = eventSender.Tag
        ' Each edit of a letter box calls ForceLeave on that same box, found by its Tag index.
        TextLetter(Index).ForceLeave()
    End Sub
    '****
    Private Sub TextLetter_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TextLetter_2.Enter, _TextLetter_5.Enter, _TextLetter_4.Enter, _TextLetter_1.Enter, _TextLetter_0.Enter, _TextLetter_3.Enter
        If Not SFin Then Exit Sub

        Dim Index As Integer = eventSender.Tag

        ' Checking the paired button raises Optss_CheckedChanged, which saves the index and
        ' rebuilds the preview.
        Optss(Index).Checked = True
        ' All six boxes share the one senLetters value, so any unsaved text in the entered box is
        ' replaced by the last accepted count.
        TextLetter(Index).Text = CStr(senLetters)

    End Sub
    '****
    Private Sub TextLetter_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles _TextLetter_2.KeyPress, _TextLetter_5.KeyPress, _TextLetter_4.KeyPress, _TextLetter_1.KeyPress, _TextLetter_0.KeyPress, _TextLetter_3.KeyPress
        If Not SFin Then Exit Sub
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Index As Integer = eventSender.Tag
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            ' Leave runs first so the entry is checked and stored before focus moves to the paired
            ' button.
            TextLetter_Leave(TextLetter(Index), New System.EventArgs())
            KeyAscii = 0
            Optss(Index).Focus()
        ElseIf KeyAscii = System.Windows.Forms.Keys.Escape Then
            ' Escape restores the last accepted count; its key code is not cleared, so the key is
            ' not marked handled.
            TextLetter(Index).Text = CStr(senLetters)
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    '****
    Private Sub TextLetter_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TextLetter_2.Leave, _TextLetter_5.Leave, _TextLetter_4.Leave, _TextLetter_1.Leave, _TextLetter_0.Leave, _TextLetter_3.Leave
        If Not SFin Then Exit Sub

        Dim Index As Integer = eventSender.Tag

        ' StrConv with vbNarrow turns full-width digits into half-width ones, so "５" becomes "5"
        ' before IsNumeric and CDbl see it.
        TextLetter(Index).Text = Trim(StrConv(TextLetter(Index).Text, vbNarrow))

        ' Or evaluates both sides; an empty box fails IsNumeric anyway, and the message states the
        ' allowed 1 to 9 range.
        If TextLetter(Index).Text = "" Or Not IsNumeric(TextLetter(Index).Text) Then
            MsgBox("文字数は１～９の範囲で指定してください", MsgBoxStyle.Exclamation, "入力エラー")
            TextLetter(Index).Focus()
            Exit Sub
        End If

        ' The range is checked on a Double, so large or negative entries reach the message, e.g.
        ' "5" is 5.
        If TextLetter(Index).Text = "" Or CDbl(TextLetter(Index).Text) < 1 Or CDbl(TextLetter(Index).Text) > 9 Then
            MsgBox("文字数は１～９の範囲で指定してください", MsgBoxStyle.Exclamation, "入力エラー")
            TextLetter(Index).Focus()
            Exit Sub
        End If

        ' CShort rounds a fractional entry using banker's rounding, so "2.5" stores 2 and "3.7"
        ' stores 4.
        senLetters = CShort(TextLetter(Index).Text)

        ' The key carries the box index, for example "txtSS3" for Index 3, although the value
        ' saved is the shared senLetters.
        SaveSetting("belneDexT", "JID", "txtSS" & Index.ToString, CStr(senLetters))

        PreViewmake()

    End Sub
    '****
    Private Sub TextS_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TextS.TextChanged
        If Not SFin Then Exit Sub
        PreViewmake()
    End Sub
    '****
    Private Sub TextS_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextS.KeyPress
        ' Unlike TextJ_KeyPress, this handler is skipped until SFin is set; otherwise it applies
        ' the same key substitutions.
        If Not SFin Then Exit Sub

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            KeyAscii = 0
        ElseIf KeyAscii = System.Windows.Forms.Keys.Escape Then
            KeyAscii = 0
        ElseIf KeyAscii = 34 Then
            KeyAscii = 39
        ElseIf KeyAscii = -32408 Then
            KeyAscii = -32410
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    '********************************************************************
    Private Sub PreViewmake()
        ' giJIDJS equal to 0 selects sJIDJpreV, and any other value selects sJIDSpreV.
        If giJIDJS = 0 Then
            Call sJIDJpreV()
        Else
            Call sJIDSpreV()
        End If

    End Sub
    '****
    Private Sub comboL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles comboL.SelectedIndexChanged
        ' With no SFin check here, a selection change before SFin is set still rebuilds the
        ' preview.
        PreViewmake()
    End Sub
    '********************************************************************
End Class

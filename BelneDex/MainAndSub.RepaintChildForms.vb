' Repaints every open MDI child except the calling form, so a change made in one window shows in
' the others. sfrmPaintALLnMe walks the children of mdi2020.Instance and passes each live one to
' FrmTHREAD. FrmTHREAD picks a refresh routine by the form's Name and calls it through late
' binding. A static flag stops a second pass from starting while one is running.
Imports System.Data.OleDb
Imports BelneDex.cn_kaigyou


Partial Module MainAndSub
    ''' <summary>
    ''' Hidden forms and unlisted names are left alone. Because aobj is Object, each call is
    ''' resolved at run time, so a listed form lacking the named member throws.
    ''' </summary>
    Sub FrmTHREAD(ByRef aobj As Object)

        If aobj.Visible = True Then

            If "frmJyugyo" = aobj.Name Then
                aobj.grdJyu_ALL()
                aobj.frmJyugyo_Paint(aobj, True)
            ElseIf "frmTsuika" = aobj.Name Then
                aobj.frmtsuika_Paint()
            ElseIf "frmSJyugyo" = aobj.Name Then
                aobj.SentakuCHG2()
                aobj.grdSJyu_ALL()
                aobj.frmSJyugyo_Paint(aobj)
            ElseIf aobj.Name = "frmClassA" Then
                aobj.frmClassA_Paint(aobj)
            ElseIf aobj.Name = "frmClassJA" Then
                aobj.frmClassJA_Paint(aobj)
            ElseIf aobj.Name = "frmClassJSA" Then
                aobj.frmClassJSA_Paint(aobj)
            ElseIf aobj.Name = "frmClassS" Then
                aobj.frmClassS_Paint(aobj)
            ElseIf aobj.Name = "frmClassT" Then
                aobj.frmClassT_Paint(aobj)
            ElseIf aobj.Name = "frmClassJS" Then
                aobj.frmClassJS_Paint(aobj)
            ElseIf aobj.Name = "frmRoomS" Then
                aobj.frmRoomS_Paint(aobj)
            ElseIf aobj.Name = "frmRoomA" Then
                aobj.frmRoomA_Paint(aobj)
            ElseIf aobj.Name = "frmRoomJA" Then
                aobj.frmRoomJA_Paint(aobj)
            ElseIf aobj.Name = "frmRoomJS" Then
                aobj.frmRoomJS_Paint(aobj)
            ElseIf aobj.Name = "frmLessonA" Then
                aobj.frmLessonA_Paint(aobj)
            ElseIf aobj.Name = "frmLessonJA" Then
                aobj.frmLessonJA_Paint(aobj)
            ElseIf aobj.Name = "frmLessonS" Then
                aobj.frmLessonS_Paint(aobj)
            ElseIf aobj.Name = "frmLessonJS" Then
                aobj.frmLessonJS_Paint(aobj)
            ElseIf aobj.Name = "frmTeachS" Then
                aobj.frmTeachS_Paint(aobj)
            ElseIf aobj.Name = "frmTeachJS" Then
                aobj.frmTeachJS_Paint(aobj)
            ElseIf aobj.Name = "frmTeachA" Then
                aobj.frmTeachA_Paint(aobj)
            ElseIf aobj.Name = "frmTeachKA" Then
                aobj.frmTeachKA_Paint(aobj)
            ElseIf aobj.Name = "frmTeachJA" Then
                aobj.frmTeachJA_Paint(aobj)
            ElseIf aobj.Name = "frmNOKORI" Then
                ' This form is refreshed by calling its double-click handler directly, with itself
                ' as sender and empty event args.
                aobj.frmNOKORI_DoubleClick(aobj, New System.EventArgs())
            ElseIf aobj.Name = "frmTenall2" Then
                ' For the three Ten forms the order is fixed: sNarabiSET, then ReDesigner, then
                ' the paint call.
                aobj.sNarabiSET()
                aobj.ReDesigner()
                aobj.frmTenall2_Paint(aobj)
            ElseIf aobj.Name = "frmTenav2" Then
                aobj.sNarabiSET()
                aobj.ReDesigner()
                aobj.frmTenav2_Paint(aobj)
            ElseIf aobj.Name = "frmTenav3" Then
                aobj.sNarabiSET()
                aobj.ReDesigner()
                aobj.frmTenav3_Paint(aobj)
            ElseIf aobj.Name = "frmTeianV" Then
                aobj.frmTeianV_Paint(aobj)
            ElseIf aobj.Name = "frmTestV" Then
                aobj.frmTestV_Paint(aobj)
            ElseIf aobj.Name = "frmSentakuA" Then
                aobj.frmSentakuA_Paint(aobj)
            ElseIf aobj.Name = "frmOption" Then
                ' Picture2 is repainted only while shown, but Redesign runs either way.
                If aobj.Picture2.Visible = True Then
                    aobj.LessonCHG()
                    aobj.Picture2_Paint(aobj.Picture2)
                End If
                aobj.Redesign()
            ElseIf aobj.Name = "FrmAssistAI" Then
                aobj.FrmAssistAI_Paint(aobj)
            End If
        End If
    End Sub
    Sub sfrmPaintALLnMe(ByRef Meform As Form)
        ' Static keeps the flag between calls, so a call made during a pass returns at once.
        Static bisy As Boolean
        If bisy Then Exit Sub
        ' Turns off any active error handler, so an error in a child's routine goes to the caller.
        On Error GoTo 0
        bisy = True

        Dim objF As Object

        For Each objF In mdi2020.Instance.MdiChildren
            ' The check compares Name, not reference, so any child sharing Meform's name is
            ' skipped.
            If objF.Name <> Meform.Name Then
                If objF.IsDisposed = False Then
                    FrmTHREAD(objF)
                End If
            End If
        Next
        bisy = False

        ' This runs after the loop, so the caller ends up above the repainted windows.
        Meform.BringToFront()
    End Sub
End Module

' Lets the user tick school grades and then deletes each lesson, and each elective class entry,
' whose class belongs to a ticked grade. Load lays out one checkbox per grade name in gstrNEN. A
' box is enabled only when some lesson or elective refers to a class whose strZoku1 matches that
' grade name. The buttons set closetype and close the form. FormClosing reads closetype to cancel,
' close plainly, or run the deletion over the shared JUGYO and Sentaku arrays before refreshing
' via sJSSETALL and sfrmPaintALL.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class frmJSNenDSEL
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Close mode read by FormClosing: 2 closes without deleting, 1 deletes the checked grades, and
    ''' -1 cancels one close and resets to 2. Starting at 2 makes the window's close box close
    ''' without deleting.
    ''' </summary>
    Dim closetype As Integer = 2
    Dim WidthMax As Integer
    Dim PageNow As Integer
    Dim PageLow As Integer
    Dim PageMax As Integer
    Dim PagePer As Integer
    Dim teaRes As Integer '生徒の時 先生の時　教師番号 1 2
    Dim intTjunMax As Integer
    ''' <summary>
    ''' Per-grade flags at indexes 1 to 19. FormClosing stores 1 for checked and 0 for unchecked,
    ''' and Load copies them back into the check states.
    ''' </summary>
    Dim intSenNen(19) As prin.tprnTBL
    ''' <summary>
    ''' Dispatches on the button's Tag: 0 delete, 1 finish, 2 check all, 3 clear all.
    ''' </summary>
    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_1.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click
        Select Case CInt(eventSender.Tag)
            Case 0 '削除
                Dim i As Integer = 0
                For ii As Integer = 1 To 19
                    ' Counts ticked grades; delete needs at least one before closing with
                    ' closetype 1.
                    If Me.chkSenPrn1(ii).CheckState = System.Windows.Forms.CheckState.Checked Then i = i + 1
                Next
                If i = 0 Then
                    MsgBox("何も選択されていません。削除対象の学年のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                    Exit Sub
                Else
                    closetype = 1
                    Me.Close()

                End If
            Case 1
                Dim myret As MsgBoxResult
                myret = MsgBox("授業の削除を終わりますか", MsgBoxStyle.YesNo, "授業の削除")
                Select Case myret 'キャンセル、閉じるボタンと同じ
                    Case MsgBoxResult.Ok, MsgBoxResult.Yes
                        closetype = 2
                        Me.Close()
                    Case MsgBoxResult.Cancel, MsgBoxResult.No
                        ' Answering No leaves the form open with closetype -1. The next close not
                        ' started by these buttons is then cancelled once in FormClosing, which
                        ' resets closetype to 2.
                        closetype = -1
                End Select
            Case 2 '全選択
                For ii As Integer = 1 To 19
                    ' Only enabled boxes are ticked, so grades that no lesson uses stay unchecked.
                    If chkSenPrn1(ii).Enabled Then
                        chkSenPrn1(ii).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next

            Case 3 '全解除
                For ii As Integer = 1 To 19
                    chkSenPrn1(ii).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next
        End Select
        ' Lets pending window messages, such as repaints of the changed boxes, be handled before
        ' returning.
        Application.DoEvents()

    End Sub

    Private Shared _instance As frmJSNenDSEL
    Public Shared ReadOnly Property Instance() As frmJSNenDSEL
        Get
            ' A closed form is disposed, so a fresh instance is built the next time it is asked
            ' for.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmJSNenDSEL()
            End If

            Return _instance
        End Get
    End Property

    Private Sub frmJSNenDSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ReDim chkSenPrn1(-1)
        ReDim Me.comSenPrn1(3)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Me.comSenPrn1(0) = _comSenPrn1_0
        Me.comSenPrn1(1) = _comSenPrn1_1
        Me.comSenPrn1(2) = _comSenPrn1_2
        Me.comSenPrn1(3) = _comSenPrn1_3
        Me.Width = 6667
        If Me.Width * 15 > mdi2020.Instance.Width * 15 Then Me.Width = mdi2020.Instance.Width - 300
        Me.WidthMax = Me.Width * 15
        CntMake.CheckBoxARM(chkSenPrn1, 19)
        ' Slot 0 holds the designer checkbox. It stays hidden and only serves as the width
        ' template for slots 1 to 19.
        chkSenPrn1(0) = _chkSenPrn1_0
        Me.chkSenPrn1(0).Visible = False
        ' Sizes are computed in twips and divided by 15 for pixels. For example, gintTeach = 45
        ' gives (2+1)*1600+1668 = 6468 twips, about 431 pixels.
        Me.Width = 1 / 15 * ((Int(gintTeach / 20) + 1) * 1600 + 1668)
        Me.Height = 1 / 15 * (5000 + 1600 / GSngSysFntHRatio)
        ' Keeps a minimum width of 8300 twips, scaled by the font ratio.
        If 15 * Me.Width < 8300! / GSngSysFntHRatio Then
            Me.Width = 8300 / 15 / GSngSysFntHRatio
        End If

        '最大ページ数を設定
        Me.PageMax = 1
        Me.PagePer = 20
        Me.WidthMax = Me.Width * 15
        Me.PageNow = 1

        For j = 1 To 19
            ' Boxes fill two columns of ten. For j = 1, top is 1*250+500 = 750 and left is
            ' 1*1700-1000 = 700. For j = 11, top is again 750 and left is 2*1700-1000 = 2400,
            ' before scaling.
            Me.chkSenPrn1(j).Top = 1 / 15 * (((j - 1) Mod Me.PagePer Mod 10 + 1) * 250 + 500) / GSngSysFntHRatio
            Me.chkSenPrn1(j).Left = 1 / 15 * ((Int(((j - 1) Mod Me.PagePer) / 10) + 1) * 1700 - 1000) / GSngSysFntHRatio
            Me.chkSenPrn1(j).Text = Trim(gstrNEN(j))
            Me.chkSenPrn1(j).Visible = True
            ' Every grade starts disabled; the two loops below enable only grades that are in use.
            Me.chkSenPrn1(j).Enabled = False
            Me.chkSenPrn1(j).TabIndex = j
            Me.chkSenPrn1(j).Height = 1 / 15 * 200 / GSngSysFntHRatio
            Me.chkSenPrn1(j).Width = Me.chkSenPrn1(0).Width
            ' Restores the check states saved in intSenNen by an earlier close.
            Me.chkSenPrn1(j).CheckState = intSenNen(j).FLG
        Next
        For j = 1 To gintJyugyo
            ' For ordinary lessons only the class in CRLT(0) is examined, and its number must lie
            ' in 1 to gintClass.
            If JUGYO(j).CRLT(0).intC > 0 Then
                Dim intNum As Integer
                intNum = JUGYO(j).CRLT(0).intC
                If intNum > 0 And intNum <= gintClass Then
                    With Class_Renamed(intNum)
                        For k = 1 To 19
                            ' Matching uses the trimmed strZoku1 against the trimmed grade name,
                            ' and only the first matching grade is enabled.
                            If Trim(.strZoku1) = Trim(gstrNEN(k)) Then
                                chkSenPrn1(k).Enabled = True
                                Exit For
                            End If
                        Next
                    End With
                End If
            End If
        Next

        ' For electives, every class slot from 1 to intCRLTMAX is examined the same way.
        For j = 1 To gintSJyugyo
            With Sentaku(j)
                If .intCRLTMAX > 0 Then
                    Dim CRMAX As Integer
                    CRMAX = .intCRLTMAX
                    For k = 1 To CRMAX
                        If .CRLT(k).intC > 0 Then
                            Dim intNum As Integer
                            intNum = .CRLT(k).intC
                            If intNum > 0 And intNum <= gintClass Then
                                With Class_Renamed(intNum)
                                    For i = 1 To 19
                                        If Trim(.strZoku1) = Trim(gstrNEN(i)) Then
                                            chkSenPrn1(i).Enabled = True
                                            Exit For
                                        End If
                                    Next
                                End With
                            End If
                        End If
                    Next
                End If
            End With
        Next

        ' i stays 1 only if no box was enabled.
        i = 1
        For k = 1 To 19
            If Me.chkSenPrn1(k).Enabled = True Then
                i = 0
            End If
        Next
        If i = 1 Then
            MsgBox("削除の対象とできる学年の指定が見つかりません。クラスの学年指定を行ってください", MsgBoxStyle.Information, "学年指定のエラー")
            ' Closing here runs FormClosing with closetype still 2, so no deletion happens and the
            ' main window is re-enabled.
            Me.Close()
        End If
        Me.Controls.AddRange(Me.chkSenPrn1)

    End Sub

    Private Sub frmJSNenDSEL_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Cancels only this one close request, then returns to the plain-close mode.
        If closetype = -1 Then
            eventArgs.Cancel = True
            closetype = 2
            Exit Sub


        End If
        Dim i As Integer
        Dim k As Integer
        i = 1
        For k = 1 To 19
            If Me.chkSenPrn1(k).Enabled = True Then
                i = 0
            End If
        Next
        If i = 1 Then
            mdi2020.Instance.Enabled = True
        End If

        Dim j As Integer
        Dim ret As Integer
        ret = 0
        ' The flags are saved whatever the close mode; ret counts the ticked grades.
        For j = 1 To 19
            If chkSenPrn1(j).CheckState = System.Windows.Forms.CheckState.Checked Then
                Me.intSenNen(j).FLG = 1
                ret = ret + 1
            Else
                Me.intSenNen(j).FLG = 0
            End If
        Next

        If closetype = 2 Then
            mdi2020.Instance.Enabled = True
        Else


            ' With nothing ticked the delete is refused and the form stays open.
            If ret = 0 Then
                MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。", MsgBoxStyle.OkOnly, "対象を選択してください")
                eventArgs.Cancel = True


                Exit Sub
            End If

            TesuCNT = TesuCNT + 1
            ItteCount = ItteCount + 1

            gintUpdateFlg = 1

            Call sItteJ(0)
            Call sItteS(0)
            Dim CRMAX As Integer

            Dim jjj, JMAX As Integer
            Dim sss, SMAX As Integer
            JMAX = gintJyugyo
            ' Walks the lessons from the end so that shifting later entries down never skips one.
            ' For example, with 5 lessons, removing lesson 3 copies 4 to 3 and 5 to 4 and sets
            ' JMAX to 4.
            For jjj = gintJyugyo To 1 Step -1
                If JUGYO(jjj).CRLT(0).intC > 0 Then
                    Dim intNum As Integer
                    intNum = JUGYO(jjj).CRLT(0).intC
                    If intNum > 0 And intNum <= gintClass Then
                        With Class_Renamed(intNum)
                            For k = 1 To 19
                                If Trim(.strZoku1) = Trim(gstrNEN(k)) And chkSenPrn1(k).CheckState = System.Windows.Forms.CheckState.Checked Then
                                    JMAX = JMAX - 1
                                    For j = jjj To JMAX
                                        JUGYO(j) = tJYUGYOClones(JUGYO(j + 1))
                                    Next
                                    Exit For
                                End If
                            Next
                        End With
                    End If
                End If
            Next
            ' Slots beyond the new count keep stale copies but fall outside gintJyugyo.
            gintJyugyo = JMAX
            ' Renumbers intNum so it matches each lesson's new position.
            For jjj = 1 To gintJyugyo
                JUGYO(jjj).intNum = jjj
            Next

            SMAX = gintSJyugyo
            For sss = gintSJyugyo To 1 Step -1
                With Sentaku(sss)
                    If .intCRLTMAX > 0 Then
                        CRMAX = .intCRLTMAX
                        ' Class entries are also scanned from the end, so removals shift only
                        ' entries that were already checked.
                        For jjj = .intCRLTMAX To 1 Step -1
                            If .CRLT(jjj).intC > 0 Then
                                Dim intNum As Integer
                                intNum = .CRLT(jjj).intC
                                If intNum > 0 And intNum <= gintClass Then
                                    With Class_Renamed(intNum)
                                        For k = 1 To 19
                                            If Trim(.strZoku1) = Trim(gstrNEN(k)) And chkSenPrn1(k).CheckState = System.Windows.Forms.CheckState.Checked Then
                                                CRMAX = CRMAX - 1
                                                ' Clearing intC matters when the last entry is
                                                ' removed, since no shift then overwrites it.
                                                Sentaku(sss).CRLT(jjj).intC = 0
                                                For j = jjj To CRMAX
                                                    Sentaku(sss).CRLT(j) = Sentaku(sss).CRLT(j + 1).Clones
                                                Next
                                                Exit For
                                            End If
                                        Next
                                    End With
                                End If
                            End If
                        Next
                        .intCRLTMAX = CRMAX
                        ' An elective left with no classes is removed: its slot takes the blank
                        ' template Sentaku(0), and later electives shift down over it.
                        If .intCRLTMAX = 0 Then
                            SMAX = SMAX - 1
                            Sentaku(sss) = Sentaku(0).Clones
                            For j = sss To SMAX
                                Sentaku(j) = Sentaku(j + 1).Clones
                            Next
                        End If
                    End If

                End With
            Next

            gintSJyugyo = SMAX
            For jjj = 1 To gintSJyugyo
                ' Renumbers the remaining electives by position.
                Sentaku(jjj).intNum = jjj
            Next

            ' Rebuilds and repaints the timetable from the changed arrays.
            Call sJSSETALL(False)
            Call sfrmPaintALL()
        End If

        mdi2020.Instance.Enabled = True
        Application.DoEvents()
    End Sub

    Private Sub frmJSNenDSEL_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Disposes every checkbox in the array, including the designer box in slot 0.
        Array.ForEach(chkSenPrn1, Sub(cbox)
                                      cbox.Dispose()
                                  End Sub)
    End Sub

End Class

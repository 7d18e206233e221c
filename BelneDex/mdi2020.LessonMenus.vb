' Handles the main window's menu items for opening lesson windows, for switching and stepping
' through the ItteModosi counters, and for deleting or resetting lessons held in the JUGYO and
' Sentaku arrays. The changing handlers share one order of steps. They check the counts, ask for
' confirmation, increment ItteModosi.TesuCNT and ItteCount, and call the matching
' ItteModosi.sItte* routines with 0 before touching any data. They then change the arrays and
' counts and finish with sJSSETALL(True) and a repaint. Screen-switching items call subUNLoadAll
' and open the next form only when exactly one visible form is left. Menu settings are persisted
' with SaveSetting under the belneDexT key.
Partial Public Class mdi2020
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Brings the frmTenall2 singleton forward, restores it to normal size and re-enables it; any
    ''' exception raised while doing so is dropped.
    ''' </summary>
    Public Sub menuITIRAN_Click(eventSender As Object, eventArgs As EventArgs) Handles menuITIRAN.Click

        Try
            frmTenall2.Instance.Show()
            frmTenall2.Instance.BringToFront()
            frmTenall2.Instance.WindowState = FormWindowState.Normal
            frmTenall2.Instance.Enabled = True
            ' Negative Top or Left values are clamped to 0, so a window pushed past the top or
            ' left screen edge becomes reachable again; positions beyond the right or bottom edge
            ' are not adjusted.
            If frmTenall2.Instance.Top < 0 Then
                frmTenall2.Instance.Top = 0
            End If
            If frmTenall2.Instance.Left < 0 Then
                frmTenall2.Instance.Left = 0
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reuses the handler above, passing menuITIRAN as the sender.
    ''' </summary>
    Public Sub menuITIRAN0_Click(eventSender As Object, eventArgs As EventArgs) Handles menuITIRAN0.Click

        menuITIRAN_Click(menuITIRAN, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Runs every time the menu drops down, so the enabled states and captions always reflect the
    ''' current counters. For example, with ItteCount = 3 and gintItteFLG = 2, MenuIttebar shows "
    ''' (3手記憶)" and menuItteModosi is enabled.
    ''' </summary>
    Private Sub menuItte_DropDownOpening(sender As Object, e As EventArgs) Handles menuItte.DropDownOpening
        If ItteModosi.ItteCount > 0 Then   '手数がある場合
            If ItteModosi.gintItteFLG > 0 Then   '手数記憶繰返しがある場合
                MenuIttebar.Visible = True
                MenuIttebar.Text = " (" & CStr(ItteModosi.ItteCount) & "手記憶)"   '手数記憶繰返しの手数の回数を表示
            Else
                MenuIttebar.Visible = False
                MenuIttebar.Text = "-"
            End If
            ' menuIttecls is not enabled in this branch; only the second block below enables it.
            Me.menuItteModosi.Enabled = True
        Else   '手数がない場合
            Me.menuItteModosi.Enabled = False
            Me.menuIttecls.Enabled = False
            MenuIttebar.Text = "-"
            MenuIttebar.Visible = False
        End If

        ' The forward item is disabled in four cases: when gintItteFLG is 0, when no maximum was
        ' recorded, when ItteCount has reached ItteCountMAX, or when TesuCNT equals TesuCNTMAX.
        ' Otherwise it shows the difference, e.g. ItteCountMAX = 5 and ItteCount = 3 give "
        ' (2手記憶)".
        If ItteModosi.gintItteFLG = 0 Or ItteModosi.ItteCountMAX = 0 Or _
            ItteModosi.ItteCount = ItteModosi.ItteCountMAX Or ItteModosi.TesuCNTMAX = ItteModosi.TesuCNT Then
            '手数記憶繰返しになくて手数記憶最大手数が０の場合
            Me.menuItteModosiUndo.Enabled = False
            MenuIttebarU.Text = "-"
            MenuIttebarU.Visible = False
        Else
            MenuIttebarU.Text = " (" & CStr(ItteModosi.ItteCountMAX - ItteModosi.ItteCount) & "手記憶)"
            MenuIttebarU.Visible = True
            Me.menuItteModosiUndo.Enabled = True
            Me.menuIttecls.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Saves gintItteFLG, sets it to 0 for the duration of sItteCLEAR and the repaint, then
    ''' restores the saved value, so clearing does not change the mode the user picked.
    ''' </summary>
    Public Sub menuIttecls_Click(eventSender As Object, eventArgs As EventArgs) Handles menuIttecls.Click

        Dim ii As Integer
        ii = ItteModosi.gintItteFLG
        ItteModosi.gintItteFLG = 0
        ItteModosi.sItteCLEAR()
        sfrmPaintALL()
        ItteModosi.gintItteFLG = ii
        ' Forces a full garbage collection after the cleared data has been released.
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Toggles menuItteLittle. Unchecking it sets gintItteFLG to 1, and checking it sets
    ''' gintItteFLG to 2 with limits recomputed from the current data sizes. Both branches disable
    ''' the step and clear items until the next DropDownOpening.
    ''' </summary>
    Public Sub menuItteLittle_Click(eventSender As Object, eventArgs As EventArgs) Handles menuItteLittle.Click
        If menuItteLittle.Checked = True Then
            menuItteLittle.Checked = False
            menuItteModosi.Enabled = False
            menuIttecls.Enabled = False
            ItteModosi.gintItteFLG = 1
        Else
            menuItteLittle.Checked = True
            ' When coming from the menuItteNot state, both counters start again from zero.
            If menuItteNot.Checked = True Then
                ItteModosi.TesuCNT = 0
                ItteModosi.ItteCount = 0
            End If
            menuItteNot.Checked = False
            menuItteModosi.Enabled = False
            menuIttecls.Enabled = False
            ' Each limit is a fixed multiple of the current count. For example, gintClass = 12
            ' gives ItteCMAX = 120, and gintTeach = 40 gives ItteTMAX = 640.
            ItteModosi.ItteCMAX = gintClass * 10
            ItteModosi.ItteRMAX = gintRoom * 10
            ItteModosi.ItteLMAX = gintLesson * 10
            ItteModosi.ItteTMAX = gintTeach * 16
            ItteModosi.ItteSMAX = gintSJyugyo * 10
            ItteModosi.ItteJMAX = gintJyugyo * 20
            ItteModosi.gintItteFLG = 2
        End If
        ' gintItteFLG is 0 when history is off, 2 when the limited mode is checked, and 1 when
        ' either item is unchecked. The value is stored as a string under belneDexT/USER/ITTE.
        SaveSetting("belneDexT", "USER", "ITTE", ItteModosi.gintItteFLG & "")
    End Sub
    ''' <summary>
    ''' Does nothing while gintDAME is above 0. The item stays disabled while sItteModosi runs, so a
    ''' second click cannot start another step before the first finishes.
    ''' </summary>
    Public Sub menuItteModosi_Click(eventSender As Object, eventArgs As EventArgs) Handles menuItteModosi.Click

        If gintDAME > 0 Then Exit Sub
        Me.menuItteModosi.Enabled = False
        ItteModosi.sItteModosi()
        Me.menuItteModosi.Enabled = True
    End Sub
    ''' <summary>
    ''' Mirrors menuItteModosi_Click for the forward direction, with the same gintDAME guard and the
    ''' same disable-around-call pattern.
    ''' </summary>
    Public Sub menuItteModosiUndo_Click(eventSender As Object, eventArgs As EventArgs) Handles menuItteModosiUndo.Click

        If gintDAME > 0 Then Exit Sub

        Me.menuItteModosiUndo.Enabled = False

        ItteModosi.sItteModosiUndo()
        Me.menuItteModosiUndo.Enabled = True
    End Sub

    ''' <summary>
    ''' Unchecking menuItteNot sets gintItteFLG to 1 and zeroes both counters. Checking it unchecks
    ''' menuItteLittle, sets the flag to 0 and calls sItteCLEAR.
    ''' </summary>
    Public Sub menuItteNot_Click(eventSender As Object, eventArgs As EventArgs) Handles menuItteNot.Click
        If menuItteNot.Checked = True Then
            menuItteNot.Checked = False
            menuItteModosi.Enabled = False
            menuIttecls.Enabled = False
            ItteModosi.gintItteFLG = 1
            ItteModosi.TesuCNT = 0
            ItteModosi.ItteCount = 0
        Else
            menuItteLittle.Checked = False
            menuItteNot.Checked = True
            menuItteModosi.Enabled = False
            menuIttecls.Enabled = False
            ' Only the caption is reset here; MenuIttebar's visibility is recomputed by
            ' menuItte_DropDownOpening the next time the menu opens.
            MenuIttebar.Text = "-"
            ItteModosi.gintItteFLG = 0
            ItteModosi.sItteCLEAR()
        End If
        SaveSetting("belneDexT", "USER", "ITTE", ItteModosi.gintItteFLG & "")
    End Sub


    ''' <summary>
    ''' Checking this item sets gintItteView to 1 and unchecks menuItteViewAll. Unchecking it sets 2
    ''' and checks menuItteViewAll, so this item never produces 0.
    ''' </summary>
    Public Sub menuItteView_Click(eventSender As Object, eventArgs As EventArgs) Handles menuItteView.Click

        Try
            ' The chosen history view is stored under belneDexT/OPTION/ITTEVIEW and every window
            ' is repainted to show it.
            If menuItteView.Checked = False Then
                menuItteView.Checked = True
                menuItteViewAll.Checked = False
                ItteModosi.gintItteView = 1
            Else
                menuItteView.Checked = False
                menuItteViewAll.Checked = True
                ItteModosi.gintItteView = 2
            End If
            Call SaveSetting("belneDexT", "OPTION", "ITTEVIEW", ItteModosi.gintItteView & "")
            Call sfrmPaintALL()
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Checking this item sets gintItteView to 2. Unchecking it clears both view items and sets 0,
    ''' so this is the only path to state 0.
    ''' </summary>
    Public Sub menuItteViewAll_Click(eventSender As Object, eventArgs As EventArgs) Handles menuItteViewAll.Click

        Try
            If menuItteViewAll.Checked = False Then
                menuItteViewAll.Checked = True
                menuItteView.Checked = False
                ItteModosi.gintItteView = 2
            Else
                menuItteViewAll.Checked = False
                menuItteView.Checked = False
                ItteModosi.gintItteView = 0
            End If
            Call SaveSetting("belneDexT", "OPTION", "ITTEVIEW", ItteModosi.gintItteView & "")
            Call sfrmPaintALL()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Setting gintDAME to 1 first makes the step handlers above exit immediately. frmAutoReport is
    ''' hidden before subUNLoadAll, and frmsinki is opened only if the main window is the last
    ''' visible form.
    ''' </summary>
    Public Sub menuJName_Click(eventSender As Object, eventArgs As EventArgs) Handles menuJName.Click
        Try
            gintDAME = 1
            frmAutoReport.Instance.Hide()
            Call subUNLoadAll()
            ' subUNLoadAll closes every other visible form. Only this window may still be visible
            ' (the hidden info window stays open, and counts among the open forms under Mono), and
            ' only then is the next screen opened.
            If System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Visible) = 1 Then
                ' sinkiMODE is set before Show, so frmsinki can read it when it loads.
                sinkiMODE = 1
                frmsinki.Instance.Show()
                frmsinki.Instance.BringToFront()
                frmsinki.Instance.WindowState = FormWindowState.Normal
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as menuJName_Click, but it opens frmJName and leaves sinkiMODE unchanged.
    ''' </summary>
    Public Sub menuJName2_Click(eventSender As Object, eventArgs As EventArgs) Handles menuJName2.Click

        Try
            gintDAME = 1
            frmAutoReport.Instance.Hide()
            Call subUNLoadAll()
            If System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Visible) = 1 Then
                frmJName.Instance.Show()
                frmJName.Instance.BringToFront()
                frmJName.Instance.WindowState = FormWindowState.Normal
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns with a message when neither kind of lesson exists, and does nothing unless the user
    ''' answers Yes. The array entries themselves are not erased; zeroing gintJyugyo and gintSJyugyo
    ''' takes them out of the 1..count ranges that the loops in this class walk.
    ''' </summary>
    Public Sub menuJugyoDel_Click(eventSender As Object, eventArgs As EventArgs) Handles menuJugyoDel.Click

        If gintJyugyo = 0 And gintSJyugyo = 0 Then
            MsgBox("登録されている授業や選択合同展開ＴＴ授業がありません", MsgBoxStyle.Information, "授業未登録")
            Exit Sub
        End If
        If MsgBoxResult.No = MsgBox("登録されている授業や選択合同展開ＴＴ授業をすべて削除しますか？", MsgBoxStyle.YesNo, "全授業の削除確認") Then
            Exit Sub
        End If
        ' The counters are incremented and sItteJ/sItteS are called with 0 before gintJyugyo and
        ' gintSJyugyo change, so those calls run while the old counts are still in place.
        ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
        ItteModosi.ItteCount = ItteModosi.ItteCount + 1
        gintUpdateFlg = 1
        Call ItteModosi.sItteJ(0)
        Call ItteModosi.sItteS(0)
        gintJyugyo = 0
        gintSJyugyo = 0
        ' Recomputes the dependent data and then repaints every window, so no window keeps showing
        ' the deleted lessons.
        Call sJSSETALL(True)
        Call sfrmPaintALL()
    End Sub
    Public Sub menuJugyoDel2_Click(eventSender As Object, eventArgs As EventArgs) Handles menuJugyoDel2.Click

        If gintJyugyo = 0 And gintSJyugyo = 0 Then
            MsgBox("登録されている授業や選択合同展開ＴＴ授業がありません", MsgBoxStyle.Information, "授業未登録")
            Exit Sub
        End If
        ' The main window is disabled, then frmJSNenDSEL is shown modally with Me as its owner.
        Me.Enabled = False
        frmJSNenDSEL.Instance.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Same entry check as menuJugyoDel2_Click, but it opens frmJDHDel modally.
    ''' </summary>
    Public Sub menuJugyoDel3_Click(eventSender As Object, eventArgs As EventArgs) Handles menuJugyoDel3.Click

        If gintJyugyo = 0 And gintSJyugyo = 0 Then
            MsgBox("登録されている授業や選択合同展開ＴＴ授業がありません", MsgBoxStyle.Information, "授業未登録")
            Exit Sub
        End If
        Me.Enabled = False
        frmJDHDel.Instance.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Deletes only the regular lessons. Sentaku and gintSJyugyo are untouched, and only sItteJ is
    ''' called.
    ''' </summary>
    Public Sub menuJugyoDelJ_Click(eventSender As Object, eventArgs As EventArgs) Handles menuJugyoDelJ.Click

        If gintJyugyo = 0 Then
            MsgBox("登録されている授業がありません", MsgBoxStyle.Information, "授業未登録")
            Exit Sub
        End If
        If MsgBoxResult.No = MsgBox("選択合同展開ＴＴ授業以外の授業をすべて削除しますか？", MsgBoxStyle.YesNo, "授業の削除確認") Then
            Exit Sub
        End If
        ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
        ItteModosi.ItteCount = ItteModosi.ItteCount + 1
        gintUpdateFlg = 1
        Call ItteModosi.sItteJ(0)
        gintJyugyo = 0
        Call sJSSETALL(True)
        Call sfrmPaintALL()
    End Sub

    ''' <summary>
    ''' Removes every slot whose intDnum is 0 from both arrays and keeps the slots with a nonzero
    ''' intDnum. A lesson left with no slots is removed and the later lessons move up. gintNOKORI is
    ''' read right after sCountKOMA to decide whether there is anything to delete.
    ''' </summary>
    Public Sub menuJugyoDelNokori_Click(eventSender As Object, eventArgs As EventArgs) Handles menuJugyoDelNokori.Click

        Dim i, j, k, m, n As Integer
        Dim intBKNUM As Integer
        Dim intCount As Integer

        Call sCountKOMA()
        If gintNOKORI = 0 Then
            MsgBox("削除するべき残り駒がありません", MsgBoxStyle.Information, "残り駒無し")
            Exit Sub
        End If
        If MsgBoxResult.No = MsgBox("残り駒を全て削除して良いですか？", MsgBoxStyle.YesNo, "残り駒の全削除確認") Then
            Exit Sub
        End If
        ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
        ItteModosi.ItteCount = ItteModosi.ItteCount + 1
        Call ItteModosi.sItteJ(0)
        Call ItteModosi.sItteS(0)
        intBKNUM = gintNOKORI   '残り駒の数を保存

        intCount = 0

        '残り駒の情報を削除し、授業の情報を繰り上げる
        For j = gintJyugyo To 1 Step -1
            ' k counts the slots of lesson j that are kept, meaning those whose intDnum is
            ' nonzero.
            k = 0
            ' Walking i downward means every slot after i has already been compacted when slot i
            ' is removed.
            For i = JUGYO(j).numMAX To 1 Step -1   '残りコマが０の情報があれば詰める
                'numMAX数以降はセットされていない情報と思われる。
                If JUGYO(j).intDnum(i) = 0 Then
                    If i < JUGYO(j).numMAX Then
                        ' Later slots move one place forward, and their intJnum and intKnum drop
                        ' by 1 as they move. Example: with numMAX = 4 and slot 2 unplaced, slots 3
                        ' and 4 become 2 and 3, and slot 4 is zeroed.
                        For n = i To (JUGYO(j).numMAX - 1)   '後ろの情報を前に詰める
                            JUGYO(j).intDnum(n) = JUGYO(j).intDnum(n + 1)
                            JUGYO(j).intHnum(n) = JUGYO(j).intHnum(n + 1)
                            JUGYO(j).intHOPT(n) = JUGYO(j).intHOPT(n + 1)
                            JUGYO(j).intJnum(n) = JUGYO(j).intJnum(n + 1) - 1
                            JUGYO(j).intKnum(n) = JUGYO(j).intKnum(n + 1) - 1
                        Next
                        ' After the For loop ends, n equals numMAX, so this zeroes the freed last
                        ' slot.
                        JUGYO(j).intDnum(n) = 0
                        JUGYO(j).intHnum(n) = 0
                        JUGYO(j).intHOPT(n) = 0
                        JUGYO(j).intJnum(n) = 0
                        JUGYO(j).intKnum(n) = 0
                    Else
                        ' A removed last slot has nothing behind it to shift, so it is simply
                        ' zeroed.
                        JUGYO(j).intDnum(i) = 0
                        JUGYO(j).intHnum(i) = 0
                        JUGYO(j).intHOPT(i) = 0
                        JUGYO(j).intJnum(i) = 0
                        JUGYO(j).intKnum(i) = 0
                    End If
                Else
                    k = k + 1
                End If
            Next
            ' A lesson with kept slots gets numMAX = k and is counted. Otherwise each lesson after
            ' j is copied one index down with Clones. Example: with gintJyugyo = 3 and lesson 2
            ' empty, JUGYO(2) becomes a clone of JUGYO(3), and the final count is 2.
            If k > 0 Then
                JUGYO(j).numMAX = k
                intCount = intCount + 1
            Else
                If j < gintJyugyo Then
                    For n = (j + 1) To gintJyugyo
                        JUGYO(n - 1) = JUGYO(n).Clones()
                    Next
                End If
            End If
        Next
        ' The new count is the number of lessons that kept at least one slot; copies left beyond
        ' it fall outside the range.
        gintJyugyo = intCount

        intCount = 0
        ' Repeats the same compaction for Sentaku, with the extra step of keeping every CRLT row's
        ' jFlg characters aligned with the slots.
        For j = gintSJyugyo To 1 Step -1
            k = 0
            ' Only selective lessons with at least one CRLT row are compacted here; one without
            ' rows has no remaining slots and is kept as it is. Each kept one is counted into the
            ' new gintSJyugyo.
            If Sentaku(j).intCRLTMAX > 0 Then
                For i = Sentaku(j).numMAX To 1 Step -1   '残りコマが０の情報があれば詰める
                    'numMAX数以降はセットされていない情報と思われる。
                    If Sentaku(j).intDnum(i) = 0 Then
                        If i < Sentaku(j).numMAX Then
                            For n = i To (Sentaku(j).numMAX - 1)   '後ろの情報を前に詰める
                                Sentaku(j).intDnum(n) = Sentaku(j).intDnum(n + 1)
                                Sentaku(j).intHnum(n) = Sentaku(j).intHnum(n + 1)
                                Sentaku(j).intJnum(n) = Sentaku(j).intJnum(n + 1) - 1
                                Sentaku(j).intKnum(n) = Sentaku(j).intKnum(n + 1) - 1
                                Sentaku(j).intHOPT(n) = Sentaku(j).intHOPT(n + 1)
                                ' Each jFlg string holds one character per slot, so the Mid
                                ' statement moves character n+1 to position n in every row, in
                                ' step with the slot shift.
                                For m = 1 To Sentaku(j).intCRLTMAX
                                    Mid(Sentaku(j).CRLT(m).jFlg, n, 1) = Mid(Sentaku(j).CRLT(m).jFlg, n + 1, 1)
                                Next
                            Next
                            Sentaku(j).intDnum(n) = 0
                            Sentaku(j).intHnum(n) = 0
                            Sentaku(j).intJnum(n) = 0
                            Sentaku(j).intKnum(n) = 0
                            Sentaku(j).intHOPT(n) = 0
                            For m = 1 To Sentaku(j).intCRLTMAX
                                ' The freed last column of each row is filled with a full-width
                                ' space.
                                Mid(Sentaku(j).CRLT(m).jFlg, n, 1) = "　"   '全角空白
                            Next
                        Else
                            Sentaku(j).intDnum(i) = 0
                            Sentaku(j).intHnum(i) = 0
                            Sentaku(j).intJnum(i) = 0
                            Sentaku(j).intKnum(i) = 0
                            Sentaku(j).intHOPT(i) = 0
                            For m = 1 To Sentaku(j).intCRLTMAX
                                Mid(Sentaku(j).CRLT(m).jFlg, i, 1) = "　"   '全角空白
                            Next
                        End If
                    Else
                        k = k + 1
                    End If
                Next
                If k > 0 Then
                    Sentaku(j).numMAX = k
                    intCount = intCount + 1
                Else
                    If j < gintSJyugyo Then
                        For n = (j + 1) To gintSJyugyo
                            Sentaku(n - 1) = Sentaku(n).Clones()
                        Next
                    End If
                End If
            Else
                ' Entries with no CRLT rows are kept as they are and counted.
                intCount = intCount + 1
            End If
        Next
        gintSJyugyo = intCount
        Call sJSSETALL(True)
        Call sfrmPaintALL()
    End Sub

    ''' <summary>
    ''' Deletes only the selective lessons, calling sItteS alone; regular lessons are untouched.
    ''' </summary>
    Public Sub menuJugyoDelS_Click(eventSender As Object, eventArgs As EventArgs) Handles menuJugyoDelS.Click


        If gintSJyugyo = 0 Then
            MsgBox("登録されている選択合同展開ＴＴ授業がありません", MsgBoxStyle.Information, "選択合同展開ＴＴ授業未登録")
            Exit Sub
        End If
        If MsgBoxResult.No = MsgBox("登録されている選択合同展開ＴＴ授業をすべて削除しますか？", MsgBoxStyle.YesNo, "全選択合同展開ＴＴ授業の削除確認") Then
            Exit Sub
        End If
        ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
        ItteModosi.ItteCount = ItteModosi.ItteCount + 1
        gintUpdateFlg = 1
        Call ItteModosi.sItteS(0)
        gintSJyugyo = 0
        Call sJSSETALL(True)
        Call sfrmPaintALL()
    End Sub


    ''' <summary>
    ''' Set on entry to menuJugyoJisuJ_Click and cleared on its normal exits.
    ''' </summary>
    Dim JugyoJisuJBusy As Boolean
    Public Sub menuJugyoJisuJ_Click(eventSender As Object, eventArgs As EventArgs) Handles menuJugyoJisuJ.Click

        ' JugyoJisuJBusy blocks re-entry while the dialog is open. It has to be reset to False on every exit
        ' path.
        If JugyoJisuJBusy = True Then
            Exit Sub
        End If
        JugyoJisuJBusy = True
        If gintJyugyo = 0 Then
            MsgBox("登録されている授業がありません", MsgBoxStyle.Information, "授業未登録")
            JugyoJisuJBusy = False
            Exit Sub
        End If
        ' When gintJTANI is 0, it defaults to 3 and gstrSJNAME is cleared before the dialog opens.
        If gintJTANI = 0 Then
            gstrSJNAME = ""
            gintJTANI = 3
        End If
        ' Both values are reset before frmJTLessonSEL opens, so the dialog always starts from the
        ' same state.
        gintJNameJJ = 0
        gintJNameSFlg = 0
        Call frmJTLessonSEL.Instance.ShowDialog(Me)   '単位の変更
        ' Runs after the modal dialog closes, so any changes made in it are recomputed and
        ' repainted before the busy flag is cleared.
        Call sJSSETALL(True)
        Call sfrmPaintALL()
        JugyoJisuJBusy = False
    End Sub
    Public Sub menuJugyoJisuS_Click(eventSender As Object, eventArgs As EventArgs) Handles menuJugyoJisuS.Click

        ' Unlike the regular-lesson handler, this one has no busy flag guard.
        If gintSJyugyo = 0 Then
            MsgBox("登録されている選択・合同・展開・ＴＴ授業がありません", MsgBoxStyle.Information, "選択授業未登録")
            Exit Sub
        End If
        frmSTChoice.Instance.ShowDialog(Me)   '単位の変更
        Call sJSSETALL(True)
        Call sfrmPaintALL()
    End Sub


    Public Sub menuJugyoTTDel_Click(eventSender As Object, eventArgs As EventArgs) Handles menuJugyoTTDel.Click

        Dim i, j, m As Integer
        ' Confirmation uses OK/Cancel, and there is no check that any lessons exist; with both
        ' counts at 0, both loops are skipped.
        If MsgBoxResult.Cancel = MsgBox("登録されている全授業の先生欄を未設定に戻しますか？" & vbCr & vbCr & "配置済みの授業はすべて残り駒になります", MsgBoxStyle.OkCancel, "削除の確認") Then
            Exit Sub
        End If
        ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
        ItteModosi.ItteCount = ItteModosi.ItteCount + 1
        gintUpdateFlg = 1
        Call ItteModosi.sItteJ(0)
        Call ItteModosi.sItteS(0)
        If gintJyugyo > 0 Then
            For j = 1 To gintJyugyo
                If JUGYO(j).numMAX > 0 Then
                    For i = 1 To JUGYO(j).numMAX
                        ' Setting intDnum and intHnum to 0 turns every placed slot back into an
                        ' unplaced one. The intHOPT values 20–23 go back to 10–13.
                        JUGYO(j).intDnum(i) = 0
                        JUGYO(j).intHnum(i) = 0
                        Select Case JUGYO(j).intHOPT(i)
                            Case 23
                                JUGYO(j).intHOPT(i) = 13
                            Case 22
                                JUGYO(j).intHOPT(i) = 12
                            Case 21
                                JUGYO(j).intHOPT(i) = 11
                            Case 20
                                JUGYO(j).intHOPT(i) = 10
                        End Select
                    Next
                End If

                ' Runs for every regular lesson, including those with numMAX = 0, and clears only
                ' the CRLT(0) entry.
                JUGYO(j).CRLT(0).intT = 0
            Next
        End If

        If gintSJyugyo > 0 Then
            For j = 1 To gintSJyugyo
                If Sentaku(j).numMAX > 0 Then
                    For i = 1 To Sentaku(j).numMAX
                        Sentaku(j).intDnum(i) = 0
                        Sentaku(j).intHnum(i) = 0
                        Select Case Sentaku(j).intHOPT(i)
                            ' Selective-lesson intHOPT values 40–43 go back to 30–33.
                            Case 43
                                Sentaku(j).intHOPT(i) = 33
                            Case 42
                                Sentaku(j).intHOPT(i) = 32
                            Case 41
                                Sentaku(j).intHOPT(i) = 31
                            Case 40
                                Sentaku(j).intHOPT(i) = 30
                        End Select
                        ' The teacher reset sits inside the slot loop, so it repeats once per slot
                        ' and is reached only for entries with numMAX above 0.
                        For m = 1 To Sentaku(j).intCRLTMAX
                            Sentaku(j).CRLT(m).intT = 0
                        Next
                    Next
                End If
            Next
        End If
        Call sJSSETALL(True)
        ' Repaints through sfrmPaintALLnMe with Me, and then re-enables the main window.
        Call sfrmPaintALLnMe(Me)
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Brings the frmJyugyo singleton forward and restores it; any exception is dropped.
    ''' </summary>
    Public Sub menuJyugyo_Click(eventSender As Object, eventArgs As EventArgs) Handles menuJyugyo.Click
        Try
            frmJyugyo.Instance.Show()
            frmJyugyo.Instance.BringToFront()
            frmJyugyo.Instance.WindowState = FormWindowState.Normal
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike menuJName_Click, this does not set gintDAME or hide frmAutoReport before
    ''' subUNLoadAll. frmSetteiWZ is shown modally only if the main window is the last visible form.
    ''' </summary>
    Public Sub menuKantan_Click(eventSender As Object, eventArgs As EventArgs) Handles menuKantan.Click
        Try

            Call subUNLoadAll()
            If System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Visible) = 1 Then
                frmSetteiWZ.Instance.ShowDialog(Me)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same as menuKantan_Click, but it opens frmSetteiWZ1a.
    ''' </summary>
    Public Sub menuKantanE_Click(eventSender As Object, eventArgs As EventArgs) Handles menuKantanE.Click
        Try

            Call subUNLoadAll()
            If System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Visible) = 1 Then
                frmSetteiWZ1a.Instance.ShowDialog(Me)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub menuKantanJ_Click(eventSender As Object, eventArgs As EventArgs) Handles menuKantanJ.Click
        Try
            ' Needs at least one class. KYomuFlg is reset, and all six sItte* categories are
            ' called with 0 before the forms are unloaded.
            If gintClass = 0 Then
                MsgBox("簡単設定でクラスなどを登録してから使用してください", vbInformation, "クラス未登録")
                Exit Sub
            End If
            KYomuFlg = 0
            ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
            ItteModosi.ItteCount = ItteModosi.ItteCount + 1
            Call ItteModosi.sItteC(0)
            Call ItteModosi.sItteL(0)
            Call ItteModosi.sItteT(0)
            Call ItteModosi.sItteR(0)
            Call ItteModosi.sItteJ(0)
            Call ItteModosi.sItteS(0)

            Call subUNLoadAll()
            If System.Windows.Forms.Application.OpenForms.Cast(Of Form)().Count(Function(f) f.Visible) = 1 Then
                ' If any lessons already exist, frmSetteiWZ2a is opened; otherwise frmSetteiWZ2 is
                ' opened.
                If gintJyugyo > 0 Or gintSJyugyo > 0 Then
                    frmSetteiWZ2a.Instance.ShowDialog(Me)
                Else
                    frmSetteiWZ2.Instance.ShowDialog(Me)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the other wizard items, this one opens frmSetteiWZ1b without checking how many forms
    ''' are still visible.
    ''' </summary>
    Public Sub menuKantanJK_Click(eventSender As Object, eventArgs As EventArgs) Handles menuKantanJK.Click
        Try

            Call subUNLoadAll()
            frmSetteiWZ1b.Instance.ShowDialog(Me)
        Catch ex As Exception
        End Try
    End Sub


End Class

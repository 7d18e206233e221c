' Handles the buttons, timer and keys of a form that shows timetable proposals held in TeNA, where
' each proposal is a chain of rows whose intLeveL rises one step at a time. Command3 and Command4
' cycle selNO through the chains. Command5 saves the current selection into one of three slots,
' and Command6 restores a slot and rebuilds selANN, selAnnE, TeSU and selMAX. Command2 depends on
' those values being set first: it applies the chosen chain, or the TeOSI list when selMO is
' nonzero, by taking each entry off its source slot and placing it in its destination slot.
' Command1 and Command2 both re-enable the main menu and repaint before closing.
Partial Public Class frmTEIAN
    Inherits System.Windows.Forms.Form

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        '**** 2019 Srt 閉じるボタン処理追加 ****
        On Error Resume Next
        mdi2020.Instance.MainMenuStrip.Enabled = True
        sJSSETALL(True)
        sfrmPaintALLnMe(Me)
        Me.Close()
        ' After this form closes, the form kept in bringfrontform is raised again, but only when
        ' it is still visible.
        If bringfrontform IsNot Nothing Then
            If bringfrontform.Visible = True Then
                bringfrontform.BringToFront()
            End If
        End If
        '**** 2019 End 閉じるボタン処理追加 ****
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        '持ち時間[intLEN]にしたがって、移動提案ができません。その場合、操作者は現在クリック
        'している提案(クリックした提案は表示画面で赤枠付き白抜きとされます)以外に、
        'クリックした時間を中心に持ち時間数の移動を行った提案も選択する必要がある為です。
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        ' XZ is indexed by level (0 to 50) and holds the row for each step of the chain being
        ' walked, so a chain deeper than 50 levels does not fit.
        Dim XZ(50) As tblTEIAN
        ' All three selection values must be set, so a proposal has to have been clicked or
        ' restored through Command6 first.
        If selDD = 0 Or selHH = 0 Or selANN = 0 Then
            MsgBox("採用ボタンをクリックする前に、時間割枠から提案をクリックして下さい", vbOKOnly, "提案が指示されていません")
            Exit Sub
        End If
        ' This guard uses the class-level busy flag, not the Static flags of Command3 and
        ' Command4. It is cleared only at the end of this handler.
        If busy = True Then Exit Sub
        busy = True
        gintUpdateFlg = 1
        Dim SAKI As Integer
        Dim Kr As Integer
        Dim x8 As Integer
        ' selMO = 0 applies one chain from the TeNA block; any other value applies every TeOSI
        ' entry.
        If selMO = 0 Then
label_selMO_0:
            SAKI = 0
            Kr = 0
            i = 0
            ' A drop or repeat in intLeveL starts a new chain, and i counts the chains passed.
            ' With levels 1,2,3,1,2 and TeSU(selNO,0)=0, the walk stops at row 4 with Kr=3 and
            ' rows 1 to 3 are applied. With TeSU(selNO,0)=1 the walk runs to the end and Kr=2
            ' applies rows 4 and 5.
            For j = selANN To selAnnE
                If TeNA(j).intLeveL > SAKI Then
                    SAKI = TeNA(j).intLeveL
                    XZ(SAKI) = TeNA(j).Clones()
                Else
                    If i = TeSU(selNO, 0) Then
                        Kr = SAKI
                        Exit For
                    End If
                    i += 1
                    SAKI = TeNA(j).intLeveL
                    XZ(SAKI) = TeNA(j).Clones()
                End If
            Next
            ' The block holds fewer chains than selNO asks for, so the walk is repeated with selNO
            ' reset to 0.
            If i < TeSU(selNO, 0) Then
                selNO = 0
                GoTo label_selMO_0
            End If
            ' Kr stays 0 when the target chain is the last one in the block, so the depth reached
            ' at the end is used.
            If Kr = 0 Then Kr = SAKI
            TesuCNT += 1 '手数カウント
            ItteCount += 1
            ' Steps are applied in level order. Each entry is taken out of its source slot
            ' (intSDD/intSHH), its per-unit day and hour are rewritten, and then it is placed in
            ' its destination slot.
            For j = 1 To Kr
                If XZ(j).intSJ = 1 Then 'クラス
                    sItteJ(XZ(j).intNum)
                    If XZ(j).intSDD > 0 And XZ(j).intSHH > 0 Then
                        ' x8 shifts the stored hour by intJnum - intKnum. For example, intSHH=3,
                        ' intJnum=2 and intKnum=2 give x8=3.
                        x8 = CShort(XZ(j).intSHH + XZ(j).intJnum - XZ(j).intKnum) 'ITTE/O12
                        sJOutTujyo(XZ(j).intNum, XZ(j).intJnum, XZ(j).intLEN, XZ(j).intSDD, x8) 'intLEN
                    End If
                    ' Each of the intLEN units gets consecutive hours counted from intDHH. With
                    ' intDHH=3, intKnum=2, intJnum=2 and intLEN=2, unit 2 gets hour 3 and unit 3
                    ' gets hour 4.
                    For k = XZ(j).intJnum To XZ(j).intJnum + XZ(j).intLEN - 1 'intLEN
                        JUGYO(XZ(j).intNum).intDnum(k) = XZ(j).intDDD
                        JUGYO(XZ(j).intNum).intHnum(k) = CShort(XZ(j).intDHH + k - XZ(j).intKnum)
                    Next
                    If XZ(j).intDDD > 0 And XZ(j).intDHH > 0 Then
                        x8 = CShort(XZ(j).intDHH + XZ(j).intJnum - XZ(j).intKnum)
                        sJSetTujyo(XZ(j).intNum, XZ(j).intJnum, XZ(j).intLEN, XZ(j).intDDD, x8, XZ(j).intKnum)
                    End If
                ElseIf XZ(j).intSJ = 2 Then
                    sItteS(XZ(j).intNum)
                    If XZ(j).intSDD > 0 And XZ(j).intSHH > 0 Then
                        x8 = CShort(XZ(j).intSHH + XZ(j).intJnum - XZ(j).intKnum) 'ITTE/2
                        ' For type 2 entries, the hour passed on is the raw intSHH, not the
                        ' shifted x8.
                        sJOutTujyo2(XZ(j).intNum, XZ(j).intJnum, XZ(j).intLEN, XZ(j).intSDD, XZ(j).intSHH) 'intLEN
                    End If
                    For k = XZ(j).intJnum To XZ(j).intJnum + XZ(j).intLEN - 1 'intLEN
                        Sentaku(XZ(j).intNum).intDnum(k) = XZ(j).intDDD
                        Sentaku(XZ(j).intNum).intHnum(k) = CShort(XZ(j).intDHH + k - XZ(j).intKnum)
                    Next
                    If XZ(j).intDDD > 0 And XZ(j).intDHH > 0 Then
                        x8 = CShort(XZ(j).intDHH + XZ(j).intJnum - XZ(j).intKnum)
                        sJSetTujyo2(XZ(j).intNum, XZ(j).intJnum, XZ(j).intLEN, XZ(j).intDDD, XZ(j).intDHH)
                    End If
                End If
            Next
        Else
            TesuCNT += 1 '手数カウント
            ItteCount += 1
            ' TeOSI is processed from the last entry down to the first.
            For j = TeOSIMAX To 1 Step -1
                If TeOSI(j).intSDD > 0 And TeOSI(j).intSHH > 0 Then
                    ' When several placements are offered for this slot (intRSel > 1) and
                    ' gintIdoSel is 1, subRSel runs for the entry and the current slot before the
                    ' entry is moved.
                    If TeOSI(j).intRSel > 1 And gintIdoSel = 1 Then
                        'クラスは、それぞれの時間割枠に複数の提案が行われます
                        subRSel(j, selDD, selHH)
                    End If
                End If
                If TeOSI(j).intSJ = 1 Then 'クラス
                    sItteJ(TeOSI(j).intNum)
                    If TeOSI(j).intSDD > 0 And TeOSI(j).intSHH > 0 Then
                        x8 = CShort(TeOSI(j).intSHH + TeOSI(j).intJnum - TeOSI(j).intKnum) 'ITTE/O12
                        sJOutTujyo(TeOSI(j).intNum, TeOSI(j).intJnum, TeOSI(j).intLEN, TeOSI(j).intSDD, x8) 'intLEN
                    End If
                    If TeOSI(j).intDDD > 0 AndAlso TeOSI(j).intDHH > 0 Then
                        For k = TeOSI(j).intJnum To TeOSI(j).intJnum + TeOSI(j).intLEN - 1 'intLEN
                            JUGYO(TeOSI(j).intNum).intDnum(k) = TeOSI(j).intDDD
                            JUGYO(TeOSI(j).intNum).intHnum(k) = CShort(TeOSI(j).intDHH + k - TeOSI(j).intKnum)
                        Next
                    Else
                        ' If there is no valid destination, every unit is given the raw
                        ' intDDD/intDHH values unshifted, and the placement call below is skipped.
                        For k = TeOSI(j).intJnum To TeOSI(j).intJnum + TeOSI(j).intLEN - 1 'intLEN
                            JUGYO(TeOSI(j).intNum).intDnum(k) = TeOSI(j).intDDD
                            JUGYO(TeOSI(j).intNum).intHnum(k) = TeOSI(j).intDHH
                        Next
                    End If
                    If TeOSI(j).intDDD > 0 And TeOSI(j).intDHH > 0 Then
                        x8 = CShort(TeOSI(j).intDHH + TeOSI(j).intJnum - TeOSI(j).intKnum)
                        sJSetTujyo(TeOSI(j).intNum, TeOSI(j).intJnum, TeOSI(j).intLEN, TeOSI(j).intDDD, x8, TeOSI(j).intKnum)
                    End If
                ElseIf TeOSI(j).intSJ = 2 Then
                    sItteS(TeOSI(j).intNum)
                    If TeOSI(j).intSDD > 0 And TeOSI(j).intSHH > 0 Then
                        x8 = CShort(TeOSI(j).intSHH + TeOSI(j).intJnum - TeOSI(j).intKnum) 'ITTE/2
                        sJOutTujyo2(TeOSI(j).intNum, TeOSI(j).intJnum, TeOSI(j).intLEN, TeOSI(j).intSDD, TeOSI(j).intSHH) 'intLEN
                    End If
                    If TeOSI(j).intDDD > 0 AndAlso TeOSI(j).intDHH > 0 Then
                        For k = TeOSI(j).intJnum To TeOSI(j).intJnum + TeOSI(j).intLEN - 1 'intLEN
                            Sentaku(TeOSI(j).intNum).intDnum(k) = TeOSI(j).intDDD
                            Sentaku(TeOSI(j).intNum).intHnum(k) = CShort(TeOSI(j).intDHH + k - TeOSI(j).intKnum)
                        Next
                    Else
                        For k = TeOSI(j).intJnum To TeOSI(j).intJnum + TeOSI(j).intLEN - 1 'intLEN
                            Sentaku(TeOSI(j).intNum).intDnum(k) = TeOSI(j).intDDD
                            Sentaku(TeOSI(j).intNum).intHnum(k) = TeOSI(j).intDHH
                        Next
                    End If
                    If TeOSI(j).intDDD > 0 And TeOSI(j).intDHH > 0 Then
                        x8 = CShort(TeOSI(j).intDHH + TeOSI(j).intJnum - TeOSI(j).intKnum)
                        sJSetTujyo2(TeOSI(j).intNum, TeOSI(j).intJnum, TeOSI(j).intLEN, TeOSI(j).intDDD, TeOSI(j).intDHH)
                    End If
                End If
            Next
        End If
        ' Both counters have already been incremented once for this adoption. Menus are re-enabled
        ' and every form is repainted before this form closes.
        mdi2020.Instance.MainMenuStrip.Enabled = True
        sJSSETALL(True)
        sfrmPaintALL()
        busy = False
        Me.Close()
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' This Static flag belongs to this handler alone and blocks re-entry while the repaint
        ' calls run.
        Static busy As Boolean = False
        If busy = True Then Exit Sub
        busy = True
        ' This only warns; the selection still advances.
        If selDD = 0 And selHH = 0 Then
            MsgBox("時間割枠内の提案をクリックして提案表示を行って下さい", vbOKOnly, "提案が指示されていません")
        End If
        ' selNO cycles from 0 to selMAX and wraps. With selMAX=2 it goes 0, 1, 2, 0.
        selNO += 1
        If selNO > selMAX Then selNO = 0
        Picture2_Paint(Picture2)
        sTenatblV()
        frmTeianV.Instance.frmTeianV_Paint(frmTeianV.Instance)
        busy = False
    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Static busy As Boolean = False
        If busy = True Then Exit Sub
        busy = True
        If selDD = 0 And selHH = 0 Then
            MsgBox("時間割枠内の提案をクリックして提案表示を行って下さい", vbOKOnly, "提案が指示されていません")
        End If
        selNO -= 1
        ' Stepping back from 0 wraps to selMAX.
        If selNO < 0 Then selNO = selMAX
        Picture2_Paint(Picture2)
        sTenatblV()
        frmTeianV.Instance.frmTeianV_Paint(frmTeianV.Instance)
        busy = False
    End Sub
    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command5_0.Click, _Command5_1.Click, _Command5_2.Click
        ' The button's Tag selects the memory slot, from 0 to 2.
        Dim Index As Integer = eventSender.Tag
        ' A selection is saved only when the slot at selDD/selHH has iNM = 0. Slots with iNM 20 or
        ' 22 hold move proposals and are refused.
        If TenaARI.iNM(selDD, selHH) = 0 And selDD > 0 And selHH > 0 Then
            M1selDD(Index) = selDD
            M1selHH(Index) = selHH
            M1selNO(Index) = selNO
            M1selMO(Index) = selMO
            ' The matching recall button is enabled only after something has been saved.
            Command6(Index).Enabled = True
        ElseIf TenaARI.iNM(selDD, selHH) = 20 Or TenaARI.iNM(selDD, selHH) = 22 Then
            MsgBox("移動提案は記憶できません", MsgBoxStyle.Information, "記憶できません")
        Else
            MsgBox("記憶すべき提案がありません", MsgBoxStyle.Information, "記憶できません")
        End If
    End Sub
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command6_0.Click, _Command6_1.Click, _Command6_2.Click
        Dim Index As Integer = eventSender.Tag
        Dim i As Integer
        Dim j As Integer
        Dim x As Integer
        selDD = M1selDD(Index)
        selHH = M1selHH(Index)
        selANN = 0
        selAnnE = 0
        ' ReDim clears TeSU, so all chain counts and depths are rebuilt from TeNA below.
        ReDim TeSU(TeNAMAX + 1, 1)
        '同一曜日同一時限のブロック開始位置と終わりを求める-------
        For i = 1 To TeNAMAX
            ' The block for the restored slot starts at the level-1 row matching selDD/selHH and
            ' ends just before the next level-1 row. If there is no next level-1 row, it ends at
            ' TeNAMAX.
            If TeNA(i).intLeveL = 1 Then
                If selANN = 0 Then
                    If TeNA(i).intDDD = selDD And TeNA(i).intDHH = selHH Then
                        selANN = i
                    End If
                Else
                    selAnnE = i - 1
                    Exit For
                End If
            End If
        Next i
        If selAnnE = 0 Then selAnnE = TeNAMAX
        '#同一曜日同一時限のブロック開始位置と終わりを求める

        'レベル別の手数を求める
        Dim selTLV As Integer
        Dim selTNO As Integer
        selTLV = 0
        selTNO = 0
        ' TeSU(n,0)=n is set for each chain after the first. With levels 1,2,3,1,2 this gives
        ' selTNO=1, and that becomes selMAX.
        For i = selANN To selAnnE
            If TeNA(i).intLeveL > selTLV Then
                selTLV = TeNA(i).intLeveL
            Else
                selTNO += 1
                TeSU(selTNO, 0) = selTNO
                selTLV = TeNA(i).intLeveL
            End If
        Next i

        'レベル別手数を求める
        selMAX = selTNO
        ' VB fixes the loop bound at entry, so resetting selTNO inside the loop does not change
        ' how many chains are measured.
        For j = 0 To selTNO
            selTLV = 0
            selTNO = 0
            x = 0
            For i = selANN To selAnnE
                If TeNA(i).intLeveL > selTLV Then
                    selTLV = TeNA(i).intLeveL
                Else
                    If x = j Then
                        selTNO = selTLV
                        Exit For
                    End If
                    x += 1
                    selTLV = TeNA(i).intLeveL
                End If
            Next i
            If selTNO = 0 Then selTNO = 1
            ' TeSU(j,1) records the depth of chain j. With levels 1,2,3,1,2, chain 0 stops at row
            ' 4 with depth 3, and chain 1 runs to the end with depth 2.
            TeSU(j, 1) = selTLV
        Next j
        ' The previous and next buttons are useful only when the block has more than one chain.
        If selMAX > 0 Then
            Command3.Enabled = True
            Command4.Enabled = True
        Else
            Command3.Enabled = False
            Command4.Enabled = False
        End If

        ' selMO and selNO are restored only after TeSU and selMAX are rebuilt, and then both
        ' pictures are repainted.
        selMO = M1selMO(Index)
        selNO = M1selNO(Index)
        sSrtTeNA()
        Picture1_Paint(Picture1)
        Picture2_Paint(Picture2)
    End Sub
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command7_2.Click, _Command7_3.Click, _Command7_4.Click, _Command7_5.Click
        Dim Index As Integer = eventSender.Tag
        ' The Tag value (2 to 5) is passed straight to the viewer form's handler.
        frmTeianV.Instance.Comm3Click(Index)
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Each tick raises this form again so other windows do not cover it.
        Me.BringToFront()
    End Sub
    Private Sub frmTEIAN_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim KeyAscii As Integer = Asc(eventArgs.KeyChar)
        ' Escape sets the gintCHUDAN flag, but only while gintDAME is 1.
        If KeyAscii = Keys.Escape And gintDAME = 1 Then gintCHUDAN = 1
        eventArgs.KeyChar = Chr(KeyAscii)
        ' A key code of 0 is marked handled so the control does not process it further.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
        '# End Sub frmTEIAN_KeyPress
    End Sub
    '** End Class frmTEIAN
End Class

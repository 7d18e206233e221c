' Handles the right-click menu commands that insert, cut, copy, paste, delete and open rooms (Room
' with InRoom2020), elective blocks (Sentaku) with their detail rows, and teachers (Teach with
' InTeach2020). Copy and cut store clones in shared fields such as popROOM, popSENTAKU, PopJUGYOS,
' popSENTAKUA and popTeach and set cutRFLG, cutSFLG, cutSAFLG or cutTFLG, so a copy or cut has to
' come before the paste or insert that reads them. The editing handlers first raise TesuCNT and
' ItteCount and set gintUpdateFlg to 1, pass each slot about to be overwritten to sItteR, sItteS
' or sItteT, then change the arrays and repaint through sfrmPaintALL.
Option Strict Off
Option Explicit On
Partial Public Class mdi2020
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inserts a room at popRINDEX: the cut (cutRFLG 1) or copied (2, named (複写), with a number of
    ''' its own) room in popROOM/popInROOM, or else a blank room named 新規.
    ''' </summary>
    Public Sub popRINS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popRINS.Click
        Dim J As Integer
        Try
            ' The counters and gintUpdateFlg change before anything that can fail, so they stay
            ' raised even when a later step throws and the empty Catch swallows the error.
            TesuCNT += 1
            ItteCount += 1
            gintUpdateFlg = 1

            ' sItteR gets the slot one past the current last room, which this insert is about to
            ' fill, before gintRoom grows.
            sItteR(gintRoom + 1)
            gintRoom += 1
            ' The arrays keep a spare slot past gintRoom: with gintRoom going from 4 to 5 they are
            ' resized to upper bound 6, keeping their contents.
            ReDim Preserve Room(gintRoom + 1)
            ReDim Preserve InRoom2020(gintRoom + 1)

            ' Rooms popRINDEX to gintRoom-1 move up one slot, walking downward so no room is
            ' overwritten before it is copied; with gintRoom 5 and popRINDEX 2 the copies are 4→5,
            ' 3→4, 2→3. When popRINDEX equals gintRoom the new slot is already the end and nothing
            ' moves.
            If popRINDEX < gintRoom Then
                For J = gintRoom To popRINDEX + 1 Step -1
                    Call sItteR(J - 1)
                    Room(J) = Room(J - 1).Clones
                    InRoom2020(J) = InRoom2020(J - 1).Clones
                Next J
            End If

            ' Trim strips padding from the name before (複写) is appended, so the suffix follows the
            ' text directly.
            If cutRFLG > 0 Then
                Room(popRINDEX) = popROOM.Clones
                InRoom2020(popRINDEX) = popInROOM.Clones
                If cutRFLG = 2 Then
                    Room(popRINDEX).intNum = gintRoom
                    Room(popRINDEX).strName = Trim(Room(popRINDEX).strName) & "(複写)"
                End If
                ' The flag is cleared here and again after the branch, so the next insert without
                ' a fresh cut or copy creates a blank room.
                cutRFLG = 0
            Else
                Room(popRINDEX) = New tblClass(True)
                Room(popRINDEX).intNum = gintRoom
                Room(popRINDEX).strsCHOOL = gstrGakkoFLG 'ADD H230105
                ' iNM gets a clone of the gintKihon array, not the array itself, so editing this
                ' room's table leaves gintKihon unchanged.
                Room(popRINDEX).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,)) ' H160322
                Room(popRINDEX).intLEN = 1
                Room(popRINDEX).strName = "新規"
                Room(popRINDEX).strName1 = "新規"
                Room(popRINDEX).strName2 = "新規"
                InRoom2020(popRINDEX) = New TblIN2020(True)
            End If

            ' After an insert the menu is reset: cut is enabled and the insert item reads 新規挿入
            ' again.
            popRCUT.Enabled = True
            popRINS.Text = "新規挿入"
            cutRFLG = 0
            ' Renumbering and repainting come last, after every slot holds its final room.
            Call ReNumRoom()
            Call sfrmPaintALL()
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Opens the room at gintRNO, not popRINDEX, by replaying a double-click on its picture in
    ''' frmRoomA.
    ''' </summary>
    Public Sub popROPEN_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popROPEN.Click
        frmRoomA.Instance.Picture1_DoubleClick(frmRoomA.Instance.Picture1(gintRNO), New EventArgs())

    End Sub
    ''' <summary>
    ''' Overwrites the room at popRINDEX with the stored room instead of inserting, so gintRoom does
    ''' not change.
    ''' </summary>
    Public Sub popRPASTE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popRPASTE.Click
        Dim tmpNum As Integer

        TesuCNT += 1
        ItteCount += 1
        gintUpdateFlg = 1
        sItteR(popRINDEX)
        ' The target's number is saved first: any flag other than 1 gives the pasted room this
        ' slot's number and a (複写) name, while a cut room (1) keeps its own.
        tmpNum = Room(popRINDEX).intNum
        Room(popRINDEX) = popROOM.Clones
        If cutRFLG <> 1 Then
            Room(popRINDEX).intNum = tmpNum
            Room(popRINDEX).strName = Trim(Room(popRINDEX).strName) & "(複写)"
            ' On a copy the InRoom2020 part is not pasted; the slot gets a fresh TblIN2020, while
            ' a cut brings popInROOM along.
            InRoom2020(popRINDEX) = New TblIN2020(True)
        Else
            InRoom2020(popRINDEX) = popInROOM.Clones
        End If

        popRCUT.Enabled = True
        popRINS.Text = "新規挿入"
        cutRFLG = 0

        Call ReNumRoom()
        Call sfrmPaintALL()

    End Sub

    Public Sub popSJCINS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSJCINS.Click
        ' Inserts the rows in PopJUGYOS into block popSENNO at MultiJINDEXf, refused when the
        ' block already has 50 or more rows by intCRLTMAX.
        If Sentaku(popSENNO).intCRLTMAX >= 50 Then
            MsgBox("一つの選択合同展開ＴＴ授業に登録できるのは、50明細以下です", MsgBoxStyle.Information, "これ以上挿入できません")
            Exit Sub
        End If
        ' PopJUGYOS is filled by popSJCOPY and popSJCUT here; with nothing stored a message asks
        ' for a row copy and nothing changes.
        If PopJUGYOS Is Nothing OrElse PopJUGYOS.Length = 0 Then
            MsgBox("行のデータが格納されていません。基本授業または選択授業で行のコピー操作を行ってください。")
            Exit Sub
        End If

        TesuCNT += 1
        ItteCount += 1
        gintUpdateFlg = 1

        sItteS(popSENNO)
        ' Rows go in before S_PrepareForAI and the grid insert so both work on the enlarged block.
        Sentaku(popSENNO).InsertRange(MultiJINDEXf, PopJUGYOS)
        Sentaku(popSENNO).S_PrepareForAI()

        frmSJyugyo.Instance.grdSJyu_INS()

        popSJCUT.Enabled = True
        sfrmPaintALL()

    End Sub

    ''' <summary>
    ''' Stores rows MultiJINDEXf to MultiJINDEXt of block popSENNO in PopJUGYOS, and row popSINDEX
    ''' with its name in popSENTAKU and popSJNAME; the block itself is untouched, so no counters
    ''' move.
    ''' </summary>
    Public Sub popSJCOPY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSJCOPY.Click
        popSJPASTE.Enabled = True
        popSJCINS.Enabled = True
        popSENTAKU = Sentaku(popSENNO).CRLT(popSINDEX).Clones
        popSJNAME = Sentaku(popSENNO).JName(popSINDEX)
        popSJCUT.Enabled = True
        cutSFLG = 1
        PopJUGYOS = Sentaku(popSENNO).ConvertToJyugyo(MultiJINDEXf, MultiJINDEXt)
    End Sub
    Public Sub popSJCUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSJCUT.Click
        Dim J As Integer, k As Integer, I As Integer
        TesuCNT += 1  'ADD H180108
        '
        'ADD H170810
        ItteCount += 1
        '
        gintUpdateFlg = 1

        sItteS(popSENNO)

        'ADD START H191022
        '選択授業      （基本授業：合同なし）（選択授業：合同あり）    
        'ttno1     0     閲覧        1           学年AND組
        'ttno2~9   0     非展開      0           なし
        'ttno2~9   1     非展開ＴＴ  1           学年ANDデフォルト組
        'ttno2~9   5     ILCA        1           学年AND仮設組

        If Sentaku(popSENNO).numMAX > 0 Then

            ' Before rows are removed, each of the numMAX entries whose intDnum and intHnum are
            ' both above zero is passed to sOutKakutei2 with mode 2; entries with a zero in either
            ' are skipped.
            For J = 1 To Sentaku(popSENNO).numMAX
                I = Sentaku(popSENNO).intDnum(J)   'add141104
                k = Sentaku(popSENNO).intHnum(J)   'add141104

                If I > 0 And k > 0 Then     'add H191008
                    sOutKakutei2(2, popSENNO, J, 0, I, k)
                End If
            Next J
        End If

        popSJPASTE.Enabled = True
        popSJCINS.Enabled = True
        popSENTAKU = Sentaku(popSENNO).CRLT(popSINDEX).Clones
        popSJNAME = Sentaku(popSENNO).JName(popSINDEX)
        cutSFLG = 1
        ' The rows are converted into PopJUGYOS before RemoveRange, since afterwards they are no
        ' longer in the block.
        PopJUGYOS = Sentaku(popSENNO).ConvertToJyugyo(MultiJINDEXf, MultiJINDEXt)
        Sentaku(popSENNO).RemoveRange(MultiJINDEXf, MultiJINDEXt)
        Sentaku(popSENNO).S_PrepareForAI()
        ' The grid is told of the deletion only after the block itself has changed.
        frmSJyugyo.Instance.grdSJyu_DEL()


        'END H191022 ADD
        Call sfrmPaintALL()

    End Sub
    ''' <summary>
    ''' Same removal as popSJCUT, but the rows are not kept; PopJUGYOS and popSENTAKU still hold
    ''' whatever an earlier copy or cut stored.
    ''' </summary>
    Public Sub popSJDEL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSJDEL.Click
        Dim J As Integer, k As Integer, I As Integer

        TesuCNT += 1  'ADD H180108
        '
        'ADD H170810
        ItteCount += 1
        '
        gintUpdateFlg = 1

        sItteS(popSENNO)


        If Sentaku(popSENNO).numMAX > 0 Then

            For J = 1 To Sentaku(popSENNO).numMAX
                I = Sentaku(popSENNO).intDnum(J)   'add141104
                k = Sentaku(popSENNO).intHnum(J)   'add141104

                If I > 0 And k > 0 Then     'add H191008
                    sOutKakutei2(2, popSENNO, J, 0, I, k)
                End If
            Next J
        End If
        '
        Sentaku(popSENNO).RemoveRange(MultiJINDEXf, MultiJINDEXt)
        Sentaku(popSENNO).S_PrepareForAI()
        frmSJyugyo.Instance.grdSJyu_DEL()

        popSJCUT.Enabled = True
        Call sfrmPaintALL()

    End Sub
    Public Sub popSJEDIT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSJEDIT.Click
        'ADD H180108
        TesuCNT += 1  'ADD H180108
        '
        'ADD H170810
        ItteCount += 1
        '
        gintUpdateFlg = 1
        sItteS(popSENNO)

        ' Row popSINDEX of block popSENNO is handed to frmOTeachSEL through sjCRLT and the indexes
        ' in sjEditFlg, with iSJFlg 1 and iRFlg 0.
        sjCRLT = Sentaku(popSENNO).CRLT(popSINDEX).Clones
        sjEditFlg.iSJFlg = 1
        sjEditFlg.iJJ = popSINDEX
        sjEditFlg.iSS = popSENNO
        sjEditFlg.iRFlg = 0

        ' ShowDialog blocks until the dialog closes, so sfrmPaintALL runs on the state it leaves
        ' behind.
        frmOTeachSEL.Instance.ShowDialog(Me)

        Call sfrmPaintALL()

    End Sub
    Public Sub popSJNINS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSJNINS.Click
        If Sentaku(popSENNO).intCRLTMAX >= 50 Then
            MsgBox("一つの選択合同展開ＴＴ授業に登録できるのは、50明細以下です", MsgBoxStyle.Information, "これ以上挿入できません")
            Exit Sub
        End If

        TesuCNT += 1  'ADD H180108
        '
        'ADD H170810
        ItteCount += 1
        '
        gintUpdateFlg = 1

        sItteS(popSENNO)
        ' Inserts blank rows for the range: New TblAllJYUGYO(t - f) {} declares upper bound t - f,
        ' so f 3 and t 6 gives four elements, matching rows 3 to 6. ConvertAll finishes before
        ' InsertRange runs, so every new row takes its jFlg from the row that was at MultiJINDEXf
        ' before the insert.
        Sentaku(popSENNO).InsertRange(MultiJINDEXf, Array.ConvertAll(New TblAllJYUGYO(MultiJINDEXt - MultiJINDEXf) {},
                                                                      Function(x) New TblAllJYUGYO(Sentaku(popSENNO).CRLT(MultiJINDEXf).jFlg)))

        Sentaku(popSENNO).S_PrepareForAI()

        popSJCUT.Enabled = True
        Call sfrmPaintALL()
    End Sub

    Public Sub popSJPASTE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSJPASTE.Click
        Try
            Dim J As Integer
            ' The grid paste runs first, even when the checks below then exit without changing
            ' Sentaku.
            frmSJyugyo.Instance.grdSJyu_PASTE()

            If PopJUGYOS Is Nothing OrElse PopJUGYOS.Length = 0 Then
                MsgBox("行のデータが格納されていません。基本授業または選択授業で行のコピー操作を行ってください。")
                Exit Sub
            End If

            ' The pasted rows plus popSINDEX-1 (or 0 when popSINDEX is 0) may not exceed 50; 10
            ' rows at popSINDEX 42 gives 10 + 41 = 51 and is refused.
            If PopJUGYOS.Length + (popSINDEX - If(popSINDEX > 0, 1, 0)) > 50 Then
                MsgBox("選択授業は50行までしか登録できません。選択授業の変更を中止します。")
                Exit Sub
            End If

            TesuCNT += 1  'ADD H180108
            '
            'ADD H170810
            ItteCount += 1
            '
            gintUpdateFlg = 1
            sItteS(popSENNO)

            ' When the block has numMAX above zero, each stored row's jFlg is cut or extended to
            ' numMAX characters and then right-padded with spaces to at least 33; with numMAX 5
            ' and a 10-character jFlg, Resize keeps 5 characters and PadRight brings it to 33.
            J = Sentaku(popSENNO).numMAX
            If J > 0 Then
                For Each JC As TblAllJYUGYO In PopJUGYOS
                    Dim LenBak As Integer = JC.CRLT(0).jFlg.Length
                    Array.Resize(JC.CRLT(0).jFlg, J)
                    JC.CRLT(0).jFlg = New String(JC.CRLT(0).jFlg).PadRight(33).ToCharArray
                Next JC
            End If
            Sentaku(popSENNO).ConvertFromJyugyo(PopJUGYOS, popSINDEX)

            Sentaku(popSENNO).S_PrepareForAI()
            popSJCUT.Enabled = True
            Call sfrmPaintALL()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Cell copy and paste in this menu pass straight through to the clipboard handlers with the
    ''' same sender and arguments.
    ''' </summary>
    Private Sub POPSJCelCOPY_Click(sender As Object, e As EventArgs) Handles POPSJCelCOPY.Click
        CopyToClipB_Click(sender, e)
    End Sub

    Private Sub POPSJCelPASTE_Click(sender As Object, e As EventArgs) Handles POPSJCelPASTE.Click
        PasteFromClipB_Click(sender, e)
    End Sub

    Public Sub popSACOPY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSACOPY.Click
        popSAPASTE.Enabled = True
        ' The whole block is cloned and cutSAFLG set to 1 just as a cut does, so popSAINS then
        ' inserts this clone.
        popSENTAKUA = Sentaku(popSAINDEX).Clones

        popSACUT.Enabled = True
        popSAINS.Text = "挿入"
        cutSAFLG = 1
    End Sub

    Public Sub popSACUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSACUT.Click
        Dim J As Integer
        TesuCNT += 1

        '
        'ADD H170810
        ItteCount += 1
        '
        gintUpdateFlg = 1
        popSAPASTE.Enabled = True
        ' The block is cloned before the shift below overwrites its slot.
        popSENTAKUA = Sentaku(popSAINDEX).Clones
        cutSAFLG = 1

        Try

            ' Blocks after popSAINDEX move down one, each target slot passed to sItteS before it
            ' is overwritten; with gintSJyugyo 6 and popSAINDEX 4 the copies are 5→4 and 6→5, then
            ' gintSJyugyo drops to 5. The array is not shrunk, and in both branches the last
            ' picture on frmSentakuA is removed because one block fewer is shown.
            If popSAINDEX < gintSJyugyo Then
                frmSentakuA.Instance.Controls.Remove(frmSentakuA.Instance.Picture1(gintSJyugyo))
                For J = popSAINDEX + 1 To gintSJyugyo
                    sItteS(J - 1)
                    Sentaku(J - 1) = Sentaku(J).Clones
                Next J
                sItteS(gintSJyugyo)
                gintSJyugyo -= 1
            Else
                frmSentakuA.Instance.Controls.Remove(frmSentakuA.Instance.Picture1(gintSJyugyo))
                sItteS(gintSJyugyo)
                gintSJyugyo -= 1
            End If
            popSACUT.Enabled = False
            popSAINS.Text = "挿入"

            ' If gcurPoint now points past the last block, frmSentakuA's _Command3_1 button
            ' handler is run.
            If gcurPoint > gintSJyugyo Then
                frmSentakuA.Instance.Command3_Click(frmSentakuA.Instance._Command3_1, New System.EventArgs())
            End If

            Call ReNumSJyugyo(gintSJyugyo)
            Call sJSSETALL(True)
            Call sfrmPaintALL()
        Catch ex As Exception
        End Try

    End Sub

    Public Sub popSADEL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSADEL.Click
        Dim J As Integer
        TesuCNT += 1

        '
        'ADD H170810
        ItteCount += 1
        '
        gintUpdateFlg = 1
        Try

            ' Same removal as popSACUT without storing a clone; clearing cutSAFLG below makes a
            ' later insert create a blank 新規 block.
            If popSAINDEX < gintSJyugyo Then
                frmSentakuA.Instance.Controls.Remove(frmSentakuA.Instance.Picture1(gintSJyugyo))
                For J = popSAINDEX + 1 To gintSJyugyo
                    sItteS(J - 1)
                    Sentaku(J - 1) = Sentaku(J).Clones
                Next J
                sItteS(gintSJyugyo)
                gintSJyugyo -= 1
            Else
                frmSentakuA.Instance.Controls.Remove(frmSentakuA.Instance.Picture1(gintSJyugyo))
                sItteS(gintSJyugyo)
                gintSJyugyo -= 1
            End If
            popSACUT.Enabled = True
            popSAINS.Text = "新規挿入"
            cutSAFLG = 0
            If gcurPoint > gintSJyugyo Then
                frmSentakuA.Instance.Command3_Click(frmSentakuA.Instance._Command3_1, New System.EventArgs())
            End If
            Call ReNumSJyugyo(gintSJyugyo)
            Call sJSSETALL(True)
            Call sfrmPaintALL()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub popSAINS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSAINS.Click
        Dim J As Integer
        Try
            TesuCNT += 1

            '
            'ADD H170810
            ItteCount += 1


            gintUpdateFlg = 1
            ' gintSJyugyo grows by one and the array to gintSJyugyo + 1, keeping a spare slot as
            ' with rooms; the shift below also walks downward.
            sItteS(gintSJyugyo + 1)
            gintSJyugyo = gintSJyugyo + 1
            ReDim Preserve Sentaku(gintSJyugyo + 1)
            If popSAINDEX < gintSJyugyo Then
                For J = gintSJyugyo To popSAINDEX + 1 Step -1
                    Call sItteS(J - 1)
                    Sentaku(J) = Sentaku(J - 1).Clones
                Next J
            End If

            ' Flag 1, set by either copy or cut, inserts the stored block unchanged; otherwise a
            ' blank block numbered gintSJyugyo is created.
            If cutSAFLG = 1 Then
                Sentaku(popSAINDEX) = popSENTAKUA.Clones
            Else
                Sentaku(popSAINDEX) = New TblAllJYUGYO(True)
                Sentaku(popSAINDEX).intNum = gintSJyugyo
                Sentaku(popSAINDEX).strName = "新規"
                Sentaku(popSAINDEX).strName1 = "新規"
                Sentaku(popSAINDEX).strName2 = "新規"
            End If

            popSACUT.Enabled = True
            popSAINS.Text = "新規挿入"
            cutSAFLG = 0

            Call ReNumSJyugyo(gintSJyugyo)
            Call sJSSETALL(True)
            Call sfrmPaintALL()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub popSAOPEN_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSAOPEN.Click
        frmSJyugyo.Instance.Show()
        frmSJyugyo.Instance.BringToFront()
        '190529
        frmSJyugyo.Instance.ComboS.SelectedIndex = popSAINDEX
    End Sub


    Public Sub popSAPASTE_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popSAPASTE.Click
        Dim tmpNum As Integer
        TesuCNT += 1

        '
        'ADD H170810
        ItteCount += 1
        '
        gintUpdateFlg = 1
        sItteS(popSAINDEX)
        ' Overwrites block popSAINDEX. The slot's old intNum is restored only when cutSAFLG is 0;
        ' since copy and cut both set it to 1, the stored block's own number is kept after either.
        tmpNum = Sentaku(popSAINDEX).intNum
        Sentaku(popSAINDEX) = popSENTAKUA.Clones
        If cutSAFLG = 0 Then Sentaku(popSAINDEX).intNum = tmpNum

        popSACUT.Enabled = True
        popSAINS.Text = "新規挿入"
        cutSAFLG = 0
        Call ReNumSJyugyo(gintSJyugyo)
        Call sJSSETALL(True)
        Call sfrmPaintALL()
    End Sub

    Public Sub popTCOPY_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popTCOPY.Click
        popTPASTE.Enabled = True
        ' Both parts of teacher popTINDEX are cloned, so a later paste or insert can restore Teach
        ' and InTeach2020 together.
        popTeach = Teach(popTINDEX).Clones
        popInTeach = InTeach2020(popTINDEX).Clones

        popTCUT.Enabled = True
        popTINS.Text = "挿入"
        cutTFLG = 2 ' a copy (1 is a cut)
    End Sub

    Public Sub popTCUT_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popTCUT.Click
        Dim J As Integer
        TesuCNT += 1  'ADD H180108
        '
        'ADD H170810
        ItteCount += 1
        '
        gintUpdateFlg = 1
        'ADD START H170810
        popTPASTE.Enabled = True
        ' The teacher is stored before the shift below overwrites its slot.
        popTeach = Teach(popTINDEX).Clones
        popInTeach = InTeach2020(popTINDEX).Clones

        cutTFLG = 1
        'END  F170810
        '

        Try

            ' Teachers after popTINDEX move down one slot in Teach and InTeach2020 alike;
            ' gintTeach then drops by one and the spare slot stays in the array.
            If popTINDEX < gintTeach Then
                For J = popTINDEX + 1 To gintTeach
                    sItteT(J - 1)
                    Teach(J - 1) = Teach(J).Clones
                    InTeach2020(J - 1) = InTeach2020(J).Clones

                    '
                    InTeach2020(J - 1) = InTeach2020(J).Clones
                Next J
                sItteT(gintTeach)
                gintTeach -= 1
            Else
                sItteT(gintTeach)
                gintTeach -= 1
            End If
            popTCUT.Enabled = False
            popTINS.Text = "挿入"
            If gcurPoint > gintTeach Then        'gcursor センター 地のゼロから
                frmTeachA.Instance.Command3_Click(frmTeachA.Instance._Command3_1, New System.EventArgs())
            End If
            ' F is typed Object, so Form_DblClick on the frmTeachS child is reached by late
            ' binding, which Option Strict Off allows.
            For Each F As Object In MdiChildren
                If "frmTeachS" = F.Name Then
                    F.Form_DblClick()
                End If
            Next
            Call sfrmPaintALL()
            Call UpdateTJAJS()
        Catch ex As Exception
        End Try
    End Sub
    Public Sub popTDEL_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles popTDEL.Click
        Dim J As Integer
        TesuCNT += 1  'ADD H180108
        '
        'ADD H170810
        ItteCount += 1
        '
        gintUpdateFlg = 1
        'ADD START H170810
        Try

            ' Same shift as popTCUT without storing the teacher; afterwards cutTFLG is 0, so the
            ' insert item reads 新規挿入 again.
            If popTINDEX < gintTeach Then
                For J = popTINDEX + 1 To gintTeach
                    sItteT(J - 1)
                    Teach(J - 1) = Teach(J).Clones
                    InTeach2020(J - 1) = InTeach2020(J).Clones

                    '
                    InTeach2020(J - 1) = InTeach2020(J).Clones
                Next J
                sItteT(gintTeach)
                gintTeach -= 1
            Else
                sItteT(gintTeach)
                gintTeach -= 1
            End If
            popTCUT.Enabled = True
            popTINS.Text = "新規挿入"
            cutTFLG = 0
            If gcurPoint > gintTeach Then        'gcursor センター 地のゼロから
                frmTeachA.Instance.Command3_Click(frmTeachA.Instance._Command3_1, New System.EventArgs())
            End If
            ' Renumbering and sJSSETALL run after the shift and the gcurPoint check, before the
            ' forms are repainted.
            Call ReNumTeach()
            Call sJSSETALL(True)
            Call sfrmPaintALL()
            Call UpdateTJAJS()
        Catch ex As Exception
        End Try
    End Sub


End Class

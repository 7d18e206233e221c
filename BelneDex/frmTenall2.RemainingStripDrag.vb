' Makes the strip of NOKORI lesson entries drawn in Pic3 into a drag source. A mouse press works
' out which strip cell was hit from its X position and copies that entry into TeDDS, with
' snapshots kept in TeMigi and TeBlue. The press also draws a cursor-sized icon showing the
' teacher, subject and class names, and a right press also passes the entry to the TEACH frame. A
' later move with only the left button held, once the pointer is past a 10-pixel threshold,
' switches to the drag cursor and highlights the matching rows of Pic1; any other move shows a
' tooltip for the entry under the pointer. The press must come first, because the move handler
' only starts a drag while TeDDS holds a class and lesson set by the press.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D

Partial Public Class frmTenall2
    Inherits System.Windows.Forms.Form
    '　クラスモジュール用変数宣言
    '----TEACH部　ｽｸﾛｰﾙ対応
    '----マウスポインター移動検知誤動作防止用
    Dim AnnNo As Integer : Dim AnnNo2 As Integer

    Private Sub Pic3_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic3.MouseDown
        ' MouseButtons values divided by &H100000 give the button codes used below: Left gives 1,
        ' Right gives 2, Middle gives 4, and Left plus Right gives 3.
        Dim Button As Integer = eventArgs.Button \ &H100000
        ' CInt(True) is -1, so the absolute value turns the Shift test into 1 when Shift is held
        ' and 0 otherwise.
        Dim Shift As Integer = Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        ' Set while the handler is running, and cleared on each normal exit path. A press that
        ' arrives while it is still set is routed to Pic3_DoubleClick instead of being handled
        ' here.
        Static DBcLK As Boolean = False

        Dim Nokpic3 As Integer
        Dim SndIcnNo As Integer '　送信データの授業IC番号
        Dim FntSaveName As Font
        Dim ColorSave As Color
        Dim SendIcnNo As Integer

        If DBcLK = True Then
            Pic3_DoubleClick(eventSender, eventArgs)
            DBcLK = False
            Exit Sub
        End If
        DBcLK = True

        ' A middle press, or a press while IsRestrictedWindow is set, only re-runs the form's
        ' activation handling and starts no selection.
        If eventArgs.Button = MouseButtons.Middle OrElse IsRestrictedWindow Then
            Call OnActivated(New System.EventArgs())
            DBcLK = False
            Exit Sub
        End If

        Call sTeTCRTClear(TeDDS)
        Call sTeTCRTClear(TeDDD)

        '----画面にTENA表示前の状態
        TeDDS.sSJ = 0 : TeMigi = TenaDDSClones(TeDDS)
        ' From here on, a runtime error such as an out-of-range array index moves on to the next
        ' statement, so the flag resets further down are still reached.
        On Error Resume Next
        '----マウスポインター座標から現在の表示行数を計算
        curOptLesxN = Int(X / (Pic3.Width / iNokoriDisp))
        ' MouseMove compares the pointer with this press point to decide when a drag has started.
        curNokMX = X : curNokMY = Y
        If curOptLesxN < 0 Then curOptLesxN = 0
        TeDDS.sDD = 0 : TeDDS.sHH = 0
        TeDDS.Shift = Shift

        '----授業データが無ければ何もしない
        If Nstart + curOptLesxN > NOKORI(0).intNum Then
            TeDDS.sCC = 0 : TeDDS.sTT = 0 : TeDDS.sLL = 0 : TeDDS.sRR = 0
            TeDDS.sTC = 0
            TeMigi = TenaDDSClones(TeDDS)
            DBcLK = False
            Exit Sub
        End If

        Nokpic3 = Nstart + curOptLesxN
        TeDDS.sTC = 9
        TeDDS.sTT = NOKORI(Nokpic3).intT
        TeDDS.sCC = NOKORI(Nokpic3).intC
        ' The lower bound for the teacher is -CShort(gintUsers = 1), which is 1 when gintUsers is
        ' 1 and 0 otherwise. An entry whose class or teacher is out of range is treated like an
        ' empty cell.
        If TeDDS.sCC < 1 OrElse TeDDS.sCC > gintClass OrElse TeDDS.sTT < -CShort(gintUsers = 1) OrElse TeDDS.sTT > gintTeach Then
            TeDDS.sCC = 0 : TeDDS.sTT = 0 : TeDDS.sLL = 0 : TeDDS.sRR = 0
            TeDDS.sTC = 0
            TeMigi = TenaDDSClones(TeDDS)
            DBcLK = False
            Exit Sub
        End If

        TeDDS.sJJ = NOKORI(Nokpic3).intNum
        TeDDS.sjNUM = NOKORI(Nokpic3).intJnum
        TeDDS.sKnum = NOKORI(Nokpic3).intKnum

        TeDDS.sCC = NOKORI(Nokpic3).intC
        TeDDS.sRR = NOKORI(Nokpic3).intR
        TeDDS.sLL = NOKORI(Nokpic3).intL
        TeDDS.sTT = NOKORI(Nokpic3).intT
        ' Ktype 0 gives sSJ 1 and any other Ktype gives 2. MouseMove treats sSJ 2 as an entry
        ' whose related rows are found through Sentaku(sJJ).
        TeDDS.sSJ = NOKORI(Nokpic3).Ktype + 1

        '---連結授業に関する処理
        TeDDS.sLEN = NOKORI(Nokpic3).intLEN
        '----マルコメデータ　カウンター減算
        If TeDDS.sLEN > 1 And TeDDS.sjNUM <> TeDDS.sKnum Then
            TeDDS.sHH = TeDDS.sHH + TeDDS.sjNUM - TeDDS.sKnum
            If TeDDS.sHH < 0 Then TeDDS.sHH = 0
            TeDDS.sKnum = TeDDS.sjNUM
        End If

        TeMigi = TenaDDSClones(TeDDS)
        ' On a right press the TEACH frame selection is switched to this entry. gintSIKO is forced
        ' to 1 only for the STeianGONext call and then restored.
        If Button = 2 Then
            TeachTeNaMode = 2
            TEACHTeNA.intSJ = TeDDS.sSJ : TEACHTeNA.intNum = TeDDS.sJJ
            TEACHTeNA.intJnum = TeDDS.sjNUM : TEACHTeNA.intKnum = TeDDS.sKnum
            TEACHTeNA.intLEN = TeDDS.sLEN

            TEACHTeNA.intSDD = TeDDS.sDD : TEACHTeNA.intSHH = TeDDS.sHH
            TEACHTeNA.intDDD = 0 : TEACHTeNA.intDHH = 0

            Dim GinsIKO_CS As Integer
            GinsIKO_CS = gintSIKO
            gintSIKO = 1
            Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
            gintSIKO = GinsIKO_CS
        End If
        '----基ｸﾗｽ表示TENA生成
        TeBlue = TenaDDSClones(TeDDS)
        '----ドラッグ対象の原板作成
        ' The system's cursor size: a Cursor's own Size is 0 x 0 under Mono.
        DispIcn = New Bitmap(SystemInformation.CursorSize.Width, SystemInformation.CursorSize.Height)
        GRPICN = Graphics.FromImage(DispIcn)
        GRPICN.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        FntSaveName = CType(Pic3.Font.Clone, Font)
        ColorSave = Pic3.ForeColor

        SendIcnNo = Nstart + curOptLesxN
        SndIcnNo = 0
        ' The icon number is 10 for Ktype 0 and 30 otherwise, plus 2 when intLEN is above 1, so it
        ' is one of 10, 12, 30 or 32. It also picks the ClsO background drawn below.
        If NOKORI(SendIcnNo).Ktype = 0 Then
            SndIcnNo = 10 : iSJ = 1 : iJJ = NOKORI(SendIcnNo).intNum : iSS = 0
        Else
            SndIcnNo = 30 : iSJ = 2 : iJJ = 0 : iSS = NOKORI(SendIcnNo).intNum
        End If
        If NOKORI(SendIcnNo).intLEN > 1 Then SndIcnNo = SndIcnNo + 2

        Call GnumSort(SndIcnNo)

        '----ドラッグ表示用ファイル
        If SendIcnNo <= NOKORI(0).intNum And TeBlue.sJJ <> 0 And TeBlue.sJJ = NOKORI(SendIcnNo).intNum And TeBlue.sjNUM = NOKORI(SendIcnNo).intJnum Then
            If NOKORI(SendIcnNo).Ktype = 0 Then
                SndIcnNo = 10 : iSJ = 1 : iJJ = NOKORI(SendIcnNo).intNum : iSS = 0
            Else
                SndIcnNo = 30 : iSJ = 2 : iJJ = 0 : iSS = NOKORI(SendIcnNo).intNum
            End If
            If NOKORI(SendIcnNo).intLEN > 1 Then SndIcnNo = SndIcnNo + 2

            iCC = NOKORI(SendIcnNo).intC : iRR_Renamed = NOKORI(SendIcnNo).intR
            iLL = NOKORI(SendIcnNo).intL : iTT = NOKORI(SendIcnNo).intT

            Call GnumSort(SndIcnNo)

            If SndIcnNo <> 0 Then Call PRcaMaker(ClsO(SndIcnNo), GRPICN, 0, 0, SystemInformation.CursorSize.Width, SystemInformation.CursorSize.Height)

            '----先生名ドラッグ用ファイルの表示
            If gintTColorFlg = 0 Then
                ColorSave = ColorTranslator.FromOle(0)
            Else
                ColorSave = ColorTranslator.FromOle(Teach(iTT).lngColor)
            End If

            ' The base font size is the cursor height / 58 × gintFontRatio. For example, a height
            ' of 32 and a ratio of 10 give about 5.52.
            FntSaveName = CFontSize(FntSaveName, SystemInformation.CursorSize.Height / 58.0F * gintFontRatio)
            If Teach(iTT).strName.Length >= 4 Then
                ' Names of four or more characters shrink to size / length × 3. For example, 5.52
                ' with six characters gives 2.76.
                FntSaveName = NFontSize(FntSaveName, FntSaveName.SizeInPoints / Teach(iTT).strName.Length * 3)
            End If
            ' The teacher name goes on the top line. A colour flag of 0 draws in black (OLE colour
            ' 0), and any other value uses the stored colour.
            Call PSTRMaker(1, 1, FntSaveName, ColorSave, GRPICN, Trim(Teach(iTT).strName))

            ' The font is reset to the base size after each line, so the shrinking for one name
            ' does not carry over to the next.
            FntSaveName = CFontSize(FntSaveName, SystemInformation.CursorSize.Height / 58.0F * gintFontRatio)

            If iSJ = 2 Then
                If gintSColorFlg = 0 Then
                    ColorSave = ColorTranslator.FromOle(0)
                Else
                    ColorSave = ColorTranslator.FromOle(Sentaku(iSS).lngColor)
                End If
                Dim Sgomi As String : Dim iGomi As Integer : Dim iSS_T As Integer
                ' For Ktype-1 entries the subject line shows the name from fstrSSName rather than
                ' the Lesson name.
                Sgomi = fstrSSName(NOKORI(SendIcnNo).intNum, NOKORI(SendIcnNo).intJnum, NOKORI(SendIcnNo).intT, iSS_T, iGomi)
                If Sgomi.Length >= 5 Then
                    ' A name of five or more characters gets size = cursor width / length, so a
                    ' width of 32 with eight characters gives 4.
                    FntSaveName = CFontSize(FntSaveName, CSng(SystemInformation.CursorSize.Width) / CSng(Sgomi.Length))
                End If
                ' The subject line starts one third of the way down the icon.
                Call PSTRMaker(1, SystemInformation.CursorSize.Height / 3.0F, FntSaveName, ColorSave, GRPICN, Sgomi)
            Else
                '----科目名ドラッグ用ファイルの表示
                If gintLColorFlg = 0 Then
                    ColorSave = ColorTranslator.FromOle(0)
                Else
                    ColorSave = ColorTranslator.FromOle(Lesson(iLL).lngColor)
                End If

                If Lesson(iLL).strName.Length >= 5 Then
                    FntSaveName = CFontSize(FntSaveName, CSng(SystemInformation.CursorSize.Width) / CSng(Lesson(iLL).strName.Length))
                End If
                Call PSTRMaker(1, SystemInformation.CursorSize.Height / 3.0F, FntSaveName, ColorSave, GRPICN, Trim(Lesson(iLL).strName))
            End If

            FntSaveName = CFontSize(FntSaveName, SystemInformation.CursorSize.Height / 58.0F * gintFontRatio)

            '----クラス名ドラッグ用ファイルの表示
            If gintCColorFlg = 0 Then
                ColorSave = ColorTranslator.FromOle(0)
            Else
                ColorSave = ColorTranslator.FromOle(Class_Renamed(iCC).lngColor)
            End If

            If Len(Trim(Class_Renamed(iCC).strName)) > 4 Then
                ' For example, a width of 32, a ratio of 10 and a six-character name give 31 / 18
                ' / 3 × 10 × 3 / 6 ≈ 2.87.
                FntSaveName = CFontSize(FntSaveName, (SystemInformation.CursorSize.Width - 1) / 18 / 3 * gintFontRatio * 3 / Len(Trim(Class_Renamed(iCC).strName)))
            End If
            ' The class name goes on the bottom third of the icon.
            Call PSTRMaker(1, SystemInformation.CursorSize.Height / 3.0F * 2.0F, FntSaveName, ColorSave, GRPICN, Trim(Class_Renamed(iCC).strName))

            FntSaveName = CFontSize(FntSaveName, SystemInformation.CursorSize.Height / 58.0F * gintFontRatio)
        End If
        '----画面手前側にあるアイコンシンボルを表示
        Call PRLNMaker(GRPICN, 0, 0, SystemInformation.CursorSize.Width, SystemInformation.CursorSize.Width, RGB(0, 0, 255), 2)
        ' Builds the drag icon from the bitmap after the blue frame line has been drawn on it.
        Call IcnMakeT2(NewIcn, DispIcn, Me)

        DBcLK = False '----クリック用スイッチ　IF文により2回目のクリックまでDBcLKをFalse
        ' A right press redraws through Disp0 and skips the form repaint.
        If eventArgs.Button = MouseButtons.Right Then
            Call Disp0(0)
            Exit Sub
        End If
        Call frmTenall2_Paint(Me)
    End Sub
    Private Sub Pic3_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Pic3.MouseMove
        ' Moves are ignored completely while TimerP is set.
        If TimerP = True Then Exit Sub
        ' This reads the buttons held now rather than the event's button, so only a move with just
        ' the left button held (code 1) can start a drag.
        Dim Button As Integer = System.Windows.Forms.Control.MouseButtons \ &H100000
        Dim Shift As Integer = Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        ' Guards against re-entry: Application.DoEvents at the end can dispatch another MouseMove
        ' while this one is still active.
        Static IsMoving As Boolean = False

        Dim HT As Integer
        Dim HC As Integer
        Dim HL As Integer
        Dim HR As Integer
        Dim DD As Integer
        Dim iRC As Integer
        Dim GinsIKO_CS As Integer
        Dim GcurOptLesxi, CrRc As Integer
        Dim GcurOptLesxN As Integer
        Dim tmpT As Integer
        If IsMoving = True Then Exit Sub
        IsMoving = True

        ' The mouse is captured only while the pointer is strictly inside Pic3 and gintDAME is not
        ' 1, and capture is released as soon as the pointer leaves.
        If X > 0 And X < Pic3.Width And Y > 0 And Y < Pic3.Height And gintDAME <> 1 Then
            Pic3.Capture = True
        Else
            Pic3.Capture = False
            IsMoving = False : Exit Sub
        End If
        ' Capture is also dropped when this form is not the active MDI child.
        If Me Is mdi2020.Instance.ActiveMdiChild = False Then Pic3.Capture = False

        On Error Resume Next
        If Me.Enabled = False OrElse gintDAME = 1 Then IsMoving = False : Exit Sub
        If X <= 0 OrElse Y <= 0 Then
            ToolTip1.SetToolTip(Pic3, "")
            IsMoving = False : Exit Sub
        End If
        '----画像の無い場所は無視
        If Pic1.Image Is Nothing Then IsMoving = False : Exit Sub

        Dim Gra As Graphics
        On Error Resume Next
        Gra = System.Drawing.Graphics.FromImage(Pic1.Image)
        ' A drag needs a class and a lesson recorded by the press, and a movement of more than 10
        ' pixels on either axis. For example, a press at (100,50) and a pointer at (105,62) start
        ' a drag.
        If TeDDS.sCC <> 0 AndAlso TeDDS.sLL <> 0 AndAlso Button = 1 Then            '---ｸﾗｽ・科目・先生名・教室名(対応教室・実残)がHITした時
            If (Math.Abs(curNokMX - X) > 10 OrElse Math.Abs(curNokMY - Y) > 10) Then
                Pic3DGI = New Cursor(PictIcnDrg.Handle)
                Cursor.Current = PictIcnDrg

                '----TEACHフレームの選択項目を変更
                TeachTeNaMode = 2
                TEACHTeNA.intSJ = TeDDS.sSJ : TEACHTeNA.intNum = TeDDS.sJJ
                TEACHTeNA.intJnum = TeDDS.sjNUM : TEACHTeNA.intKnum = TeDDS.sKnum
                TEACHTeNA.intLEN = TeDDS.sLEN

                TEACHTeNA.intSDD = TeDDS.sDD : TEACHTeNA.intSHH = TeDDS.sHH
                TEACHTeNA.intDDD = 0 : TEACHTeNA.intDHH = 0

                GinsIKO_CS = gintSIKO
                gintSIKO = 1
                Call STeianGONext(TEACHTeNA, TenaARI, AnnNo, AnnNo2)
                gintSIKO = GinsIKO_CS
                '----選択教室の表示行をサーチする
                For GcurOptLesxi = 0 To XMAX
                    If _Option1_0.Checked = True Then
                        ' The data row number minus Ystart plus 1 gives the visible row passed to
                        ' Disp1, and this is done for every column from 0 to XMAX.
                        Call Disp1(GcurOptLesxi, TeDDS.sTT - Ystart + 1, 0, Gra)
                        If TeDDS.sSJ = 2 Then
                            '----対応先生
                            For CrRc = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                Call Disp1(GcurOptLesxi, Sentaku(TeDDS.sJJ).CRLT(CrRc).intT - Ystart + 1, 0, Gra)
                            Next
                        End If
                    ElseIf _Option1_1.Checked = True Then
                        '----クラスの表示行
                        Call Disp1(GcurOptLesxi, TeDDS.sCC - Ystart + 1, 0, Gra)
                        If TeDDS.sSJ = 2 Then
                            '----対応クラス
                            For CrRc = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                Call Disp1(GcurOptLesxi, Sentaku(TeDDS.sJJ).CRLT(CrRc).intC - Ystart + 1, 0, Gra)
                            Next
                        End If
                    ElseIf _Option1_2.Checked = True Then
                        ' Looks up the position of the room in vRoomNo row 1, whose count is
                        ' vRoomNo(0,0). If the room is not found, the loop leaves iRC one past the
                        ' count.
                        For iRC = 1 To vRoomNo(0, 0)
                            If TeDDS.sRR = vRoomNo(1, iRC) Then Exit For
                        Next
                        Call Disp1(GcurOptLesxi, iRC - Ystart + 1, 0, Gra)
                        If TeDDS.sSJ = 2 Then
                            '----対応教室
                            For CrRc = 1 To Sentaku(TeDDS.sJJ).intCRLTMAX
                                For iRC = 1 To vRoomNo(0, 0)
                                    If Sentaku(TeDDS.sJJ).CRLT(CrRc).intR = vRoomNo(1, iRC) Then Exit For
                                Next
                                Call Disp1(GcurOptLesxi, iRC - Ystart + 1, 0, Gra)
                            Next
                        End If
                        ' With gSPFlgDG at 5, every visible row is also drawn with the guide value
                        ' from fRGuide.
                        If gSPFlgDG = 5 Then '　対応教室表示時
                            For iRC = 1 To YMAX
                                Call Disp1(GcurOptLesxi, iRC, fRGuide(GcurOptLesxi, iRC, TeDDS.sSJ, TeDDS.sJJ), Gra)
                            Next
                        End If
                    End If
                Next
                Pic1.Refresh()
                If Not Gra Is Nothing Then Gra.Dispose()
                ' Leaves before the tooltip code, so the tooltip is not refreshed while a drag is
                ' in progress.
                IsMoving = False : Exit Sub

            End If
        Else
            ' When no class and no teacher are recorded, the hit marker sTC is cleared as well.
            If TeDDS.sCC = 0 And TeDDS.sTT = 0 Then
                TeDDS.sCC = 0 : TeDDS.sTT = 0 : TeDDS.sTC = 0
            End If
        End If
        If Not Gra Is Nothing Then Gra.Dispose()
        '---------------------------------------
        '----それ以外は通常のマウス移動検知
        '---------------------------------------
        GcurOptLesxN = Int(X / (Pic3.Width / iNokoriDisp))
        ' This uses the same column formula and the same range check as the press.
        If Nstart + GcurOptLesxN > NOKORI(0).intNum Then ToolTip1.SetToolTip(Pic3, "") : IsMoving = False : Exit Sub
        tmpT = Nstart + GcurOptLesxN
        HT = NOKORI(tmpT).intT
        HC = NOKORI(tmpT).intC
        HL = NOKORI(tmpT).intL
        HR = NOKORI(tmpT).intR
        DD = NOKORI(tmpT).intNum
        ' For Ktype-1 entries the tooltip shows the Sentaku name with the Lesson name in
        ' parentheses.
        If NOKORI(tmpT).Ktype = 1 Then
            ToolTip1.SetToolTip(Pic3, "先生:" & Trim(Teach(HT).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(HC).strName) & "、科目:" & Trim(Sentaku(DD).strName) & "(" & Trim(Lesson(HL).strName) & ")、教室:" & Trim(Room(HR).strName))
        Else
            ToolTip1.SetToolTip(Pic3, "先生:" & Trim(Teach(HT).strName) & "、ｸﾗｽ:" & Trim(Class_Renamed(HC).strName) & "、科目:" & Trim(Lesson(HL).strName) & "、教室:" & Trim(Room(HR).strName))
        End If
        ' subSDisp gets the class number when _Option1_0 is checked and the teacher number
        ' otherwise.
        If _Option1_0.Checked = True Then
            Call subSDisp(HC)
        Else
            Call subSDisp(HT)
        End If

        ' IsMoving is still set during DoEvents, so a move dispatched here returns at once.
        Application.DoEvents() '---画面のかすれが少なくなるかもしれない
        IsMoving = False : Exit Sub
    End Sub
End Class

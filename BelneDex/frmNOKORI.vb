' Lists the entries of the global NOKORI array in a grid, lets the user re-sort them, re-runs
' placement over them, and opens editing windows for the class, room or teacher of a row.
' NOKORI(0).intNum holds the entry count, and entries 1 to that count fill grid rows 1 onward, so
' row 0 serves as the header. The global gintDAME flag decides whether painting may run: the
' re-run sets it, and Paint both checks and sets it. Load fills the header row and restores the
' saved column widths, and closing writes the widths back under the same keys.
Option Strict Off
Option Explicit On
Partial Public Class frmNOKORI
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Added to the first displayed row index to get the last row of the visible page (se), which
    ''' is then clipped to RowCount - 1.
    ''' </summary>
    Dim iJYUCount As Integer '時間割1頁の行数
    ''' <summary>
    ''' Set to True at the end of Load, just before Resize is called by hand.
    ''' </summary>
    Dim sFin As Boolean = False
    Private Shared _instance As frmNOKORI

    Public Shared ReadOnly Property Instance() As frmNOKORI
        Get
            ' Recreates the form when none exists or the user has closed and disposed the last
            ' one, so callers get a form they can show.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmNOKORI()
            End If
            Return _instance
        End Get
    End Property

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' Lets Close still run if SendToBack raises an error.
        On Error Resume Next

        '常に一番後ろへ
        Me.SendToBack()

        Me.Close()

    End Sub

    ''' <summary>
    ''' All five sort buttons share this handler and are told apart by the Tag value, not by the
    ''' control array.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command2_4.Click, _Command2_3.Click, _Command2_2.Click, _Command2_1.Click, _Command2_0.Click

        Dim Index As Integer = eventSender.Tag
        ' Static, so it keeps its value across clicks and blocks a second sort from starting while
        ' one is still running.
        Static iCalled As Boolean
        Dim TBLSET As tblNOKORI = New AIgogo.tblNOKORI

        '↓再帰的に大量に呼ばれる場合があるリスクファクタ対策
        '１回戻し機能を使うならば１回戻し機能がテーブルを解放するまで
        '再起的な呼び出しを禁止する
        If NOKORI(0).intNum < 2 Then
            '1件しか無い場合）

            Exit Sub
        End If

        ' Checked only after the count test, so with fewer than two entries the flag is never set
        ' and nothing is sorted.
        If iCalled Then Exit Sub
        iCalled = True
        '------

        GIntSortTypeOfNokori = Index
        '保存部をフォーム内からここに移行
        '1999/10/8追加
        If Index <> 0 Then
            ' Tags 1 to 4 pick a sort key for SsortNokori. Tag 0 rebuilds the list through
            ' sJSSETNOKORI instead. Either way the choice is first kept in GIntSortTypeOfNokori
            ' and then saved as NOKORITYPE.
            Call SsortNokori(Index)
        Else
            Call sJSSETNOKORI()
        End If

        '再描画処理
        Call sfrmPaintALL()


        '設定へ保存
        SaveSetting("belneDexT", "OPTION", "NOKORITYPE", GIntSortTypeOfNokori)


        ' The flag is cleared before DoEvents, so a click processed there can start a fresh sort.
        iCalled = False
        System.Windows.Forms.Application.DoEvents()

    End Sub


    ''' <summary>
    ''' Re-runs placement over the remaining entries behind the frmMsg progress window. The menu
    ''' states are read first because they are used after the run. gintDAME = 1 makes Paint skip
    ''' while tables are being changed.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Dim X As Integer, i As Integer, iTemp As Integer
        Dim Board As Boolean

        Dim iKOMAIRE As Boolean
        Dim iOption As Boolean
        Dim iLIST As Boolean

        Board = mdi2020.Instance.menuView.Checked
        iKOMAIRE = mdi2020.Instance.menuNOKORIKOMA.Checked
        iLIST = mdi2020.Instance.menuITIRAN.Checked
        iOption = False

        ' The UI stays disabled until the matching subEnabledAll(True) near the end.
        Call subEnabledAll(False)


        gintDAME = 1
        gintCHUDAN = 0

        TesuCNT += 1
        ItteCount += 1

        gintUpdateFlg = 1

        Call ItteModosi.sItteS(0)

        Call ItteModosi.sItteJ(0)

        mdi2020.Instance.MainMenu1.Enabled = False

        frmMsg.Instance.Show()
        frmMsg.Instance.Enabled = True
        frmMsg.Instance.Text = "残り駒処理"
        frmMsg.Instance.lblMessage.Text = "残り駒の処理（準備中）"
        ' Shows the cancel button on the progress window. gintCHUDAN carries the cancel and end
        ' codes through this method.
        frmMsg.Instance.comCHUDAN.Visible = True

        iOption = True

        ' A result of 2 from fChkSRT, or an earlier cancel code, sets gintCHUDAN to 1 and shows an
        ' error. The run still continues past this point.
        If AI2020.fChkSRT(iOption) = 2 Or gintCHUDAN > 0 Then
            gintCHUDAN = 1
            MsgBox("授業の設定にエラーがあります", MsgBoxStyle.OkOnly, "残り駒処理")
        End If

        Call TenaTBLMake()

        ' ReDim Preserve keeps existing contents and sizes each table to its count plus one.
        ' Repeating it with the same bound leaves the size unchanged.
        ReDim Preserve Define2.InClass2020(gintClass + 1)
        ReDim Preserve Define2.InClass2020(gintClass + 1)

        ReDim Preserve Define2.InRoom2020(gintRoom + 1)
        ReDim Preserve Define2.InRoom2020(gintRoom + 1)

        ReDim Preserve Define2.InLesson2020(gintLesson + 1)
        ReDim Preserve Define2.InLesson2020(gintLesson + 1)

        ReDim Preserve Define2.InTeach2020(gintTeach + 1)
        ReDim Preserve Define2.InTeach2020(gintTeach + 1)

        Call sJSSETALL(False)

        frmMsg.Instance.Timer2.Interval = 1000
        frmMsg.Instance.Timer1.Interval = 2000

        ' Default limit is 300. A gintTryLIMIT of 5 or more replaces it, e.g. 8 gives 8, while 3
        ' keeps 300.
        gintLIMIT = 300

        If gintTryLIMIT >= 5 Then gintLIMIT = gintTryLIMIT

        frmMsg.Instance.Timer2.Enabled = True
        frmMsg.Instance.Timer1.Enabled = True
        frmMsg.Instance.picBox.Visible = True

        ' An empty list sets code 10, which later chooses the "nothing remained" message instead
        ' of the summary.
        If gintNOKORI = 0 Then
            frmMsg.Instance.lblMessage.Text = "残り駒がありません。駒入れを終了します"
            gintCHUDAN = 10
        Else
            frmMsg.Instance.lblMessage.Text = "駒の再評価と残り駒の再試行中です"
        End If

        gintKamokuLL = 0
        X = 0
        iTemp = 0
        i = 0
        ' Both passes are run with argument 2. Their results only feed i, which is not read
        ' afterwards.
        X = fSenDO(2)
        iTemp = fJYUDO(2)

        If X = 0 And iTemp = 0 And gintNOKORI = 0 Then
            i = 1
        End If

        ' If Timer2 has been switched off by the time the passes return, the run is reported as
        ' interrupted. Otherwise code 10 or the remaining count decides the message.
        If frmMsg.Instance.Timer2.Enabled = False Then
            frmMsg.Instance.Timer2.Enabled = False
            frmMsg.Instance.Close()

            MsgBox("処理を中断しました", MsgBoxStyle.OkOnly, "残り駒処理")

        Else

            If gintCHUDAN = 10 Then
                frmMsg.Instance.Timer2.Enabled = False
                frmMsg.Instance.Timer2.Enabled = False
                frmMsg.Instance.Close()

                MsgBox("残り駒がありませんでした", MsgBoxStyle.OkOnly, "残り駒処理")

            Else
                frmMsg.Instance.Timer2.Enabled = False
                frmMsg.Instance.Timer2.Enabled = False
                frmMsg.Instance.Close()
                MsgBox("残り駒処理を一巡しました（残り駒　" & gintNOKORI & "）", MsgBoxStyle.OkOnly, "残り駒処理")
            End If

        End If
        ' Clears the cancel code so the next run starts clean. The report form is shown only if
        ' menuView was checked when the run began.
        gintCHUDAN = 0
        If (Board = True) Then
            '自動シミュレーション進行具合レポートを表示
            frmAutoReport.Instance.Show()
        End If
        Call subEnabledAll(True)
        Call sfrmPaintALL()

        '***ここから***
        TeNaDIM = 0
        ' Frees the table built by TenaTBLMake at the start of this run.
        Erase TeNA
        '***ここまで流用***

    End Sub


    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        frmOption.Instance.Show()
        frmOption.Instance.BringToFront()

    End Sub


    ''' <summary>
    ''' Rebuilds the list in the current sort order and refills every row. It sizes the grid to one
    ''' header row plus the entry count, e.g. 12 entries give 13 rows.
    ''' </summary>
    Sub frmNOKORI_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.DoubleClick
        Dim i, ss, se As Integer

        '現在選択されている並べかえ順で並べ替え
        Call sJSSETNOKORI()


        grdNokori.RowCount = 1 + NOKORI(0).intNum

        For i = 1 To grdNokori.RowCount - 1
            grdNokori(0, i).Value = ""
        Next

        ss = grdNokori.FirstDisplayedScrollingRowIndex
        se = grdNokori.FirstDisplayedScrollingRowIndex + iJYUCount - 1

        If se >= grdNokori.RowCount Then
            se = grdNokori.RowCount - 1
        End If


        ' Hiding the grid while cells are written avoids a redraw per cell.
        grdNokori.Visible = False
        For i = 1 To NOKORI(0).intNum
            '通し番号
            grdNokori(0, i).Value = CStr(i)
            '授業ID
            If NOKORI(i).Ktype = 0 Then
                ' Ktype 0 takes the name from JUGYO, any other value from Sentaku. In an entry,
                ' intNum is an index into those tables, while in element 0 it is the count.
                grdNokori(1, i).Value = Trim(JUGYO(NOKORI(i).intNum).strName)
            Else
                grdNokori(1, i).Value = Trim(Sentaku(NOKORI(i).intNum).strName)
            End If
            '種別
            If NOKORI(i).Ktype = 0 Then
                grdNokori(2, i).Value = ""
            Else
                grdNokori(2, i).Value = "選択"
            End If
            '連単
            If NOKORI(i).intLEN > 1 Then
                ' StrConv with vbWide turns the digits full-width, so a length of 3 shows as "３連".
                ' A length of 1 or less leaves the cell blank.
                grdNokori(3, i).Value = StrConv(CStr(NOKORI(i).intLEN), vbWide, 0) & "連"
            Else
                grdNokori(3, i).Value = ""
            End If
            'クラス
            grdNokori(4, i).Value = Trim(Class_Renamed(NOKORI(i).intC).strName)
            '教室
            grdNokori(5, i).Value = Trim(Room(NOKORI(i).intR).strName)
            '科目
            grdNokori(6, i).Value = Trim(Lesson(NOKORI(i).intL).strName)
            '先生
            grdNokori(7, i).Value = Trim(Teach(NOKORI(i).intT).strName)

        Next
        grdNokori.Visible = True

        If grdNokori.FirstDisplayedScrollingRowIndex < grdNokori.RowCount Then

        Else
        End If
        Exit Sub

    End Sub


    ''' <summary>
    ''' Fills Command2 slots 1 to 4. Slot 0 is left empty, which does not matter to the sort handler
    ''' because it reads Tag.
    ''' </summary>
    Private Sub frmNOKORI_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ReDim Command2(4)
        Command2(1) = _Command2_1
        Command2(2) = _Command2_2
        Command2(3) = _Command2_3
        Command2(4) = _Command2_4

        'ErrMessage
        On Error Resume Next

        ' Checked here and unchecked again in FormClosing, so the menu mirrors whether this form
        ' is open.
        mdi2020.Instance.menuNOKORIKOMA.Checked = True
        Call sJSSETNOKORI()

        ' Column 0 holds a hidden serial number, columns 1 to 7 are shown, and column 8 is hidden
        ' and blank.
        grdNokori.ColumnCount = 9
        grdNokori.RowCount = 1 + NOKORI(0).intNum

        grdNokori.Columns(0).Visible = False

        grdNokori(1, 0).Value = "授業ID"
        ' GetSetting returns the saved width or the default given here. With Option Strict Off the
        ' string is converted implicitly.
        grdNokori.Columns(1).Width = GetSetting("belneDexT", "NokoriGRD", "grd1", 65)

        grdNokori(2, 0).Value = "種別"
        grdNokori.Columns(2).Width = GetSetting("belneDexT", "NokoriGRD", "grd2", 30)

        grdNokori(3, 0).Value = "連単"
        grdNokori.Columns(3).Width = GetSetting("belneDexT", "NokoriGRD", "grd3", 30)

        grdNokori(4, 0).Value = "クラス"
        grdNokori.Columns(4).Width = GetSetting("belneDexT", "NokoriGRD", "grd4", 60)

        grdNokori(5, 0).Value = "教室"
        grdNokori.Columns(5).Width = GetSetting("belneDexT", "NokoriGRD", "grd5", 60)

        grdNokori(6, 0).Value = "科目"
        grdNokori.Columns(6).Width = GetSetting("belneDexT", "NokoriGRD", "grd6", 60)


        grdNokori(7, 0).Value = "先生"
        grdNokori.Columns(7).Width = GetSetting("belneDexT", "NokoriGRD", "grd7", 60)

        grdNokori(8, 0).Value = ""
        grdNokori.Columns(8).Visible = False

        ToolTip1.SetToolTip(grdNokori, "ダブルクリックで先生のＡＩ手直し画面を開きます")

        If NOKORI(0).intNum > 0 Then

        End If

        Call DGVHead(grdNokori)
        Call DGVRowH(grdNokori, 16)
        Call DGVColWidAdjust(grdNokori)

        ' Base size is scaled by the font ratio, e.g. a ratio of 1.25 gives a width of 495 / 1.25
        ' = 396.
        Me.Width = 495 / GSngSysFntHRatio
        Me.Height = 314 / GSngSysFntHRatio

        sFin = True
        Call frmNOKORI_Resize(Me, New System.EventArgs())

        ' Enabled before Paint is called, because Paint returns at once while the grid is
        ' disabled.
        grdNokori.Enabled = True
        Call frmNOKORI_Paint(Me)

    End Sub

    ''' <summary>
    ''' Called directly rather than from a Paint event. It returns while the grid is disabled or
    ''' another step holds gintDAME.
    ''' </summary>
    Sub frmNOKORI_Paint(ByVal eventSender As Object)
        Dim i, ii, ss, se As Integer

        If grdNokori.Enabled = False Or gintDAME > 0 Then Exit Sub

        'ErrMessage
        On Error Resume Next

        ' Held at 1 during the refill so that nested calls, or other code checking gintDAME, skip
        ' until it is reset to 0.
        gintDAME = 1

        ' Re-lists only when the count no longer matches the rows, e.g. 5 entries in a 7-row grid
        ' become 6 rows. When the counts match, the current order is kept and only the cells are
        ' rewritten.
        If NOKORI(0).intNum <> grdNokori.RowCount - 1 Then

            Call sJSSETNOKORI()

            grdNokori.RowCount = 1 + NOKORI(0).intNum
        End If

        ss = grdNokori.FirstDisplayedScrollingRowIndex
        se = grdNokori.FirstDisplayedScrollingRowIndex + iJYUCount - 1

        If se >= grdNokori.RowCount Then
            se = grdNokori.RowCount - 1
        End If

        For i = 1 To NOKORI(0).intNum

            '通し番号
            grdNokori(0, i).Value = CStr(i)

            '授業ID
            If NOKORI(i).Ktype = 0 Then
                grdNokori(1, i).Value = Trim(JUGYO(NOKORI(i).intNum).strName)
            Else
                grdNokori(1, i).Value = Trim(Sentaku(NOKORI(i).intNum).strName)
            End If


            '種別
            If NOKORI(i).Ktype = 0 Then
                grdNokori(2, i).Value = ""
            Else
                grdNokori(2, i).Value = "選択"
            End If


            '連単
            If NOKORI(i).intLEN > 1 Then
                grdNokori(3, i).Value = StrConv(CStr(NOKORI(i).intLEN), vbWide, 0) & "連"
            Else
                grdNokori(3, i).Value = ""
            End If


            'クラス
            grdNokori(4, i).Value = Trim(Class_Renamed(NOKORI(i).intC).strName)

            '教室
            grdNokori(5, i).Value = Trim(Room(NOKORI(i).intR).strName)

            '科目
            grdNokori(6, i).Value = Trim(Lesson(NOKORI(i).intL).strName)

            '先生
            grdNokori(7, i).Value = Trim(Teach(NOKORI(i).intT).strName)

        Next

        If ii < ss Then
            If NOKORI(0).intNum > 0 Then
            End If

        Else

            If ii < se Then
            Else
            End If
        End If

        gintDAME = 0

    End Sub

    Sub frmNOKORI_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

    End Sub

    ''' <summary>
    ''' Errors are swallowed so that a failure while saving widths or touching the menu does not
    ''' stop the form from closing.
    ''' </summary>
    Private Sub frmNOKORI_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Try

            Call GerRegfrmNOKORI()

            mdi2020.Instance.menuNOKORIKOMA.Checked = False

        Catch ex As Exception

        End Try

    End Sub


    Private Sub GerRegfrmNOKORI()

        Try

            Dim i As Integer
            '変更されたグリッドサイズを記録

            For i = 1 To 7

                ' Width is multiplied by the font ratio and rounded by CInt, e.g. 60 at 1.25 is
                ' stored as 75. Keys grd1 to grd7 match the ones Load reads.
                SaveSetting("belneDexT", "NokoriGRD", "grd" & CStr(i), CStr(CInt(grdNokori.Columns(i).Width * GSngSysFntHRatio)))

            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Opens the editing windows for the double-clicked row. Header row 0 and rows past the entry
    ''' count are ignored.
    ''' </summary>
    Private Sub grdNokori_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdNokori.CellMouseDoubleClick
        '選択された授業を内部のTEACH番号、ROOM番号、CLASS番号に変換する
        If gintNOKORI = 0 Then Exit Sub
        If e.RowIndex <= 0 Or e.RowIndex > NOKORI(0).intNum Or NOKORI(0).intNum <= 0 Then Exit Sub

        'スタティック変数に切り替え
        Static iCalled As Boolean

        '再帰呼び出しを確実に防止
        If iCalled Then Exit Sub
        ' Static guard like the sort handler's, cleared again on both exit paths below.
        iCalled = True

        Dim iTemp As Integer

        iTemp = e.RowIndex

        If NOKORI(0).intNum < iTemp Then
            iCalled = False
            Exit Sub
        End If

        ' Declared As Object, so Show, the label properties and the Paint methods are late-bound
        ' calls, which rely on Option Strict Off.
        Dim X As Object
        Dim J1, C1, T1 As Integer
        J1 = 0
        C1 = 0
        T1 = 0
        ' Fresh forms are created on every call but shown only when no open child of that kind was
        ' found.
        Dim clsT As New frmTeachS
        Dim clsR As New frmRoomS
        Dim clsC As New frmClassS

        '先生データ用フォーム
        If gintRENDO = 1 Then
            '連動

            For Each X In mdi2020.Instance.MdiChildren
                If X.Name = "frmJyugyo" Then
                ElseIf X.Name = "frmSJyugyo" Then
                ElseIf X.Name = "frmClassS" Then
                    ' The first open class form found is retargeted and repainted. Later ones
                    ' showing the same class number are closed, leaving a single window for that
                    ' class.
                    If J1 = 0 Then

                        X.Show()
                        X.WindowState = System.Windows.Forms.FormWindowState.Normal
                        X.BringToFront()
                        X.lblClass.Text = CStr(NOKORI(iTemp).intC)

                        X.frmClassS_Paint(X)

                        J1 = 1
                    Else
                        If Val(X.lblClass.Text) = NOKORI(iTemp).intC Then
                            X.Close()
                        End If
                    End If

                ElseIf X.Name = "frmRoomS" Then
                    If C1 = 0 Then
                        X.Show()
                        X.WindowState = System.Windows.Forms.FormWindowState.Normal
                        X.BringToFront()
                        X.lblRoom.Text = CStr(NOKORI(iTemp).intR)

                        X.frmRoomS_Paint(X)

                        C1 = 1
                    Else
                        If Val(X.lblRoom.Text) = NOKORI(iTemp).intR Then
                            X.Close()
                        End If
                    End If

                ElseIf X.Name = "frmLessonS" Then
                ElseIf X.Name = "frmTeachS" Then
                    If T1 = 0 Then
                        X.Show()
                        ' Marks this teacher locked before the window is repainted. Teachers are
                        ' never unlocked here.
                        Teach(NOKORI(iTemp).intT).iLock = 1
                        X.WindowState = System.Windows.Forms.FormWindowState.Normal
                        X.BringToFront()
                        X.LblTeach.Text = CStr(NOKORI(iTemp).intT)

                        X.frmTeachS_Paint(X)

                        T1 = 1
                    Else
                        'TEACHがないときにはすでにロックされているから
                        '何もしないで可
                        '解除せず残しておく
                        If Val(X.LblTeach.Text) = NOKORI(iTemp).intT Then
                            X.Close()
                        End If
                    End If
                End If
            Next

            If J1 = 0 Then

                ' When no open form matched, the number is put in the global before the new form
                ' is shown.
                gintCNO = NOKORI(iTemp).intC
                clsC.Show()
                clsC.BringToFront()
            End If

            If C1 = 0 Then

                gintRNO = NOKORI(iTemp).intR
                clsR.Show()
                clsR.BringToFront()
            End If

            If T1 = 0 Then

                gintTNO = NOKORI(iTemp).intT
                Teach(gintTNO).iLock = 1

                clsT.Show()
                clsT.BringToFront()

            End If

        Else
            '非連動

            For Each X In mdi2020.Instance.MdiChildren
                ' In unlinked mode only the teacher window follows the row. Class and room windows
                ' are left as they are.
                If X.Name = "frmJyugyo" Then
                ElseIf X.Name = "frmSJyugyo" Then
                ElseIf X.Name = "frmClassS" Then
                ElseIf X.Name = "frmRoomS" Then
                ElseIf X.Name = "frmLessonS" Then
                ElseIf X.Name = "frmTeachS" Then

                    If T1 = 0 Then
                        X.Show()
                        Teach(NOKORI(iTemp).intT).iLock = 1
                        X.WindowState = System.Windows.Forms.FormWindowState.Normal
                        X.BringToFront()
                        X.LblTeach.Text = CStr(NOKORI(iTemp).intT)

                        X.frmTeachS_Paint(X)

                        T1 = 1
                    Else
                        'TEACHがないときにはすでにロックされているから
                        '何もしないで可
                        '解除せず残しておく
                        If Val(X.LblTeach.Text) = NOKORI(iTemp).intT Then
                            X.Close()
                        End If
                    End If
                End If
            Next
            'それ以外なら
            If T1 = 0 Then
                gintTNO = NOKORI(iTemp).intT
                Teach(gintTNO).iLock = 1
                clsT.Show()
                clsT.BringToFront()
            End If

        End If

        ' A final pass raises the teacher window for this row, so it ends up on top of the others
        ' that were just shown.
        For Each X In mdi2020.Instance.MdiChildren
            If X.Name = "frmTeachS" Then
                If Val(X.LblTeach.Text) = NOKORI(iTemp).intT Then
                    X.BringToFront()
                End If
            End If
        Next
        iCalled = False

    End Sub


    Private Sub grdNokori_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles grdNokori.ColumnWidthChanged

    End Sub
End Class

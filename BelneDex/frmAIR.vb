' Room selection dialog for printing: it builds one check box per room, enables only the rooms
' used by lessons of the selected teachers, lessons and classes, and lets the user tick rooms one
' by one, by grade or all at once. The boxes live in chkSenPrn2, indexed 1 to gintRoom, and their
' states are mirrored into the shared gintSELRoom flags. When there are more rooms than fit on the
' form, a button pages through them by swapping visibility. On closing, the print button rebuilds
' the flags from the boxes and stores the ticked count in gintSELRoom(0).iNum, while any other
' close sets that count to 0.
Option Strict Off
Option Explicit On
Partial Public Class frmAIR
    Inherits System.Windows.Forms.Form

    ' ---------------------------------------------------------------------------------
    '   機能         : 教室選択
    ' ---------------------------------------------------------------------------------
    '-- 変数設定 ----------------------------------------
    '内部使用変数
    Dim closetype As Integer = 2
    ''' <summary>
    ''' The load handler passes these to DialogDesigner.DialogDesign, and the page toggle reads them
    ''' afterwards, treating PageNow as 1-based and PagePer as the number of boxes per page.
    ''' </summary>
    Dim WidthMax, PageNow, PageLow, PageMax, PagePer As Integer   'ページ制御用
    Dim roomRes As Integer

    '共通変数（使い方によっては戻り値）
    '-- 共通変数・配列 ----------------------------------------
    Public chkSenPrn2() As System.Windows.Forms.CheckBox

    Private Shared _instance As frmAIR

    ''' <summary>
    ''' Returns one shared form, creating a new one on first use or after the previous one has been
    ''' disposed, so callers never receive a disposed form.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmAIR
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmAIR
            End If
            Return _instance
        End Get
    End Property
    ''' <summary>
    ''' For each selected teacher, scans plain lessons (only their first relation, CRLT(0)) and
    ''' elective lessons (relations 1 to intCRLTMAX), and enables a room's box when that relation's
    ''' lesson and class are also selected; it only ever turns boxes on.
    ''' </summary>
    Private Sub subLblTeach()
        '選択対象クラス選択時に指定されてリレーション授業を教室グリッドに反映
        Dim intI As Integer
        Dim intJ As Integer
        Dim intK As Integer
        For intI = 1 To gintTeach
            If gintSELTeach(intI).FLG > 0 Then
                For intJ = 1 To gintJyugyo
                    If JUGYO(intJ).CRLT(0).intT = intI Then
                        If JUGYO(intJ).CRLT(0).intL > 0 And JUGYO(intJ).CRLT(0).intL <= gintLesson Then
                            If gintSELLesson(JUGYO(intJ).CRLT(0).intL).FLG > 0 Then
                                If JUGYO(intJ).CRLT(0).intC > 0 And JUGYO(intJ).CRLT(0).intC <= gintClass Then
                                    If gintSELClass(JUGYO(intJ).CRLT(0).intC).FLG > 0 Then
                                        ' Each index is range-checked before it indexes a flag
                                        ' array or the box array, so 0 or out-of-range entries are
                                        ' skipped. For example, with teacher 3, lesson 2 and class
                                        ' 4 selected, a relation T=3, L=2, C=4, R=5 enables box 5,
                                        ' while R=0 enables nothing.
                                        If JUGYO(intJ).CRLT(0).intR > 0 And JUGYO(intJ).CRLT(0).intR <= gintRoom Then
                                            chkSenPrn2(JUGYO(intJ).CRLT(0).intR).Enabled = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next intJ
                For intJ = 1 To gintSJyugyo
                    For intK = 1 To Sentaku(intJ).intCRLTMAX
                        If Sentaku(intJ).CRLT(intK).intT = intI Then
                            If Sentaku(intJ).CRLT(intK).intL > 0 And Sentaku(intJ).CRLT(intK).intL <= gintLesson Then
                                If gintSELLesson(Sentaku(intJ).CRLT(intK).intL).FLG > 0 Then
                                    If Sentaku(intJ).CRLT(intK).intC > 0 And Sentaku(intJ).CRLT(intK).intC <= gintClass Then
                                        If gintSELClass(Sentaku(intJ).CRLT(intK).intC).FLG > 0 Then
                                            If Sentaku(intJ).CRLT(intK).intR > 0 And Sentaku(intJ).CRLT(intK).intR <= gintRoom Then
                                                chkSenPrn2(Sentaku(intJ).CRLT(intK).intR).Enabled = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next intK
                Next intJ
            End If
        Next intI
    End Sub
    ''' <summary>
    ''' This handler has no Handles clause; the load handler passes it to DialogDesigner as the
    ''' check-change callback. The sender's Tag carries the room index, so box k drives
    ''' gintSELRoom(k).FLG.
    ''' </summary>
    Private Sub chkSenPrn2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim Index As Integer = eventSender.Tag
        If chkSenPrn2(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
            gintSELRoom(Index).FLG = 1
        Else
            gintSELRoom(Index).FLG = 0
        End If
    End Sub

    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged

        '学年指定
        '選択された学年に属する教室すべてに印刷チェックをつけます

        Dim k As Integer
        Dim intResult As Integer

        ' Items 0 and 1 are not grades (item 1 is the 学年指定 prompt inserted on load), and the combo
        ' is disabled while it is filled, so only a user's choice of a real grade reaches the
        ' prompt.
        If (Combo2.SelectedIndex > 1) And Combo2.Enabled = True Then

            intResult = MsgBox(CMBGetItemString(Combo2, Combo2.SelectedIndex) & "の教室を追加します", MsgBoxStyle.OkCancel, "学年指定")
            Select Case intResult
                Case MsgBoxResult.Ok
                    For k = 1 To gintRoom
                        ' Both sides are trimmed so padding does not block a match, and disabled
                        ' boxes are skipped so rooms outside the current selection are never
                        ' added.
                        If Trim(Room(k).strZoku1) = Trim(CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
                            If chkSenPrn2(k).Enabled Then
                                chkSenPrn2(k).CheckState = System.Windows.Forms.CheckState.Checked
                                gintSELRoom(k).FLG = 1
                            End If
                        End If
                    Next k
                Case MsgBoxResult.Cancel
            End Select

        End If

    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        '====================
        '　　ヘルプ処理
        '====================

        Call subHELPOpen("html/050711v4.htm")

    End Sub
    ''' <summary>
    ''' The Tag of the clicked button selects the action: 0 print, 1 cancel, 2 select all, 3 clear
    ''' all, 4 next page.
    ''' </summary>
    Private Sub comSenPrn2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn2_5.Click, _comSenPrn2_1.Click, _comSenPrn2_0.Click, _comSenPrn2_2.Click, _comSenPrn2_3.Click, _comSenPrn2_4.Click
        Dim Cnt, Index As Integer
        Index = eventSender.Tag
        Select Case Index

            Case 0 '印刷

                Dim intResult As Integer
                Dim i As Integer
                ' Only the check states are counted here; at least one ticked box is required
                ' before the form can close as a print.
                For i = 1 To gintRoom
                    If chkSenPrn2(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                        intResult = 1
                    End If
                Next i
                If intResult = 0 Then
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。" & ControlChars.NewLine & ControlChars.NewLine & "教室を指定しないときは、全教室にチェックをつけてください。" _
                            , MsgBoxStyle.OkOnly, "印刷対象を選択してください")
                    Exit Sub
                End If

                ' closetype 1 tells FormClosing to rebuild the flags and the count; every other
                ' close, including the window's close box, leaves the default of 2 and is treated
                ' as a cancel.
                closetype = 1
                Me.Close()

            Case 1 'キャンセル
                closetype = 2
                Me.Close()

            Case 2 '全選択
                ' Select all skips disabled boxes, while clear all below unticks every box,
                ' including disabled ones.
                For Cnt = 1 To gintRoom
                    If chkSenPrn2(Cnt).Enabled = True Then
                        chkSenPrn2(Cnt).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next

            Case 3 '全解除
                For Cnt = 1 To gintRoom
                    chkSenPrn2(Cnt).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next

            Case 4 '表示切替

                'ページ開始indexを求める (例) max=50,Line=10 の時
                '  1 page目  PageNow=0 ( 0* 10 +1)～(1*10)= 1 ～10  ...  Cnt>0 可視
                '  2 page目  PageNow=1 ( 1* 10 +1)～(2*10)=11 ～20  ...  Cnt>10 可視
                '  3 page目  PageNow=2 ( 2* 10 +1)～(3*10)=21 ～30  ...  Cnt>20 可視
                '  4 page目  PageNow=3 ( 3* 10 +1)～(4*10)=31 ～40  ...  Cnt>30 可視
                '  5 page目  PageNow=4 ( 4* 10 +1)～(5*10)=41 ～50  ...  Cnt>40 可視
                '  6 page目  PageNow=5 ( 5* 10 +1)～(6*10)=51 ～60  ...  Cnt>50 可視


                'Unload
                Dim CntStart As Integer
                ' PageNow is 1-based here. With PagePer 10, gintRoom 25 and PageMax 3, page 3
                ' hides boxes 21 to 25 (the loop exits at 26). PageNow then becomes 4, exceeds
                ' PageMax and wraps to 1, so boxes 1 to 10 are shown.
                CntStart = (((PageNow - 1) * PagePer) + 1)
                For Cnt = CntStart To (PageNow * PagePer)

                    If Cnt > gintRoom Then Exit For

                    chkSenPrn2(Cnt).Visible = False

                Next


                PageNow += 1
                If PageMax < PageNow Then PageNow = 1

                'Load
                Dim CntStart2 As Integer
                CntStart2 = (((PageNow - 1) * PagePer) + 1)
                For Cnt = CntStart2 To (PageNow * PagePer)

                    If Cnt > gintRoom Then Exit For

                    chkSenPrn2(Cnt).Visible = True

                Next

        End Select
    End Sub

    Private Sub frmAIR_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '====================
        '初期処理
        '====================

        ReDim Preserve gintSELRoom(gintRoom)
        ' The fifth button stays hidden unless the print number is 42.
        _comSenPrn2_5.Visible = False

        ' gintSELRoom has just been resized with Preserve to the same bound, so both arrays can be
        ' indexed 1 to gintRoom without losing earlier flags.
        Call CntMake.CheckBoxARM(chkSenPrn2, gintRoom)
        ' The combo is disabled while items are added and the default index is set, so
        ' SelectedIndexChanged ignores these programmatic changes.
        Combo2.Enabled = False
        Call sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True

        Select Case gintPrnBANGO

            Case Is = 8   '教室に対し担当クラスを出力

            Case Is = 5  '生徒指定

            Case Is = 2  '生徒重複なしの対象者リスト

            Case Is = 42 '空き教室表を表示

                Command1.Left = 360
                _comSenPrn2_5.Visible = True

            Case Else

        End Select

        ' Lays out the boxes in pages and receives the check-change callback; the page values
        ' passed here are the ones the page toggle uses later.
        DialogDesigner.DialogDesign(
            Me,
            554,
            500,
            500,
            800,
            chkSenPrn2,
            _comSenPrn2_4,
            10,
            gintRoom,
            New Task(Sub() DialogDesigner.RDialogCheckBoxD(500, 800, chkSenPrn2, gintSELRoom, 10, PageLow, 20, PagePer, PageMax, WidthMax, PageNow, AddressOf chkSenPrn2_CheckStateChanged, Nothing, Nothing, Nothing)),
            PageLow,
            20,
            PagePer,
            PageMax,
            WidthMax,
            PageNow,
            True
            )


        ' The boxes are added to the form after layout. subLblTeach must run after the array
        ' exists because it indexes chkSenPrn2 to enable the rooms in use.
        Me.Controls.AddRange(chkSenPrn2)
        Call subLblTeach()

    End Sub
    Private Sub frmAIR_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cnt As Integer
        ' Cancel only zeroes the count and leaves each room's FLG as the check handler last set
        ' it.
        If closetype = 2 Then
            gintSELRoom(0).iNum = 0
        Else

            Dim intCNT As Integer
            intCNT = 0
            For Cnt = 1 To gintRoom
                If chkSenPrn2(Cnt).CheckState = System.Windows.Forms.CheckState.Checked Then
                    gintSELRoom(Cnt).FLG = 1
                    intCNT = intCNT + 1
                    ' The count is rewritten at each ticked box, so it ends as the total number of
                    ' ticked rooms.
                    gintSELRoom(0).iNum = intCNT
                Else
                    gintSELRoom(Cnt).FLG = 0
                End If
            Next

        End If

    End Sub

    Private Sub frmAIR_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

        ' Disposes every box in the array once the form has closed.
        Array.ForEach(Me.chkSenPrn2, Sub(cBox) cBox.Dispose())

    End Sub
End Class

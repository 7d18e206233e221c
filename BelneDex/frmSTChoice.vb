Option Strict Off
Option Explicit On
Imports System.Threading.Tasks
Imports VB = Microsoft.VisualBasic
Partial Public Class frmSTChoice
    Inherits System.Windows.Forms.Form
	''' <summary>
	''' Close mode that FormClosing reads: 1 (set by the button tagged 0) applies the checked items,
	''' and 2 (set by the button tagged 1) discards them. It starts at 2, so closing the window any
	''' other way discards.
	''' </summary>
	Dim closetype As Integer = 2
	Private WidthMax As Integer
	''' <summary>
	''' Paging state for the checkbox grid. PagePer is boxes per page and LowPer is boxes per column
	''' (the Mod in STC_chkbox). PageMax is the page count and PageNow is the 1-based page shown.
	''' All of these are handed to DialogDesign together with WidthMax and PageLow.
	''' </summary>
	Private PagePer As Integer
	Private PageMax As Integer
	Private PageLow As Integer
	Private PageNow As Integer
	Private LowPer As Integer

    Private Shared _instance As frmSTChoice
    ''' <summary>
    ''' Creates the form lazily and builds a new one after the old instance has been disposed.
    ''' Disposal happens after closing, so callers always get a usable form.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmSTChoice
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmSTChoice
            End If

            Return _instance
        End Get
    End Property


    ''' <summary>
    ''' Wired in Load after the boxes are added. The box index comes from its Tag. Checking a box
    ''' asks for a slot count; Static sf keeps the last accepted count across calls and seeds the
    ''' default for items whose count is still 0 (3 the first time).
    ''' </summary>
    Private Sub chkSenPrn3_CheckStateChanged(eventSender As Object, eventArgs As EventArgs)
        Dim Index As Integer = eventSender.Tag
        Dim code1 As Integer
        Static sf As Integer
        Dim sT As String
        If chkSenPrn3(Index).CheckState = System.Windows.Forms.CheckState.Checked Then
            gintPrnOptSen(Index).FLG = 1
            If gintKTANI(Index) = 0 Then
                If sf = 0 Then
                    gintKTANI(Index) = 3
                    sf = 3
                Else
                    gintKTANI(Index) = sf
                End If
            End If
            code1 = -1
            On Error Resume Next
            ' Repeats the prompt until the value is in 0..32. For example, "40" asks again, while
            ' an empty reply gives 0 and leaves the loop.
            Do While code1 < 0 Or code1 > 32
                sT = InhInputBox("新しい単位数（時間数）を入力してください", "選択授業毎の時数指定", CStr(gintKTANI(Index)), -1, -1)
                If sT <> "" Then
                    ' StrConv with vbNarrow turns full-width digits into half-width ones, and the
                    ' leading "0" makes blank or non-numeric text give 0. For example, "１２"
                    ' becomes 12 and "abc" becomes 0.
                    code1 = Val("0" & StrConv(Trim(sT), vbNarrow))
                Else
                    code1 = 0
                End If
            Loop
            If sT <> "" Then
                gintKTANI(Index) = code1
                sf = code1
            Else
                ' An empty reply unchecks the box. That raises this handler again, but the
                ' Unchecked state does nothing here. FLG is recomputed from the check states in
                ' FormClosing anyway.
                chkSenPrn3(Index).CheckState = System.Windows.Forms.CheckState.Unchecked
                Exit Sub
            End If

            chkSenPrn3(Index).Text = Trim(VB.Left(Sentaku(Index).strName, 12)) & "(" & CStr(gintKTANI(Index)) & ")"
            ' The font is rebuilt from the template box 0 scaled by ratio/10, then shrunk for long
            ' captions. For example, a 9pt template at ratio 13 gives 11.7pt, and a 10-character
            ' caption then drops to 11.7-2-1.5 = 8.2pt.
            chkSenPrn3(Index).Font = NFontSize(chkSenPrn3(Index).Font, chkSenPrn3(0).Font.SizeInPoints * gintFontRatioS / 10)
            If Len(Trim(chkSenPrn3(Index).Text)) > 6 Then
                chkSenPrn3(Index).Font = NFontSize(chkSenPrn3(Index).Font, chkSenPrn3(Index).Font.SizeInPoints - 2.0!)
                If Len(Trim(chkSenPrn3(Index).Text)) > 9 Then
                    chkSenPrn3(Index).Font = NFontSize(chkSenPrn3(Index).Font, chkSenPrn3(Index).Font.SizeInPoints - 1.5!)
                End If
            End If
        End If
    End Sub
    Private Sub Combo1_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles Combo1.SelectedIndexChanged
        Dim iRtn As Integer
        Dim j As Integer
        Dim i As Integer
        Dim code1 As Integer
        ' The Enabled and Visible guards ignore the SelectedIndexChanged events that Load raises
        ' while it fills the list.
        If Combo1.Enabled = False Then Return
        If Me.Visible = False Then Return

        code1 = 2
        ' Index 0 is blank and index 1 is the header, so lesson n sits at index n+1. That is why
        ' intL is compared with SelectedIndex-1; for example, index 4 matches lesson 3. code1
        ' stays 2 when no search ran, is 0 after a search that found nothing, and is 1 after a
        ' match.
        If Combo1.SelectedIndex > 1 Then
            iRtn = MsgBox(CMBGetItemString(Combo1, Combo1.SelectedIndex) & "の科目を含む選択・合同・展開・ＴＴ授業を追加します", vbOKCancel, "科目指定")
            Select Case iRtn
                Case MsgBoxResult.Ok
                    code1 = 0
                    For i = 1 To gintSJyugyo
                        For j = 1 To Sentaku(i).intCRLTMAX
                            If Sentaku(i).CRLT(j).intL = Combo1.SelectedIndex - 1 Then
                                ' Checking a box raises chkSenPrn3_CheckStateChanged, so the count
                                ' prompt appears for each newly matched item. Exit For leaves only
                                ' the inner loop.
                                chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
                                code1 = 1
                                Exit For
                            End If
                        Next
                    Next
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If

        If code1 = 0 Then
            MsgBox("指定された科目を含む選択・合同・展開・ＴＴ授業は見つかりませんでした。", MsgBoxStyle.Information, "科目指定")
        End If
    End Sub
    Private Sub Combo2_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles Combo2.SelectedIndexChanged
        Dim iRtn As Integer
        Dim j As Integer
        Dim i As Integer
        Dim code1 As Integer
        If Combo1.Enabled = False Then Return
        If Me.Visible = False Then Return

        code1 = 2
        If Combo2.SelectedIndex > 1 Then
            iRtn = MsgBox(CMBGetItemString(Combo2, Combo2.SelectedIndex) & "のクラスを含む選択・合同・展開・ＴＴ授業を追加します", vbOKCancel, "学年指定")
            Select Case iRtn
                Case MsgBoxResult.Ok
                    code1 = 0
                    For i = 1 To gintSJyugyo
                        For j = 1 To Sentaku(i).intCRLTMAX
                            ' An item matches when any of its classes has a strZoku1 equal to the
                            ' chosen text, trimmed. Re-setting Checked on a box that is already
                            ' checked raises no event, so repeated matches don't prompt again.
                            If Trim(Class_Renamed(Sentaku(i).CRLT(j).intC).strZoku1) = Trim(CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
                                chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
                                code1 = 1
                            End If
                        Next
                    Next
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If

        If code1 = 0 Then
            MsgBox("指定された学年属性のクラスが選択授業の中に見つかりませんでした。", MsgBoxStyle.Information, "学年指定")
        End If
    End Sub
    Private Sub comSenPrn1_Click(eventSender As Object, eventArgs As EventArgs) Handles _comSenPrn1_2.Click, _comSenPrn1_3.Click
        ' Tag 2 checks every item and Tag 3 unchecks every item. Each newly checked box triggers
        ' its own count prompt through the CheckStateChanged handler.
        Select Case CInt(eventSender.Tag)
            Case 2
                Dim iMax As Integer = gintSJyugyo
                For i As Integer = 1 To iMax
                    chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
                Next

            Case 3
                Dim iMax As Integer = gintSJyugyo
                For i As Integer = 1 To iMax
                    chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Unchecked
                Next

        End Select
    End Sub
    Private Sub comSenPrn3_Click(eventSender As Object, eventArgs As EventArgs) Handles _comSenPrn3_0.Click, _comSenPrn3_1.Click, _comSenPrn3_4.Click
        Select Case CInt(eventSender.Tag)
            Case 0
                closetype = 1
                Close()
            Case 1
                closetype = 2
                Close()
            Case 4
                ' Next page: hide the current range, step forward and wrap to page 1 after
                ' PageMax. For example, with PagePer 40 and PageNow 2, boxes 41..80 are hidden and
                ' 81..120 are shown, capped at gintSJyugyo.
                For i As Integer = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If i > gintSJyugyo Then Exit For
                    chkSenPrn3(i).Visible = False
                Next i
                PageNow = PageNow + 1
                If PageMax < PageNow Then PageNow = 1
                For i As Integer = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If i > gintSJyugyo Then Exit For
                    chkSenPrn3(i).Visible = True
                Next
        End Select
    End Sub
    Private Sub frmSTChoice_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        ' CheckBoxARM sizes chkSenPrn3 for gintSJyugyo items. Slot 0 is the designer box that
        ' later serves as the font and size template.
        CntMake.CheckBoxARM(chkSenPrn3, gintSJyugyo)
        chkSenPrn3(0) = _chkSenPrn3_0
        ' Option4 is indexed by the ratio value (7, 10, 13) so that a radio's Tag equals the ratio
        ' it selects.
        ReDim Option4(13)
        Option4(7) = _Option4_7
        Option4(10) = _Option4_10
        Option4(13) = _Option4_13
        ReDim comSenPrn1(3)
        comSenPrn1(2) = _comSenPrn1_2
        comSenPrn1(3) = _comSenPrn1_3
        ReDim comSenPrn3(4)
        comSenPrn3(0) = _comSenPrn3_0
        comSenPrn3(1) = _comSenPrn3_1
        comSenPrn3(4) = _comSenPrn3_4
        On Error Resume Next
        ' ReDim without Preserve clears the per-item counts and flags each time the form loads.
        ReDim gintKTANI(gintSJyugyo + 1) : ReDim gintPrnOptSen(gintSJyugyo + 1)
        Combo2.Enabled = False
        sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True
        ' Load inserts the lessons at 1..gintLesson and then inserts the header at 1, which shifts
        ' the lessons to 2..gintLesson+1. Combo1_SelectedIndexChanged relies on this offset.
        Combo1.Enabled = False
        Combo1.Items.Clear()
        Combo1.Items.Insert(0, "")
        For i As Integer = 1 To gintLesson
            Combo1.Items.Insert(i, Trim(Lesson(i).strName))
        Next
        Combo1.Items.Insert(1, "科目指定")
        Combo1.SelectedIndex = 1
        Combo1.Enabled = True
	    gintFontRatioS = CShort(GetSetting("belneDexT", "SIZE", "FontRatioS", "10"))
        ' Only the three supported ratios check a radio. Any other stored value is still used for
        ' sizing.
        If gintFontRatioS = 13 Or gintFontRatioS = 10 Or gintFontRatioS = 7 Then Option4(gintFontRatioS).Checked = True
	    ' Rows per column shrink as the font grows: ratio 7 gives 26, ratio 10 gives 20 and ratio
	    ' 13 gives 14.
	    LowPer = 20 + 2 * ((10 - gintFontRatioS))
        frmSTChoice_Paint(Me)
	    Controls.AddRange(chkSenPrn3)
        ' The handler is attached last, so the layout pass and the AddRange call raise no count
        ' prompts.
        Handlers.ControlCheckStateChanged(chkSenPrn3, AddressOf chkSenPrn3_CheckStateChanged)
    End Sub
    Private Sub frmSTChoice_Paint(eventSender As Object)
        ' STC_chkbox is handed to DialogDesign wrapped in an unstarted Task, along with the paging
        ' fields and the next-page button.
        DialogDesign(Me, 554, 500, 1000, 1400, chkSenPrn3, _comSenPrn3_4, gintFontRatioS, gintSJyugyo, New Task(Sub() STC_chkbox()), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, False)
    End Sub
    Private Sub STC_chkbox()
        Dim G1 As Integer
        Dim i As Integer
        For i = 1 To gintSJyugyo
            prnSColorSet(chkSenPrn3(i), Sentaku(i).intNum)
            ' The row is ((i-1) Mod PagePer) Mod LowPer, and the 1/15 factor scales the layout
            ' units. For example, with LowPer 20, row 3 and a ratio of 1, the result is
            ' (3*280/20*20+1100)/15 = 1940/15 ≈ 129.
            chkSenPrn3(i).Top = (CDbl((i - 1) Mod PagePer Mod LowPer) * 280.0# / LowPer * 20 + 1100.0#) / GSngSysFntHRatio * 0.06666666666666667
            ' The column is Int(((i-1) Mod PagePer)/LowPer). In VB, True is -1, so ratio 7 divides
            ' by LowPer-1. For example, at ratio 10, column 1 gives (1700+450)/15 ≈ 143.
            chkSenPrn3(i).Left = (Int(CDbl((i - 1) Mod PagePer) / LowPer) * 1700.0# / (LowPer + (gintFontRatioS = 7)) * 20 + 450.0#) / GSngSysFntHRatio * 0.06666666666666667
            chkSenPrn3(i).Text = Trim(VB.Left(Sentaku(i).strName, 12)) & "(" & Sentaku(i).numMAX & ")"
            ' A box is visible only on its own page. For example, with PagePer 40, box 41 shows
            ' only when PageNow is 2.
            chkSenPrn3(i).Visible = (Int((i - 1) / PagePer) + 1) = PageNow
            chkSenPrn3(i).TabIndex = i
            chkSenPrn3(i).Font = NFontSize(chkSenPrn3(0).Font, chkSenPrn3(0).Font.SizeInPoints * gintFontRatioS / 10)
            chkSenPrn3(i).Height = chkSenPrn3(0).Height * gintFontRatioS / 10
            ' Because True is -1, any ratio other than 10 adds 50 units, and ratio 13 adds a
            ' further 280, before the 1/15 scaling.
            chkSenPrn3(i).Width = (15 * chkSenPrn3(0).Width * gintFontRatioS / 10 - (gintFontRatioS <> 10) * 50 - (gintFontRatioS = 13) * 280) * 0.06666666666666667 '***おまじない
            ' G1 ends as the result of the last class entry whose intL is within gintLesson: -1
            ' for an incomplete entry (which disables the box and stops the scan), otherwise 1 or
            ' 0. The value 5 in gSPFlg2 and gSPFlg waives the intR and intT requirements.
            G1 = 0
            For j As Integer = 1 To Sentaku(i).intCRLTMAX
                If Sentaku(i).CRLT(j).intL <= gintLesson Then
                    If Sentaku(i).CRLT(j).intC > 0 And (Sentaku(i).CRLT(j).intR > 0 Or gSPFlg2 = 5) And Sentaku(i).CRLT(j).intL > 0 And (Sentaku(i).CRLT(j).intT > 0 Or gSPFlg = 5) Then
                        G1 = 1
                        Dim ka As Integer = 0
                        chkSenPrn3(i).Enabled = True
                        For ki As Integer = 1 To Sentaku(i).numMAX
                            ' Under mode 6, any slot with intDnum 0 whose jFlg position holds "○"
                            ' clears G1. Under mode 5, such slots are counted, and G1 clears only
                            ' when every slot up to numMAX qualifies.
                            If giSChoiceFLG = 6 And Sentaku(i).intDnum(ki) = 0 And Mid(New String(Sentaku(i).CRLT(j).jFlg), ki, 1) = "○" Then
                                G1 = 0 : Exit For
                            End If
                            If giSChoiceFLG = 5 And Sentaku(i).intDnum(ki) = 0 And Mid(New String(Sentaku(i).CRLT(j).jFlg), ki, 1) = "○" Then ka += 1
                        Next
                        If giSChoiceFLG = 5 And ka = Sentaku(i).numMAX Then G1 = 0
                    Else
                        G1 = -1
                        chkSenPrn3(i).Enabled = False
                        Exit For
                    End If
                End If
            Next
            ' These thresholds use >= and add a third step, so a 10-character caption loses 4.3pt
            ' in total.
            If Len(Trim(chkSenPrn3(i).Text)) >= 6 Then
                chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 2.0!)
                If Len(Trim(chkSenPrn3(i).Text)) >= 9 Then
                    chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 1.5!)
                    If Len(Trim(chkSenPrn3(i).Text)) >= 10 Then
                        chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 0.8!)
                    End If
                End If
            End If
            ' Strike-through is shown for G1 = 1 only under mode 6, and for G1 0 or -1 only under
            ' mode 5. In every other case it is removed.
            If G1 = 1 Then
                If giSChoiceFLG = 6 Then
                    chkSenPrn3(i).Font = CFontStrike(chkSenPrn3(i).Font, True)
                Else
                    chkSenPrn3(i).Font = CFontStrike(chkSenPrn3(i).Font, False)
                End If
            Else
                If giSChoiceFLG = 5 Then
                    chkSenPrn3(i).Font = CFontStrike(chkSenPrn3(i).Font, True)
                Else
                    chkSenPrn3(i).Font = CFontStrike(chkSenPrn3(i).Font, False)
                End If
            End If
        Next
    End Sub
    Private Sub frmSTChoice_FormClosing(eventSender As Object, eventArgs As FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            Dim iRtn As Integer
            Dim j As Integer
            Dim i As Integer
            Dim k As Integer
            gintPrnOptSen(0).iNum = 0
            ' Recounts the selection from the check states. Slot 0's iNum holds the number of
            ' checked items, which the callers and the steps below read.
            For i = 1 To gintSJyugyo
                If chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked Then
                    gintPrnOptSen(i).FLG = 1
                    gintPrnOptSen(0).iNum = gintPrnOptSen(0).iNum + 1
                Else
                    gintPrnOptSen(i).FLG = 0
                End If
            Next

            If closetype <> 2 Then
                If gintPrnOptSen(0).iNum = 0 Then
                    iRtn = MsgBox("選択合同展開ＴＴ授業が選択されていません。指定し直すときはＯＫをクリックしてください。", vbOKCancel, "確認")
                    If iRtn = vbCancel Then
                        closetype = 2
                    Else
                        closetype = 2
                        eventArgs.Cancel = True
                    End If
                Else
                    iRtn = MsgBox("指定の選択合同展開ＴＴ授業を処理します", vbOKCancel, "確認")
                    If iRtn = vbCancel Then closetype = 2
                End If
            End If

            If closetype = 2 Then
                ' Discarding leaves iNum at 0, so nothing downstream sees a selection.
                gintPrnOptSen(0).iNum = 0
                Exit Sub
            End If
            If gintPrnOptSen(0).iNum = 0 Then Exit Sub
            TesuCNT += 1
            ItteCount += 1
            gintUpdateFlg = 1
            ' sItteS(0) runs and the counters advance before any item is changed.
            sItteS(0)
            For i = 0 To gintSJyugyo
                If gintPrnOptSen(i).FLG = 1 Then
                    ' Growing (or keeping) the count reinitializes every slot up to the new count,
                    ' including existing ones, and marks each class's jFlg at those positions with
                    ' "○".
                    If Sentaku(i).numMAX <= gintKTANI(i) Then
                        For j = 1 To gintKTANI(i)
                            Sentaku(i).intDnum(j) = 0
                            Sentaku(i).intHnum(j) = 0
                            Sentaku(i).intHOPT(j) = 30
                            Sentaku(i).intJnum(j) = j
                            Sentaku(i).intKnum(j) = j
                            '授業
                            For k = 1 To Sentaku(i).intCRLTMAX
                                Mid$(Sentaku(i).CRLT(k).jFlg, j, 1) = "○"
                            Next k
                        Next j
                    Else
                        ' Shrinking clears slots from the new count+1 through 32 and blanks those
                        ' jFlg positions.
                        For j = 1 + gintKTANI(i) To 32
                            Sentaku(i).intDnum(j) = 0
                            Sentaku(i).intHnum(j) = 0
                            Sentaku(i).intHOPT(j) = 0
                            Sentaku(i).intJnum(j) = 0
                            Sentaku(i).intKnum(j) = 0
                            '授業
                            For k = 1 To Sentaku(i).intCRLTMAX
                                Mid$(Sentaku(i).CRLT(k).jFlg, j, 1) = "　"
                            Next k
                        Next j
                        ' The new last slot's intHOPT is remapped. For example, numMAX 5 cut to 3
                        ' clears slots 4..32, and a slot-3 value of 32 becomes 33.
                        Select Case Sentaku(i).intHOPT(gintKTANI(i))
                            Case 31, 41
                                Sentaku(i).intHOPT(gintKTANI(i)) = 30
                            Case 32
                                Sentaku(i).intHOPT(gintKTANI(i)) = 33
                            Case 42
                                Sentaku(i).intHOPT(gintKTANI(i)) = 43
                        End Select
                    End If
                    ' numMAX is updated only after the branch, so the comparison above uses the
                    ' old value.
                    Sentaku(i).numMAX = gintKTANI(i)
                End If
            Next i
            SentakuPrepareAI()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Option4_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_13.CheckedChanged
        ' CheckedChanged fires for the radio losing its check too, so only the one that becomes
        ' checked acts. Its Tag is the ratio.
        If eventSender.Checked = False Then Return
        Dim Index As Integer = eventSender.Tag
        gintFontRatioS = Index
        Call SaveSetting("belneDexT", "SIZE", "FontRatioS", CStr(gintFontRatioS))
        LowPer = 20 + 2 * ((10 - gintFontRatioS))
        ' For example, with 50 items at ratio 10 on a 554-wide form: Int(50/20)+1 = 3,
        ' 3*1700/20*20+1668 = 6768, 6768/8310 ≈ 0.81, and adding 1 gives PageMax 1.
        PageMax = Int(((Int(gintSJyugyo / LowPer) + 1) * 1700.0# / LowPer * 20 + 1668.0#) / (15 * Me.Width) + 1)
        frmSTChoice_Paint(Me)
    End Sub
    Private Sub frmSTChoice_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Every box is disposed, including the slot-0 template. Instance builds a fresh form once
        ' this one is disposed.
        Array.ForEach(chkSenPrn3, Sub(cbox) cbox.Dispose())
    End Sub
End Class

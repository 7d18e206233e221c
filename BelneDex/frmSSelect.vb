' Shows the selection classes held in Sentaku (1 to gintSJyugyo) as a paged grid of radio buttons,
' and lets the user pick one to become the selected entry of frmSJyugyo's ComboS. Load builds the
' button array, reads the saved font ratio and derives LowPer, then frmSSelectchkbox places,
' labels, colours and checks each button. The page button, the name search and the font-ratio
' options then change which buttons show or how large they are. PagePer, PageMax and PageNow are
' shared by the layout, paging and visibility code. OK, Cancel and a double-click set closetype,
' which FormClosing reads to decide whether to write the choice back.
Option Strict Off
Option Explicit On
Public Class frmSSelect
    Inherits System.Windows.Forms.Form

    Public Option4() As System.Windows.Forms.RadioButton
    Public chkSenPrn3() As System.Windows.Forms.RadioButton
    Public comSenPrn3() As System.Windows.Forms.Button
    ''' <summary>
    ''' Set to 1 by OK or a double-click and to 2 by Cancel; it starts at 2, so closing by any other
    ''' route leaves the combo untouched.
    ''' </summary>
    Dim closetype As Integer = 2

    Dim WidthMax As Integer
    '縦幅上の最大数
    Dim PagePer As Integer
    '1表示頁の授業数
    Dim PageMax As Integer  '最大頁数
    Dim PageLow As Integer  '表示の横幅の授業数
    Dim PageNow As Integer
    '現在表示している頁
    Dim LowPer As Integer
    '1行の幅あたりの授業数

    Private Shared _instance As frmSSelect
    ''' <summary>
    ''' Hands out one live form, building a new one after the previous one has been disposed.
    ''' </summary>
    Public Shared ReadOnly Property Instance As frmSSelect
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmSSelect()
            Return _instance
        End Get
    End Property

    Private Sub chkSenPrn3_DblClick(ByRef Index As Integer)
        ' Passes element 0 of the button array, so the click is handled as whatever case that
        ' button's Tag selects.
        comSenPrn3_Click(comSenPrn3(0), New System.EventArgs())
    End Sub

    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Static Running As Boolean
        Dim ijh As Integer
        Dim strS As String
        Dim Existing As Boolean

        ' The static flag blocks a second search while the input box is still open.
        If Running Then Exit Sub
        Running = True

        On Error Resume Next

        If gintSJyugyo <= 0 Then GoTo Exit_Renamed
        Existing = False
        strS = FenteRio.InhInputBox("検索する選択授業名を入力してください" & vbCr & vbCr & "選択授業名に検索文字列が含まれている最初に見つけた選択合同展開TT授業を選択します", "選択授業名の検索", "", -1, -1)
        If strS = "" Then GoTo Exit_Renamed

        For ijh = 1 To gintSJyugyo
            ' A search string of only spaces trims to empty, which InStr matches at position 1, so
            ' the first class is chosen. Checking the match does not switch pages, so it may sit
            ' on a page that is not shown.
            If InStr(Trim(Sentaku(ijh).strName), Trim(strS)) Then
                Existing = True
                chkSenPrn3(ijh).Checked = True
                Exit For
            End If
        Next

        If Not Existing Then
            MsgBox("[" & strS & "]を含む選択合同展開TT授業が見つかりませんでした", MsgBoxStyle.Critical, "選択授業名の検索")
        End If

Exit_Renamed:
        Running = False
        System.Windows.Forms.Application.DoEvents()
        Exit Sub

    End Sub

    Private Sub ConsiderSize()
        Dim PageLowwid As Integer

        ' VB's True is -1, so the comparisons act as 0/-1 switches. At ratio 10 the last term
        ' drops out and a column is 1800/GSngSysFntHRatio wide; at ratio 13 (LowPer 14) it becomes
        ' 2340/GSngSysFntHRatio + 280.
        PageLowwid = 1800 / GSngSysFntHRatio / 10 * gintFontRatioS - (LowPer + (gintFontRatioS = 7) * 15) * 20 * (gintFontRatioS <> 10)
        '--------実際表示される1授業欄の幅（1数の場合はスクロールバーの幅分が必要）
        If mdi2020.Instance.Width < 554 Then
            WidthMax = 7610
            '表示される画面水平幅として許される最大幅
            PageLow = Int(gintSJyugyo / LowPer) + 1
            '-----求められている縦に並んだ授業数を何日分含むか（1日1頁として計算）（ミッシングを含むため１を加えておく）
            While PageLow * PageLowwid > WidthMax And PageLow > 0
                PageLow = PageLow - 1
            End While
            If PageLow <= 0 Then PageLow = 1
            Me.Width = 601
        Else
            WidthMax = (mdi2020.Instance.Width * 15) - 700
            '表示される画面水平幅として許される最大幅
            PageLow = Int(gintSJyugyo / LowPer) + 1
            '-----求められている縦に並んだ授業数を何日分含むか（1日1頁として計算）（ミッシングを含むため１を加えておく）
            While PageLow * PageLowwid > WidthMax And PageLow > 0
                PageLow = PageLow - 1
            End While
            If PageLow <= 0 Then PageLow = 1
            Me.Width = ((PageLow * PageLowwid + PageLowwid) + 700) / 15
        End If
        ' The figures are kept 15 times the form's Width units, which is why each conversion
        ' multiplies or divides by 15.
        WidthMax = Me.Width * 15
        PagePer = PageLow * LowPer
        ' For example, 45 classes with LowPer 20 and 3 columns give PagePer 60 and PageMax 1.
        PageMax = Int(gintSJyugyo / PagePer) + 1

    End Sub

    Private Sub comSenPrn3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn3_0.Click, _comSenPrn3_1.Click, _comSenPrn3_4.Click
        Dim Index As Integer = CInt(eventSender.Tag)
        Dim i As Integer

        ' Clicks that arrive while the form is hidden are ignored.
        If Not Me.Visible Then Exit Sub
        Select Case Index
            Case 0
                'OK
                closetype = 1
                Me.Close()
            Case 1
                'Cancel
                closetype = 2
                Me.Close()
            Case 4
                '頁切り替え
                For i = (PageNow - 1) * PagePer + 1 To (PageNow * PagePer)
                    If i > gintSJyugyo Then
                        Exit For
                    End If
                    chkSenPrn3(i).Visible = False
                Next
                PageNow = PageNow + 1
                If PageMax < PageNow Then
                    PageNow = 1
                End If
                For i = (PageNow - 1) * PagePer + 1 To (PageNow * PagePer)
                    If i > gintSJyugyo Then
                        Exit For
                    End If
                    chkSenPrn3(i).Visible = True
                Next
        End Select

    End Sub

    Private Sub frmSSelect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Working buffer sized for the class count; FormClosing releases it again.
        ReDim Preserve PwkSENTAKU(gintSJyugyo + 1)

        ' The slots are placed at 7, 10 and 13, so the ratio value itself picks its option button.
        Option4 = New System.Windows.Forms.RadioButton() {Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, _Option4_7, Nothing, Nothing, _Option4_10, Nothing, Nothing, _Option4_13}
        chkSenPrn3 = New System.Windows.Forms.RadioButton() {}
        comSenPrn3 = New System.Windows.Forms.Button() {_comSenPrn3_0, _comSenPrn3_1, Nothing, Nothing, _comSenPrn3_4}

        CntMake.RadioButtonARM(chkSenPrn3, gintSJyugyo)
        ' Element 0 is the designer's button; frmSSelectchkbox copies its height, font size and
        ' width, scaled by the ratio.
        chkSenPrn3(0) = _chkSenPrn3_0

        gintFontRatioS = GetSetting("belneDexT", "SIZE", "FontRatioS", "10")
        ' A stored value other than 7, 10 or 13 checks no option but is still used in LowPer
        ' below.
        If gintFontRatioS = 13 Or gintFontRatioS = 10 Or gintFontRatioS = 7 Then
            Option4(gintFontRatioS).Checked = True
        End If

        ' Ratio 10 gives 20 rows per column, ratio 7 gives 26 and ratio 13 gives 14.
        LowPer = 20 + 2 * (10 - gintFontRatioS)      '---実際表示される1ページの横の授業数

        PageNow = 1

        DialogDesigner.DialogDesign(Me, 554, 560, 1900, 1400, chkSenPrn3, _comSenPrn3_4, gintFontRatioS, gintSJyugyo, New Task(Sub() frmSSelectchkbox()), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)

        Me.Controls.AddRange(Me.chkSenPrn3)

    End Sub

    Private Sub frmSSelectchkbox()
        Dim intSel As Integer
        Dim i As Integer

        intSel = frmSJyugyo.Instance.ComboS.SelectedIndex
        For i = 1 To gintSJyugyo
            prnSColorSet(chkSenPrn3(i), i)
            ' This is the system colour for button face. It is reset before the checks so a
            ' reused button loses an earlier pink.
            chkSenPrn3(i).BackColor = System.Drawing.SystemColors.Control
            ' The button is highlighted when the class has no CRLT entries or no numMAX, or when
            ' any entry's class, room, lesson or teacher number is 0 or beyond its global count.
            If Sentaku(i).intCRLTMAX <= 0 Or Sentaku(i).numMAX <= 0 Then
                chkSenPrn3(i).BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
            Else
                For intC As Integer = 1 To Sentaku(i).intCRLTMAX
                    If Sentaku(i).CRLT(intC).intC = 0 Or Sentaku(i).CRLT(intC).intC > gintClass Then
                        chkSenPrn3(i).BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
                    ElseIf Sentaku(i).CRLT(intC).intR = 0 Or Sentaku(i).CRLT(intC).intR > gintRoom Then
                        chkSenPrn3(i).BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
                    ElseIf Sentaku(i).CRLT(intC).intL = 0 Or Sentaku(i).CRLT(intC).intL > gintLesson Then
                        chkSenPrn3(i).BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
                    ElseIf Sentaku(i).CRLT(intC).intT = 0 Or Sentaku(i).CRLT(intC).intT > gintTeach Then
                        chkSenPrn3(i).BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0FF)
                    End If
                Next
            End If
            Console.WriteLine(chkSenPrn3(i).Top & ":" & chkSenPrn3(i).Bottom)
            ' Both positions use (i-1) Mod PagePer, so every page reuses the same grid. With
            ' LowPer 20, PagePer 60 and GSngSysFntHRatio 1, i=25 gives row 4 and column 1, so Top
            ' = (1200+1200)/15 = 160 and Left = (1800+700)/15, about 167.
            chkSenPrn3(i).Top = ((((i - 1) Mod PagePer) Mod LowPer) * 300 / LowPer * 20 + 1200) / 15 / GSngSysFntHRatio
            chkSenPrn3(i).Left = (Int(((i - 1) Mod PagePer) / LowPer) * 1800 / (LowPer + (gintFontRatioS = 7)) * 20 + 700) / 15 / GSngSysFntHRatio
            chkSenPrn3(i).Text = Trim(VB.Left(Sentaku(i).strName, 12))
            ToolTip1.SetToolTip(chkSenPrn3(i), Trim(Sentaku(i).strName))
            ' Only buttons whose page number, Int((i-1)/PagePer)+1, equals PageNow are shown.
            chkSenPrn3(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            chkSenPrn3(i).TabIndex = i
            ' Size and font are derived again from element 0 on each pass, so repeated runs do not
            ' compound the scaling or the shrinking below.
            chkSenPrn3(i).Height = chkSenPrn3(0).Height * gintFontRatioS / 10
            chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(0).Font.SizeInPoints * gintFontRatioS / 10)
            ' The True = -1 terms add 50/15 when the ratio is not 10 and a further 280/15 at 13,
            ' before the final division by 15.
            chkSenPrn3(i).Width = (15 * chkSenPrn3(0).Width * gintFontRatioS / 10 - (gintFontRatioS <> 10) * 50 / 15 - (gintFontRatioS = 13) * 280 / 15) / 15
            ' ComboS's SelectedIndex is read as a class number, so index 0 or -1 leaves every
            ' button unchecked.
            If i = intSel Then
                chkSenPrn3(i).Checked = True
            Else
                chkSenPrn3(i).Checked = False
            End If
            ' Names longer than 6 characters lose 2 points, and longer than 9 a further 1.5.
            If Len(Trim(Sentaku(i).strName)) > 6 Then
                chkSenPrn3(i).Font = New System.Drawing.Font(chkSenPrn3(i).Font.FontFamily, chkSenPrn3(i).Font.SizeInPoints - 2)
                If Len(Trim(Sentaku(i).strName)) > 9 Then
                    chkSenPrn3(i).Font = New System.Drawing.Font(chkSenPrn3(i).Font.FontFamily, chkSenPrn3(i).Font.SizeInPoints - 1.5)
                End If
            End If
            chkSenPrn3(i).Enabled = True

            ' This routine runs again after a ratio change, so each handler is removed before it
            ' is added to keep one subscription per button; removing an unattached handler does
            ' nothing.
            RemoveHandler chkSenPrn3(i).MouseDoubleClick, AddressOf Me.chkSenPrn3_MouseDoubleClick
            AddHandler chkSenPrn3(i).MouseDoubleClick, AddressOf Me.chkSenPrn3_MouseDoubleClick

            RemoveHandler chkSenPrn3(i).MouseUp, AddressOf Me.chkSenPrn3_MouseUp
            AddHandler chkSenPrn3(i).MouseUp, AddressOf Me.chkSenPrn3_MouseUp

            RemoveHandler chkSenPrn3(i).MouseDown, AddressOf Me.chkSenPrn3_MouseDown
            AddHandler chkSenPrn3(i).MouseDown, AddressOf Me.chkSenPrn3_MouseDown
            RemoveHandler chkSenPrn3(i).MouseClick, AddressOf Me.chkSenPrn3_MouseClick
            AddHandler chkSenPrn3(i).MouseClick, AddressOf Me.chkSenPrn3_MouseClick
        Next i
    End Sub

    Private Sub frmSSelect_Paint(ByVal eventSender As System.Object)

        ' Redoes the whole layout with the current ratio, LowPer and PageMax.
        DialogDesigner.DialogDesign(Me, 554, 560, 1900, 1400, chkSenPrn3, _comSenPrn3_4, gintFontRatioS, gintSJyugyo, New Task(Sub() frmSSelectchkbox()), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)

    End Sub

    Private Sub frmSSelect_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Integer

        Dim sel As Integer = 0
        For i = 1 To gintSJyugyo
            ' The last checked button wins; if none is checked, sel stays 0.
            If chkSenPrn3(i).Checked Then sel = i
        Next
        If closetype = 2 Then

        Else
            frmSJyugyo.Instance.ComboS.SelectedIndex = sel
        End If
        PwkSENTAKU = Nothing
    End Sub

    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_13.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged
        ' Skips the event raised by the option that is being unchecked.
        If Not eventSender.Checked Then Exit Sub
        gintFontRatioS = eventSender.Tag
        SaveSetting("belneDexT", "SIZE", "FontRatioS", CStr(gintFontRatioS))
        LowPer = 20 + (2 * (10 - gintFontRatioS))      '---実際表示される1ページの横の授業数
        ' Estimates the pages from the column count and width: 50 classes at ratio 10 with Width
        ' 601 give (3*1800 + 1668)/9015 + 1, so 1 page.
        PageMax = Int(((Int(gintSJyugyo / LowPer) + 1) * 1800 / (LowPer) * 20 + 200 * 8.34) / (15 * Me.Width) + 1)
        frmSSelect_Paint(Me)
    End Sub

    Private Sub frmSSelect_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes every element, including the designer's element 0.
        Array.ForEach(chkSenPrn3, Sub(cbox As System.Windows.Forms.RadioButton) cbox.Dispose())
    End Sub

    Private Sub chkSenPrn3_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        ' A double-click closes as OK only when the clicked button is checked.
        If sender.Checked = True Then
            closetype = 1
            Me.Close()
        End If
    End Sub

    Private Sub chkSenPrn3_MouseClick(sender As Object, e As MouseEventArgs)
        ' DoEvents lets a second mouse event reach this handler while Clicked is still True, which
        ' is then treated as a double-click, as is an event with Clicks = 2.
        System.Windows.Forms.Application.DoEvents()
        Static Clicked As Boolean = False
        If Clicked Or e.Clicks = 2 Then
            chkSenPrn3_MouseDoubleClick(sender, e)
            Clicked = False

        Else
            Clicked = True
            System.Windows.Forms.Application.DoEvents()
            Clicked = False
        End If
    End Sub

    Private Sub chkSenPrn3_MouseUp(sender As Object, e As MouseEventArgs)
        System.Windows.Forms.Application.DoEvents()
        ' Same pattern as the click handler; each handler keeps its own static flag, shared by all
        ' of the buttons.
        Static Clicked As Boolean = False
        If Clicked Or e.Clicks = 2 Then
            chkSenPrn3_MouseDoubleClick(sender, e)
            Clicked = False
        Else
            Clicked = True
            System.Windows.Forms.Application.DoEvents()
            Clicked = False
        End If

    End Sub
    Private Sub chkSenPrn3_MouseDown(sender As Object, e As MouseEventArgs)
        System.Windows.Forms.Application.DoEvents()
        ' Same pattern on mouse down, so a fast second press can close the form before the release
        ' arrives.
        Static Clicked As Boolean = False
        If Clicked Or e.Clicks = 2 Then
            chkSenPrn3_MouseDoubleClick(sender, e)
            Clicked = False
        Else
            Clicked = True
            System.Windows.Forms.Application.DoEvents()
            Clicked = False
        End If
    End Sub
End Class

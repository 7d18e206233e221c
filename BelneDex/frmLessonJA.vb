' Shows every registered lesson as a paged grid of picture-box tiles inside the MDI parent, each
' tile giving the lesson name and a total hour count. Load works out how many tiles fit across and
' down from the saved form size and tile size. frmLessonJA_Paint lays out only the page that
' starts at CurPoint, and Resize, Shown and the Command3 buttons all re-run it. Double-clicking a
' tile, or searching by name, opens or raises a frmLessonJS detail window for that lesson through
' the shared gintLNO. Closing saves both sizes with SaveSetting so the next Load restores them.
Imports VB = Microsoft.VisualBasic

Public Class frmLessonJA
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Columns per page; 0 until Load runs and again after closing, which makes frmLessonJA_Paint
    ''' return at once.
    ''' </summary>
    Private XX As Integer
    Private Pcount As Integer
    ''' <summary>
    ''' Rows per page; Pcount is always XX * yy once a layout has run.
    ''' </summary>
    Private yy As Integer
    ''' <summary>
    ''' 1-based index of the first lesson on the current page; Paint rounds it down to a multiple of
    ''' Pcount plus one.
    ''' </summary>
    Private CurPoint As Integer
    Private modeFLG As Integer
    Private updateFLG As Integer
    Private popupMODE As Integer
    ''' <summary>
    ''' Font size derived from the tile size in Paint; 0 keeps Picture1_Paint from drawing.
    ''' </summary>
    Private fonSZ As Single
    Private fonSZW As Single
    Private pX As Single
    Private pY As Single
    Private pXX As Single
    Private pYY As Single
    Private busy As Integer

    Public Picture1() As PictureBox

    Private Shared _instance As frmLessonJA

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'この呼び出しは、windows フォーム デザイナで必要です。
        Call InitializeComponent()
        ' The form is always a child of the shared MDI window, which is shown here too.
        Me.MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()
    End Sub

    Public Shared ReadOnly Property Instance As frmLessonJA
        Get
            ' A disposed form cannot be shown again, so a closed instance is replaced by a new
            ' one.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmLessonJA()
            End If

            Return _instance
        End Get
    End Property
    ' 科目別の授業の簡易表示枠 

    Private Sub Command1_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command1.Click

        On Error Resume Next
        Me.Close()
    End Sub
    Public Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' Each Command3 button's Tag picks the action: 0 next page, 1 previous page, 2 enlarge
        ' tiles, 3 shrink tiles.
        If Not IsNumeric(eventSender.Tag) Then Exit Sub

        Select Case CInt(eventSender.Tag)

            Case 0   '次の１２件
                ' The page does not move if its start would pass the last lesson, e.g. 30 lessons,
                ' Pcount 12, CurPoint 25 gives 37 > 30.
                If CurPoint + Pcount > gintLesson Then      '最終までいった

                Else
                    CurPoint = CurPoint + Pcount
                    frmLessonJA_Paint(Me)
                End If

            Case 1   '前の１２件
                If CurPoint > 1 Then
                    CurPoint = CurPoint - Pcount
                    ' Stepping back from a partial page can drop below 1, so it is clamped to the
                    ' first lesson.
                    If CurPoint < 1 Then CurPoint = 1
                    frmLessonJA_Paint(Me)
                Else

                End If


            Case 3
                If fonSZ > 2 Then
                    ' Both tile sides scale by (fonSZ-1)/fonSZ, so Paint's fonSZ = ViewXpL2/155
                    ' drops by exactly 1: default 1100 x 380 with fonSZ 7.097 becomes about 945 x
                    ' 326.5 with fonSZ 6.097.
                    ViewXpL2 = ViewXpL2 * (fonSZ - 1) / fonSZ
                    ViewYpL2 = ViewYpL2 * (fonSZ - 1) / fonSZ
                    fonSZ = fonSZ - 1
                    frmLessonJA_Paint(Me)
                Else

                End If

            Case 2
                ' Growth is allowed only while a tile, plus a margin of 100, stays narrower than
                ' the MDI window (its pixel width times 15).
                If ViewXpL2 + 100 < 15 * mdi2020.Instance.Width Then
                    ViewXpL2 = ViewXpL2 * (fonSZ + 1) / fonSZ
                    ViewYpL2 = ViewYpL2 * (fonSZ + 1) / fonSZ
                    fonSZ = fonSZ + 1
                    frmLessonJA_Paint(Me)
                Else

                End If

        End Select
        ' Raising Resize runs the layout again through frmLessonJA_Resize.
        OnResize(New System.EventArgs)
    End Sub
    '科目を検索し検索文字列が含まれている科目の詳細ウインドウを開きます
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Dim i As Integer
        Dim iname As String
        Dim xxfrom As frmLessonJS
        Static nz As Boolean
        Dim iexist As Integer
        Dim ii As Integer
        Dim objx As Object

        ' The static flag ignores a second click while a search is still running.
        If nz = True Then Exit Sub
        nz = True
        On Error GoTo REPORT

        If gintLesson > 0 Then
            iexist = 0
            iname = FenteRio.InhInputBox("検索する科目名称を入力してください" + vbCr + vbCr + "名称に検索文字列が含まれる科目の詳細ウインドウを開きます", "科目名称の検索", "", -1, -1)
            If Trim(iname) <> "" Then
                For ii = 1 To gintLesson
                    ' Each lesson whose trimmed name contains the text gets a detail window, but
                    ' the whole search ends at the first match that already has one open, which is
                    ' just raised.
                    If InStr(Trim(Lesson(ii).strName), Trim(iname)) Then
                        iexist = 1
                        ' gintLNO is set to the matched lesson before its detail window is looked
                        ' up or created.
                        gintLNO = ii
                        Me.WindowState = FormWindowState.Normal
                        For Each objx In mdi2020.Instance.MdiChildren
                            If "frmLessonJS" = objx.Name Then
                                If Val(objx.lblLesson.Text) = ii Then
                                    objx.Show()
                                    objx.WindowState = 0
                                    objx.BringToFront()
                                    nz = False
                                    Exit Sub
                                End If
                            End If
                        Next
                        xxfrom = New frmLessonJS
                        xxfrom.Show()
                        xxfrom.BringToFront()
                    End If
                Next
                If iexist = 0 Then
                    MsgBox("[" + iname + "]を含む科目が見つかりませんでした", vbCritical, "科目名称の検索")
                End If

            End If
        End If
        nz = False
        On Error Resume Next
        Exit Sub

REPORT:
        ' Any runtime error in the search ends here, clearing the busy flag and showing a
        ' resource-shortage message.
        Resume SHOWMES
SHOWMES:
        nz = False
        MsgBox("メモリまたはディスク容量が不足してきました", , "システムリソース不足")
    End Sub


    Private Sub frmLessonJA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim objx As Object
        ' The form stays disabled while the tile array and layout are built.
        Me.Enabled = False

        i = 0
        modeFLG = 0
        updateFLG = 0
        popupMODE = 0
        CurPoint = 1

        ' Removing before adding keeps one Click subscription per button even if Load runs more
        ' than once.
        RemoveHandler _Command3_0.Click, AddressOf Command3_Click
        AddHandler _Command3_0.Click, AddressOf Command3_Click
        RemoveHandler _Command3_1.Click, AddressOf Command3_Click
        AddHandler _Command3_1.Click, AddressOf Command3_Click
        RemoveHandler _Command3_2.Click, AddressOf Command3_Click
        AddHandler _Command3_2.Click, AddressOf Command3_Click
        RemoveHandler _Command3_3.Click, AddressOf Command3_Click
        AddHandler _Command3_3.Click, AddressOf Command3_Click

        Call sfrmEnableALLnMe(Me, False)
        sJSSETALL(False)

        CntMake.PictureBoxARM(Picture1, gintLesson, False)


        On Error GoTo REPORT

        ' A stored outer size of 0 means none was saved, so a default size scaled by
        ' GSngSysFntHRatio is used.
        If ViewXFL2 = 0 Then
            Me.Width = 394.66667 / GSngSysFntHRatio
            Me.Height = 271.2 / GSngSysFntHRatio
        Else
            Me.Width = ViewXFL2 / 15
            Me.Height = ViewYFL2 / 15
        End If
        If ViewXpL2 = 0 Then
            ViewXpL2 = 1100
            ViewYpL2 = 380
        End If

        ' Tiles take 105% of their size so neighbours keep a gap; with Width 800, ratio 1 and
        ' width 1100, XX = Int((12000-60)/1155) = 10.
        XX = Int((((15 * Me.Width) - (60 / GSngSysFntHRatio)) / (ViewXpL2 * 1.05)))
        yy = Int((((15 * Me.Height) - (820 / GSngSysFntHRatio)) / (ViewYpL2 * 1.05)))
        ' A form smaller than one tile still gets one column and one row, so Pcount is never 0.
        If XX = 0 Then XX = 1
        If yy = 0 Then yy = 1
        Pcount = XX * yy

        Call sfrmEnableALLnMe(Me, True)

        Me.Enabled = True

        ' When the combined guide counters pass 4, this form's counter is set to 2, so its
        ' first-use guide is skipped.
        If MESfrmClassJA + MESfrmLessonJA + MESfrmRoomJA + MESfrmTeachJA > 4 Then
            MESfrmLessonJA = 2
        End If
        If MESfrmLessonJA = 0 Then
            gstrGuideMES(1) = "登録されている授業や選択・合同・展開・ＴＴ授業の合計時数を一覧出来ます。" + vbCr + vbCr + "名称をダブルクリックして詳細ウインドウを開き内訳の明細を確認し編集を行います"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmLessonJA = 1
        End If
        Exit Sub
REPORT:
        Select Case Err.Number

            ' Error 7 retries the failing statement up to five times, then closes the form; any
            ' other error is reported and skipped.
            Case 7
                If i > 5 Then
                    MsgBox("メモリまたはディスクの作業領域が不足しています。処理を正常に続けられません。", MsgBoxStyle.Critical, "memory error")
                    Close()
                    Exit Sub
                Else
                    i = i + 1
                    Resume

                End If

        End Select
        MsgBox("Load Error " & Err.Number, MsgBoxStyle.Critical, "Load Error")
        Resume Next
    End Sub
    Public Sub frmLessonJA_Paint(ByVal eventSender As Object)
        Dim i As Integer
        If XX = 0 Or Me.WindowState = FormWindowState.Minimized Then Exit Sub
        Me.SuspendLayout()
        ' The flag is set to 2 only if it was 0 and cleared only if still 2, so a value set
        ' elsewhere survives the layout.
        If gintDAME = 0 Then gintDAME = 2
        ' Margins here (100 and 900) are larger than in Load (60 and 820), so the counts can
        ' differ slightly from Load's.
        XX = Int((((15 * Me.Width) - (100 / GSngSysFntHRatio)) / (ViewXpL2 * 1.05)))
        yy = Int((((15 * Me.Height) - (900 / GSngSysFntHRatio)) / (ViewYpL2 * 1.05)))
        If XX = 0 Then
            ' If not even one tile fits across, the form is widened so its client area holds one
            ' tile plus the margin.
            Me.Width = Math.Ceiling((ViewXpL2 * 1.05 + 100 / GSngSysFntHRatio) / 15) + Me.Width - Me.ClientSize.Width
            XX = 1
        End If
        If yy = 0 Then
            Me.Height = (ViewYpL2 * 1.05 + 900 / GSngSysFntHRatio) / 15
            yy = 1
        End If
        Pcount = XX * yy
        fonSZ = ViewXpL2 / 155
        If fonSZ > ViewYpL2 / 50 Then fonSZ = ViewYpL2 / 50
        fonSZW = fonSZ + 1


        pX = ViewXpL2 / 5
        pXX = (ViewXpL2 - 20) / 6
        pY = (ViewYpL2 - fonSZW) / 5
        pYY = (ViewYpL2 - fonSZW - 20) / 6
        ' Rounds CurPoint down to a page start, e.g. Pcount 12 and CurPoint 15 give
        ' Int(14/12)*12+1 = 13, so a resize keeps the page containing the old first tile.
        If Pcount > 1 Then CurPoint = Int((CurPoint - 1) / Pcount) * Pcount + 1
        If CurPoint > gintLesson Then CurPoint = 1
        If gintLesson >= 0 Then
            ' The tile array is rebuilt only when its upper bound no longer matches the lesson
            ' count; tiles use indexes 1 to gintLesson.
            If UBound(Picture1) = gintLesson Then
            Else
                PrePictureBox(Me, Picture1, gintLesson)
            End If
        End If
        On Error GoTo REPORT
        If gintLesson > 0 Then
            For i = 1 To gintLesson
                If ((i >= CurPoint) And (i < CurPoint + Pcount)) Then
                    Picture1(i).Width = ViewXpL2 / 15
                    Picture1(i).Height = ViewYpL2 / 15
                    ' Column is (i-1) Mod XX; this matches the position on the page only because
                    ' Pcount is a multiple of XX. E.g. XX 3, Pcount 6, i 8 gives column 1, row
                    ' Int(1/3) = 0.
                    Picture1(i).Left = ((((i - 1) Mod XX) * ViewXpL2 * 1.05) + (10 / GSngSysFntHRatio)) / 15
                    ' The 480 offset leaves a band at the top of the form above the first row.
                    Picture1(i).Top = (Int(((i - 1) Mod Pcount) / XX) * ViewYpL2 * 1.05 + (480 / GSngSysFntHRatio)) / 15

                    Picture1(i).Visible = True
                    Picture1_Paint(Picture1(i))
                    RemoveHandler Picture1(i).DoubleClick, AddressOf Picture1_DoubleClick
                    AddHandler Picture1(i).DoubleClick, AddressOf Picture1_DoubleClick
                    RemoveHandler Picture1(i).MouseUp, AddressOf Picture1_MouseUp
                    AddHandler Picture1(i).MouseUp, AddressOf Picture1_MouseUp

                Else
                    Picture1(i).Visible = False
                    ' Tiles off the current page are hidden and taken out of Controls; the
                    ' AddRange below puts the whole array back, hidden ones included.
                    Me.Controls.Remove(Picture1(i))


                End If
            Next
        Else

        End If
        Me.Controls.AddRange(Picture1)
        Me.ResumeLayout(False)
        If gintDAME = 2 Then gintDAME = 0
        Exit Sub
REPORT:
        ' For error 340 the tile's size is set again and the failing statement retried; other
        ' errors skip to the next statement.
        If Err.Number = 340 Then
            Picture1(i).Width = ViewXpL2 / 15
            Picture1(i).Height = ViewYpL2 / 15
            Resume
        End If
        Resume Next

    End Sub
    Private Sub frmLessonJA_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        frmLessonJA_Paint(Me)


    End Sub
    Private Sub frmLessonJA_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim objx As Object
        On Error Resume Next
        ' The window is restored to normal first, so the size saved below is the normal size and
        ' not the maximized one.
        WindowState = 0

        On Error Resume Next
        ' Every open detail window closes with this list.
        For Each objx In mdi2020.Instance.MdiChildren
            If "frmLessonJS" = objx.Name Then   '科目登録ウインドウ呼び出し

                objx.Close()

            End If
        Next

        ViewXFL2 = 15 * Me.Width
        ViewYFL2 = 15 * Me.Height
        SaveSetting("belneDexT", "SIZE", "ViewXpL2", CStr(ViewXpL2))
        SaveSetting("belneDexT", "SIZE", "ViewYpL2", CStr(ViewYpL2))
        SaveSetting("belneDexT", "SIZE", "ViewXFL2", CStr(ViewXFL2))
        SaveSetting("belneDexT", "SIZE", "ViewYFL2", CStr(ViewYFL2))
        ' Clearing XX makes any later layout call on this form return without work.
        XX = 0

    End Sub
    Public Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static nz As Boolean
        Dim i As Integer
        Dim objx As Object
        Dim xxfrom As frmLessonJS

        ' A tile's Tag holds its lesson index; a non-numeric Tag is ignored.
        If Not IsNumeric(eventSender.Tag) Then Exit Sub
        i = eventSender.Tag

        If nz = True Then Exit Sub
        nz = True

        gintLNO = i

        Me.WindowState = FormWindowState.Normal
        For Each objx In mdi2020.Instance.MdiChildren
            If "frmLessonJS" = objx.Name Then
                ' An open detail window showing this lesson is raised instead of opening a
                ' duplicate.
                If Val(objx.lblLesson.Text) = i Then
                    objx.Show()
                    objx.WindowState = 0
                    objx.BringToFront()
                    nz = False
                    Exit Sub
                End If
            End If
        Next

        xxfrom = New frmLessonJS
        xxfrom.Show()
        xxfrom.BringToFront()

        nz = False


    End Sub

    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        ' MouseButtons.Left is &H100000 and Right &H200000, so integer division gives 1 for left
        ' and 2 for right.
        Dim eButton As Integer = eventArgs.Button \ &H100000
        Dim eShift As Integer = Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift))
        Dim eX As Single = eventArgs.X
        Dim eY As Single = eventArgs.Y
        Dim i As Integer

        If Not IsNumeric(eventSender.Tag) Then Exit Sub
        i = eventSender.Tag
        If eButton = 2 Then '右ボタン

            ' The clicked lesson and the current page start are handed over before the shared
            ' popup opens.
            popupDEF1.popCINDEX = i
            popupDEF1.gcurPoint = CurPoint
            gintLNO = i
            ' Only menu items 3, 5, 6 and 9 of the shared popup are shown for a lesson tile.
            mdi2020.Instance.menuClassJM(1).Visible = False
            mdi2020.Instance.menuClassJM(2).Visible = False
            mdi2020.Instance.menuClassJM(3).Visible = True
            mdi2020.Instance.menuClassJM(4).Visible = False
            mdi2020.Instance.menuClassJM(5).Visible = True
            mdi2020.Instance.menuClassJM(6).Visible = True
            mdi2020.Instance.menuClassJM(7).Visible = False
            mdi2020.Instance.menuClassJM(8).Visible = False
            mdi2020.Instance.menuClassJM(9).Visible = True
            mdi2020.Instance.menuClassJM(10).Visible = False
            mdi2020.Instance.popupClassJ.Show(eventSender, eX, eY)
            Exit Sub

        End If

    End Sub
    Public Sub Picture1_Paint(ByVal eventSender As Object)
        Dim i As Integer
        Dim a1 As Integer, a4 As Integer, a5 As Integer
        Dim a6 As Integer, a7 As Integer
        Dim sx As Single, sy As Single
        Dim g As Graphics

        If Not IsNumeric(eventSender.Tag) Then Exit Sub
        i = eventSender.Tag


        ' Hidden tiles and calls before the first layout (fonSZ 0) draw nothing.
        If Picture1(i).Visible = False Or fonSZ = 0 Then Exit Sub
        FenteRio.ClsP(Picture1(i))
        g = Graphics.FromImage(Picture1(i).Image)
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        ' a6 is drawn below as the lesson's total hours.
        a1 = fLJcheck(i, a4, a5, a6, a7)

        Picture1(i).BackColor = ColorTranslator.FromOle(14737632)
        Picture1(i).Font = FenteRio.CFontSize(Picture1(i).Font, fonSZ)
        sx = 10
        sy = 0
        ' The name line uses the lesson's own colour only when gintLColorFlg is positive; the
        ' total line is always black.
        If gintLColorFlg > 0 Then
            Picture1(i).ForeColor = ColorTranslator.FromOle(Lesson(i).lngColor)
        Else
            Picture1(i).ForeColor = ColorTranslator.FromOle(0)
        End If

        sx = 0
        sy = fonSZ * 1.333F * 0.1
        PSTRMaker(sx, sy, Picture1(i).Font, Picture1(i).ForeColor, g, Trim(Lesson(i).strName) + " 科目")

        Picture1(i).ForeColor = ColorTranslator.FromOle(0)

        sx = fonSZ
        sy = fonSZ * 1.333F * 1.2
        PSTRMaker(sx, sy, Picture1(i).Font, Picture1(i).ForeColor, g, "合計: " + CStr(a6) + " 時間")
        ' The Graphics object wraps the tile's image and is released after both lines are drawn.
        g.Dispose()

    End Sub

    Private Sub frmLessonJA_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown


        ' The first layout runs once the form is visible, with its final size.
        frmLessonJA_Paint(Me)

    End Sub
End Class

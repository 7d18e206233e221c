' A tiled list of subjects (lessons): each entry of the global Lesson array gets one PictureBox
' from Picture1, laid out in pages of XX columns by yy rows, and the user moves through the pages
' with paging and zoom buttons. frmLessonA_Paint works out the grid size from the form size and
' ViewXpL/ViewYpL, then places, shows and redraws the boxes on the current page. Picture1_Paint
' draws each tile. Depending on MojFLGL, a tile is either a day-by-hour grid of slot symbols or a
' text summary of the subject's options. The checkboxes change global display flags and repaint
' every window, and the buttons add, search, sort or edit subjects through other forms. sFin is
' cleared while painting is under way, so the checkbox handlers ignore the state changes that Load
' and Paint make themselves.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Text
Public Class frmLessonA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Number of tile columns that fit across the form; Paint also uses zero to mean no layout has
    ''' been worked out yet.
    ''' </summary>
    Dim XX As Integer

    ''' <summary>
    ''' Tiles per page, XX * yy; paging and the page-start snapping in Paint both step by this
    ''' amount.
    ''' </summary>
    Dim Pcount As Integer

    Dim yy As Integer

    ''' <summary>
    ''' Lesson index (1-based) of the first tile on the current page; Paint keeps it at 1 + a
    ''' multiple of Pcount.
    ''' </summary>
    Dim CurPoint As Integer
    Dim modeFLG As Integer
    Dim updateFLG As Integer

    Dim popupMODE As Integer

    ''' <summary>
    ''' Base drawing size for a tile. Paint recomputes it from ViewXpL / 26 / gintDay, so the zoom
    ''' buttons change it only through ViewXpL. For example, gintDay 5 and ViewXpL 650 give fonSZ 5.
    ''' </summary>
    Dim fonSZ As Single
    Dim fonSZW As Single

    ''' <summary>
    ''' Width of one slot cell in the grid view, 80% of the per-day pitch pXX after the same
    ''' division by 15.
    ''' </summary>
    Dim pX As Single
    Dim pY As Single
    ''' <summary>
    ''' Per-day horizontal pitch for grid cells; pYY is the matching per-hour pitch below the name
    ''' line.
    ''' </summary>
    Dim pXX As Single
    Dim pYY As Single

    Dim busy As Integer
    ''' <summary>
    ''' Indexed by lesson number, with index 0 unused by the tile loop. Paint rebuilds the array
    ''' whenever its upper bound differs from gintLesson.
    ''' </summary>
    Public Picture1() As PictureBox

    ''' <summary>
    ''' False while Load has not finished and while Paint is running; the event handlers return
    ''' early then.
    ''' </summary>
    Dim sFin As Boolean = False

    Private Sub Check1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.CheckStateChanged

        ' Setting CheckState from Load or Paint raises this event, so returning here stops a
        ' repaint from starting another repaint.
        If sFin = False Then Exit Sub

        ' CheckR is disabled in text mode because class abbreviations are drawn only in the grid
        ' branch of Picture1_Paint.
        If Check1.CheckState = 1 Then 'Yes
            MojFLGL = 1
            CheckR.Enabled = False
        Else
            MojFLGL = 0
            CheckR.Enabled = True
        End If
        sfrmPaintALL()

    End Sub

    Private Sub Check2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.CheckStateChanged

        Dim i As Integer
        Dim J As Integer
        Dim mesret As Integer
        Dim Z As Integer
        Dim MaxZ As Integer
        Dim MESCHK As String

        If sFin = False Then Exit Sub

        If Check2.CheckState = 1 Then 'Yes
            gintLColorFlg = 1
            If gintLesson > 0 Then

                ' Auto-coloring is offered only when no subject has a color yet; any non-zero
                ' lngColor skips the prompt.
                Z = 0

                For i = 1 To gintLesson
                    If Lesson(i).lngColor <> 0 Then
                        Z = 1
                        Exit For
                    End If
                Next

                If Z = 0 Then
                    mesret = MsgBox("科目のカラーを自動設定しますか", MsgBoxStyle.YesNo, "カラーの使用")
                    ' 6 is the MsgBox result for Yes.
                    If mesret = 6 Then 'Yes
                        ' MaxZ is the highest slot used in gstrColor. Slot 0 stays empty, so the
                        ' first distinct strZoku2 goes to slot 1 and gets glngColorTBL(1).
                        MaxZ = 0
                        For J = 0 To 32
                            gstrColor(J) = ""
                        Next J

                        For i = 1 To gintLesson
                            Lesson(i).lngColor = 0
                            If Trim(Lesson(i).strZoku2) <> "" Then
                                ' Looks up an earlier subject with the same trimmed strZoku2, so
                                ' subjects in the same group share one color. For example,
                                ' "A","B","A" get table colors 1, 2 and 1.
                                For Z = 0 To MaxZ
                                    If Trim(Lesson(i).strZoku2) = gstrColor(Z) Then
                                        Lesson(i).lngColor = glngColorTBL(Z)
                                        Exit For
                                    End If
                                Next
                                If Lesson(i).lngColor = 0 Then
                                    ' Once 32 groups are used, MaxZ stops at 32 and later new
                                    ' groups overwrite slot 32, sharing its color.
                                    If MaxZ < 32 Then
                                        MaxZ = MaxZ + 1
                                    End If
                                    gstrColor(MaxZ) = Trim(Lesson(i).strZoku2)
                                    Lesson(i).lngColor = glngColorTBL(MaxZ)
                                End If
                            End If
                        Next

                        ' Subjects still uncolored (empty strZoku2) are colored by runs of the
                        ' same first name character, continuing after the group colors. For
                        ' example, with MaxZ 2 and names "国語","国文","数学", they get colors 3, 3 and
                        ' 4.
                        MESCHK = ""
                        Z = MaxZ
                        For i = 1 To gintLesson
                            If Lesson(i).lngColor = 0 Then
                                If VB.Left(Lesson(i).strName, 1) <> MESCHK Then
                                    MESCHK = VB.Left(Lesson(i).strName, 1)
                                    Z = Z + 1
                                    ' Wraps back to 1 past 32, so slot 0 of the color table is not
                                    ' used here either.
                                    If Z > 32 Then
                                        Z = 1
                                    End If
                                End If
                                Lesson(i).lngColor = glngColorTBL(Z)
                            End If
                        Next

                    End If
                End If
            End If

        Else
            gintLColorFlg = 0
        End If
        sfrmPaintALL()

    End Sub

    Private Sub CheckR_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckR.CheckStateChanged

        If sFin = False Then Exit Sub

        If CheckR.CheckState = 1 Then 'Yes
            RyakFLGL = 1
        Else
            RyakFLGL = 0
        End If
        ' Persists the abbreviation setting with VB SaveSetting, under the same app and section
        ' that FormClosing uses for the view sizes.
        SaveSetting("belneDexT", "SIZE", "RyakFLGL", RyakFLGL)
        sfrmPaintALL()

    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        On Error Resume Next

        Me.Close()

    End Sub

    Public Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1

        ' Called with the index the new subject is about to receive, before gintLesson and the
        ' arrays grow.
        sItteL(gintLesson + 1)

        gintLesson = gintLesson + 1
        ' Lesson and InLesson2020 are resized together so they stay parallel by lesson index.
        ReDim Preserve Lesson(gintLesson)
        ReDim Preserve InLesson2020(gintLesson)

        On Error Resume Next

        Lesson(gintLesson) = New tblLesson(gintKihon)

        Lesson(gintLesson).intNum = gintLesson
        Lesson(gintLesson).strName = "新規"
        Lesson(gintLesson).strName1 = "新規"
        Lesson(gintLesson).strName2 = "新規"
        Lesson(gintLesson).strsCHOOL = gstrGakkoFLG

        Lesson(gintLesson).intLEN = 1
        InLesson2020(gintLesson) = New TblIN2020(True)

        ' True when the new subject falls past the current page. It then jumps to the page holding
        ' it. For example, with Pcount 4, CurPoint 1 and gintLesson now 5, 5+1-4=2 > 1, so
        ' CurPoint = Int(4/4)*4+1 = 5.
        If gintLesson + 1 - Pcount > CurPoint Then
            CurPoint = Int((gintLesson - 1) / Pcount) * Pcount + 1
        End If

        frmLessonA_Paint(Me)

    End Sub

    Public Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        ' The four paging and zoom buttons share this handler, told apart by their Tag: 0 next
        ' page, 1 previous page, 2 enlarge, 3 shrink.
        Dim index As Integer = eventSender.Tag

        On Error Resume Next

        Select Case index
            Case 0
                If CurPoint + Pcount <= gintLesson Then
                    If gintLesson > 0 Then
                        If gintLesson > Pcount Then
                            For Each AAA As PictureBox In Picture1
                            Next
                        End If
                    End If
                    ' Moves forward only while a lesson exists at the next page start, so the last
                    ' page can be partly filled but never empty.
                    CurPoint = CurPoint + Pcount
                    frmLessonA_Paint(Me)
                End If

            Case 1
                If CurPoint > 1 Then
                    If gintLesson > 0 Then
                        If gintLesson > Pcount Then
                            For Each AAA As PictureBox In Picture1
                            Next
                        End If
                    End If


                    ' Going back can undershoot when the page size has changed; it is clamped to
                    ' 1, and Paint snaps it to a page start afterwards.
                    CurPoint = CurPoint - Pcount
                    If CurPoint < 1 Then
                        CurPoint = 1
                    End If
                    frmLessonA_Paint(Me)
                End If

            Case 3
                If fonSZ > 2 Then
                    If gintLesson > 0 Then
                        If gintLesson > Pcount Then
                            For Each AAA As PictureBox In Picture1
                            Next
                        End If
                    End If

                    ' Shrinks in steps of 1 and only while fonSZ > 2, so the smallest reachable
                    ' size is 2. ViewXpL = gintDay*26*fonSZ, so Paint derives the same fonSZ back.
                    ' ViewYpL adds one extra row of 26*fonSZ for the name line.
                    fonSZ = fonSZ - 1
                    ViewXpL = gintDay * 26 * fonSZ
                    ViewYpL = gintHour * 26 * fonSZ + (26 * fonSZ)

                    frmLessonA_Paint(Me)
                End If

            Case 2
                ' Enlarging is allowed while one tile, plus gintDay*20, is narrower than 15 times
                ' the MDI parent's width.
                If ViewXpL + (gintDay * 20) < 15 * mdi2020.Instance.Width Then
                    If gintLesson > 0 Then
                        If gintLesson > Pcount Then
                            For Each AAA As PictureBox In Picture1
                            Next
                        End If
                    End If
                    fonSZ = fonSZ + 2

                    ViewXpL = gintDay * 26 * fonSZ
                    ViewYpL = gintHour * 26 * fonSZ + (26 * fonSZ)

                    frmLessonA_Paint(Me)

                End If


        End Select

    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' After the sort dialog, lessons are renumbered and dependent data is reset through
        ' sJSSETALL before every window repaints.
        frmLSort.Instance.ShowDialog(mdi2020.Instance)
        ReNumLesson()
        sJSSETALL(True)
        sfrmPaintALL()
    End Sub

    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        frmMeisyoAdd.Instance.Meisyou.Text = "科目"
        frmMeisyoAdd.Instance.ShowDialog(mdi2020.Instance)
    End Sub

    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click

        ' Static, so the flag survives between clicks and blocks a second search while an input
        ' box or message is still open.
        Static nx As Boolean
        Dim I As Integer

        If nx = True Then
            '再入の抑止
            Exit Sub
        End If

        nx = True

        On Error GoTo ERRORTAISYO
        Dim bufFRM As Form

        Dim cnt As Integer
        Dim mstr As String

        Dim mesVB As Object

        ' One detail form is created up front for the first match without an open window; each
        ' later such match gets a new one, which its Load fills for gintLNO.
        bufFRM = New frmLessonS

        If gintLesson = 0 Then
            GoTo EXIT_Renamed
        End If

        cnt = 0
        mstr = ""

        mstr = FenteRio.InhInputBox("検索する科目名称を入力してください" & vbCrLf & vbCrLf & "名称に検索文字列が含まれる科目の詳細設定ウインドウを開きます", "科目名称の検索", "", -1, -1)

        If Trim(mstr) = "" Then
            GoTo EXIT_Renamed
        End If

        For I = 1 To gintLesson

            ' InStr returns the match position, and any non-zero position counts as True here.
            If InStr(Trim(Lesson(I).strName), Trim(mstr)) Then
                cnt = 1
                gintLNO = I

                Me.WindowState = System.Windows.Forms.FormWindowState.Normal
                ' If this subject already has an open detail window, it is brought forward and the
                ' whole search ends there, so later matches are not opened.
                For Each mesVB In Me.MdiParent.MdiChildren
                    If "frmLessonS" = mesVB.Name Then
                        If Val(mesVB.lblLesson.Text) = I Then
                            mesVB.Show()
                            mesVB.WindowState = 0
                            mesVB.BringToFront()
                            If Not bufFRM.Visible Then bufFRM.Dispose()
                            nx = False
                            Exit Sub
                        End If
                    End If
                Next mesVB
                ' A form that was already shown for an earlier match is replaced by a fresh one,
                ' so each match gets its own window.
                If bufFRM.Visible Then bufFRM = New frmLessonS
                bufFRM.Show()
                bufFRM.BringToFront()
            End If
        Next

        If cnt = 0 Then
            MsgBox("[" & mstr & "]" & "を含む科目が見つかりませんでした", vbCritical, "科目名称の検索")
        End If

EXIT_Renamed:
        If Not bufFRM.Visible Then bufFRM.Dispose()
        nx = False

        On Error GoTo 0

        Exit Sub
' Any runtime error jumps here; Resume NEXT1 clears the error, then the resource message is shown
' and the guard is released.
ERRORTAISYO: 
        Resume NEXT1

NEXT1: 

        MsgBox("メモリまたはディスク容量が不足してきました", , "システムリソース不足")
        nx = False

    End Sub

    Private Sub frmLessonA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim I1 As Integer

        ' The form stays disabled, and sFin stays False, until the first layout is done.
        Me.Enabled = False 'New

        gLessonAFLG = 1
        I1 = 0
        modeFLG = 0
        updateFLG = 0

        popupMODE = 0

        CurPoint = 1

        Call sfrmEnableALLnMe(Me, False)
        Check1.CheckState = MojFLGL
        Check2.CheckState = gintLColorFlg
        CheckR.CheckState = RyakFLGL

        '100系写り込み解消
        RemoveHandler _Command3_0.Click, AddressOf Command3_Click
        ' Removing before adding leaves exactly one subscription on each button even if Load runs
        ' again.
        AddHandler _Command3_0.Click, AddressOf Command3_Click
        RemoveHandler _Command3_1.Click, AddressOf Command3_Click
        AddHandler _Command3_1.Click, AddressOf Command3_Click
        RemoveHandler _Command3_2.Click, AddressOf Command3_Click
        AddHandler _Command3_2.Click, AddressOf Command3_Click
        RemoveHandler _Command3_3.Click, AddressOf Command3_Click
        AddHandler _Command3_3.Click, AddressOf Command3_Click

        On Error GoTo ERRORTAISYO:
        ' Creates the PictureBox array for gintLesson subjects before any layout uses it.
        If gintLesson >= 0 Then
            CntMake.PictureBoxARM(Picture1, gintLesson, False)
            ' ViewXFL/ViewYFL hold the size saved at the last close, multiplied by 15. Multiplying
            ' by 1/15 restores it: a saved 6000 gives Width 400. Zero means nothing was saved, and
            ' 386 x 271 is used instead.
            If ViewXFL = 0 Then
                Me.Width = 386
                Me.Height = 271
            Else
                Me.Width = 0.06666666666666667 * ViewXFL
                Me.Height = 0.06666666666666667 * ViewYFL
            End If

            ' The default 130 per day equals 26 * 5, which makes the initial fonSZ 5.
            If ViewXpL = 0 Then
                ViewXpL = gintDay * 130
                ViewYpL = gintHour * 130 + 130
            End If


            ' Same column and row fit as in Paint, but the row margin here is 820 and not 1120.
            ' Paint recomputes both on its first run.
            XX = Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpL * 1.05))
            yy = Int((15 * Me.Height - 820 / GSngSysFntHRatio) / (ViewYpL * 1.05))
            If XX = 0 Then
                XX = 1
            End If
            If yy = 0 Then
                yy = 1
            End If
            Pcount = XX * yy


            Call sfrmEnableALLnMe(Me, True)

            Me.frmLessonA_Paint(Me)

        End If

        sFin = True
        Me.Enabled = True 'New

        'Display guide
        If MESfrmLessonA = 0 Then
            If gintLesson = 0 Then
                gstrGuideMES(1) = "科目の登録や編集を行います。[追加]や[ファイルから追加取込]ボタンで科目を登録します。" & vbCrLf & vbCrLf & "[追加]ボタンを一度クリックすると末尾に「新規」の名称の科目が登録されます。" & vbCrLf & vbCrLf & "名称部分をダブルクリックして詳細ウインドウを開き名称の編集や詳細設定を行います。" & vbCrLf & vbCrLf & "名称の簡単設定を行うとまとめて初期入力が可能です"
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True
                gintGuideNum = 0
            Else
                gstrGuideMES(1) = "科目の編集や追加登録をおこないます。拡大や縮小のボタンで表示サイズを変更出来ます。" & vbCrLf & vbCrLf & "タイルのように表示されている科目をダブルクリックすると詳細設定のウインドウがひらきます。" & vbCrLf & vbCrLf & "名称や略称の編集や科目毎のオプションは詳細設定ウインドウで行います"
                gintGuideFLG = 1
                frmAutoReport.Instance.Visible = True
                gintGuideNum = 0
                MESfrmLessonA = 1
            End If
        End If

        Exit Sub

        '100系写り込み解消
ERRORTAISYO:
        ' Error 7 retries the failing statement up to six times with Resume. After that the form
        ' closes. Other errors are reported and skipped with Resume Next.
        Select Case Err.Number
            Case 7
                If I1 > 5 Then
                    MsgBox("メモリまたはディスクの作業領域が不足しています。処理を正常に続けられません。", vbCritical, "memory error")
                    Me.Close()
                    Exit Sub
                Else
                    I1 = I1 + 1
                    Resume 'long対応
                End If

            Case Else
                MsgBox("Load Error " & Err.Number, vbCritical, "Load Error")

        End Select

        Resume Next
    End Sub
    Private Sub Command7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Command7.Click
        frmLessonOPTSel.Instance.ShowDialog(mdi2020.Instance)
    End Sub


    Public Sub frmLessonA_Paint(ByVal eventSender As System.Object)

        '100系写り込み解消
        sFin = False

        ' XX is zero until Load has measured the form, and a minimized form has no room, so
        ' nothing is laid out. sFin is restored before leaving.
        If XX = 0 Or Me.WindowState = FormWindowState.Minimized Then
            sFin = True
            Exit Sub
        End If

        '100系写り込み解消
        Check2.CheckState = gintLColorFlg

        ' gintDAME 2 set here is returned to 0 at the end of a successful pass. A value already
        ' set elsewhere is left alone.
        If gintDAME = 0 Then gintDAME = 2

        '並べ替え処理
        XX = Int((15 * Me.Width - 60 / GSngSysFntHRatio) / (ViewXpL * 1.05))
        ' Rows use a 1120 margin for the buttons above the tiles. Each tile slot takes 1.05 of its
        ' size to leave a gap.
        yy = Int((15 * Me.Height - 1120 / GSngSysFntHRatio) / (ViewYpL * 1.05))
        ' When not even one column fits, the form is widened to one tile so the page never holds
        ' zero tiles.
        If XX = 0 Then
            Me.Width = 0.06666666666666667 * (ViewXpL * 1.05)
            XX = 1
        End If
        If yy = 0 Then

            Me.Height = 0.06666666666666667 * (ViewYpL * 1.05 + 1120) '100系写り込み解消
            yy = 1
        End If

        ' Both factors are at least 1 here, so Pcount is never zero and the Mod and division below
        ' are safe from zero.
        Pcount = XX * yy

        '100系写り込み解消
        fonSZ = ViewXpL / 26 / gintDay
        ' Takes the smaller of the per-day and per-hour sizes. Because ViewYpL carries an extra
        ' row, the per-day size normally wins.
        If fonSZ > ViewYpL / 26 / gintHour Then
            fonSZ = ViewYpL / 26 / gintHour
        End If

        fonSZW = fonSZ * 1.3

        ' The 80 is a margin taken off the tile before it is split per day. For example, ViewXpL
        ' 650 and gintDay 5 give pXX = 114/15 = 7.6 and pX = 6.08.
        pX = ((ViewXpL - 80) / gintDay) * 0.8 / 15
        '70系の修正３
        pXX = ((ViewXpL - 80) / gintDay) / 15

        ' The vertical pitch also leaves fonSZW at the top for the subject name.
        pY = ((ViewYpL - fonSZW - 80) / gintHour) * 0.8 / 17
        pYY = (ViewYpL - fonSZW - 80) / gintHour / 17

        ' Snaps CurPoint to the start of a page for the current Pcount. For example, CurPoint 7
        ' with Pcount 4 gives Int(1.5) * 4 + 1 = 5. With Pcount 1 every index already starts a
        ' page.
        If Pcount > 1 Then
            CurPoint = Int(((CurPoint - 1) / Pcount)) * Pcount + 1
        End If
        If CurPoint > gintLesson Then
            CurPoint = 1
        End If

        If gintLesson >= 0 Then
            ' Rebuilds the boxes when subjects were added or removed since the last layout.
            If Picture1.Length - 1 <> gintLesson Then
                '100系写り込み解消
                CntMake.PrePictureBox(Me, Picture1, gintLesson)


            End If
        End If

        On Error GoTo ERRORTAISYO
        Me.SuspendLayout()


        Me.Text = "科目：　" & gintLesson & "科目"

        If gintLesson > 0 Then
            '100系写り込み解消
            For I As Integer = 1 To gintLesson
                ' Only tiles on the current page are sized, placed, redrawn and wired. The rest
                ' are hidden and taken off the form.
                If I >= CurPoint And I < CurPoint + Pcount Then


                    Picture1(I).Width = 0.06666666666666667 * ViewXpL
                    Picture1(I).Height = 0.06666666666666667 * ViewYpL

                    ' The column is (I-1) Mod XX. Because CurPoint-1 is a multiple of Pcount, and
                    ' so of XX, the first tile on a page is in column 0.
                    Picture1(I).Left = 0.06666666666666667 * (Int(((I - 1) Mod XX)) * (ViewXpL * 1.05) + 10)

                    ' The row is the position within the page divided by XX. For example, with XX
                    ' 3, Pcount 6 and I 8: (7 Mod 6)=1, and Int(1/3)=0 gives row 0.
                    Picture1(I).Top = 0.06666666666666667 * (Int(((I - 1) Mod Pcount) / XX) * ViewYpL * 1.05 + 780 / GSngSysFntHRatio)
                    '100系写り込み解消
                    Picture1(I).Visible = True
                    Call Picture1_Paint(Me.Picture1(I))
                    ' The remove-then-add pair keeps one handler per box across repeated paints.
                    RemoveHandler Picture1(I).DoubleClick, AddressOf Picture1_DoubleClick
                    AddHandler Picture1(I).DoubleClick, AddressOf Picture1_DoubleClick
                    RemoveHandler Picture1(I).MouseUp, AddressOf Picture1_MouseUp
                    AddHandler Picture1(I).MouseUp, AddressOf Picture1_MouseUp
                Else
                    Picture1(I).Visible = False
                    Me.Controls.Remove(Picture1(I))
                End If
            Next

        End If

        ' Adds the whole array back, including the boxes hidden and removed above, so each box
        ' stays owned by the form.
        Me.Controls.AddRange(CType(Picture1, PictureBox()))
        Me.ResumeLayout(True)
        '100系写り込み解消
        If gintDAME = 2 Then gintDAME = 0
        sFin = True

        Exit Sub

        '100系写り込み解消
ERRORTAISYO:
        ' Error 340 retries the same statement with Resume; any other error skips it with Resume
        ' Next.
        If Err.Number = 340 Then 'コントロールは作成済みでインデックスは欠落 ...
            Resume
        End If
        Resume Next

    End Sub


    Private Sub frmLessonA_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize

        ' Resize events raised by Paint's own width and height changes are ignored, because sFin
        ' is False during Paint.
        If sFin = False Then Exit Sub
        frmLessonA_Paint(Me)


    End Sub

    Private Sub frmLessonA_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Dim mesVB As Object

        '100系保存されない
        On Error Resume Next
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        On Error Resume Next
        '100系窓が残る
        For Each mesVB In Me.MdiParent.MdiChildren
            ' Detail windows are closed before the sizes are saved.
            If "frmLessonS" = mesVB.Name Then
                mesVB.Close()
                Application.DoEvents()
            End If
        Next mesVB

        ' Stores the size multiplied by 15, which Load divides back down.
        ViewXFL = 15 * Me.Width
        ViewYFL = 15 * Me.Height

        SaveSetting("belneDexT", "SIZE", "ViewXpL", ViewXpL)
        SaveSetting("belneDexT", "SIZE", "ViewYpL", ViewYpL)
        SaveSetting("belneDexT", "SIZE", "ViewXFL", ViewXFL)
        SaveSetting("belneDexT", "SIZE", "ViewYFL", ViewYFL)

        gLessonAFLG = 0

    End Sub

    Public Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Static ny As Boolean
        Dim Index As Integer
        Dim mesVB As Object


        ' Only boxes whose Tag is a number react, and the Tag is the lesson index.
        If IsNumeric(eventSender.Tag) = False Then Exit Sub
        Index = eventSender.Tag
        ' Static flag that ignores double clicks arriving before this one has finished opening a
        ' window.
        If ny = True Then Exit Sub
        ny = True

        gintLNO = Index

        '100系窓が残る
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        For Each mesVB In Me.MdiParent.MdiChildren
            If "frmLessonS" = mesVB.Name Then
                ' An open detail window is matched by the lesson number in its lblLesson label.
                If CShort(Val(mesVB.lblLesson.Text)) = CShort(Index) Then
                    mesVB.Show()
                    mesVB.WindowState = 0 'New
                    mesVB.BringToFront()
                    ny = False
                    Exit Sub
                End If
            End If
        Next mesVB

        ' gintLNO was set above, before this new window is created.
        Dim a As Form = New frmLessonS
        a.Show()
        a.BringToFront()
        ny = False

    End Sub

    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        ' MouseButtons.Right is &H200000, so integer division gives 2, while Left gives 1.
        Dim Button As Integer = eventArgs.Button \ &H100000
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And Keys.Shift) = Keys.Shift))
        Dim x As Single = eventArgs.X
        Dim y As Single = eventArgs.Y
        Dim Index As Integer
        If IsNumeric(eventSender.Tag) = False Then Exit Sub
        Index = eventSender.Tag
        ' Right-click records the clicked lesson and the current page start in popupDEF1 before
        ' showing the popup at the click point.
        If Button = 2 Then
            popupDEF1.popLINDEX = Index
            popupDEF1.gcurPoint = CurPoint
            Call mdi2020.Instance.popupLesson.Show(eventSender, x, y)
        End If


    End Sub

    Public Sub Picture1_Paint(ByVal eventSender As Object)

        Dim ATCNT As Integer
        Dim Index As Integer
        Dim X As Single
        Dim Y As Single
        Dim X1 As Single
        Dim Y1 As Single
        Dim sX As Single
        Dim sY As Single
        Dim I1 As Integer
        Dim SIKANF As Integer
        Dim KIJYUN As Integer
        Dim wPSingle As Integer
        Dim SIKAN As Integer
        Dim KIJYUN2 As Integer

        Const wJYUSUU As Single = 2

        If IsNumeric(eventSender.Tag) = False Then Exit Sub
        Index = eventSender.Tag

        ' Boxes with an index above gintLesson are left alone, for example after subjects were
        ' removed and before the array is rebuilt.
        If Index > gintLesson Then Exit Sub

        '100系写り込み解消
        On Error Resume Next

        ' Hidden boxes and a zero size are skipped, so the tile loop in Paint decides what gets
        ' drawn.
        If Picture1(Index).Visible = False Or fonSZ = 0 Then Exit Sub

        ClsP(Picture1(Index))

        ' Drawing goes into the box's Image bitmap and not onto the screen, and is disposed at the
        ' end.
        Dim gg As Graphics = Graphics.FromImage(Picture1(Index).Image)
        gg.TextRenderingHint = TextRenderingHint.AntiAlias

        '100系写り込み解消
        If gintLColorFlg > 0 Then
            Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(Index).lngColor)
        Else
            Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)  '黒
        End If


        '80系の修正２
        Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ)
        X = 1
        Y = 0.05
        PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, Trim(Lesson(Index).strName))

        ' MojFLGL 0 draws a gintDay by gintHour grid of slot symbols. Any other value draws the
        ' text summary in the Else branch.
        If MojFLGL = 0 Then

            For X1 = 1 To gintDay

                ' Cell origin: X1 2 with pXX 7.6 gives 7.6 + 0.76 = 8.36.
                X = pXX * (X1 - 1) + pXX * 0.1

                For Y1 = 1 To gintHour

                    Y = pYY * (Y1 - 1) + fonSZW

                    ' The symbol index starts from the subject's option value, with 90–91 mapped
                    ' to 41 and 99 to 49.
                    I1 = Lesson(Index).iOPT.iNM(X1, Y1)
                    Select Case I1
                        Case 90 To 91
                            I1 = 41
                        Case 99
                            I1 = 49
                    End Select

                    ' A non-zero placement option for this slot replaces the symbol. Values in
                    ' 0–9, 24–29 and 34–39, and unlisted values, keep the option-based symbol.
                    Select Case InLesson2020(Index).DDHH(X1)(Y1).intHOPT(1)

                        Case 0 To 3, 4 To 9
                        Case 10
                            I1 = 2
                        Case 11 To 13
                            I1 = 58
                        Case 20
                            I1 = 6
                        Case 21 To 23
                            I1 = 62
                        Case 24 To 29
                        Case 30
                            I1 = 3
                        Case 31 To 33
                            I1 = 59
                        Case 34 To 39
                        Case 40
                            I1 = 4
                        Case 41 To 43
                            I1 = 60
                        Case 90 To 91
                            I1 = 33
                        Case 99
                            I1 = 49
                        Case Else
                    End Select


                    ' The chosen symbol is drawn into a cell pX wide and pY high at X, Y.
                    PRcaMaker(ClsO(I1), gg, X, Y, pX, pY)

                    ' Red outline when the global mask is active (its 0,0 entry non-zero) and this
                    ' cell is masked.
                    If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(X1, Y1) > 0 Then
                        POLNMaker(gg, X, Y, X + pX, Y + pY, RGB(255, 0, 0), 2)

                    End If

                    If fTeachMASKCheck(InLesson2020(Index).DDHH(X1)(Y1).intNum(1), InLesson2020(Index).DDHH(X1)(Y1).intHOPT(1), InLesson2020(Index).DDHH(X1)(Y1).intKnum(1)) Then
                        POLNMaker(gg, X, Y, X + pX - 1, Y + pY, RGB(255, 0, 0), 2)

                    End If
                    If fClassMASKCheck(InLesson2020(Index).DDHH(X1)(Y1).intNum(1), InLesson2020(Index).DDHH(X1)(Y1).intHOPT(1), InLesson2020(Index).DDHH(X1)(Y1).intKnum(1)) Then
                        POLNMaker(gg, X, Y + pY / 2, X + pX - 1, Y + pY / 2, RGB(255, 0, 0), 2)

                    End If
                    If (gintLessonMASK > 0 And Lesson(Index).optMASK > 0) Or fLessonMASKCheck(InLesson2020(Index).DDHH(X1)(Y1).intNum(1), InLesson2020(Index).DDHH(X1)(Y1).intHOPT(1), InLesson2020(Index).DDHH(X1)(Y1).intKnum(1)) Then
                        POLNMaker(gg, X, Y + pY / 2, X + pX - 1, Y + pY / 2, RGB(255, 0, 0), 2)
                    End If

                    ' In abbreviation mode, a cell with an assigned class shows its short name.
                    ' The class color applies only when gintCColorFlg is set.
                    If RyakFLGL = 1 Then

                        ATCNT = intCCgetin(InLesson2020(Index).DDHH(X1)(Y1).intNum(1), InLesson2020(Index).DDHH(X1)(Y1).intHOPT(1), InLesson2020(Index).DDHH(X1)(Y1).intJnum(1), InLesson2020(Index).DDHH(X1)(Y1).intKnum(1), 3, Index)
                        If ATCNT Then

                            '100系写り込み解消
                            If gintCColorFlg > 0 Then
                                Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(ATCNT).lngColor)
                            Else
                                Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)  '黒
                            End If
                            Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ * 4 / 5)

                            sX = CSng(X - pXX * 0.12)
                            sY = CSng(Y - pYY * 0.01)
                            PSTRMaker(sX, sY, Picture1(Index).Font, Picture1(Index).ForeColor, gg, Trim(Class_Renamed(ATCNT).strName2))
                        End If
                    End If

                Next
            Next

        Else
            ' Text mode lays out each line at a fixed multiple of fonSZ, so the whole summary
            ' scales with the zoom.
            Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ * 0.66)

            X = 1
            Y = CSng(fonSZ * 1.333)
            PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, Trim(Lesson(Index).strName1))

            X = CSng(fonSZ * 3.766)
            Y = CSng(fonSZ * 1.333)
            PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, Trim(Lesson(Index).strName2))

            Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ / 2)

            X = 1

            Y = fonSZ * 2.6
            PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, "教室：")

            Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ * 0.7)

            X = fonSZ * 1.6
            Y = fonSZ * 2.4
            '100系写り込み解消
            If Lesson(Index).intRoom = 0 Or Lesson(Index).intRoom > gintRoom Then
                PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, "普通教室")
                ' An out-of-range room number is reset to 0 while drawing, so the stored lesson is
                ' changed by painting.
                Lesson(Index).intRoom = 0
            Else
                If gintRColorFlg > 0 Then
                    Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Room(Lesson(Index).intRoom).lngColor)
                Else
                    Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)  '黒
                End If
                PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, Trim(Room(Lesson(Index).intRoom).strName))
            End If

            ' The room color may have replaced ForeColor, so the subject color is restored before
            ' the group name is drawn.
            If gintLColorFlg > 0 Then
                Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(Index).lngColor)
            Else
                Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)  '黒
            End If

            X = 1
            Y = CSng(fonSZ * 3.466)
            PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, Trim(Lesson(Index).strZoku2))


            Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ * 0.7)

            X = 1
            Y = CSng(fonSZ * 4.6)
            '100系写り込み解消
            If Lesson(Index).intNOCount = 1 Then
                PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, "ＮＣ")
            End If
            '100系写り込み解消
            If Lesson(Index).int2DayRun = 1 Then

                X = fonSZ * 2
                Y = CSng(fonSZ * 4.6)
                PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, "連続不可")
            End If
            X = 1
            Y = CSng(fonSZ * 5.666)
            '100系写り込み解消
            If Lesson(Index).int2DayWKEND = 1 Then
                PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, "週末週先頭可")
            End If


            X = 1
            Y = CSng(fonSZ * 6.733)
            '100系写り込み解消
            If Lesson(Index).intCareAFTN = 1 Then
                PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, "全午後不可")
            End If

            X = fonSZ
            Y = CSng(fonSZ * 7.733)
            '100系写り込み解消
            If Lesson(Index).int2NoAFTN = 1 Then
                PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, "２単位のみ")
            End If

            X = 1
            Y = CSng(fonSZ * 8.666)
            '100系写り込み解消
            If Lesson(Index).int2PerDay = 1 Then
                PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, "２時限可")
            End If
            X = fonSZ
            Y = CSng(fonSZ * 9.666)
            '100系写り込み解消
            If Lesson(Index).int2PDEach = 1 Then
                PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, "各日１単位")
            End If

            Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ)

            If gintLColorFlg > 0 Then
                Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(Index).lngColor)
            Else
                Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(0)  '黒
            End If

            Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ / 2)

            X = 1
            Y = CSng(fonSZ * (9 + 2 + 0.066))
            PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, "授業 ")


            Picture1(Index).Font = CFontSize(Picture1(Index).Font, fonSZ)


            X = fonSZ * 1.666
            Y = CSng(fonSZ * 10.566)


            ' fLJcheck fills SIKANF, which is shown as hours, and its sign picks the color: OLE
            ' 255 is red for a positive result and &HFF0000 is blue for a negative one.
            wPSingle = fLJcheck(Index, KIJYUN2, KIJYUN, SIKANF, SIKAN)

            If wPSingle > 0 Then
                Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(255)
            ElseIf wPSingle < 0 Then
                Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF0000)
            End If

            PSTRMaker(X, Y, Picture1(Index).Font, Picture1(Index).ForeColor, gg, CStr(SIKANF) & " h")

            ' Resets ForeColor to a system-color OLE value for the next tile.
            Picture1(Index).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)

        End If

        gg.Dispose()

    End Sub

    Private Sub frmLessonA_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Lays out again once the form is on screen, because Load's pass ran before it was shown.
        frmLessonA_Paint(Me)
    End Sub

#Region "Single Instance Design"

    Private Shared _instance As frmLessonA

    ''' <summary>
    ''' Lazily creates the single form and makes a new one once the previous instance has been
    ''' disposed, for example after it was closed.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmLessonA
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmLessonA
            End If

            Return _instance
        End Get
    End Property

#End Region

End Class

' Lays out paged grids of check boxes on a dialog. DialogDesign sizes the form from the item
' count, the rows per column (LowPer) and the MDI client width, and writes the paging state
' PageLow, PagePer, PageMax, PageNow and WidthMax back through ByRef. It then runs the
' caller-supplied CallTASK synchronously before layout resumes. The four CheckBoxD routines take
' PagePer, LowPer and PageNow as parameters and place item i at column Int(((i-1) Mod
' PagePer)/LowPer), row ((i-1) Mod PagePer) Mod LowPer, on page Int((i-1)/PagePer)+1. They differ
' only in which global list, count and color flag they read.
Option Strict Off
Option Explicit On

''' <summary>
''' Option Strict Off above lets Double results of "/" go into Integer variables and properties with
''' round-to-nearest (even on .5), while Int() floors; most sizes below depend on that. Widths are
''' worked in units 15 times a pixel value and divided by GSngSysFntHRatio, and FntRatio is a font
''' scale in tenths (10 = normal).
''' </summary>
Module DialogDesigner
    Sub DialogDesign(ByRef frm As System.Windows.Forms.Form, ByVal defaultFrmWidth As Integer, ByVal defaultFrmHeight As Integer, ByVal LeftOffset As Integer, ByVal TopOffset As Integer, ByRef cntArrayT() As System.Windows.Forms.Control, ByRef comHyojiKirikae As System.Windows.Forms.Button, ByVal FntRatio As Integer, ByVal GintCount As Integer, ByRef CallTASK As System.Threading.Tasks.Task, ByRef PageLow As Integer, ByRef LowPer As Integer, ByRef PagePer As Integer, ByRef PageMax As Integer, ByRef WidthMax As Integer, ByRef PageNow As Integer, Optional ByVal ReduceText As Boolean = True)
        ' A disabled form is left untouched, and so are all the ByRef paging outputs.
        If frm.Enabled = False Then Exit Sub
        ' Layout stays suspended across resizing and the CallTASK run, and is resumed with a
        ' layout pass at the end.
        frm.SuspendLayout()
        '初期設定：dialogX,dialogY
        Dim MaxWidth As Integer = 15 * mdi2020.Instance.ClientRectangle.Width
        ' Width of one column. CShort(True) is -1, so each subtracted term adds its amount when
        ' its test holds: FntRatio 10 gives 1800, 12 gives 2160+50 = 2210, and 13 gives
        ' 2340+50+280 = 2670, all before the GSngSysFntHRatio division.
        Dim LineHt As Integer = (1800 * FntRatio / 10 - CShort(FntRatio <> 10) * 50 - CShort(FntRatio = 13) * 280) / GSngSysFntHRatio
        ' Row height in pixels, e.g. 19 at FntRatio 10 or about 25 at 13 (ratio 1).
        Dim LineHtS As Integer = 19 * FntRatio / 10 / GSngSysFntHRatio
        Dim dialogY As Integer = (defaultFrmHeight) / GSngSysFntHRatio : Dim dialogX As Integer
        ' Lists of more than 20 items start from the full client width; shorter lists start from
        ' the default form width.
        If GintCount > 20 Then
            dialogX = mdi2020.Instance.ClientRectangle.Width
        Else
            dialogX = defaultFrmWidth / GSngSysFntHRatio
        End If
        If 15 * dialogX < defaultFrmWidth / GSngSysFntHRatio Then
            dialogX = CInt(defaultFrmWidth / GSngSysFntHRatio) 'VBのバグ
        End If
        ' The height must hold LowPer rows plus the top offset and a 585-unit margin, e.g. LowPer
        ' 20, FntRatio 10, TopOffset 300, ratio 1: 380 + 59 = 439 pixels.
        If dialogY < (LowPer * LineHtS) + (TopOffset + 585) / 15 / GSngSysFntHRatio Then
            dialogY = (LowPer * LineHtS) + (TopOffset + 585) / 15 / GSngSysFntHRatio
        End If
        ' Ceiling of GintCount/LowPer: the number of columns needed. For example, 45 items at 20
        ' rows give Int(2.25) = 2, then 3 on the next line.
        PageLow = Int(GintCount / LowPer)
        If LowPer * PageLow < GintCount Then PageLow = PageLow + 1
        ' This is the first width guess: the columns plus the left offset, capped at MaxWidth.
        dialogX = (PageLow * LineHt / 15) + (LeftOffset / 15 / GSngSysFntHRatio)
        If 15 * dialogX > MaxWidth Then dialogX = (MaxWidth / 15)
        WidthMax = dialogX * 15
        ' Drops columns until they fit MaxWidth. PageLow then becomes the number of columns on one
        ' page, and the items left over spill onto later pages.
        Do While PageLow * LineHt > MaxWidth
            PageLow = PageLow - 1
        Loop
        '1ページの場合にフォーム幅調整
        dialogX = (PageLow * LineHt + LeftOffset / GSngSysFntHRatio) / 15
        WidthMax = dialogX * 15
        ' When even the reduced column count reaches MaxWidth, the width is rebuilt from how many
        ' 1800-wide columns fit after a 1600 margin, and the form is pinned to the top-left
        ' corner.
        If 15 * dialogX >= MaxWidth Then
            dialogX = CInt((Int((MaxWidth - 1600) / 1800) * 1800 / LowPer * 20 + 2300 / GSngSysFntHRatio) / 15)
            ' With MaxWidth 5000, Int(3400/1800) = 1 column is allowed. Below 3400 that count
            ' would be 0, so the cap is skipped.
            If PageLow > Int((MaxWidth - 1600) / 1800) AndAlso MaxWidth >= 3400 Then PageLow = Int((MaxWidth - 1600) / 1800)
            frm.Top = 0
            frm.Left = 0
        Else
            PageMax = 1
        End If
        ' The dialog is never narrower than its default width.
        If dialogX < defaultFrmWidth / GSngSysFntHRatio Then
            dialogX = defaultFrmWidth / GSngSysFntHRatio
        End If
        WidthMax = 15 * dialogX
        ' Items per page. PageMax is then the ceiling of GintCount/PagePer: 45 items with 2
        ' columns of 20 give PagePer 40 and Int(44/40)+1 = 2 pages.
        PagePer = PageLow * LowPer

        If GintCount > 0 Then
            PageMax = Int((GintCount - 1) / PagePer) + 1
        Else
            PageMax = 0
        End If
        ' Keeps PageNow inside 1..PageMax. An empty list (PageMax 0) also gets PageNow 1.
        If PageNow > PageMax Or PageNow <= 0 Then PageNow = 1
        frm.Width = dialogX
        frm.Height = dialogY
        ' The page-switch button is shown only when there is more than one page. It sits 1.2
        ' button widths in from the form's right edge.
        If PageMax > 1 Then
            comHyojiKirikae.Visible = True
            comHyojiKirikae.Enabled = True
            comHyojiKirikae.Left = frm.Width - (comHyojiKirikae.Width * 1.2)
        Else
            comHyojiKirikae.Visible = False
            comHyojiKirikae.Enabled = False
        End If
        ' Task.RunSynchronously runs the task on this thread and throws if the task was already
        ' started or finished, so each call needs a fresh, unstarted Task.
        CallTASK.RunSynchronously()
        ' Unless the caller opts out, the control array and the length 16 are handed to
        ' CntMake.ReduceTextLength after the task has run.
        If ReduceText = True Then CntMake.ReduceTextLength(cntArrayT, 16)
        frm.ResumeLayout(True)
    End Sub
    '20210731 ADD START
    Sub TDialogCheckBoxD(ByVal LeftOffset As Integer, ByVal TopOffset As Integer, ByRef chkBArrayT() As System.Windows.Forms.CheckBox, ByRef TargetTBL() As prin.tprnTBL, ByVal FntRatio As Integer, ByRef PageLow As Integer, ByRef LowPer As Integer, ByRef PagePer As Integer, ByRef PageMax As Integer, ByRef WidthMax As Integer, ByVal PageNow As Integer, ByVal ChkEvChkSChange As System.EventHandler, Optional ByRef txtSenPrin() As System.Windows.Forms.TextBox = Nothing, Optional ByVal txtEvKeyPress As System.Windows.Forms.KeyPressEventHandler = Nothing, Optional ByVal txtEvLeave As System.EventHandler = Nothing, Optional ByVal txtEvEnter As System.EventHandler = Nothing)
        ' グロ
        Dim targetCount As Integer = gintTeach
        ' Arrays are used from index 1; index 0 of chkBArrayT and txtSenPrin is read only as the
        ' template for widths. Each array must reach gintTeach.
        For i As Integer = 1 To targetCount
            If gintTColorFlg = 0 Then
                ' With the color flag at 0, every box gets one fixed OLE color. Otherwise each box
                ' takes its Teach entry's lngColor.
                chkBArrayT(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkBArrayT(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(i).lngColor) '20120905
            End If
            ' The row within the column is scaled by 280/LowPer*20, i.e. 280 per row at LowPer 20.
            ' For example, i=23, PagePer 40, LowPer 20: 22 Mod 40 = 22, Mod 20 = 2, giving
            ' (560+TopOffset)/15 pixels.
            chkBArrayT(i).Top = ((((i - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + TopOffset) / 15 / GSngSysFntHRatio '20210516 MOD 20220316 MOD
            ' The column index times 1800/LowPer*20 (1800 at LowPer 20). At FntRatio 7,
            ' CShort(True) = -1 makes the divisor LowPer-1, widening the spacing to about 1895.
            ' For i=23 above, the column is Int(22/20) = 1.
            chkBArrayT(i).Left = (Int(((i - 1) Mod PagePer) / LowPer) * 1800 / (LowPer + CShort(FntRatio = 7)) * 20 + LeftOffset) / 15 / GSngSysFntHRatio
            ' Labels show at most the first 12 characters of the name, trimmed.
            chkBArrayT(i).Text = Trim(Left(Teach(i).strName, 12)) 'CHANGE 2021/07/22 JUMP PROJECT
            ' Only the boxes whose page number equals PageNow are visible. The others keep their
            ' positions and are just hidden.
            chkBArrayT(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            chkBArrayT(i).TabIndex = i
            ' The handler is detached while CheckState is loaded from TargetTBL, so loading does
            ' not raise it. Removing it before adding it back also keeps repeat calls from
            ' subscribing twice.
            RemoveHandler chkBArrayT(i).CheckStateChanged, ChkEvChkSChange
            chkBArrayT(i).CheckState = TargetTBL(i).FLG
            AddHandler chkBArrayT(i).CheckStateChanged, ChkEvChkSChange
            ' The base font is 9 points scaled by FntRatio (9 at 10, 11.7 at 13) before the
            ' name-length reductions below.
            chkBArrayT(i).Font = NFontSize(chkBArrayT(i).Font, 9 * FntRatio / 10)
            chkBArrayT(i).Height = 16 * FntRatio / 10 / GSngSysFntHRatio '20120227 ADD
            ' The template width is scaled by FntRatio with the same +50 and +280 terms as LineHt
            ' in DialogDesign, so a box matches its column width.
            chkBArrayT(i).Width = chkBArrayT(0).Width * FntRatio / 10 - CShort(FntRatio <> 10) * 50 - CShort(FntRatio = 13) * 280 '20210113 ADD
            ' Longer names get smaller text: 6 or more characters lose 2 points and 9 or more lose
            ' 3.5 in all (9 → 7 → 5.5 at FntRatio 10).
            If Len(Trim(Teach(i).strName)) >= 6 Then '20130215
                chkBArrayT(i).Font = NFontSize(chkBArrayT(i).Font, chkBArrayT(i).Font.SizeInPoints - 2)
                If Len(Trim(Teach(i).strName)) >= 9 Then chkBArrayT(i).Font = NFontSize(chkBArrayT(i).Font, chkBArrayT(i).Font.SizeInPoints - 1.5)
            End If
            ' The text boxes are laid out only when the array and all three handlers are supplied.
            ' Otherwise only the check boxes are touched.
            If Not txtSenPrin Is Nothing Then
                If Not txtEvKeyPress Is Nothing Then
                    If Not txtEvLeave Is Nothing Then
                        If Not txtEvEnter Is Nothing Then
                            'テキストボックス処理


                            txtSenPrin(i).Font = NFontSize(txtSenPrin(i).Font, 7.5 * FntRatio / 10)
                            ' At FntRatio 10 this is template*20/20*5/4 = 1.25 times the template
                            ' width; at 13 it is about 1.44 times.
                            txtSenPrin(i).Width = txtSenPrin(0).Width * (10 + FntRatio) / 20 * 5 / 4  '20101206
                            txtSenPrin(i).Top = chkBArrayT(i).Top
                            ' Each text box sits on the box's row, ending where the check box
                            ' starts, so LeftOffset must leave room for it in the first column.
                            txtSenPrin(i).Left = chkBArrayT(i).Left - txtSenPrin(i).Width
                            txtSenPrin(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
                            txtSenPrin(i).TabIndex = i
                            txtSenPrin(i).Height = 15 * FntRatio / 10 / GSngSysFntHRatio '20120227 ADD
                            ' The same detach, load and re-attach as for the check box keeps each
                            ' handler attached once, with Text loaded from iJUN.
                            RemoveHandler txtSenPrin(i).KeyPress, txtEvKeyPress
                            RemoveHandler txtSenPrin(i).Leave, txtEvLeave
                            RemoveHandler txtSenPrin(i).Enter, txtEvEnter 'ENTER2021/06/29
                            txtSenPrin(i).Text = TargetTBL(i).iJUN
                            AddHandler txtSenPrin(i).KeyPress, txtEvKeyPress
                            AddHandler txtSenPrin(i).Leave, txtEvLeave
                            AddHandler txtSenPrin(i).Enter, txtEvEnter 'ENTER2021/06/29
                        End If
                    End If
                End If
            End If


            '------------------------------------------------
        Next i
    End Sub

    '20210807 terominal分割
    Sub CDialogCheckBoxD(ByVal LeftOffset As Integer, ByVal TopOffset As Integer, ByRef chkBArray() As System.Windows.Forms.CheckBox, ByRef TargetTBL() As prin.tprnTBL, ByVal FntRatio As Integer, ByRef PageLow As Integer, ByRef LowPer As Integer, ByRef PagePer As Integer, ByRef PageMax As Integer, ByRef WidthMax As Integer, ByVal PageNow As Integer, ByVal ChkEvChkSChange As System.EventHandler, Optional ByRef txtSenPrin() As System.Windows.Forms.TextBox = Nothing, Optional ByVal txtEvKeyPress As System.Windows.Forms.KeyPressEventHandler = Nothing, Optional ByVal txtEvLeave As System.EventHandler = Nothing)
        ' グロ
        Dim targetCount As Integer = gintClass
        ' Same layout as TDialogCheckBoxD, but it reads gintClass, gintCColorFlg and
        ' Class_Renamed. Its text boxes take only KeyPress and Leave handlers.
        For i As Integer = 1 To targetCount
            If gintCColorFlg = 0 Then
                chkBArray(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                ' Per-item color comes from Class_Renamed(i).lngColor when the class color flag is
                ' nonzero.
                chkBArray(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(i).lngColor) '20120905
            End If
            chkBArray(i).Top = ((((i - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + TopOffset) / 15 / GSngSysFntHRatio '20210516 MOD 20220316 MOD
            chkBArray(i).Left = (Int(((i - 1) Mod PagePer) / LowPer) * 1800 / (LowPer + CShort(FntRatio = 7)) * 20 + LeftOffset) / 15 / GSngSysFntHRatio
            chkBArray(i).Text = Trim(Left(Class_Renamed(i).strName, 12)) 'CHANGE 2021/07/22 JUMP PROJECT
            chkBArray(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            chkBArray(i).TabIndex = i
            RemoveHandler chkBArray(i).CheckStateChanged, ChkEvChkSChange
            chkBArray(i).CheckState = TargetTBL(i).FLG
            AddHandler chkBArray(i).CheckStateChanged, ChkEvChkSChange
            chkBArray(i).Font = NFontSize(chkBArray(i).Font, 9 * FntRatio / 10)
            chkBArray(i).Height = 16 * FntRatio / 10 / GSngSysFntHRatio '20120227 ADD
            chkBArray(i).Width = chkBArray(0).Width * FntRatio / 10 - CShort(FntRatio <> 10) * 50 - CShort(FntRatio = 13) * 280 '20210113 ADD
            If Len(Trim(Class_Renamed(i).strName)) >= 6 Then '20130215
                chkBArray(i).Font = NFontSize(chkBArray(i).Font, chkBArray(i).Font.SizeInPoints - 2)
                If Len(Trim(Class_Renamed(i).strName)) >= 9 Then chkBArray(i).Font = NFontSize(chkBArray(i).Font, chkBArray(i).Font.SizeInPoints - 1.5)
            End If
            ' Only three values are checked here because this routine has no Enter handler.
            If Not txtSenPrin Is Nothing Then
                If Not txtEvKeyPress Is Nothing Then
                    If Not txtEvLeave Is Nothing Then
                        'テキストボックス処理


                        txtSenPrin(i).Font = NFontSize(txtSenPrin(i).Font, 7.5 * FntRatio / 10)
                        txtSenPrin(i).Width = txtSenPrin(0).Width * (10 + FntRatio) / 20 * 5 / 4  '20101206
                        txtSenPrin(i).Top = chkBArray(i).Top
                        txtSenPrin(i).Left = chkBArray(i).Left - txtSenPrin(i).Width
                        txtSenPrin(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
                        txtSenPrin(i).TabIndex = i
                        txtSenPrin(i).Height = 15 * FntRatio / 10 / GSngSysFntHRatio '20120227 ADD
                        RemoveHandler txtSenPrin(i).KeyPress, txtEvKeyPress
                        RemoveHandler txtSenPrin(i).Leave, txtEvLeave
                        txtSenPrin(i).Text = TargetTBL(i).iJUN
                        AddHandler txtSenPrin(i).KeyPress, txtEvKeyPress
                        AddHandler txtSenPrin(i).Leave, txtEvLeave
                    End If
                End If
            End If
        Next i
    End Sub
    '20210807
    Sub LDialogCheckBoxD(ByVal LeftOffset As Integer, ByVal TopOffset As Integer, ByRef chkBArray() As System.Windows.Forms.CheckBox, ByRef TargetTBL() As prin.tprnTBL, ByVal FntRatio As Integer, ByRef PageLow As Integer, ByRef LowPer As Integer, ByRef PagePer As Integer, ByRef PageMax As Integer, ByRef WidthMax As Integer, ByVal PageNow As Integer, ByVal ChkEvChkSChange As System.EventHandler, Optional ByRef txtSenPrin() As System.Windows.Forms.TextBox = Nothing, Optional ByVal txtEvKeyPress As System.Windows.Forms.KeyPressEventHandler = Nothing, Optional ByVal txtEvLeave As System.EventHandler = Nothing)
        ' グロ
        Dim targetCount As Integer = gintLesson
        ' Same layout as TDialogCheckBoxD, driven by gintLesson, gintLColorFlg and the Lesson
        ' list. Its text boxes take KeyPress and Leave handlers only.
        For i As Integer = 1 To targetCount
            If gintLColorFlg = 0 Then
                chkBArray(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                ' The nonzero-flag color is taken from Lesson(i).lngColor.
                chkBArray(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(i).lngColor) '20120905 Classから（全て）Lessonに変更
            End If
            chkBArray(i).Top = ((((i - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + TopOffset) / 15 / GSngSysFntHRatio '20210516 MOD 20220316 MOD
            chkBArray(i).Left = (Int(((i - 1) Mod PagePer) / LowPer) * 1800 / (LowPer + CShort(FntRatio = 7)) * 20 + LeftOffset) / 15 / GSngSysFntHRatio
            chkBArray(i).Text = Trim(Left(Lesson(i).strName, 12)) 'CHANGE 2021/07/22 JUMP PROJECT
            chkBArray(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            chkBArray(i).TabIndex = i
            RemoveHandler chkBArray(i).CheckStateChanged, ChkEvChkSChange
            chkBArray(i).CheckState = TargetTBL(i).FLG
            AddHandler chkBArray(i).CheckStateChanged, ChkEvChkSChange
            chkBArray(i).Font = NFontSize(chkBArray(i).Font, 9 * FntRatio / 10)
            chkBArray(i).Height = 16 * FntRatio / 10 / GSngSysFntHRatio '20120227 ADD
            chkBArray(i).Width = chkBArray(0).Width * FntRatio / 10 - CShort(FntRatio <> 10) * 50 - CShort(FntRatio = 13) * 280 '20210113 ADD
            ' The font reductions for names of 6 and 9 or more characters are measured on the
            ' trimmed Lesson name.
            If Len(Trim(Lesson(i).strName)) >= 6 Then '20130215
                chkBArray(i).Font = NFontSize(chkBArray(i).Font, chkBArray(i).Font.SizeInPoints - 2)
                If Len(Trim(Lesson(i).strName)) >= 9 Then chkBArray(i).Font = NFontSize(chkBArray(i).Font, chkBArray(i).Font.SizeInPoints - 1.5)
            End If
            If Not txtSenPrin Is Nothing Then
                If Not txtEvKeyPress Is Nothing Then
                    If Not txtEvLeave Is Nothing Then
                        'テキストボックス処理


                        txtSenPrin(i).Font = NFontSize(txtSenPrin(i).Font, 7.5 * FntRatio / 10)
                        txtSenPrin(i).Width = txtSenPrin(0).Width * (10 + FntRatio) / 20 * 5 / 4  '20101206
                        txtSenPrin(i).Top = chkBArray(i).Top
                        txtSenPrin(i).Left = chkBArray(i).Left - txtSenPrin(i).Width
                        txtSenPrin(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
                        txtSenPrin(i).TabIndex = i
                        txtSenPrin(i).Height = 15 * FntRatio / 10 / GSngSysFntHRatio '20120227 ADD
                        RemoveHandler txtSenPrin(i).KeyPress, txtEvKeyPress
                        RemoveHandler txtSenPrin(i).Leave, txtEvLeave
                        txtSenPrin(i).Text = TargetTBL(i).iJUN
                        AddHandler txtSenPrin(i).KeyPress, txtEvKeyPress
                        AddHandler txtSenPrin(i).Leave, txtEvLeave
                    End If
                End If
            End If
        Next i
    End Sub
    '20210807
    Sub RDialogCheckBoxD(ByVal LeftOffset As Integer, ByVal TopOffset As Integer, ByRef chkBArray() As System.Windows.Forms.CheckBox, ByRef TargetTBL() As prin.tprnTBL, ByVal FntRatio As Integer, ByRef PageLow As Integer, ByRef LowPer As Integer, ByRef PagePer As Integer, ByRef PageMax As Integer, ByRef WidthMax As Integer, ByVal PageNow As Integer, ByVal ChkEvChkSChange As System.EventHandler, Optional ByRef txtSenPrin() As System.Windows.Forms.TextBox = Nothing, Optional ByVal txtEvKeyPress As System.Windows.Forms.KeyPressEventHandler = Nothing, Optional ByVal txtEvLeave As System.EventHandler = Nothing)
        ' グロ
        Dim targetCount As Integer = gintRoom
        ' Same layout as TDialogCheckBoxD, driven by gintRoom, gintRColorFlg and the Room list.
        ' Its text boxes take KeyPress and Leave handlers only.
        For i As Integer = 1 To targetCount
            If gintRColorFlg = 0 Then
                chkBArray(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                ' The nonzero-flag color is taken from Room(i).lngColor.
                chkBArray(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Room(i).lngColor) '20120905 ClassからRoomに変更
            End If
            chkBArray(i).Top = ((((i - 1) Mod PagePer) Mod LowPer) * 280 / LowPer * 20 + TopOffset) / 15 / GSngSysFntHRatio '20210516 MOD 20220316 MOD
            chkBArray(i).Left = (Int(((i - 1) Mod PagePer) / LowPer) * 1800 / (LowPer + CShort(FntRatio = 7)) * 20 + LeftOffset) / 15 / GSngSysFntHRatio
            chkBArray(i).Text = Trim(Left(Room(i).strName, 12)) 'CHANGE 2021/07/22 JUMP PROJECT
            chkBArray(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            chkBArray(i).TabIndex = i
            RemoveHandler chkBArray(i).CheckStateChanged, ChkEvChkSChange
            chkBArray(i).CheckState = TargetTBL(i).FLG
            AddHandler chkBArray(i).CheckStateChanged, ChkEvChkSChange
            chkBArray(i).Font = NFontSize(chkBArray(i).Font, 9 * FntRatio / 10)
            chkBArray(i).Height = 16 * FntRatio / 10 / GSngSysFntHRatio '20120227 ADD
            chkBArray(i).Width = chkBArray(0).Width * FntRatio / 10 - CShort(FntRatio <> 10) * 50 - CShort(FntRatio = 13) * 280 '20210113 ADD
            ' The font reductions for names of 6 and 9 or more characters are measured on the
            ' trimmed Room name.
            If Len(Trim(Room(i).strName)) >= 6 Then '20130215
                chkBArray(i).Font = NFontSize(chkBArray(i).Font, chkBArray(i).Font.SizeInPoints - 2)
                If Len(Trim(Room(i).strName)) >= 9 Then chkBArray(i).Font = NFontSize(chkBArray(i).Font, chkBArray(i).Font.SizeInPoints - 1.5)
            End If
            If Not txtSenPrin Is Nothing Then
                If Not txtEvKeyPress Is Nothing Then
                    If Not txtEvLeave Is Nothing Then
                        'テキストボックス処理


                        txtSenPrin(i).Font = NFontSize(txtSenPrin(i).Font, 7.5 * FntRatio / 10)
                        txtSenPrin(i).Width = txtSenPrin(0).Width * (10 + FntRatio) / 20 * 5 / 4  '20101206
                        txtSenPrin(i).Top = chkBArray(i).Top
                        txtSenPrin(i).Left = chkBArray(i).Left - txtSenPrin(i).Width
                        txtSenPrin(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
                        txtSenPrin(i).TabIndex = i
                        txtSenPrin(i).Height = 15 * FntRatio / 10 / GSngSysFntHRatio '20120227 ADD
                        ' Detaching before the iJUN load and re-attaching afterwards keeps each of
                        ' the two handlers attached once across repeated layout calls.
                        RemoveHandler txtSenPrin(i).KeyPress, txtEvKeyPress
                        RemoveHandler txtSenPrin(i).Leave, txtEvLeave
                        txtSenPrin(i).Text = TargetTBL(i).iJUN
                        AddHandler txtSenPrin(i).KeyPress, txtEvKeyPress
                        AddHandler txtSenPrin(i).Leave, txtEvLeave
                    End If
                End If
            End If
        Next i
    End Sub

End Module

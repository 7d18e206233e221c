' Lets the user rearrange a timetable's whole day-and-hour grid, then rewrites the global data to
' match. pintKihon is a working copy of Define.gintKihon in which each cell also remembers, in
' orgnDH, the day and hour whose content it now holds; Load starts it as the identity map.
' Dragging a cell in Picture1, an hour label in PicJ or a day label in PicY fills the Catch and
' Release fields, and subSwapKihon then swaps one cell, a whole hour row or a whole day column. A
' double-click points one cell at a source chosen in frmMerDayHourSet. Nothing global changes
' until the form closes with OK or a Yes answer, when FormClosing calls subSwapALL to move every
' lesson entry and every per-cell option table from its source cell to its new cell.
Imports VB = Microsoft.VisualBasic
Public Class frmMersasikae
	Inherits System.Windows.Forms.Form
'一括入替えを行った結果

	Dim modeFLG As Short '終了モード
	''' <summary>
	''' Set to 1 when a double-click gives a cell a new source; Load resets it to 0.
	''' </summary>
	Dim updateFLG As Short '修正表示有り無し
	Dim ActivRow As Short

	''' <summary>
	''' Working grid: iNM(day, hour) is the value shown for the cell and orgnDH(day, hour) holds the
	''' oDD/oHH of the original cell whose content now sits there. Every swap moves both together,
	''' so the source pair always travels with the content and the same swap done twice restores the
	''' grid.
	''' </summary>
	Dim pintKihon As tbl1416C
	Dim itteBAK As Short

	''' <summary>
	''' Where the mouse was pressed, as 1-based day and hour. CatchDD 0 marks a whole hour row
	''' grabbed in PicJ and CatchHH 0 a whole day column grabbed in PicY; both 0 means nothing is
	''' held, and subSwapKihon then does nothing. CatchFLG is -1 after the press, 1 once a move with
	''' a button down follows, and 0 when idle.
	''' </summary>
	Dim CatchDD, CatchHH, CatchFLG As Short
	''' <summary>
	''' Cell of the last press in Picture1, kept apart from Catch so it survives the resets a
	''' mouse-up does and Picture1_DoubleClick can still find the cell.
	''' </summary>
	Dim ClickDD, ClickHH As Short
	''' <summary>
	''' Drop target, in the same form as Catch; a 0 marks a whole row or column.
	''' </summary>
	Dim ReleaseDD, ReleaseHH, ReleaseFLG As Short

    ''' <summary>
    ''' Picture1 layout. Xsize and Ysize are the drawn cell size, one part in days+1 (or hours+1) of
    ''' the client area. XOsize and YOsize are the cell pitch, one part in days (or hours). XGsize
    ''' and YGsize are half the difference, which centres each cell in its slot. For example, a
    ''' 600-pixel width with 5 days gives Xsize 100, XOsize 120 and XGsize 10. The pitches also
    ''' hit-test PicJ and PicY.
    ''' </summary>
    Dim Xsize, Ysize, XOsize, YOsize, XGsize, YGsize As Single

    ''' <summary>
    ''' Applies pintKihon to the global data. It rebuilds the lesson lists in Define.JUGYO and
    ''' Define.Sentaku through the ketugou work copies. It then rebuilds each per-cell iOPT.iNM
    ''' table of classes, rooms, lessons and teachers, so that new cell (day, hour) takes the value
    ''' of its source cell orgnDH(day, hour).
    ''' </summary>
    Private Sub subSwapALL()
        Dim DD, HH, cntr As Short
        Dim iC As Short
        Dim miniBT As Short
        Dim iE, iR As Short

        ' Called before the ketugou M copies are filled from Define below.
        ketugou.MinitWork()
        Dim sv1, sv2 As Short

        ' miniBT is reused as the inner bound inside this loop; that does not disturb the outer
        ' loop, because a For loop reads its end value only once, at the start.
        miniBT = Define.gintJyugyo
        For sv1 = 1 To miniBT
            ketugou.MJUGYO(sv1) = Define.JUGYO(sv1).Clones()
            ' Every slot of the copy is cleared, and numMAX is cut to the number of entries that
            ' had neither day nor hour. The first cntr slots therefore stay as zeroed entries, and
            ' the placed entries are appended after them below.
            cntr = 0
            miniBT = ketugou.MJUGYO(sv1).numMAX
            For sv2 = 1 To miniBT
                If (ketugou.MJUGYO(sv1).intDnum(sv2) = 0 And ketugou.MJUGYO(sv1).intHnum(sv2) = 0) Then
                    cntr = cntr + 1
                End If
                ketugou.MJUGYO(sv1).intDnum(sv2) = 0
                ketugou.MJUGYO(sv1).intHnum(sv2) = 0
                ketugou.MJUGYO(sv1).intHOPT(sv2) = 0
                ketugou.MJUGYO(sv1).intJnum(sv2) = 0
                ketugou.MJUGYO(sv1).intKnum(sv2) = 0
            Next sv2
            ketugou.MJUGYO(sv1).numMAX = cntr
        Next sv1
        ' Same clearing for the Sentaku lists.
        miniBT = Define.gintSJyugyo
        For sv1 = 1 To miniBT
            ketugou.MSentaku(sv1) = Define.Sentaku(sv1).Clones()
            cntr = 0
            miniBT = ketugou.MSentaku(sv1).numMAX
            For sv2 = 1 To miniBT
                If (ketugou.MSentaku(sv1).intDnum(sv2) = 0 And ketugou.MSentaku(sv1).intHnum(sv2) = 0) Then
                    cntr = cntr + 1
                End If
                ketugou.MSentaku(sv1).intDnum(sv2) = 0
                ketugou.MSentaku(sv1).intHnum(sv2) = 0
                ketugou.MSentaku(sv1).intHOPT(sv2) = 0
                ketugou.MSentaku(sv1).intJnum(sv2) = 0
                ketugou.MSentaku(sv1).intKnum(sv2) = 0
            Next sv2
            ketugou.MSentaku(sv1).numMAX = cntr
        Next sv1

        Dim itemI As String

        ' Walks the new grid day by day and, inside each day, hour by hour, so the appended
        ' entries end up sorted by day, then hour; the HOPT pass below relies on that order to
        ' find consecutive hours.
        For DD = 1 To Define.gintDay
            For HH = 1 To Define.gintHour
                ' The global grid takes its new cell values here, before the lists are rebuilt;
                ' sv2 and iC are the source day and hour of the new cell.
                Define.gintKihon.iNM(DD, HH) = pintKihon.iNM(DD, HH)
                sv2 = pintKihon.orgnDH(DD, HH).oDD
                iC = pintKihon.orgnDH(DD, HH).oHH

                For sv1 = 1 To Define.gintJyugyo
                    For iE = 1 To Define.JUGYO(sv1).numMAX
                        ' Every entry that sat in the source cell is appended at the new cell,
                        ' keeping its HOPT. Jnum and Knum are set to the new slot index. The
                        ' character at the old position iE of CRLT(0).jFlg is copied to the new
                        ' position, so the flag string stays aligned with the slot order.
                        If Define.JUGYO(sv1).intDnum(iE) = sv2 And Define.JUGYO(sv1).intHnum(iE) = iC Then
                            ketugou.MJUGYO(sv1).numMAX = ketugou.MJUGYO(sv1).numMAX + 1
                            ketugou.MJUGYO(sv1).intDnum(ketugou.MJUGYO(sv1).numMAX) = DD
                            ketugou.MJUGYO(sv1).intHnum(ketugou.MJUGYO(sv1).numMAX) = HH
                            ketugou.MJUGYO(sv1).intHOPT(ketugou.MJUGYO(sv1).numMAX) = Define.JUGYO(sv1).intHOPT(iE)
                            ketugou.MJUGYO(sv1).intJnum(ketugou.MJUGYO(sv1).numMAX) = ketugou.MJUGYO(sv1).numMAX
                            ketugou.MJUGYO(sv1).intKnum(ketugou.MJUGYO(sv1).numMAX) = ketugou.MJUGYO(sv1).numMAX
                            With ketugou.MJUGYO(sv1).CRLT(0)
                                itemI = New String(.jFlg)
                                Mid$(itemI, ketugou.MJUGYO(sv1).numMAX, 1) = Mid(New String(Define.JUGYO(sv1).CRLT(0).jFlg), iE, 1)
                                .jFlg = itemI
                            End With
                        End If
                    Next iE
                Next sv1

                For cntr = 1 To Define.gintSJyugyo
                    For iE = 1 To Define.Sentaku(cntr).numMAX
                        If Define.Sentaku(cntr).intDnum(iE) = sv2 And Define.Sentaku(cntr).intHnum(iE) = iC Then
                            ketugou.MSentaku(cntr).numMAX = ketugou.MSentaku(cntr).numMAX + 1
                            ketugou.MSentaku(cntr).intDnum(ketugou.MSentaku(cntr).numMAX) = DD
                            ketugou.MSentaku(cntr).intHnum(ketugou.MSentaku(cntr).numMAX) = HH
                            ketugou.MSentaku(cntr).intHOPT(ketugou.MSentaku(cntr).numMAX) = Define.Sentaku(cntr).intHOPT(iE)
                            ketugou.MSentaku(cntr).intJnum(ketugou.MSentaku(cntr).numMAX) = ketugou.MSentaku(cntr).numMAX
                            ketugou.MSentaku(cntr).intKnum(ketugou.MSentaku(cntr).numMAX) = ketugou.MSentaku(cntr).numMAX

                            ' Sentaku entries carry CRLT rows 0 to intCRLTMAX, and each row's flag
                            ' string gets the same one-character move.
                            For iR = 0 To ketugou.MSentaku(cntr).intCRLTMAX
                                With ketugou.MSentaku(cntr).CRLT(iR)
                                    itemI = New String(.jFlg)
                                    Mid$(itemI, ketugou.MSentaku(cntr).numMAX, 1) = Mid(New String(Define.Sentaku(cntr).CRLT(iR).jFlg), iE, 1)
                                    .jFlg = itemI
                                End With
                            Next iR
                        End If
                    Next iE
                Next cntr

            Next HH
        Next DD


        ' Turns the copied HOPT into run codes. A value below 19 gives the 10 family and anything
        ' else the 20 family. Within a family, 10 or 20 is a lone hour, 11 or 21 the first of
        ' consecutive hours in one day, 12 or 22 a middle one and 13 or 23 the last. Middle and
        ' last slots take Jnum from the slot before, so every slot of a run carries the run's
        ' first index.
        miniBT = Define.gintJyugyo
        For sv1 = 1 To miniBT
            With ketugou.MJUGYO(sv1)
                For DD = 1 To .numMAX
                    ' Example: slots at (day 1, hour 2), (1, 3), (1, 4) and (2, 1), all with HOPT
                    ' 10 and no blank slots before them, end as 11, 12, 13 and 10, with Jnum 1, 1,
                    ' 1 and 4.
                    If .intHOPT(DD) < 19 Then
                        .intHOPT(DD) = 10
                        If .intJnum(DD) = 0 Then .intJnum(DD) = DD
                        If .intKnum(DD) = 0 Then .intKnum(DD) = DD

                    Else
                        .intHOPT(DD) = 20
                        If .intJnum(DD) = 0 Then .intJnum(DD) = DD
                        If .intKnum(DD) = 0 Then .intKnum(DD) = DD
                    End If
                    ' The last slot has no successor, so only the end-of-run test in the outer
                    ' Else applies to it.
                    If (DD < .numMAX) Then
                        If .intDnum(DD) = .intDnum(DD + 1) And .intHnum(DD) = .intHnum(DD + 1) - 1 Then
                            If DD > 1 And .intDnum(DD) = .intDnum(DD - 1) And .intHnum(DD) = .intHnum(DD - 1) + 1 Then
                                If (.intHOPT(DD) < 19) Then
                                    .intHOPT(DD) = 12
                                    .intJnum(DD) = .intJnum(DD - 1)
                                Else
                                    .intHOPT(DD) = 22
                                    .intJnum(DD) = .intJnum(DD - 1)
                                End If

                            Else
                                If (.intHOPT(DD) < 19) Then
                                    .intHOPT(DD) = 11
                                Else
                                    .intHOPT(DD) = 21
                                End If
                            End If

                        Else
                            If (DD > 1 And .intDnum(DD) = .intDnum(DD - 1) And .intHnum(DD) = .intHnum(DD - 1) + 1) Then
                                If (.intHOPT(DD) < 19) Then
                                    .intHOPT(DD) = 13
                                    .intJnum(DD) = .intJnum(DD - 1)
                                Else
                                    .intHOPT(DD) = 23
                                    .intJnum(DD) = .intJnum(DD - 1)
                                End If

                            End If
                        End If
                    Else
                        If (DD > 1 And .intDnum(DD) = .intDnum(DD - 1) And .intHnum(DD) = .intHnum(DD - 1) + 1) Then
                            If (.intHOPT(DD) < 19) Then
                                .intHOPT(DD) = 13
                                .intJnum(DD) = .intJnum(DD - 1)
                            Else
                                .intHOPT(DD) = 23
                                .intJnum(DD) = .intJnum(DD - 1)
                            End If

                        End If
                    End If
                Next DD
            End With
            ' The finished copy replaces the global entry.
            Define.JUGYO(sv1) = ketugou.MJUGYO(sv1).Clones()
        Next sv1
        '------------------------------------
        '  ｸﾗスの空き位置に対して設定するHOPT番号を記述する
        '------------------------------------
        miniBT = Define.gintSJyugyo
        ' Same run coding for the Sentaku lists with a threshold of 39, giving the 30 and 40
        ' families: 30/40 alone, 31/41 first, 32/42 middle and 33/43 last.
        For cntr = 1 To miniBT
            With ketugou.MSentaku(cntr)
                For DD = 1 To .numMAX
                    If .intHOPT(DD) < 39 Then
                        .intHOPT(DD) = 30
                        If .intJnum(DD) = 0 Then .intJnum(DD) = DD
                        If .intKnum(DD) = 0 Then .intKnum(DD) = DD
                    Else
                        .intHOPT(DD) = 40
                        If .intJnum(DD) = 0 Then .intJnum(DD) = DD
                        If .intKnum(DD) = 0 Then .intKnum(DD) = DD
                    End If
                    If (DD < .numMAX) Then
                        If .intDnum(DD) = .intDnum(DD + 1) And .intHnum(DD) = .intHnum(DD + 1) - 1 Then
                            If DD > 1 And .intDnum(DD) = .intDnum(DD - 1) And .intHnum(DD) = .intHnum(DD - 1) + 1 Then
                                If (.intHOPT(DD) < 39) Then
                                    .intHOPT(DD) = 32
                                    .intJnum(DD) = .intJnum(DD - 1)
                                Else
                                    .intHOPT(DD) = 42
                                    .intJnum(DD) = .intJnum(DD - 1)
                                End If
                            Else
                                If (.intHOPT(DD) < 39) Then
                                    .intHOPT(DD) = 31
                                Else
                                    .intHOPT(DD) = 41
                                End If
                            End If

                        Else
                            If (DD > 1 And .intDnum(DD) = .intDnum(DD - 1) And .intHnum(DD) = .intHnum(DD - 1) + 1) Then
                                If (.intHOPT(DD) < 39) Then
                                    .intHOPT(DD) = 33
                                    .intJnum(DD) = .intJnum(DD - 1)
                                Else
                                    .intHOPT(DD) = 43
                                    .intJnum(DD) = .intJnum(DD - 1)
                                End If
                            End If
                        End If
                    Else
                        If (DD > 1 And .intDnum(DD) = .intDnum(DD - 1) And .intHnum(DD) = .intHnum(DD - 1) + 1) Then
                            If (.intHOPT(DD) < 39) Then
                                .intHOPT(DD) = 33
                                .intJnum(DD) = .intJnum(DD - 1)
                            Else
                                .intHOPT(DD) = 43
                                .intJnum(DD) = .intJnum(DD - 1)
                            End If
                        End If
                    End If
                Next DD
            End With
            Define.Sentaku(cntr) = ketugou.MSentaku(cntr).Clones()
        Next cntr


        ' Per-cell tables: each new cell pulls from its source cell in Define.Class_Renamed(DD),
        ' which stays untouched until the copy replaces it, so cells already rewritten in this
        ' loop never feed later ones.
        miniBT = Define.gintClass
        For DD = 1 To miniBT
            ketugou.MClass(DD) = Define.Class_Renamed(DD).Clones()
            For cntr = 1 To Define.gintDay
                For iC = 1 To Define.gintHour
                    sv2 = pintKihon.orgnDH(cntr, iC).oDD
                    sv1 = pintKihon.orgnDH(cntr, iC).oHH
                    '  クラスの単位時間限定管理
                    ketugou.MClass(DD).iOPT.iNM(cntr, iC) = Define.Class_Renamed(DD).iOPT.iNM(sv2, sv1)
                Next iC
            Next cntr
            Define.Class_Renamed(DD) = ketugou.MClass(DD).Clones()
        Next DD

        ' Rooms, lessons and teachers below get the same pull-from-source remap, each through its
        ' own ketugou copy.
        miniBT = Define.gintRoom
        For iC = 1 To miniBT
            ketugou.MRoom(iC) = Define.Room(iC).Clones()
            For cntr = 1 To Define.gintDay
                For HH = 1 To Define.gintHour
                    sv2 = pintKihon.orgnDH(cntr, HH).oDD
                    sv1 = pintKihon.orgnDH(cntr, HH).oHH
                    ketugou.MRoom(iC).iOPT.iNM(cntr, HH) = Define.Room(iC).iOPT.iNM(sv2, sv1)
                Next HH
            Next cntr
            Define.Room(iC) = ketugou.MRoom(iC).Clones()
        Next iC

        miniBT = Define.gintLesson
        For HH = 1 To miniBT
            ketugou.MLesson(HH) = Define.Lesson(HH).Clones()
            For cntr = 1 To Define.gintDay
                For iC = 1 To Define.gintHour
                    sv2 = pintKihon.orgnDH(cntr, iC).oDD
                    sv1 = pintKihon.orgnDH(cntr, iC).oHH
                    ketugou.MLesson(HH).iOPT.iNM(cntr, iC) = Define.Lesson(HH).iOPT.iNM(sv2, sv1)
                Next iC
            Next cntr
            Define.Lesson(HH) = ketugou.MLesson(HH).Clones()
        Next HH

        miniBT = Define.gintTeach
        For cntr = 1 To miniBT
            ketugou.MTeach(cntr) = Define.Teach(cntr).Clones()
            For DD = 1 To Define.gintDay
                For sv1 = 1 To Define.gintHour
                    sv2 = pintKihon.orgnDH(DD, sv1).oDD
                    iC = pintKihon.orgnDH(DD, sv1).oHH
                    ketugou.MTeach(cntr).iOPT.iNM(DD, sv1) = Define.Teach(cntr).iOPT.iNM(sv2, iC)
                Next sv1
            Next DD
            Define.Teach(cntr) = ketugou.MTeach(cntr).Clones()
        Next cntr
        Err.Clear()
    End Sub


    ''' <summary>
    ''' Swaps content in pintKihon between the Catch and Release positions, moving iNM and the
    ''' orgnDH source pair together. The zeros decide the shape: both days 0 swaps two hour rows
    ''' across every day, both hours 0 swaps two day columns across every hour, and anything else
    ''' swaps two single cells.
    ''' </summary>
    Private Sub subSwapKihon()

        Dim i1 As Short
        Dim j As Short
        Dim l1 As Short
        Dim k As Short

        ' Nothing was grabbed, or the grab was already cleared.
        If CatchDD = 0 And CatchHH = 0 Then Exit Sub

        ' 縦に起点時間を移動する
        If CatchDD = 0 And ReleaseDD = 0 Then
            ' Example: grabbing hour 2 in PicJ and dropping it on hour 5 exchanges rows 2 and 5 on
            ' each day.
            For i1 = 1 To Define.gintDay
                ' 日の場合は終わり時圖をスワップする
                l1 = pintKihon.iNM(i1, ReleaseHH)
                pintKihon.iNM(i1, ReleaseHH) = pintKihon.iNM(i1, CatchHH)
                pintKihon.iNM(i1, CatchHH) = l1
                j = pintKihon.orgnDH(i1, ReleaseHH).oDD

                pintKihon.orgnDH(i1, ReleaseHH).oDD = pintKihon.orgnDH(i1, CatchHH).oDD

                pintKihon.orgnDH(i1, CatchHH).oDD = j
                k = pintKihon.orgnDH(i1, ReleaseHH).oHH

                pintKihon.orgnDH(i1, ReleaseHH).oHH = pintKihon.orgnDH(i1, CatchHH).oHH

                pintKihon.orgnDH(i1, CatchHH).oHH = k
            Next i1
        ElseIf CatchHH = 0 And ReleaseHH = 0 Then
            For i1 = 1 To Define.gintHour
                ' 時間の場合は終始時圖をスワップする
                l1 = pintKihon.iNM(ReleaseDD, i1)
                pintKihon.iNM(ReleaseDD, i1) = pintKihon.iNM(CatchDD, i1)
                pintKihon.iNM(CatchDD, i1) = l1
                j = pintKihon.orgnDH(ReleaseDD, i1).oDD

                pintKihon.orgnDH(ReleaseDD, i1).oDD = pintKihon.orgnDH(CatchDD, i1).oDD

                pintKihon.orgnDH(CatchDD, i1).oDD = j
                k = pintKihon.orgnDH(ReleaseDD, i1).oHH

                pintKihon.orgnDH(ReleaseDD, i1).oHH = pintKihon.orgnDH(CatchDD, i1).oHH

                pintKihon.orgnDH(CatchDD, i1).oHH = k
            Next i1
        Else
            l1 = pintKihon.iNM(ReleaseDD, ReleaseHH)
            pintKihon.iNM(ReleaseDD, ReleaseHH) = pintKihon.iNM(CatchDD, CatchHH)
            pintKihon.iNM(CatchDD, CatchHH) = l1
            j = pintKihon.orgnDH(ReleaseDD, ReleaseHH).oDD

            pintKihon.orgnDH(ReleaseDD, ReleaseHH).oDD = pintKihon.orgnDH(CatchDD, CatchHH).oDD

            pintKihon.orgnDH(CatchDD, CatchHH).oDD = j
            k = pintKihon.orgnDH(ReleaseDD, ReleaseHH).oHH

            pintKihon.orgnDH(ReleaseDD, ReleaseHH).oHH = pintKihon.orgnDH(CatchDD, CatchHH).oHH

            pintKihon.orgnDH(CatchDD, CatchHH).oHH = k
        End If

    End Sub

    ''' <summary>
    ''' The buttons are told apart by Tag: 0 is OK, 1 opens help and 2 is Cancel. Closing here leads
    ''' to FormClosing, which acts on modeFLG.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_0.Click, _Command1_1.Click, _Command1_2.Click
        Select Case CShort(eventSender.Tag)
            Case 0 'o.k.
                modeFLG = 0
                Me.Close()
            Case 1
                subHELPOpen("html/05113ypc.htm")
                Application.DoEvents()
            Case 2 'キャンセル
                modeFLG = 2
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Starts with modeFLG 2, so closing without OK discards the changes. It fills pintKihon from
    ''' the global grid with each cell as its own source, and sets the layout sizes before the first
    ''' paint.
    ''' </summary>
    Private Sub frmsasikae_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim i, j As Short
        pintKihon.Initialize()

        ' The form size is scaled by the system font ratio.
        Me.Height = CInt(343.3333333333333 / Define.GSngSysFntHRatio)
        Me.Width = CInt(424 / Define.GSngSysFntHRatio)
        modeFLG = 2 '終了モード
        updateFLG = 0 '修正表示有り無し
        CatchFLG = 0
        ReleaseFLG = 0
        CatchHH = 0
        CatchDD = 0
        ReleaseHH = 0
        ReleaseDD = 0
        pintKihon.Initialize()
        ' The loops start at 0, so row and column 0 of the grid are copied too and map to
        ' themselves.
        For i = 0 To Define.gintDay
            For j = 0 To Define.gintHour
                pintKihon.iNM(i, j) = Define.gintKihon.iNM(i, j)
                pintKihon.orgnDH(i, j).oDD = i
                pintKihon.orgnDH(i, j).oHH = j
            Next j
        Next i
        ' Same layout as Picture1_Resize, set here as well because the paint calls below need it
        ' at once.
        Xsize = Picture1.ClientRectangle.Width / (Define.gintDay + 1)
        XOsize = Picture1.ClientRectangle.Width / (Define.gintDay)
        XGsize = (XOsize - Xsize) / 2

        Ysize = Picture1.ClientRectangle.Height / (Define.gintHour + 1)

        YOsize = Picture1.ClientRectangle.Height / (Define.gintHour)
        YGsize = (YOsize - Ysize) / 2
        ' Paints the grid and both label strips once; each draws into its control's Image, and
        ' Refresh shows it.
        Call Picture1_Paint(Picture1)
        Picture1.Refresh()
        Call PicJ_Paint()
        PicJ.Refresh()
        Call PicY_Paint()
        PicY.Refresh()

    End Sub
    '
    Private Sub frmsasikae_FormClosing(ByVal eventSender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' modeFLG 1 is set only by a double-click change, and then the user is asked. MsgBox
        ' returns 6 for Yes, 7 for No and 2 for Cancel. Cancel keeps the form open, and modeFLG 1
        ' so that the next close asks again. Drag swaps leave modeFLG as it was, so closing by the
        ' window box after drags alone (still 2 from Load) discards them.
        If modeFLG = 1 Then
            modeFLG = MsgBox("一括入替えを行いますか", MsgBoxStyle.YesNoCancel, "終了")
            If modeFLG = 2 Then
                modeFLG = 1
                e.Cancel = True
                Exit Sub
            End If
        End If
        Select Case modeFLG   '終了モード
            Case 2, 7
                Exit Sub
            Case 0, 6
                ' Apply path. The sItte calls run before subSwapALL, so they see the data as it
                ' was before the rearrangement.
                TesuCNT = TesuCNT + 1
                ItteCount = ItteCount + 1
                gintUpdateFlg = 1
                Call sItteK()
                Call sItteO()
                Call sItteS(0)
                Call sItteJ(0)
                Call sItteC(0)
                Call sItteR(0)
                Call sItteL(0)
                Call sItteT(0)
                Call SetMousePtr(gintMOUSE_DEFAULT)
                ' Rewrites the global lists and per-cell tables from pintKihon.
                Call subSwapALL()
                gintUpdateFlg = 1
                gstrMDataFileName = ""
                gstrReport = "一括入替えを行いました"
                MsgBox("一括入替え処理を終了しました。授業を入替えた結果、授業が連続した部分は連続授業となっています", 0, "入替え終了")
                ' These run after subSwapALL, so they work on the rearranged data.
                Call sJSSETALL(0)
                Call sJSSETNOKORI()
                Call sfrmPaintALL()
                '
                frmAutoReport.Instance.Show()
                Call frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
                Call SetMousePtr(gintMOUSE_DEFAULT)
        End Select
        ' With the mode values this form sets, this line is reached only after the apply branch,
        ' since 2 and 7 leave by Exit Sub.
        Call sfrmPaintALL()
    End Sub

    ''' <summary>
    ''' Drop of a dragged hour label. The row under Y, found with Picture1's row pitch, becomes the
    ''' release row with day 0, and the swap runs only when the drag came from PicJ. All drag state
    ''' is cleared afterwards in every case.
    ''' </summary>
    Private Sub PicJ_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
        Dim HH As Short

        ' Example: with YOsize 40, Y 95 gives Int(2.375) + 1 = hour 3.
        HH = Int(Y / YOsize) + 1
        ReleaseDD = 0
        ReleaseHH = HH
        ReleaseFLG = 1

        If Source.Name = "PicJ" Then Call subSwapKihon()

        CatchDD = 0
        CatchHH = 0
        CatchFLG = 0
        ReleaseDD = 0
        ReleaseHH = 0
        ReleaseFLG = 0
        Call Picture1_Paint(Picture1)

        Picture1.Refresh()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Pressing on an hour label grabs that whole row: CatchDD 0 marks a row grab, and CatchFLG -1
    ''' marks a press not yet moved.
    ''' </summary>
    Private Sub PicJ_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicJ.MouseDown
        ' MouseButtons.Left is &H100000, so the division gives 1 for left, 2 for right, 4 for
        ' middle and 0 for none; ModifierKeys divided by &H10000 gives 1 for Shift, 2 for Ctrl and
        ' 4 for Alt.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim HH As Short
        CatchDD = 0
        HH = Int(Y / YOsize) + 1
        CatchHH = HH
        CatchFLG = -1
    End Sub

    ''' <summary>
    ''' Moving with no button down drops any grab; the first move with a button down turns a press
    ''' into a drag and shows the CurBring cursor.
    ''' </summary>
    Private Sub PicJ_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicJ.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim DD, HH As Short
        On Error Resume Next
        If Button = 0 Then
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
        Else
            DD = 0
            HH = Int(Y / YOsize) + 1
            If CatchFLG < 0 Then
                CatchFLG = 1
                System.Windows.Forms.Cursor.Current = CurBring
            End If
        End If
    End Sub
    ''' <summary>
    ''' Release on PicJ. A different hour within 1 to gintHour swaps the two rows; releasing on the
    ''' grabbed row or outside that range just drops the grab. The day stays 0 on both sides, which
    ''' is what makes subSwapKihon choose the row swap.
    ''' </summary>
    Private Sub PicJ_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicJ.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim DD, HH As Short
        On Error Resume Next

        DD = 0
        HH = Int(Y / YOsize) + 1
        'キャンセル以外  リリース時動作 SWAP呼び出し
        If Not (DD = CatchDD And HH = CatchHH) AndAlso HH <= Define.gintHour AndAlso HH > 0 Then
            ReleaseDD = DD
            ReleaseHH = HH
            ReleaseFLG = 1
            Call subSwapKihon()
            Call ClearDHF()
            Call Picture1_Paint(Picture1)
            Application.DoEvents()
        Else
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
        End If
    End Sub

    ''' <summary>
    ''' Draws the hour labels down PicJ, one per row, each as the first character of its gstrHour
    ''' entry.
    ''' </summary>
    Private Sub PicJ_Paint()
        Dim Col As Short
        Dim YPos, vRND As Single
        Dim Ysize As Single

        ' With 17 or more hours nothing is drawn, not even the clear.
        If Define.gintHour >= 17 Then Exit Sub
        Call ClsP(PicJ)

        Dim canvasJ As System.Drawing.Graphics
        canvasJ = System.Drawing.Graphics.FromImage(PicJ.Image)
        canvasJ.InterpolationMode = Drawing2D.InterpolationMode.Low


        Dim iMAX As Single
        ' iMAX is the row pitch, and Ysize is the font size, capped at half the strip width.
        iMAX = PicJ.Height / Define.gintHour
        Ysize = iMAX

        If Ysize > PicJ.Width / 2 Then Ysize = PicJ.Width / 2

        PicJ.Font = CFontSize(PicJ.Font, Ysize)
        ' Each label sits one font height above its row's centre: with iMAX 40 and Ysize 40, hour
        ' 2 gets YPos 40 + 20 - 40 = 20.
        For Col = 1 To Define.gintHour
            ' 少し上にする
            YPos = iMAX * (Col - 1) + iMAX / 2 - Ysize
            If Len(Define.gstrHour(Col)) > 1 And vRND > 10 Then
                vRND = 0
                Call PSTRMaker(vRND, YPos, PicJ.Font, PicJ.ForeColor, canvasJ, Microsoft.VisualBasic.Left(Define.gstrHour(Col), 1))
                vRND = 0
                Call PSTRMaker(vRND, YPos, PicJ.Font, PicJ.ForeColor, canvasJ, Mid(Define.gstrHour(Col), 2, 1))
            Else
                vRND = 0
                Call PSTRMaker(vRND, YPos, PicJ.Font, PicJ.ForeColor, canvasJ, Microsoft.VisualBasic.Left(Define.gstrHour(Col), 1))
            End If
        Next Col
    End Sub

    ''' <summary>
    ''' Lets the user pick, in frmMerDayHourSet, which original day and hour the last pressed cell
    ''' should hold. The dialog gets the current source through gintSelDD and gintSelHH and returns
    ''' the choice in them. A change repoints orgnDH, updates iNM, and sets modeFLG 1 so that
    ''' closing asks before applying.
    ''' </summary>
    Private Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Picture1.DoubleClick
        gintSelDD = pintKihon.orgnDH(ClickDD, ClickHH).oDD
        gintSelHH = pintKihon.orgnDH(ClickDD, ClickHH).oHH
        frmMerDayHourSet.ShowDialog()
        If gintSelDD <> pintKihon.orgnDH(ClickDD, ClickHH).oDD Or _
            gintSelHH <> pintKihon.orgnDH(ClickDD, ClickHH).oHH Then
            pintKihon.orgnDH(ClickDD, ClickHH).oDD = gintSelDD
            pintKihon.orgnDH(ClickDD, ClickHH).oHH = gintSelHH
            ' The value comes from Define.gintKihon, the grid as it was before any rearrangement,
            ' not from pintKihon.
            pintKihon.iNM(ClickDD, ClickHH) = Define.gintKihon.iNM(gintSelDD, gintSelHH)
            modeFLG = 1
            updateFLG = 1
        End If
        Call Picture1_Paint(Picture1)

        Picture1.Refresh()

    End Sub

    ''' <summary>
    ''' Drop on the grid: dropping on the grabbed cell cancels. Otherwise the cell under X, Y
    ''' becomes the release cell, and the swap runs only for a drag that started in Picture1.
    ''' </summary>
    Private Sub Picture1_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
        Dim DD, HH As Short

        DD = Int(X / XOsize) + 1
        HH = Int(Y / YOsize) + 1

        If DD = CatchDD And HH = CatchHH Then
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
        Else
            ReleaseDD = DD
            ReleaseHH = HH
            ReleaseFLG = 1
            If Source.Name = "Picture1" Then Call subSwapKihon()
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
            ReleaseDD = 0
            ReleaseHH = 0
            ReleaseFLG = 0
            Call Picture1_Paint(Picture1)

            Picture1.Refresh()
            Application.DoEvents()

        End If
    End Sub

    ''' <summary>
    ''' Records the pressed cell both as the grab and as the click cell. The cell comes from the
    ''' pitch; for example, XOsize 120 and X 250 give day Int(2.08) + 1 = 3.
    ''' </summary>
    Private Sub Picture1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim DD, HH As Short

        System.Windows.Forms.Cursor.Current = CurBring
        DD = Int(X / XOsize) + 1
        HH = Int(Y / YOsize) + 1
        CatchDD = DD
        CatchHH = HH
        ClickDD = CatchDD
        ClickHH = CatchHH
        CatchFLG = -1

    End Sub

    ''' <summary>
    ''' Leaving the client area with a button down cancels the grab and releases mouse capture;
    ''' because Catch is then 0,0, a later release swaps nothing.
    ''' </summary>
    Private Sub Picture1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        On Error Resume Next
        If Button = 0 Then
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Else
            If Not Picture1.ClientRectangle.Contains(eventArgs.X, eventArgs.Y) Then
                CatchDD = 0
                CatchHH = 0
                CatchFLG = 0
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Picture1.Capture = False
            End If

            System.Windows.Forms.Cursor.Current = CurBring
            If CatchFLG < 0 Then
                CatchFLG = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Release on the grid. Releasing on the grabbed cell is a plain click and only clears the
    ''' grab, so a double-click never swaps. Any other cell swaps the two cells and repaints.
    ''' </summary>
    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim DD, HH As Short
        On Error Resume Next

        DD = Int(X / XOsize) + 1
        HH = Int(Y / YOsize) + 1
        If DD = CatchDD And HH = CatchHH Then
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
            Me.Cursor = System.Windows.Forms.Cursors.Default
        Else

            ReleaseDD = DD
            ReleaseHH = HH
            ReleaseFLG = 1
            Call subSwapKihon()
            Call Picture1_Paint(Picture1)

            Picture1.Refresh()
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
            ReleaseDD = 0
            ReleaseHH = 0
            ReleaseFLG = 0
            Application.DoEvents()
        End If
    End Sub

    ''' <summary>
    ''' Redraws the grid. Each cell first gets a box drawn by PRcaMaker from Define.ClsO of its iNM
    ''' value, then a label made of its source day and hour names, so a moved cell still shows where
    ''' its content came from.
    ''' </summary>
    Private Sub Picture1_Paint(ByVal eventSender As System.Object)
        '表示
        Dim DD, HH, HI, HK As Short
        Dim Juni2HI As Short
        Dim MojiMAXwid As Single
        Dim temLineIx As Single

        ' The font size is half the row pitch, capped at a quarter of the cell width.
        MojiMAXwid = Picture1.ClientRectangle.Height / (Define.gintHour) / 2
        temLineIx = MojiMAXwid
        If MojiMAXwid * 2 > Xsize / 2 Then MojiMAXwid = Xsize / 4
        Picture1.Font = CFontSize(Picture1.Font, MojiMAXwid)
        ' Juni2HI estimates how many characters fit across a cell and picks the label form below.
        ' Example: Xsize 300 and MojiMAXwid 5 give Int(3 + 0.5) = 3, so the label is a space, one
        ' day character and one hour character.
        Juni2HI = CShort(Int((Xsize / 20 / MojiMAXwid) + 0.5))
        Call ClsP(Picture1)

        Dim canvas1 As System.Drawing.Graphics
        Dim HString As String

        canvas1 = System.Drawing.Graphics.FromImage(Picture1.Image)
        canvas1.InterpolationMode = Drawing2D.InterpolationMode.Low

        For DD = 1 To Define.gintDay
            For HH = 1 To Define.gintHour

                '文字＆影.
                Call PRcaMaker(Define.ClsO(pintKihon.iNM(DD, HH)), canvas1, XOsize * (DD - 1) + XGsize, YOsize * (HH - 1) + YGsize, Xsize, Ysize)
            Next HH
        Next DD
        '文字描く
        For DD = 1 To Define.gintDay
            For HH = 1 To Define.gintHour
                HI = pintKihon.orgnDH(DD, HH).oDD
                HK = pintKihon.orgnDH(DD, HH).oHH
                Select Case Juni2HI
                    Case 7
                        HString = " " & VB.Left(Define.gstrDay(HI), 3) & " " & VB.Left(Define.gstrHour(HK), 2)
                    Case 6
                        HString = " " & VB.Left(Define.gstrDay(HI), 2) & " " & VB.Left(Define.gstrHour(HK), 2)
                    Case 5
                        HString = " " & VB.Left(Define.gstrDay(HI), 2) & VB.Left(Define.gstrHour(HK), 2)
                    Case 4
                        HString = VB.Left(Define.gstrDay(HI), 2) & VB.Left(Define.gstrHour(HK), 2)
                    Case 3
                        HString = " " & VB.Left(Define.gstrDay(HI), 1) & VB.Left(Define.gstrHour(HK), 1)
                    Case 0, 1, 2
                        HString = VB.Left(Define.gstrDay(HI), 1) & VB.Left(Define.gstrHour(HK), 1)
                    Case Else
                        HString = VB.Left(Define.gstrDay(HI), 1) & VB.Left(Define.gstrHour(HK), 1)
                End Select
                Call PSTRMaker(XOsize * (DD - 1) + XGsize, YOsize * (HH - 1) + YGsize, Picture1.Font, Picture1.ForeColor, canvas1, HString)
            Next HH
        Next DD
    End Sub

    ''' <summary>
    ''' Keeps the layout fields in step with Picture1's size; painting and every hit-test on
    ''' Picture1, PicJ and PicY use them.
    ''' </summary>
    Private Sub Picture1_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Picture1.Resize
        Xsize = Picture1.ClientRectangle.Width / (Define.gintDay + 1)
        XOsize = Picture1.ClientRectangle.Width / (Define.gintDay)
        XGsize = (XOsize - Xsize) / 2

        Ysize = Picture1.ClientRectangle.Height / (Define.gintHour + 1)

        YOsize = Picture1.ClientRectangle.Height / (Define.gintHour)

        YGsize = (YOsize - Ysize) / 2

    End Sub

    ''' <summary>
    ''' Drop of a dragged day label: the column under X becomes the release column with hour 0, and
    ''' the swap runs only if the drag came from PicY. ClearDHF then clears the state.
    ''' </summary>
    Private Sub PicY_DragDrop(ByRef Source As System.Windows.Forms.Control, ByRef X As Single, ByRef Y As Single)
        Dim DD As Short

        DD = Int(X / XOsize) + 1
        ReleaseDD = DD
        ReleaseHH = 0
        ReleaseFLG = 1


        If Source.Name = "PicY" Then Call subSwapKihon()
        Call ClearDHF()
        Call Picture1_Paint(Picture1)

        Picture1.Refresh()
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Pressing on a day label grabs the whole column; CatchHH 0 marks a column grab. The column is
    ''' found with Picture1's pitch XOsize.
    ''' </summary>
    Private Sub PicY_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicY.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim DD As Short
        DD = Int(X / XOsize) + 1
        CatchDD = DD
        CatchHH = 0
        CatchFLG = -1
    End Sub

    ''' <summary>
    ''' Same press-to-drag logic as PicJ_MouseMove.
    ''' </summary>
    Private Sub PicY_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicY.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim DD, HH As Short
        On Error Resume Next
        If Button = 0 Then
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
        Else
            DD = Int(X / XOsize) + 1
            HH = 0
            If CatchFLG < 0 Then
                CatchFLG = 1
                System.Windows.Forms.Cursor.Current = CurBring
            End If
        End If

    End Sub

    ''' <summary>
    ''' Release on PicY: a different day within 1 to gintDay swaps the two columns, and anything
    ''' else drops the grab.
    ''' </summary>
    Private Sub PicY_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicY.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim DD, HH As Short
        On Error Resume Next

        DD = Int(X / XOsize) + 1
        HH = 0
        If Not (DD = CatchDD And HH = CatchHH) AndAlso DD <= Define.gintDay AndAlso DD > 0 Then
            ReleaseDD = DD
            ReleaseHH = HH
            ReleaseFLG = 1
            Call subSwapKihon()
            Call ClearDHF()
            Call Picture1_Paint(Picture1)
            Application.DoEvents()
        Else
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
        End If
    End Sub

    ''' <summary>
    ''' Draws the first character of each day name across PicY.
    ''' </summary>
    Private Sub PicY_Paint()
        Dim Col As Short
        Dim YPos, vRND As Single
        Dim iMAX As Single

        Call ClsP(PicY)

        Dim canvasY As System.Drawing.Graphics
        canvasY = System.Drawing.Graphics.FromImage(PicY.Image)
        canvasY.InterpolationMode = Drawing2D.InterpolationMode.Low


        ' Zero days would make the pitch a division by zero, so the strip is left cleared.
        If Define.gintDay <= 0 Then Exit Sub
        iMAX = PicY.ClientRectangle.Width / (Define.gintDay)
        YPos = iMAX

        If iMAX > PicY.ClientRectangle.Height Then iMAX = PicY.ClientRectangle.Height

        PicY.Font = CFontSize(PicY.Font, CSng(iMAX / 1.3))

        ' Each letter starts iMAX left of its column's centre: width 500, 5 days and height 60
        ' give pitch 100 and iMAX 60, so day 2 starts at 100 + 50 - 60 = 90.
        For Col = 1 To Define.gintDay
            '横位置
            vRND = YPos * (Col - 1) + ((YPos / 2) - iMAX)

            Call PSTRMaker(vRND, 0, PicY.Font, PicY.ForeColor, canvasY, Microsoft.VisualBasic.Left(Define.gstrDay(Col), 1))

        Next Col
    End Sub

    ''' <summary>
    ''' Ends a drag: clears the grab and release fields and restores the default cursor.
    ''' </summary>
    Private Sub ClearDHF()
        CatchDD = 0
        CatchHH = 0
        CatchFLG = 0
        ReleaseDD = 0
        ReleaseHH = 0
        ReleaseFLG = 0
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub


    ''' <summary>
    ''' Restores the default cursor in place of the CurBring cursor that a drag in PicJ shows.
    ''' </summary>
    Private Sub PicJ_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicJ.MouseLeave
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
End Class

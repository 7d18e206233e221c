' Lets the user lay out a new day-by-hour grid of bands, with each cell pointing back to one cell
' of the current timetable, and on a confirmed close rebuilds the timetable on that grid. Load
' numbers the source cells that have codes 1, 9, 17 and 57, places fixed periods and fixed days,
' and fills the rest from a saved start number. Drags on Picture1, PicJ and PicY fill the Catch
' and Release fields, which subSwapKihon reads to swap cells, rows or columns, and a double click
' edits one cell. Every edit sets modeFLG, and FormClosing reads it to decide whether to apply.
' Applying runs subSwapALL, which moves every lesson, selective lesson and class, room, lesson and
' teacher table onto the new grid, and ends with subSetKotei adding the fixed lessons.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports System.Drawing
Partial Public Class frmObisasikae
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Set to 0 by the execute button, to 1 by subSwapKihon and by the double-click editor, and to
	''' 2 by Load, by the cancel button and by the apply branch of FormClosing.
	''' </summary>
	Dim modeFLG As Short
	
	Dim updateFLG As Short
	
	Dim ActivRow As Short
	
	''' <summary>
	''' Working grid for the new layout. iNM(D, H) holds each cell's code: 101 for a fixed period,
	''' 111 for a fixed day, 0 for empty, and otherwise a code taken from the current grid.
	''' orgnDH(D, H) holds the source cell (oDD, oHH); for fixed cells, both parts hold the index
	''' into gstrObiFL or gstrObiGL instead.
	''' </summary>
	Dim pintKihon As ketugou.tbl1416C
	
	Dim itteBAK As Short 'イッテモドシBAK
	
	''' <summary>
	''' Counts of classes, rooms, lessons and teachers taken at the start of subSetKotei, before
	''' subAddLast grows them, so the fixed lessons are copied only to entries that existed at that
	''' point.
	''' </summary>
	Dim LLMax As Short
	Dim CCMax As Short
	Dim RRMax As Short
	Dim TTMax As Short
	''' <summary>
	''' It wraps from gintObiMax back to 1, and its final value is saved as the next start number on
	''' apply.
	''' </summary>
	Dim ObiNum As Short '帯にふる番号
	
	Dim HelpContextID As String = "" 'ﾍﾙﾌﾟのｺﾝﾃｷｽﾄID

    'ﾄﾞﾗｯｸﾞｱﾝﾄﾞﾄﾞﾛｯﾌﾟのための変数
    Dim CatchDD As Short        '持ってきたときのデータ用
    ''' <summary>
    ''' A row drag from PicJ has CatchDD 0 and a column drag from PicY has CatchHH 0. Both zero
    ''' means nothing is caught, and subSwapKihon then returns without a change.
    ''' </summary>
    Dim CatchHH As Short        '持ってきたときのデータ用
    ''' <summary>
    ''' -1 right after MouseDown, 1 once a move with a button held has shown the drag cursor, and 0
    ''' when cleared.
    ''' </summary>
    Dim CatchFLG As Short        '持ってきたのかどうかのフラグ
    ''' <summary>
    ''' Cell of the last Picture1 MouseDown. Unlike the Catch fields it is not cleared on MouseUp,
    ''' so Picture1_DoubleClick can still read it.
    ''' </summary>
    Dim ClickDD As Short        'マウスが押されたときのデータ用
    Dim ClickHH As Short        'マウスが押されたときのデータ用
    ''' <summary>
    ''' Same encoding as the Catch fields: a zero day or hour marks a row or column drop.
    ''' </summary>
    Dim ReleaseDD As Short    'リリースされたときのデータ用
    Dim ReleaseHH As Short    'リリースされたときのデータ用
    Dim ReleaseFLG As Short    'リリースされたのかどうかのフラグ

	''' <summary>
	''' Xsize and Ysize are the drawn box (width or height divided by count + 1), XOsize and YOsize
	''' are the cell pitch (divided by count), and XGsize and YGsize are half the difference, the
	''' margin that centres the box. Example: width 600 and 5 days give pitch 120, box 100 and
	''' margin 10.
	''' </summary>
	Dim Xsize, Ysize As Single
    Dim XOsize, YOsize As Single
    Dim XGsize, YGsize As Single

    ''' <summary>
    ''' Control that received the last MouseDown. Each MouseUp swaps only when Source names its own
    ''' control, and each MouseLeave clears it.
    ''' </summary>
    Dim Source As Control 'ドラッグしているコントロール

    ''' <summary>
    ''' Rebuilds the timetable on the new grid. Every lesson and selective lesson is emptied, then
    ''' each non-fixed new cell (D, H) takes the placements its source cell (XX, YY) had, moved to
    ''' (D, H). HOPT and Jnum are then redone so that runs of consecutive hours form one piece. The
    ''' class, room, lesson and teacher tables are remapped cell by cell in the same way, everything
    ''' is written back into Define, and subSetKotei adds the fixed days and periods last.
    ''' </summary>
    Private Sub subSwapALL()
        ReDim ketugou.MClass(Define.gintClass + 1)
        ReDim ketugou.MRoom(Define.gintRoom + 1)
        ReDim ketugou.MLesson(Define.gintLesson + 1)
        ReDim ketugou.MTeach(Define.gintTeach + 1)
        ReDim ketugou.MJUGYO(Define.gintJyugyo + 1)
        ReDim ketugou.MSentaku(Define.gintSJyugyo + 1)

        Dim D, H, K, M As Short '作業用
        Dim CC, LL, RR, TT, XX, YY As Short '（変換されていく順番を示す）

        ' Every working array has one slot past its count, matching the +1 sizes above, and index
        ' 0 is reset too.
        For D = 0 To Define.gintClass + 1 : MClass(D).Initialize() : Next
        For D = 0 To Define.gintRoom + 1 : MRoom(D).Initialize() : Next
        For D = 0 To Define.gintLesson + 1 : MLesson(D).Initialize() : Next
        For D = 0 To Define.gintTeach + 1 : MTeach(D).Initialize() : Next
        For D = 0 To Define.gintJyugyo + 1 : MJUGYO(D).Initialize() : Next
        For D = 0 To Define.gintSJyugyo + 1 : ketugou.MSentaku(D).Initialize() : Next

        'まず授業データの種類の置き換え
        For TT = 1 To Define.gintJyugyo
            ' Each lesson is cloned and emptied, as frmMersasikae does: the first K entries, K
            ' being the number of unplaced ones, stay as unplaced entries, and the placements are
            ' rebuilt below from the new layout.
            MJUGYO(TT) = JUGYO(TT).Clones '授業データの３次元部分をOPTに移し元を空にして登録する。
            ' Example: a lesson with 5 entries, 2 of them unplaced (day and hour 0), ends with
            ' numMAX 2, so the placements found below are appended from position 3.
            K = 0
            For D = 1 To MJUGYO(TT).numMAX
                If MJUGYO(TT).intDnum(D) = 0 And MJUGYO(TT).intHnum(D) = 0 Then
                    K = K + 1
                End If
                MJUGYO(TT).intDnum(D) = 0
                MJUGYO(TT).intHnum(D) = 0
                MJUGYO(TT).intHOPT(D) = 0
                MJUGYO(TT).intJnum(D) = 0 : MJUGYO(TT).intKnum(D) = 0
            Next D
            MJUGYO(TT).numMAX = K
        Next TT

        ' Selective lessons are emptied in the same way, keeping only their count of unplaced
        ' entries.
        For TT = 1 To Define.gintSJyugyo
            MSentaku(TT) = Sentaku(TT).Clones
            K = 0
            For D = 1 To MSentaku(TT).numMAX
                If MSentaku(TT).intDnum(D) = 0 And MSentaku(TT).intHnum(D) = 0 Then
                    K = K + 1
                End If
                MSentaku(TT).intDnum(D) = 0
                MSentaku(TT).intHnum(D) = 0
                MSentaku(TT).intHOPT(D) = 0
                MSentaku(TT).intJnum(D) = 0 : MSentaku(TT).intKnum(D) = 0
            Next D
            MSentaku(TT).numMAX = K
        Next TT

        ' The band grid can be no larger than the current timetable. These clamped sizes drive
        ' every loop below, and the apply path later makes them the timetable's size.
        If ketugou.gintObiDay > Define.gintDay Then ketugou.gintObiDay = Define.gintDay
        If ketugou.gintObiHour > Define.gintHour Then ketugou.gintObiHour = Define.gintHour
        Define.ReDimIN()
        ' The edited cell codes become the timetable's codes here; subSetKotei later turns the 101
        ' and 111 cells into 1.
        Define.gintKihon.iNM = pintKihon.iNM.Clone()
        ' Walking the new grid day by day, and hour by hour within each day, sets the order of
        ' appended entries. A run of hours in one day therefore lands in adjacent positions, which
        ' the linking pass below depends on.
        For D = 1 To ketugou.gintObiDay
            For H = 1 To ketugou.gintObiHour
                XX = pintKihon.orgnDH(D, H).oDD : YY = pintKihon.orgnDH(D, H).oHH
                ' Fixed cells take no lesson placements; their lessons come from subSetKotei
                ' instead.
                If Define.gintKihon.iNM(D, H) <> 101 And Define.gintKihon.iNM(D, H) <> 111 Then
                    For TT = 1 To Define.gintJyugyo
                        If TT = 1 Then TT = TT
                        For K = 1 To Define.JUGYO(TT).numMAX
                            ' XX and YY are 0 for a cell with no source, so such a cell receives
                            ' nothing. Each placement found becomes a new entry that is its own
                            ' piece (Jnum and Knum equal its index), keeping its HOPT and the flag
                            ' at position K of jFlg.
                            If XX > 0 AndAlso YY > 0 AndAlso Define.JUGYO(TT).intDnum(K) = XX AndAlso Define.JUGYO(TT).intHnum(K) = YY Then
                                ketugou.MJUGYO(TT).numMAX += 1
                                ketugou.MJUGYO(TT).intDnum(MJUGYO(TT).numMAX) = D
                                ketugou.MJUGYO(TT).intHnum(MJUGYO(TT).numMAX) = H
                                ketugou.MJUGYO(TT).intHOPT(MJUGYO(TT).numMAX) = Define.JUGYO(TT).intHOPT(K)
                                ketugou.MJUGYO(TT).intJnum(MJUGYO(TT).numMAX) = ketugou.MJUGYO(TT).numMAX
                                ketugou.MJUGYO(TT).intKnum(MJUGYO(TT).numMAX) = ketugou.MJUGYO(TT).numMAX
                                Mid(MJUGYO(TT).CRLT(0).jFlg, MJUGYO(TT).numMAX, 1) = Mid(JUGYO(TT).CRLT(0).jFlg, K, 1)
                            End If
                        Next K
                    Next TT
                    For TT = 1 To Define.gintSJyugyo
                        For K = 1 To Define.Sentaku(TT).numMAX
                            If XX > 0 And YY > 0 AndAlso Define.Sentaku(TT).intDnum(K) = XX And Define.Sentaku(TT).intHnum(K) = YY Then
                                ketugou.MSentaku(TT).numMAX += 1
                                ketugou.MSentaku(TT).intDnum(ketugou.MSentaku(TT).numMAX) = D
                                ketugou.MSentaku(TT).intHnum(ketugou.MSentaku(TT).numMAX) = H
                                ketugou.MSentaku(TT).intHOPT(ketugou.MSentaku(TT).numMAX) = Define.Sentaku(TT).intHOPT(K)
                                ketugou.MSentaku(TT).intJnum(ketugou.MSentaku(TT).numMAX) = ketugou.MSentaku(TT).numMAX
                                ketugou.MSentaku(TT).intKnum(ketugou.MSentaku(TT).numMAX) = ketugou.MSentaku(TT).numMAX
                                ' Selective lessons carry one flag string per CRLT row, so the
                                ' flag at K is moved in every row.
                                For M = 0 To ketugou.MSentaku(TT).intCRLTMAX
                                    Mid(MSentaku(TT).CRLT(M).jFlg, MSentaku(TT).numMAX, 1) = Mid(Define.Sentaku(TT).CRLT(M).jFlg, K, 1)
                                Next M
                            End If
                        Next K
                    Next TT
                End If
            Next H
        Next D
        '帯の位置座標を直す
        For TT = 1 To Define.gintJyugyo
            ' Pieces whose band no cell carries (a fixed period took its cell) stay as unplaced
            ' entries: the emptied entries past the placed ones are counted back in.
            If ketugou.MJUGYO(TT).numMAX < Define.JUGYO(TT).numMAX Then ketugou.MJUGYO(TT).numMAX = Define.JUGYO(TT).numMAX
            ' HOPT is first reduced to 10 (from any value below 19) or 20, and the branches below
            ' read this reset value. An entry whose next entry is on the same day one hour later
            ' starts a run (11/21), or continues it (12/22) when the previous entry is also one
            ' hour earlier. An entry that only follows the previous one ends a run (13/23).
            ' Example: entries at day 2, hours 3, 4 and 5 become 11, 12 and 13, and share the
            ' first entry's Jnum. Unplaced entries all sit at 0, 0, so they stay single.
            For K = 1 To ketugou.MJUGYO(TT).numMAX
                If MJUGYO(TT).intHOPT(K) < 19 Then
                    ketugou.MJUGYO(TT).intHOPT(K) = 10
                Else
                    ketugou.MJUGYO(TT).intHOPT(K) = 20
                End If
                ' An unplaced entry emptied above becomes a piece of its own.
                If ketugou.MJUGYO(TT).intJnum(K) = 0 Then ketugou.MJUGYO(TT).intJnum(K) = K : ketugou.MJUGYO(TT).intKnum(K) = K
                If K < ketugou.MJUGYO(TT).numMAX Then
                    If ketugou.MJUGYO(TT).intDnum(K) = ketugou.MJUGYO(TT).intDnum(K + 1) And ketugou.MJUGYO(TT).intHnum(K) = ketugou.MJUGYO(TT).intHnum(K + 1) - 1 Then
                        If K > 1 And ketugou.MJUGYO(TT).intDnum(K) = ketugou.MJUGYO(TT).intDnum(K - 1) And ketugou.MJUGYO(TT).intHnum(K) = ketugou.MJUGYO(TT).intHnum(K - 1) + 1 Then
                            If ketugou.MJUGYO(TT).intHOPT(K) < 19 Then
                                ketugou.MJUGYO(TT).intHOPT(K) = 12
                                ketugou.MJUGYO(TT).intJnum(K) = ketugou.MJUGYO(TT).intJnum(K - 1)
                            Else
                                ketugou.MJUGYO(TT).intHOPT(K) = 22
                                ketugou.MJUGYO(TT).intJnum(K) = ketugou.MJUGYO(TT).intJnum(K - 1)
                            End If
                        Else
                            If ketugou.MJUGYO(TT).intHOPT(K) < 19 Then
                                ketugou.MJUGYO(TT).intHOPT(K) = 11
                            Else
                                ketugou.MJUGYO(TT).intHOPT(K) = 21
                            End If
                        End If
                    Else
                        If K > 1 And ketugou.MJUGYO(TT).intDnum(K) = ketugou.MJUGYO(TT).intDnum(K - 1) And ketugou.MJUGYO(TT).intHnum(K) = ketugou.MJUGYO(TT).intHnum(K - 1) + 1 Then
                            If ketugou.MJUGYO(TT).intHOPT(K) < 19 Then
                                ketugou.MJUGYO(TT).intHOPT(K) = 13
                                ketugou.MJUGYO(TT).intJnum(K) = ketugou.MJUGYO(TT).intJnum(K - 1)
                            Else
                                ketugou.MJUGYO(TT).intHOPT(K) = 23
                                ketugou.MJUGYO(TT).intJnum(K) = ketugou.MJUGYO(TT).intJnum(K - 1)
                            End If
                        End If
                    End If
                Else
                    If K > 1 And ketugou.MJUGYO(TT).intDnum(K) = ketugou.MJUGYO(TT).intDnum(K - 1) And ketugou.MJUGYO(TT).intHnum(K) = ketugou.MJUGYO(TT).intHnum(K - 1) + 1 Then
                        If ketugou.MJUGYO(TT).intHOPT(K) < 19 Then
                            ketugou.MJUGYO(TT).intHOPT(K) = 13
                            ketugou.MJUGYO(TT).intJnum(K) = ketugou.MJUGYO(TT).intJnum(K - 1)
                        Else
                            ketugou.MJUGYO(TT).intHOPT(K) = 23
                            ketugou.MJUGYO(TT).intJnum(K) = ketugou.MJUGYO(TT).intJnum(K - 1)
                        End If
                    End If
                End If
            Next K
            ' Written back only after linking, so subSetKotei and later code see the finished
            ' lesson.
            Define.JUGYO(TT) = ketugou.MJUGYO(TT).Clones
        Next TT
        ' Same pass for selective lessons, with 30 and 40 in place of 10 and 20, and 39 as the
        ' threshold.
        For TT = 1 To Define.gintSJyugyo
            If ketugou.MSentaku(TT).numMAX < Define.Sentaku(TT).numMAX Then ketugou.MSentaku(TT).numMAX = Define.Sentaku(TT).numMAX
            For K = 1 To ketugou.MSentaku(TT).numMAX
                If MSentaku(TT).intHOPT(K) < 39 Then
                    ketugou.MSentaku(TT).intHOPT(K) = 30
                Else
                    ketugou.MSentaku(TT).intHOPT(K) = 40
                End If
                If ketugou.MSentaku(TT).intJnum(K) = 0 Then ketugou.MSentaku(TT).intJnum(K) = K : ketugou.MSentaku(TT).intKnum(K) = K
                If K < ketugou.MSentaku(TT).numMAX Then
                    If ketugou.MSentaku(TT).intDnum(K) = ketugou.MSentaku(TT).intDnum(K + 1) And ketugou.MSentaku(TT).intHnum(K) = ketugou.MSentaku(TT).intHnum(K + 1) - 1 Then
                        If K > 1 And ketugou.MSentaku(TT).intDnum(K) = ketugou.MSentaku(TT).intDnum(K - 1) And ketugou.MSentaku(TT).intHnum(K) = ketugou.MSentaku(TT).intHnum(K - 1) + 1 Then
                            If ketugou.MSentaku(TT).intHOPT(K) < 39 Then
                                ketugou.MSentaku(TT).intHOPT(K) = 32
                                ketugou.MSentaku(TT).intJnum(K) = ketugou.MSentaku(TT).intJnum(K - 1)
                            Else
                                ketugou.MSentaku(TT).intHOPT(K) = 42
                                ketugou.MSentaku(TT).intJnum(K) = ketugou.MSentaku(TT).intJnum(K - 1)
                            End If
                        Else
                            If ketugou.MSentaku(TT).intHOPT(K) < 39 Then
                                ketugou.MSentaku(TT).intHOPT(K) = 31
                            Else
                                ketugou.MSentaku(TT).intHOPT(K) = 41
                            End If
                        End If
                    Else
                        If K > 1 And ketugou.MSentaku(TT).intDnum(K) = ketugou.MSentaku(TT).intDnum(K - 1) And ketugou.MSentaku(TT).intHnum(K) = ketugou.MSentaku(TT).intHnum(K - 1) + 1 Then
                            If ketugou.MSentaku(TT).intHOPT(K) < 39 Then
                                ketugou.MSentaku(TT).intHOPT(K) = 33
                                ketugou.MSentaku(TT).intJnum(K) = ketugou.MSentaku(TT).intJnum(K - 1)
                            Else
                                ketugou.MSentaku(TT).intHOPT(K) = 43
                                ketugou.MSentaku(TT).intJnum(K) = ketugou.MSentaku(TT).intJnum(K - 1)
                            End If
                        End If
                    End If
                Else
                    If K > 1 And ketugou.MSentaku(TT).intDnum(K) = ketugou.MSentaku(TT).intDnum(K - 1) And ketugou.MSentaku(TT).intHnum(K) = ketugou.MSentaku(TT).intHnum(K - 1) + 1 Then
                        If ketugou.MSentaku(TT).intHOPT(K) < 39 Then
                            ketugou.MSentaku(TT).intHOPT(K) = 33
                            ketugou.MSentaku(TT).intJnum(K) = ketugou.MSentaku(TT).intJnum(K - 1)
                        Else
                            ketugou.MSentaku(TT).intHOPT(K) = 43
                            ketugou.MSentaku(TT).intJnum(K) = ketugou.MSentaku(TT).intJnum(K - 1)
                        End If
                    End If
                End If
            Next K
            Define.Sentaku(TT) = ketugou.MSentaku(TT).Clones
        Next TT
        ' Each new cell (D, H) takes the class's availability code from its source cell (XX, YY).
        ' Example: if new cell (1, 2) has source (3, 5), the value at (3, 5) moves to (1, 2).
        ' Rooms, lessons and teachers follow in the same way.
        For CC = 1 To Define.gintClass
            ketugou.MClass(CC) = Define.Class_Renamed(CC).Clones
            For D = 1 To ketugou.gintObiDay
                For H = 1 To ketugou.gintObiHour
                    XX = pintKihon.orgnDH(D, H).oDD : YY = pintKihon.orgnDH(D, H).oHH
                    ketugou.MClass(CC).iOPT.iNM(D, H) = Define.Class_Renamed(CC).iOPT.iNM(XX, YY)
                Next H
            Next D
            Define.Class_Renamed(CC) = ketugou.MClass(CC).Clones
        Next CC
        For RR = 1 To Define.gintRoom
            ketugou.MRoom(RR) = Define.Room(RR).Clones
            For D = 1 To ketugou.gintObiDay
                For H = 1 To ketugou.gintObiHour
                    XX = pintKihon.orgnDH(D, H).oDD : YY = pintKihon.orgnDH(D, H).oHH
                    ketugou.MRoom(RR).iOPT.iNM(D, H) = Define.Room(RR).iOPT.iNM(XX, YY)
                Next H
            Next D
            Define.Room(RR) = ketugou.MRoom(RR).Clones
        Next RR
        For LL = 1 To Define.gintLesson
            ketugou.MLesson(LL) = Define.Lesson(LL).Clones
            For D = 1 To ketugou.gintObiDay
                For H = 1 To ketugou.gintObiHour
                    XX = pintKihon.orgnDH(D, H).oDD : YY = pintKihon.orgnDH(D, H).oHH
                    ketugou.MLesson(LL).iOPT.iNM(D, H) = Define.Lesson(LL).iOPT.iNM(XX, YY)
                Next H
            Next D
            Define.Lesson(LL) = ketugou.MLesson(LL).Clones
        Next LL
        For TT = 1 To Define.gintTeach
            ketugou.MTeach(TT) = Define.Teach(TT).Clones
            For D = 1 To ketugou.gintObiDay
                For H = 1 To ketugou.gintObiHour
                    XX = pintKihon.orgnDH(D, H).oDD : YY = pintKihon.orgnDH(D, H).oHH
                    ketugou.MTeach(TT).iOPT.iNM(D, H) = Define.Teach(TT).iOPT.iNM(XX, YY)
                Next H
            Next D
            Define.Teach(TT) = ketugou.MTeach(TT).Clones
        Next TT
        ' Must follow the four remaps above, since subAddLast appends new classes, rooms, lessons
        ' and teachers to the arrays they have just written.
        subSetKotei() '固定を入れる
    End Sub

    ''' <summary>
    ''' Appends one class, one room, one lesson and one teacher, all built from the index 0 template
    ''' and named strName, and raises each count by one. Each new entry's intNum is its own index,
    ''' so callers can use the counts as the new indexes right after the call.
    ''' </summary>
    Private Sub subAddLast(ByVal strName As String)
        '最後に追加する
        Define.gintClass = Define.gintClass + 1
        ' Preserve keeps the existing entries. The parallel InClass2020 array grows in step, and
        ' the spare slot past the new count is reset.
        ReDim Preserve Define.Class_Renamed(Define.gintClass + 1)
        ReDim Preserve InClass2020(Define.gintClass + 1)
        Define.Class_Renamed(Define.gintClass + 1).Initialize()
        Define.Class_Renamed(Define.gintClass) = Define.Class_Renamed(0).Clones
        Define.Class_Renamed(Define.gintClass).intNum = Define.gintClass
        Define.Class_Renamed(Define.gintClass).intLEN = 1
        Define.Class_Renamed(Define.gintClass).strName = strName
        Define.Class_Renamed(Define.gintClass).strName1 = strName
        Define.Class_Renamed(Define.gintClass).strName2 = strName
        Define.gintRoom = Define.gintRoom + 1
        ReDim Preserve Define.Room(Define.gintRoom + 1)
        ReDim Preserve InRoom2020(Define.gintRoom + 1)
        Define.Room(Define.gintRoom + 1).Initialize()
        Define.Room(Define.gintRoom) = Define.Room(0).Clones
        Define.Room(Define.gintRoom).intNum = Define.gintRoom
        Define.Room(Define.gintRoom).intLEN = 1
        Define.Room(Define.gintRoom).strName = strName
        Define.Room(Define.gintRoom).strName1 = strName
        Define.Room(Define.gintRoom).strName2 = strName
        Define.gintLesson = Define.gintLesson + 1
        ReDim Preserve Define.Lesson(Define.gintLesson + 1)
        ReDim Preserve InLesson2020(Define.gintLesson + 1)
        Define.Lesson(Define.gintLesson + 1).Initialize()
        Define.Lesson(Define.gintLesson) = Define.Lesson(0).Clones
        Define.Lesson(Define.gintLesson).intNum = Define.gintLesson
        Define.Lesson(Define.gintLesson).intLEN = 1
        Define.Lesson(Define.gintLesson).strName = strName
        Define.Lesson(Define.gintLesson).strName1 = strName
        Define.Lesson(Define.gintLesson).strName2 = strName
        Define.gintTeach = Define.gintTeach + 1
        ReDim Preserve Define.Teach(Define.gintTeach + 1)
        ReDim Preserve InTeach2020(Define.gintTeach + 1)
        Define.Teach(Define.gintTeach + 1).Initialize()
        Define.Teach(Define.gintTeach) = Define.Teach(0).Clones
        Define.Teach(Define.gintTeach).intNum = Define.gintTeach
        Define.Teach(Define.gintTeach).intLEN = 1
        Define.Teach(Define.gintTeach).strName = strName
        Define.Teach(Define.gintTeach).strName1 = strName
        Define.Teach(Define.gintTeach).strName2 = strName
    End Sub

    ''' <summary>
    ''' Turns each fixed cell of the new grid into real lessons. For a fixed day (code 111 in hour
    ''' 1) and for each fixed period (code 101), it adds a class, room, lesson and teacher named
    ''' after the fixed entry. It then builds one template lesson placed in those cells and adds one
    ''' copy per class and one per teacher that existed on entry. The fixed cells become code 1, and
    ''' MainAndSub.sJSSETALL(False) is called last.
    ''' </summary>
    Private Sub subSetKotei()
        Dim D, H, M As Short '作業用
        Dim XX, Y, YY As Short
        Dim KotJugyo As TblAllJYUGYO
        KotJugyo = New TblAllJYUGYO
        KotJugyo.Initialize()
        ' Read before any subAddLast call, so the copy loops below stop at the counts from before
        ' the additions.
        CCMax = Define.gintClass
        RRMax = Define.gintRoom
        LLMax = Define.gintLesson
        TTMax = Define.gintTeach
        '固定授業２：クラスを加えた時と、加えないときの調整
        For D = 1 To ketugou.gintObiDay
            ' A fixed day is detected from hour 1 alone, since Load marks every hour of that day
            ' 111.
            If Define.gintKihon.iNM(D, 1) = 111 Then
                Call subAddLast(Trim(ketugou.gstrObiGL(pintKihon.orgnDH(D, 1).oDD)))
                KotJugyo = Define.JUGYO(0).Clones
                KotJugyo.strName = Trim(gstrObiGL(pintKihon.orgnDH(D, 1).oDD))
                KotJugyo.strName1 = Trim(gstrObiGL(pintKihon.orgnDH(D, 1).oDD))
                KotJugyo.strName2 = Trim(gstrObiGL(pintKihon.orgnDH(D, 1).oDD))
                ' The fixed-day lesson covers every hour of day D as one piece (Jnum 1
                ' throughout). With 4 hours, HOPT runs 21, 22, 22, 23; with 1 hour it is 20.
                KotJugyo.numMAX = ketugou.gintObiHour
                ' The template points at the class, room, lesson and teacher just added, whose
                ' indexes equal the new counts.
                KotJugyo.CRLT(0).intC = Define.gintClass : KotJugyo.CRLT(0).intR = Define.gintRoom
                KotJugyo.CRLT(0).intL = Define.gintLesson : KotJugyo.CRLT(0).intT = Define.gintTeach
                For H = 1 To ketugou.gintObiHour
                    Define.gintKihon.iNM(D, H) = 1
                    Mid(KotJugyo.CRLT(0).jFlg, H, 1) = "○"
                    KotJugyo.intDnum(H) = D
                    KotJugyo.intHnum(H) = H
                    KotJugyo.intJnum(H) = 1 : KotJugyo.intKnum(H) = H
                    If ketugou.gintObiHour = 1 Then
                        KotJugyo.intHOPT(H) = 20
                    Else
                        If H = 1 Then
                            KotJugyo.intHOPT(H) = 21
                        ElseIf H = ketugou.gintObiHour Then
                            KotJugyo.intHOPT(H) = 23
                        Else
                            KotJugyo.intHOPT(H) = 22
                        End If
                    End If
                Next H
                ' Room for Y more lessons: one per class that existed on entry and one per
                ' teacher.
                Y = CCMax + TTMax
                ReDim Preserve Define.JUGYO(Define.gintJyugyo + Y + 1)
                For H = 0 To Define.gintJyugyo + Y + 1 : Define.JUGYO(H).Initialize() : Next H
                ' Class copies use class H and the room with the same number, or the last room
                ' when there are fewer rooms, and keep the added teacher. Example: with 8 classes
                ' and 6 rooms on entry, Define.gintRoom is 7 after subAddLast, so classes 7 and 8
                ' both get room 7, the added one.
                For H = 1 To CCMax
                    Define.gintJyugyo = Define.gintJyugyo + 1
                    Define.JUGYO(Define.gintJyugyo) = KotJugyo.Clones
                    Define.JUGYO(Define.gintJyugyo).CRLT(0).intC = H
                    Define.JUGYO(Define.gintJyugyo).CRLT(0).intR = H
                    If H > Define.gintRoom Then
                        Define.JUGYO(Define.gintJyugyo).CRLT(0).intR = Define.gintRoom
                    End If
                Next H
                ' Teacher copies keep the added class and room and change only the teacher.
                For H = 1 To TTMax
                    Define.gintJyugyo = Define.gintJyugyo + 1
                    Define.JUGYO(Define.gintJyugyo) = KotJugyo.Clones
                    Define.JUGYO(Define.gintJyugyo).CRLT(0).intT = H
                Next H
            Else
                ' Cells of a non-fixed day take their edited code back. Each fixed period (101)
                ' becomes code 1 and gets a one-period lesson, named from gstrObiFL and built as
                ' for a fixed day, with HOPT 20.
                For H = 1 To ketugou.gintObiHour
                    Define.gintKihon.iNM(D, H) = pintKihon.iNM(D, H)
                    XX = pintKihon.orgnDH(D, H).oDD
                    YY = pintKihon.orgnDH(D, H).oHH
                    If Define.gintKihon.iNM(D, H) = 101 Then
                        Define.gintKihon.iNM(D, H) = 1
                        Call subAddLast(Trim(ketugou.gstrObiFL(pintKihon.orgnDH(D, H).oDD)))
                        KotJugyo = Define.JUGYO(0).Clones
                        KotJugyo.strName = Trim(gstrObiFL(pintKihon.orgnDH(D, H).oDD))
                        KotJugyo.strName1 = Trim(gstrObiFL(pintKihon.orgnDH(D, H).oDD))
                        KotJugyo.strName2 = Trim(gstrObiFL(pintKihon.orgnDH(D, H).oDD))
                        KotJugyo.numMAX = 1
                        KotJugyo.CRLT(0).intC = Define.gintClass : KotJugyo.CRLT(0).intR = Define.gintRoom
                        KotJugyo.CRLT(0).intL = Define.gintLesson
                        KotJugyo.CRLT(0).intT = Define.gintTeach
                        Mid(KotJugyo.CRLT(0).jFlg, 1, 1) = "○"
                        KotJugyo.intDnum(1) = D
                        KotJugyo.intHnum(1) = H
                        KotJugyo.intJnum(1) = 1 : KotJugyo.intKnum(1) = 1
                        KotJugyo.intHOPT(1) = 20
                        Y = CCMax + TTMax
                        ReDim Preserve Define.JUGYO(Define.gintJyugyo + Y + 1)
                        For M = 0 To Define.gintJyugyo + Y + 1 : Define.JUGYO(M).Initialize() : Next M
                        For M = 1 To CCMax
                            Define.gintJyugyo = Define.gintJyugyo + 1
                            Define.JUGYO(Define.gintJyugyo) = KotJugyo.Clones
                            Define.JUGYO(Define.gintJyugyo).CRLT(0).intC = M
                            Define.JUGYO(Define.gintJyugyo).CRLT(0).intR = M
                            If M > Define.gintRoom Then
                                Define.JUGYO(Define.gintJyugyo).CRLT(0).intR = Define.gintRoom
                            End If
                        Next M
                        For M = 1 To TTMax
                            Define.gintJyugyo = Define.gintJyugyo + 1
                            Define.JUGYO(Define.gintJyugyo) = KotJugyo.Clones
                            Define.JUGYO(Define.gintJyugyo).CRLT(0).intT = M
                        Next M
                    End If
                Next H
            End If
        Next D
        '授業建設
        Call MainAndSub.sJSSETALL(False)
    End Sub

    ''' <summary>
    ''' Swaps pintKihon entries between the caught and released positions, moving codes and source
    ''' cells together. CatchDD and ReleaseDD both 0 swap whole hour rows (from PicJ), CatchHH and
    ''' ReleaseHH both 0 swap whole day columns (from PicY), and anything else swaps one cell.
    ''' Example: dragging hour label 2 onto hour 5 gives CatchHH 2 and ReleaseHH 5, so rows 2 and 5
    ''' trade places on every day.
    ''' </summary>
    Private Sub subSwapKihon()
        Dim H, J, XX, YY As Short
        ' Set before the empty-catch check, so even a drop that changes nothing makes FormClosing
        ' ask before closing.
        modeFLG = 1
        ' Both are zero after a move with no button held, or after a drag that left Picture1.
        If CatchDD = 0 And CatchHH = 0 Then Exit Sub
        If (CatchDD = 0 And ReleaseDD = 0) Then '行の入れ替えを行う
            For H = 1 To Define.gintDay
                J = pintKihon.iNM(H, ReleaseHH)
                pintKihon.iNM(H, ReleaseHH) = pintKihon.iNM(H, CatchHH)
                pintKihon.iNM(H, CatchHH) = J
                XX = pintKihon.orgnDH(H, ReleaseHH).oDD
                pintKihon.orgnDH(H, ReleaseHH).oDD = pintKihon.orgnDH(H, CatchHH).oDD
                pintKihon.orgnDH(H, CatchHH).oDD = XX
                YY = pintKihon.orgnDH(H, ReleaseHH).oHH
                pintKihon.orgnDH(H, ReleaseHH).oHH = pintKihon.orgnDH(H, CatchHH).oHH
                pintKihon.orgnDH(H, CatchHH).oHH = YY
            Next H
        ElseIf (CatchHH = 0 And ReleaseHH = 0) Then '列の入れ替えを行う
            For H = 1 To ketugou.gintObiHour
                J = pintKihon.iNM(ReleaseDD, H)
                pintKihon.iNM(ReleaseDD, H) = pintKihon.iNM(CatchDD, H)
                pintKihon.iNM(CatchDD, H) = J
                XX = pintKihon.orgnDH(ReleaseDD, H).oDD
                pintKihon.orgnDH(ReleaseDD, H).oDD = pintKihon.orgnDH(CatchDD, H).oDD
                pintKihon.orgnDH(CatchDD, H).oDD = XX
                YY = pintKihon.orgnDH(ReleaseDD, H).oHH
                pintKihon.orgnDH(ReleaseDD, H).oHH = pintKihon.orgnDH(CatchDD, H).oHH
                pintKihon.orgnDH(CatchDD, H).oHH = YY
            Next H
        Else
            J = pintKihon.iNM(ReleaseDD, ReleaseHH)
            pintKihon.iNM(ReleaseDD, ReleaseHH) = pintKihon.iNM(CatchDD, CatchHH)
            pintKihon.iNM(CatchDD, CatchHH) = J
            XX = pintKihon.orgnDH(ReleaseDD, ReleaseHH).oDD
            pintKihon.orgnDH(ReleaseDD, ReleaseHH).oDD = pintKihon.orgnDH(CatchDD, CatchHH).oDD
            pintKihon.orgnDH(CatchDD, CatchHH).oDD = XX
            YY = pintKihon.orgnDH(ReleaseDD, ReleaseHH).oHH
            pintKihon.orgnDH(ReleaseDD, ReleaseHH).oHH = pintKihon.orgnDH(CatchDD, CatchHH).oHH
            pintKihon.orgnDH(CatchDD, CatchHH).oHH = YY
        End If
    End Sub

    ''' <summary>
    ''' The Tag of the sending button picks the action. Execute and cancel only set modeFLG and
    ''' close, so all applying happens in FormClosing.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_0.Click, _Command1_2.Click
        Dim Index As Short = eventSender.Tag

        Select Case Index
            Case 0 '帯スライドの実行

                modeFLG = 0
                Close()

            Case 1
                subHELPOpen(HelpContextID)
                System.Windows.Forms.Application.DoEvents()

            Case 2 'キャンセルボタンが押された
                modeFLG = 2
                Close()
        End Select

    End Sub

    ''' <summary>
    ''' Clears only the catch state; the Release fields and Source are left as they are.
    ''' </summary>
    Private Sub Form_DragDrop(ByRef Source As Control, ByRef X As Single, ByRef y As Single)

        CatchHH = 0
        CatchDD = 0
        CatchFLG = 0
        System.Windows.Forms.Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Builds the working grid. First, every current-timetable cell with code 1, 9, 17 or 57 is
    ''' numbered day by day in gintobiNum, with gintObiMax ending as the count. Then fixed periods
    ''' and fixed days claim their cells. Every other new cell takes the current code at the same
    ''' position and, for those four codes, the source cell holding the next band number.
    ''' </summary>
    Private Sub frmsasikae_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The designed size is divided by the system font ratio.
        Me.Height = CInt(406.6666666666667 / Define.GSngSysFntHRatio)
        Me.Width = CInt(484 / Define.GSngSysFntHRatio)
        ' Closing with the X button before any edit therefore changes nothing.
        modeFLG = 2 ' キャンセル時にフラグが立つ
        updateFLG = 0 '自動保存ﾌﾗｸﾞ
        CatchFLG = 0 'キャッチフラグｵﾌ
        ReleaseFLG = 0 'キャッチフラグｵﾌ
        CatchHH = 0 'キャッチフラグｵﾌ
        CatchDD = 0 'キャッチフラグｵﾌ
        ReleaseHH = 0 'キャッチフラグｵﾌ
        ReleaseDD = 0 'キャッチフラグｵﾌ
        Dim D, DD, H, HH, J, K, M As Short

        gintObiMax = 0
        For DD = 1 To Define.gintDay
            For HH = 1 To Define.gintHour
                ' Numbering goes day by day: with 6 hours all qualifying, day 1 hours 1 to 6 get 1
                ' to 6 and day 2 hour 1 gets 7.
                If Define.gintKihon.iNM(DD, HH) = 1 _
                  Or Define.gintKihon.iNM(DD, HH) = 9 _
                  Or Define.gintKihon.iNM(DD, HH) = 17 _
                  Or Define.gintKihon.iNM(DD, HH) = 57 Then
                    gintObiMax = gintObiMax + 1
                    gintobiNum(DD, HH) = gintObiMax
                End If
            Next HH
        Next DD
        pintKihon.Initialize()
        ' A saved start beyond the current band count falls back to 1.
        If ketugou.gintObiStart > gintObiMax Then
            ketugou.gintObiStart = 1
        End If
        ObiNum = ketugou.gintObiStart
        '固定の帯はそのままで
        ''point1 一括固定の手法

        For D = 1 To 6
            ' Up to six fixed periods; one outside the new grid is dropped. orgnDH stores D in
            ' both parts, as the index into gstrObiFL used when drawing and in subSetKotei.
            If ketugou.gintObiFD(D) > 0 And ketugou.gintObiFH(D) > 0 Then
                If ketugou.gintObiFD(D) <= ketugou.gintObiDay And ketugou.gintObiFH(D) <= ketugou.gintObiHour Then
                    pintKihon.iNM(ketugou.gintObiFD(D), ketugou.gintObiFH(D)) = 101
                    pintKihon.orgnDH(ketugou.gintObiFD(D), ketugou.gintObiFH(D)).oDD = D
                    pintKihon.orgnDH(ketugou.gintObiFD(D), ketugou.gintObiFH(D)).oHH = D
                End If
            End If
        Next D
        ' Up to two fixed days fill every hour of their day with 111. They are written after the
        ' fixed periods, so they overwrite any fixed period on the same day.
        For D = 1 To 2
            If ketugou.gintObiGD(D) > 0 Then
                If ketugou.gintObiGD(D) <= ketugou.gintObiDay Then
                    For H = 1 To ketugou.gintObiHour
                        pintKihon.iNM(ketugou.gintObiGD(D), H) = 111
                        pintKihon.orgnDH(ketugou.gintObiGD(D), H).oDD = D
                        pintKihon.orgnDH(ketugou.gintObiGD(D), H).oHH = D
                    Next H
                End If
            End If
        Next D
        ' Only cells still 0 are filled, so fixed cells keep their codes. The code comes from the
        ' same position in the current grid, not from the source cell.
        For DD = 1 To ketugou.gintObiDay
            For HH = 1 To ketugou.gintObiHour
                If pintKihon.iNM(DD, HH) = 0 Then
                    pintKihon.iNM(DD, HH) = Define.gintKihon.iNM(DD, HH)
                    Select Case pintKihon.iNM(DD, HH)
                        Case 1, 9, 17, 57
                            J = 0
                            For K = 1 To Define.gintDay
                                For M = 1 To Define.gintHour
                                    ' Linear search for the cell numbered ObiNum. Example:
                                    ' gintObiMax 25 and start 24 give the filled cells bands 24,
                                    ' 25, 1, 2 and so on. If no cell has that number, ObiNum does
                                    ' not advance and the cell keeps no source.
                                    If ObiNum = gintobiNum(K, M) Then
                                        pintKihon.orgnDH(DD, HH).oDD = K
                                        pintKihon.orgnDH(DD, HH).oHH = M
                                        J = 1 : Exit For
                                    End If
                                Next M
                                If J = 1 Then Exit For
                            Next K
                            If J = 1 Then
                                ObiNum = ObiNum + 1
                                If ObiNum > gintObiMax Then ObiNum = 1
                            End If
                    End Select
                End If
            Next HH
        Next DD

        ' Same formulas as Picture1_Resize; they must be set before the first paint and any hit
        ' test.
        Xsize = Picture1.ClientRectangle.Width / (ketugou.gintObiDay + 1) : XOsize = Picture1.ClientRectangle.Width / ketugou.gintObiDay
        XGsize = (XOsize - Xsize) / 2
        Ysize = Picture1.ClientRectangle.Height / (ketugou.gintObiHour + 1) : YOsize = Picture1.ClientRectangle.Height / ketugou.gintObiHour
        YGsize = (YOsize - Ysize) / 2

        ' These routines draw into the pictures' images and are called directly, here and after
        ' each change.
        Call Picture1_Paint()
        Call PicJ_Paint()
        Call PicY_Paint()

    End Sub

    ''' <summary>
    ''' modeFLG 1 means the grid was edited without pressing execute, and the Yes/No/Cancel answer
    ''' (6, 7 or 2) replaces it. Cancel keeps the form open and modeFLG 1, so the next close asks
    ''' again. No (7) and 2 close without changes. 0 and 6 confirm and apply.
    ''' </summary>
    Private Sub frmsasikae_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Cancel on this prompt keeps the form open with modeFLG back at 1.
        If modeFLG = 1 Then
            modeFLG = MsgBox("帯スライド処理を行いますか", MsgBoxStyle.YesNoCancel, "終了")
            If modeFLG = 2 Then eventArgs.Cancel = True : modeFLG = 1 : Exit Sub
        End If
        Select Case modeFLG
            Case 7, 2

                'aは何もしない
                'キャンセルボタンではいなどを使われない
                Exit Sub

            Case 0, 6 'Ｘボタンで終了したとき

                ' A second Yes/No confirmation. No keeps the form open with modeFLG unchanged, so
                ' the next close comes straight back here.
                If MsgBox("帯スライドを実行しますか？", MsgBoxStyle.YesNo, "イデアのＡＩ時間割 2021 Pro 体験版　") = MsgBoxResult.No Then
                    eventArgs.Cancel = True : Exit Sub
                End If
                ' The counters and the sItte calls run before any timetable data changes.
                TesuCNT += 1 : ItteCount += 1
                gintUpdateFlg = 1
                Call sItteK()
                Call sItteO()
                Call sItteS(0)
                Call sItteJ(0)
                Call sItteC(0)
                Call sItteR(0)
                Call sItteL(0)
                Call sItteT(0)
                ' Set before the rebuild, so any later pass through this handler takes the
                ' do-nothing branch.
                modeFLG = 2
                Call SetMousePtr(gintMOUSE_DEFAULT)
                ' subSwapALL clamps the band sizes against the old gintDay and gintHour, so those
                ' take the band sizes only after it returns.
                Call subSwapALL()
                gintUpdateFlg = 1
                gstrMDataFileName = ""
                gstrReport = "帯スライド処理を行いました"
                gintOBIFLG = -Math.Abs(gintOBIFLG)
                gintDay = ketugou.gintObiDay : gintHour = ketugou.gintObiHour
                Call sJSSETALL(False)
                sJSSETNOKORI()
                gintUpdateFlg = 1

                subMenuSET() '※402とdoevents
                frmAutoReport.Instance.Enabled = True
                frmAutoReport.Instance.Show()
                frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance)
                ' ".idex" is tested first because it also contains ".ide".
                ' GetFileNameWithoutExtension drops the folder too, so "C:\a\x.ide" becomes
                ' "x帯スライド処理後.ide".
                If gstrDataFileName.Contains(".idex") Then
                    gstrDataFileName = System.IO.Path.GetFileNameWithoutExtension(gstrDataFileName) + "帯スライド処理後.idex"
                ElseIf gstrDataFileName.Contains(".ide") Then
                    gstrDataFileName = System.IO.Path.GetFileNameWithoutExtension(gstrDataFileName) + "帯スライド処理後.ide"
                End If
                ' The number after the last one handed out becomes the next start. It is stored
                ' with SaveSetting, so the next Load continues from it.
                ketugou.gintObiStart = ObiNum
                SaveSetting("belneDexT", "OBI", "Start", ketugou.gintObiStart)
                Call SetMousePtr(gintMOUSE_DEFAULT)
            Case Else

        End Select
        ' Reached by every close that does not exit early above.
        Call sfrmPaintALL()
    End Sub

    ''' <summary>
    ''' A press on the hour labels catches a whole row: CatchDD is 0, and CatchHH comes from Y and
    ''' the grid's row pitch YOsize.
    ''' </summary>
    Private Sub PicJ_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicJ.MouseDown
        ' Integer division maps MouseButtons to small numbers: Left (&H100000) gives 1, Right
        ' gives 2, and no button gives 0. Shift likewise maps Shift, Control and Alt to 1, 2 and
        ' 4.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        CatchDD = 0
        CatchHH = Int(Y / YOsize) + 1
        CatchFLG = -1
        Source = eventSender
    End Sub

    Private Sub PicJ_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicJ.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        On Error Resume Next
        If Button = 0 Then '左クリックされていない(ﾄﾞﾗｯｸﾞじゃなかった)ときは初期化
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        '移動を追跡する
        Dim DD As Short = 0
        Dim HH As Short = Int(Y / YOsize) + 1 : If HH > 10 Then HH = 10

        ' The first move with a button held after MouseDown turns -1 into 1 and shows the drag
        ' cursor once.
        If CatchFLG < 0 Then '
            CatchFLG = 1
            System.Windows.Forms.Cursor.Current = CurBring '手のマーク
            System.Windows.Forms.Application.DoEvents()
        Else
            'カウンター10なら10のままなので正常動作

        End If

        Exit Sub
    End Sub

    Private Sub PicJ_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicJ.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        On Error Resume Next
        Dim DD As Short = 0
        ' Rows use YOsize from Picture1, so a label row lines up with a grid row only while both
        ' pictures have the same height. Example: YOsize 40 and Y 95 give row 3.
        Dim HH As Short = Int(Y / YOsize) + 1
        ' A release on the caught row, or outside 1 to gintObiHour, drops the drag with no swap.
        If (DD = CatchDD And HH = CatchHH) Or HH < 1 Or HH > ketugou.gintObiHour Then
            CatchDD = 0 : CatchHH = 0 : CatchFLG = 0
            Source = Nothing
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        '動いたときなら
        ReleaseDD = DD : ReleaseHH = HH : ReleaseFLG = 1
        ' Swaps only when the press also began on PicJ; if MouseLeave has cleared Source, nothing
        ' happens.
        If Source IsNot Nothing Then
            If Source.Name = "PicJ" Then
                Call subSwapKihon()
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                Source = Nothing
            End If
        End If
        ' State is cleared after every completed drop, swap or not, and the grid is redrawn.
        CatchDD = 0 : CatchHH = 0 : CatchFLG = 0
        ReleaseDD = 0 : ReleaseHH = 0 : ReleaseFLG = 0
        Call Picture1_Paint()
    End Sub

    ''' <summary>
    ''' Draws up to the first two characters of each hour name, one per row.
    ''' </summary>
    Private Sub PicJ_Paint()
        ' With 17 or more hours, nothing is drawn and the old labels are not cleared.
        If ketugou.gintObiHour >= 17 Then Exit Sub
        Call ClsP(PicJ)

        Dim X As Short
        Dim XX As Single
        Dim YY As Single
        Dim YOsize As Single, ZZ As Single
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(PicJ.Image)

        ' The font size starts at 98% of a row and is capped at 45% of the picture width when
        ' there are more than 9 hours, otherwise at 70%. The local YOsize is this picture's row
        ' pitch and hides the field.
        YY = PicJ.ClientRectangle.Height / ketugou.gintObiHour * 0.98! : YOsize = YY
        If ketugou.gintObiHour > 9 AndAlso YY > PicJ.Width * 0.45! Then
            YY = PicJ.ClientRectangle.Width * 0.45!
        ElseIf YY > PicJ.Width * 0.7! Then
            YY = PicJ.ClientRectangle.Width * 0.7!
        End If
        PicJ.Font = CFontSize(PicJ.Font, YY)
        For X = 1 To ketugou.gintObiHour
            ZZ = YOsize * (X - 1) + ((YOsize - YY) / 2)
            ' One-character names are shifted right by half the font size so they sit nearer the
            ' middle.
            If Len(gstrHour(X)) > 1 Then
                XX = 0
                Call PSTRMaker(XX, ZZ, PicJ.Font, PicJ.ForeColor, g, VB.Left(Define.gstrHour(X), 2))
            Else
                XX = YY / 2
                Call PSTRMaker(XX, ZZ, PicJ.Font, PicJ.ForeColor, g, VB.Left(Define.gstrHour(X), 2))
            End If
        Next X
    End Sub

    ''' <summary>
    ''' Lets the user choose the band for the cell pressed last. gintSelHH and gintSelDD both start
    ''' as the cell's current band number, and equal values after frmObiDayHourSet returns are taken
    ''' as no change.
    ''' </summary>
    Private Sub Picture1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Picture1.DoubleClick
        Dim tX As Short, tY As Short
        Dim D, H, J, K, M As Short
        tX = pintKihon.orgnDH(ClickDD, ClickHH).oDD : tY = pintKihon.orgnDH(ClickDD, ClickHH).oHH
        gintSelHH = gintobiNum(tX, tY) : gintSelDD = gintobiNum(tX, tY)
        ' Fixed cells (101 and 111) cannot be edited here.
        If 100 < pintKihon.iNM(ClickDD, ClickHH) Then
            MsgBox("固定の時間の設定済みです。ここでは変更できません", MsgBoxStyle.OkOnly, "確認")
            Exit Sub
        End If
        frmObiDayHourSet.ShowDialog()
        If gintSelDD = gintSelHH Then Exit Sub
        ' 0 empties the cell: no code and no source, so it is drawn without a number.
        If gintSelHH = 0 Then
            pintKihon.iNM(ClickDD, ClickHH) = 0
            pintKihon.orgnDH(ClickDD, ClickHH).oDD = 0
            pintKihon.orgnDH(ClickDD, ClickHH).oHH = 0
        Else
            ' gintSelDD 0 also sets code 1, so an empty cell becomes an ordinary band cell.
            If gintSelDD = 0 Then pintKihon.iNM(ClickDD, ClickHH) = 1
            For K = 1 To Define.gintDay
                For M = 1 To Define.gintHour
                    If gintSelHH = gintobiNum(K, M) Then
                        pintKihon.orgnDH(ClickDD, ClickHH).oDD = K
                        pintKihon.orgnDH(ClickDD, ClickHH).oHH = M
                        J = 1 : Exit For
                    End If
                Next M
                If J = 1 Then Exit For
            Next K
        End If
        ' Marks the grid as edited, so closing asks whether to apply.
        modeFLG = 1
        Call Picture1_Paint()
        ' Optional renumbering restarts from gintObiStart over cells with the four band codes, so
        ' it can replace the choice just made.
        If MsgBoxResult.Yes = MsgBox("帯の番号をスタート番号から振りなおしますか？", MsgBoxStyle.YesNo, "確認") Then
            ObiNum = ketugou.gintObiStart
            '固定の帯はそのままで
            For D = 1 To ketugou.gintObiDay
                For H = 1 To ketugou.gintObiHour
                    Select Case pintKihon.iNM(D, H)
                        ' Codes 1, 9, 17 and 57 are renumbered here, as in Load.
                        Case 1, 9, 17, 57
                            J = 0
                            For K = 1 To Define.gintDay
                                For M = 1 To Define.gintHour
                                    If ObiNum = gintobiNum(K, M) Then
                                        pintKihon.orgnDH(D, H).oDD = K
                                        pintKihon.orgnDH(D, H).oHH = M
                                        J = 1 : Exit For
                                    End If
                                Next M
                                If J = 1 Then Exit For
                            Next K
                            If J = 1 Then
                                ObiNum = ObiNum + 1
                                If ObiNum > gintObiMax Then ObiNum = 1
                            End If
                    End Select
                Next H
            Next D
            updateFLG = 1
            Call Picture1_Paint()
        End If

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A press on the grid gives the day from X / XOsize and the hour from Y / YOsize, both
    ''' 1-based. Example: with a pitch of 120 by 40, a press at (250, 30) catches day 3, hour 1.
    ''' </summary>
    Private Sub Picture1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        CatchDD = Int(X / XOsize) + 1
        CatchHH = Int(Y / YOsize) + 1
        ClickDD = CatchDD : ClickHH = CatchHH
        CatchFLG = -1
        Source = eventSender
    End Sub

    Private Sub Picture1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        On Error Resume Next
        If Button = 0 Then '左クリックされていない(ﾄﾞﾗｯｸﾞじゃなかった)ときは初期化
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        ' Leaving the grid with the button held abandons the drag and releases mouse capture, so
        ' no swap follows.
        If Not Picture1.ClientRectangle.Contains(New Point(eventArgs.X, eventArgs.Y)) Then
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Picture1.Capture = False
        End If
        '移動を追跡する
        Dim DD As Short = Int(X / XOsize) + 1 : If DD > ketugou.gintObiDay Then DD = ketugou.gintObiDay
        Dim HH As Short = Int(Y / YOsize) + 1 : If HH > ketugou.gintObiHour Then HH = ketugou.gintObiHour

        If CatchFLG < 0 Then '
            CatchFLG = 1
            System.Windows.Forms.Cursor.Current = CurBring '手のマーク
            System.Windows.Forms.Application.DoEvents()
        Else
            'カウンター10なら10のままなので正常動作

        End If

        Exit Sub
    End Sub

    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        On Error Resume Next
        Dim DD As Short = Int(X / XOsize) + 1
        Dim HH As Short = Int(Y / YOsize) + 1
        ' A release on the pressed cell is a plain click. ClickDD and ClickHH stay set for a
        ' double click.
        If (DD = CatchDD And HH = CatchHH) Then 'クリックされていない(ﾄﾞﾗｯｸﾞじゃなかった)ときは初期化
            CatchDD = 0 : CatchHH = 0 : CatchFLG = 0
            Source = Nothing
            Exit Sub
        End If
        '動いたときなら
        ReleaseDD = DD : ReleaseHH = HH : ReleaseFLG = 1
        ' Swaps only for drags that began on Picture1.
        If Source IsNot Nothing Then
            If Source.Name = "Picture1" Then
                Call subSwapKihon()
                Source = Nothing
            End If
        End If
        CatchDD = 0 : CatchHH = 0 : CatchFLG = 0
        ReleaseDD = 0 : ReleaseHH = 0 : ReleaseFLG = 0
        Call Picture1_Paint()

        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Redraws every cell as a coloured box chosen by ClsO from the cell's code (62 for fixed days,
    ''' 6 for fixed periods), plus a label. The label is the fixed entry's name cut to MojiSu
    ''' characters, or the source cell's band number from gintobiNum.
    ''' </summary>
    Private Sub Picture1_Paint()
        Dim D, DD, H, HH, J As Short
        Dim X As Short, Y As Short
        Dim XX As Single
        Dim YY As Single
        Dim YKIKAN As Single
        Dim txtsize As Single 'テキストサイズ
        Dim YTXTsize As Single 'テキストサイズ
        Dim MojiSu As Short
        ' The font height starts at the row pitch. It is cut to a quarter of the box width when
        ' twice its value exceeds that width, then to Ysize / 1.333.
        YKIKAN = Picture1.ClientRectangle.Height / ketugou.gintObiHour : YTXTsize = YKIKAN
        If YKIKAN * 2.0# > Xsize Then YKIKAN = Xsize / 4
        If YKIKAN > Ysize / 1.333# Then YKIKAN = Ysize / 1.333#
        Picture1.Font = CFontSize(Picture1.Font, YKIKAN)
        ' Number of characters that fit across a box, rounded. Example: Xsize 100, Ysize 32 and
        ' pitch 40. 80 does not exceed 100, and 40 exceeds 24, so the font is 24 and MojiSu =
        ' Int(100/24 + 0.5) = 4, giving labels like "帯 12".
        MojiSu = Int((Xsize / YKIKAN) + 0.5)
        On Error Resume Next
        Call ClsP(Picture1)
        Dim sTmp As String
        Dim wX As Single
        Dim wY As Single
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Me.Picture1.Image)
        For DD = 1 To ketugou.gintObiDay
            For HH = 1 To ketugou.gintObiHour
                X = pintKihon.orgnDH(DD, HH).oDD
                Y = pintKihon.orgnDH(DD, HH).oHH
                Select Case pintKihon.iNM(DD, HH)
                    Case 111
                        Call PRcaMaker(ClsO(62), g, XOsize * (DD - 1) + XGsize, YOsize * (HH - 1) + YGsize, Xsize, Ysize)
                        sTmp = VB.Left(Trim(ketugou.gstrObiGL(X)), MojiSu)
                    Case 101
                        Call PRcaMaker(ClsO(6), g, XOsize * (DD - 1) + XGsize, YOsize * (HH - 1) + YGsize, Xsize, Ysize)
                        sTmp = VB.Left(Trim(ketugou.gstrObiFL(X)), MojiSu)
                    Case Else
                        Call PRcaMaker(ClsO(pintKihon.iNM(DD, HH)), g, XOsize * (DD - 1) + XGsize, YOsize * (HH - 1) + YGsize, Xsize, Ysize)
                        ' For 3 to 7 characters, "帯" plus the number right-aligned in 3. For 0 to
                        ' 2, the last two characters of the number. For 8 or more, the number in 3
                        ' without the prefix.
                        Select Case MojiSu
                            Case 4, 5, 6, 7
                                sTmp = "帯" & VB.Right("   " & gintobiNum(X, Y), 3)
                            Case 3
                                sTmp = "帯" & VB.Right("   " & gintobiNum(X, Y), 3)
                            Case 0, 1, 2
                                sTmp = VB.Right("   " & gintobiNum(X, Y), 2)
                            Case Else
                                sTmp = VB.Right("   " & gintobiNum(X, Y), 3)
                        End Select
                        ' Cells without a source show no label.
                        If X = 0 Or Y = 0 Then
                            sTmp = ""
                        End If
                End Select
                wX = XOsize * (DD - 1) + XGsize : wY = YOsize * (HH - 1) + YGsize
                Call PSTRMaker(wX, wY, Picture1.Font, Picture1.ForeColor, g, sTmp)
            Next HH
        Next DD
        g.Dispose()
        Picture1.Refresh()
    End Sub

    ''' <summary>
    ''' A release after leaving Picture1 then does not swap.
    ''' </summary>
    Private Sub Picture1_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Picture1.MouseLeave
        Source = Nothing
    End Sub

    ''' <summary>
    ''' Keeps hit tests and drawing on the same sizes after a resize. It does not redraw.
    ''' </summary>
    Private Sub Picture1_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Picture1.Resize
        Xsize = Picture1.ClientRectangle.Width / (ketugou.gintObiDay + 1) : XOsize = Picture1.ClientRectangle.Width / ketugou.gintObiDay
        XGsize = (XOsize - Xsize) / 2
        Ysize = Picture1.ClientRectangle.Height / (ketugou.gintObiHour + 1) : YOsize = Picture1.ClientRectangle.Height / ketugou.gintObiHour
        YGsize = (YOsize - Ysize) / 2
    End Sub
    Private Sub PicJ_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PicJ.MouseLeave
        Source = Nothing
    End Sub

    ''' <summary>
    ''' A press on the day labels catches a whole column: CatchHH is 0, and the day comes from X and
    ''' Picture1's pitch XOsize.
    ''' </summary>
    Private Sub PicY_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicY.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        CatchDD = Int(X / XOsize) + 1
        CatchHH = 0
        CatchFLG = -1
        Source = eventSender
    End Sub

    Private Sub PicY_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicY.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        On Error Resume Next
        If Button = 0 Then '左クリックされていない(ﾄﾞﾗｯｸﾞじゃなかった)ときは初期化
            CatchDD = 0
            CatchHH = 0
            CatchFLG = 0
            Exit Sub
        End If

        '移動を追跡する
        Dim DD As Short = Int(X / XOsize) + 1 : If DD > ketugou.gintObiDay Then DD = ketugou.gintObiDay
        Dim HH As Short = 0

        If CatchFLG < 0 Then '
            CatchFLG = 1
            System.Windows.Forms.Cursor.Current = CurBring '手のマーク
            System.Windows.Forms.Application.DoEvents()
        Else
            'カウンター10なら10のままなので正常動作

        End If

        Exit Sub

    End Sub

    Private Sub PicY_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicY.MouseUp
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        On Error Resume Next
        Dim DD As Short = Int(X / XOsize) + 1
        Dim HH As Short = 0
        ' A release on the caught column, or outside 1 to gintObiDay, drops the drag with no swap.
        If (DD = CatchDD And HH = CatchHH) Or DD < 1 Or DD > ketugou.gintObiDay Then
            CatchDD = 0 : CatchHH = 0 : CatchFLG = 0
            Source = Nothing
            Exit Sub
        End If
        '動いたときなら
        ReleaseDD = DD : ReleaseHH = HH : ReleaseFLG = 1
        If Source IsNot Nothing Then
            If Source.Name = "PicY" Then
                Call subSwapKihon()
                Source = Nothing
            End If
        End If
        CatchDD = 0 : CatchHH = 0 : CatchFLG = 0
        ReleaseDD = 0 : ReleaseHH = 0 : ReleaseFLG = 0
        Call Picture1_Paint()
    End Sub

    ''' <summary>
    ''' Draws each day name across the top, one column per day, only for 1 to 12 days. The font size
    ''' is capped at the height / 1.333.
    ''' </summary>
    Private Sub PicY_Paint()
        Call ClsP(PicY)

        Dim X As Short
        Dim XX As Single
        Dim YY As Single
        Dim Xsize As Single
        Dim ZZ As Single
        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Me.PicY.Image)
        If ketugou.gintObiDay <= 12 And ketugou.gintObiDay > 0 Then
            XX = PicY.Width / ketugou.gintObiDay : Xsize = XX
            If XX > PicY.Height / 1.333! Then XX = PicY.Height / 1.333!
            PicY.Font = CFontSize(PicY.Font, XX)
            YY = 0
            ' When gintOBIFLG is positive and gintHour × gintObiDay exceeds 99, the font shrinks
            ' to 60%.
            If gintOBIFLG > 0 Then
                If Define.gintHour * ketugou.gintObiDay > 99 Then
                    PicY.Font = CFontSize(PicY.Font, XX * 0.6)
                    YY = 0
                End If
            End If
            For X = 1 To ketugou.gintObiDay
                ZZ = Xsize * (X - 1) + ((Xsize - XX) * 0.5)
                ' A name starting with a weekday character (月 to 日) shows only that character; any
                ' other name shows up to three characters.
                Select Case VB.Left(Define.gstrDay(X), 1)
                    Case "月"
                        Call PSTRMaker(ZZ, YY, PicY.Font, PicY.ForeColor, g, VB.Left(Define.gstrDay(X), 1))
                    Case "火"
                        Call PSTRMaker(ZZ, YY, PicY.Font, PicY.ForeColor, g, VB.Left(Define.gstrDay(X), 1))
                    Case "水"
                        Call PSTRMaker(ZZ, YY, PicY.Font, PicY.ForeColor, g, VB.Left(Define.gstrDay(X), 1))
                    Case "木"
                        Call PSTRMaker(ZZ, YY, PicY.Font, PicY.ForeColor, g, VB.Left(Define.gstrDay(X), 1))
                    Case "金"
                        Call PSTRMaker(ZZ, YY, PicY.Font, PicY.ForeColor, g, VB.Left(Define.gstrDay(X), 1))
                    Case "土"
                        Call PSTRMaker(ZZ, YY, PicY.Font, PicY.ForeColor, g, VB.Left(Define.gstrDay(X), 1))
                    Case "日"
                        Call PSTRMaker(ZZ, YY, PicY.Font, PicY.ForeColor, g, VB.Left(Define.gstrDay(X), 1))
                    Case Else
                        Call PSTRMaker(ZZ, YY, PicY.Font, PicY.ForeColor, g, VB.Left(Define.gstrDay(X), 3))
                End Select
            Next X
        End If
    End Sub
    ''' <summary>
    ''' A release after leaving PicY then does not swap.
    ''' </summary>
    Private Sub PicY_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles PicY.MouseLeave
        Source = Nothing
    End Sub

End Class

Option Strict Off
Option Explicit On
''' <summary>
''' Lesson list of one teacher: the lessons and the elective, joint, split and TT entries that use
''' the teacher, with their hours. The teacher number is kept in the hidden LblTeach label; other
''' windows find an open window for a teacher by reading it. Double-clicking a row opens the lesson
''' or elective settings at that entry.
''' </summary>
Partial Public Class frmTeachJS
    Inherits System.Windows.Forms.Form

    Private tNO As Integer
    ''' <summary>
    ''' True while the list is being filled, so CheckSS does not react to its own setting.
    ''' </summary>
    Private painting As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
        Me.MdiParent = mdi2020.Instance
        mdi2020.Instance.Show()
    End Sub

    Private Sub frmTeachJS_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' Every opener sets gintTNO before Show.
        tNO = gintTNO
        LblTeach.Text = CStr(tNO)
        Me.Width = 443 / GSngSysFntHRatio
        Me.Height = 352 / GSngSysFntHRatio
        ' Column headers are hidden, so row 0 carries the titles. Columns 6 and 7 hold the lesson
        ' or entry number and the elective number for the double-click.
        grdJyu.ColumnCount = 8
        grdJyu.RowCount = 1
        grdJyu(0, 0).Value = "授業ID"
        grdJyu(1, 0).Value = "選択授業"
        grdJyu(2, 0).Value = "クラス"
        grdJyu(3, 0).Value = "科目"
        grdJyu(4, 0).Value = "教室"
        grdJyu(5, 0).Value = "単位数"
        grdJyu.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        grdJyu(6, 0).Value = "JJ"
        grdJyu.Columns(6).Visible = False
        grdJyu(7, 0).Value = "SS"
        grdJyu.Columns(7).Visible = False
        For c As Integer = 0 To 5
            grdJyu.Columns(c).Width = 60 / GSngSysFntHRatio
        Next
        If MESfrmTeachJS = 0 Then
            gstrGuideMES(1) = "先生に登録されている授業時数と選択・合同・展開・ＴＴ授業時数の明細を先生単位に表示します。" & vbCr & vbCr & "明細行をダブルクリックすると授業や選択・合同・展開・ＴＴ授業のウインドウを開いて明細を確認し編集できます"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmTeachJS = 1
        End If
    End Sub

    Private Sub frmTeachJS_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        frmTeachJS_Paint(Me)
    End Sub

    ''' <summary>
    ''' Not a Paint event handler: it refills the list for the teacher in LblTeach. A teacher number
    ''' of 0 or past gintTeach closes the window.
    ''' </summary>
    Public Sub frmTeachJS_Paint(ByVal eventSender As Object)
        If painting Then Exit Sub
        tNO = Val(LblTeach.Text)
        If tNO = 0 Or tNO > gintTeach Then
            Me.Close()
            Exit Sub
        End If
        painting = True
        Me.Text = "先生の詳細（" & Trim(Teach(tNO).strName) & ")"
        CheckSS.CheckState = SViewFLG

        ' The sign of fTJcheck colours the total: red above 0, blue below, as frmClassJS does.
        Dim jCnt, sCnt, hCnt, t0 As Integer
        Dim chk As Integer = fTJcheck(tNO, jCnt, sCnt, hCnt, t0)
        If chk > 0 Then
            Label1.ForeColor = ColorTranslator.FromOle(&HFF)
        ElseIf chk < 0 Then
            Label1.ForeColor = ColorTranslator.FromOle(&HFF0000)
        Else
            Label1.ForeColor = ColorTranslator.FromOle(&H80000012)
        End If
        Label1.Text = "合計 " & CStr(hCnt) & " 時間"

        prnTeaJYUGYO()
        FenteRio.DGVHead(grdJyu)
        FenteRio.DGVRowH(grdJyu, 16)
        painting = False
    End Sub

    ''' <summary>
    ''' Fills the list: elective entries first, then plain lessons (as frmLessonJS.prnLsnJYUGYO).
    ''' With SViewFLG 0 only the teacher's own entries of an elective are listed; otherwise all of
    ''' its entries, once.
    ''' </summary>
    Private Sub prnTeaJYUGYO()
        Dim r As Integer = 0
        Dim i, j, y As Integer
        grdJyu.RowCount = subTeaJyuPRN(tNO) + 1
        For j = 1 To gintSJyugyo
            For i = 1 To Sentaku(j).intCRLTMAX
                If Sentaku(j).CRLT(i).intT = tNO Then
                    If SViewFLG = 0 Then
                        r = r + 1
                        SetRow(r, j, i)
                    Else
                        For y = 1 To Sentaku(j).intCRLTMAX
                            r = r + 1
                            SetRow(r, j, y)
                        Next
                        Exit For
                    End If
                End If
            Next
        Next
        For j = 1 To gintJyugyo
            If JUGYO(j).CRLT(0).intT = tNO Then
                r = r + 1
                SetRow(r, 0, j)
            End If
        Next
        grdJyu.RowCount = r + 1
    End Sub

    ''' <summary>
    ''' Writes row r for entry k of elective s, or for plain lesson k when s is 0.
    ''' </summary>
    Private Sub SetRow(ByVal r As Integer, ByVal s As Integer, ByVal k As Integer)
        Dim crlt As tblCRLT
        Dim h As Integer = 0
        If grdJyu.RowCount <= r Then grdJyu.RowCount = r + 1
        If s > 0 Then
            crlt = Sentaku(s).CRLT(k)
            grdJyu(0, r).Style.BackColor = ColorTranslator.FromOle(&HC0FFFF)
            grdJyu(0, r).Value = Trim(Sentaku(s).JName(k))
            ' The elective's name is marked when any of its entries lacks a class, room, lesson or
            ' teacher.
            If SentakuUnset(s) Then
                grdJyu(1, r).Style.BackColor = ColorTranslator.FromOle(&HFFC0FF)
            Else
                grdJyu(1, r).Style.BackColor = ColorTranslator.FromOle(&HC0FFFF)
            End If
            grdJyu(1, r).Value = Trim(Sentaku(s).strName)
            ' An entry's hours are the ○ marks in its jFlg.
            For x As Integer = 1 To Sentaku(s).numMAX
                If Mid(CStr(crlt.jFlg), x, 1) = "○" Then h = h + 1
            Next
            grdJyu(7, r).Value = CStr(s)
        Else
            crlt = JUGYO(k).CRLT(0)
            grdJyu(0, r).Style.BackColor = ColorTranslator.FromOle(&HF0F0F0)
            grdJyu(0, r).Value = Trim(JUGYO(k).strName)
            grdJyu(1, r).Style.BackColor = SystemColors.Window
            grdJyu(1, r).Value = ""
            h = JUGYO(k).numMAX
            grdJyu(7, r).Value = ""
        End If
        SetCell(2, r, If(crlt.intC > 0 And crlt.intC <= gintClass, Trim(Class_Renamed(crlt.intC).strName), Nothing))
        SetCell(3, r, If(crlt.intL > 0 And crlt.intL <= gintLesson, Trim(Lesson(crlt.intL).strName), Nothing))
        SetCell(4, r, If(crlt.intR > 0 And crlt.intR <= gintRoom, Trim(Room(crlt.intR).strName), Nothing))
        grdJyu(5, r).Value = CStr(h)
        grdJyu(6, r).Value = CStr(k)
    End Sub

    ''' <summary>
    ''' A name that is Nothing shows as 未設定 on pink.
    ''' </summary>
    Private Sub SetCell(ByVal c As Integer, ByVal r As Integer, ByVal name As String)
        If name Is Nothing Then
            grdJyu(c, r).Style.BackColor = ColorTranslator.FromOle(&HFFC0FF)
            grdJyu(c, r).Value = "未設定"
        Else
            grdJyu(c, r).Style.BackColor = ColorTranslator.FromOle(&HFFFFFF)
            grdJyu(c, r).Value = name
        End If
    End Sub

    Private Function SentakuUnset(ByVal s As Integer) As Boolean
        For x As Integer = 1 To Sentaku(s).intCRLTMAX
            With Sentaku(s).CRLT(x)
                If .intC <= 0 Or .intC > gintClass Or .intR <= 0 Or .intR > gintRoom Or .intL <= 0 Or .intL > gintLesson Or .intT <= 0 Or .intT > gintTeach Then Return True
            End With
        Next
        Return False
    End Function

    Private Sub CheckSS_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CheckSS.CheckStateChanged
        If painting Then Exit Sub
        If CheckSS.CheckState = CheckState.Unchecked Then
            SViewFLG = 0
        Else
            SViewFLG = 1
        End If
        SaveSetting("belneDexT", "OPTION", "SVIEWFLG", CStr(SViewFLG))
        frmTeachJS_Paint(Me)
    End Sub

    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command4.Click
        StepTeach(1)
    End Sub

    Private Sub Command5_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command5.Click
        StepTeach(-1)
    End Sub

    ''' <summary>
    ''' Moves to the next or previous teacher, wrapping at both ends. If another window already
    ''' shows that teacher, it is raised and this one closes.
    ''' </summary>
    Private Sub StepTeach(ByVal d As Integer)
        tNO = tNO + d
        If tNO > gintTeach Then tNO = 1
        If tNO < 1 Then tNO = gintTeach
        Me.WindowState = FormWindowState.Normal
        Dim w As Object
        For Each w In mdi2020.Instance.MdiChildren
            If "frmTeachJS" = w.Name AndAlso w IsNot Me AndAlso Val(w.LblTeach.Text) = tNO Then
                w.Show()
                w.WindowState = FormWindowState.Normal
                w.BringToFront()
                Me.Close()
                Exit Sub
            End If
        Next
        LblTeach.Text = CStr(tNO)
        frmTeachJS_Paint(Me)
    End Sub

    ''' <summary>
    ''' Re-reads LblTeach, closing the window when the teacher is gone.
    ''' </summary>
    Public Sub frmTeachJS_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.DoubleClick
        frmTeachJS_Paint(Me)
    End Sub

    ''' <summary>
    ''' Opens the lesson settings at a plain lesson, or the elective settings at an elective.
    ''' </summary>
    Private Sub grdJyu_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles grdJyu.CellMouseDoubleClick
        If e.RowIndex <= 0 Or e.RowIndex >= grdJyu.RowCount Then Exit Sub
        Dim k As Integer = Val(grdJyu(6, e.RowIndex).Value)
        Dim s As Integer = Val(grdJyu(7, e.RowIndex).Value)
        If s = 0 Then
            If k < 1 Or k > gintJyugyo Then Exit Sub
            frmJyugyo.Instance.Show()
            Application.DoEvents()
            ' The lesson grid's row index is the JUGYO number.
            If frmJyugyo.Instance.grdJyu.DisplayedRowCount(True) > 0 Then
                frmJyugyo.Instance.grdJyu.FirstDisplayedScrollingRowIndex = k
            End If
            frmJyugyo.Instance.Activate()
            frmJyugyo.Instance.grdJyu.ClearSelection()
            frmJyugyo.Instance.grdJyu(1, k).Selected = True
        ElseIf s <= gintSJyugyo Then
            frmSJyugyo.Instance.Show()
            Application.DoEvents()
            frmSJyugyo.Instance.ComboS.SelectedIndex = s
        End If
    End Sub

End Class

' Lets the user pick which lessons go into a print run, using one checkbox per lesson at indices 1
' to gintLesson, laid out in pages. On load the form builds the checkbox array and enables only
' the boxes for lessons taught by the selected teachers. Each check change is copied into
' gintSELLesson(i).FLG right away. On close, the OK path writes the final flags and puts the count
' of checked lessons in gintSELLesson(0).iNum, while any other close sets it to 0. Instance hands
' out one shared form and creates a new one only after the old one is disposed.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Threading.Tasks

Partial Public Class frmAIL
    Inherits System.Windows.Forms.Form
    '※ 2020/09/14 全画面を新UI対応(ActiveXの代わりに自作プロジェクトを使用) 完了

    Private closetype As Integer = 2

    ''' <summary>
    ''' Paging state used by the page button: page n (1-based) shows boxes (n-1)*PagePer+1 to
    ''' n*PagePer.
    ''' </summary>
    Private WidthMax, PageNow, PageLow, PageMax, PagePer, LessonRes As Integer
    Public chkSenPrn2() As System.Windows.Forms.CheckBox
    '教師--------------------------------------------------------------------------
    Private Sub subLblTeach()
        Dim i, j, k As Integer
        For i = 1 To gintTeach
            If gintSELTeach(i).FLG > 0 Then
                For j = 1 To gintJyugyo
                    If JUGYO(j).CRLT(0).intT = i Then
                        ' The range check keeps out-of-range lesson numbers from indexing past the
                        ' checkbox array.
                        If JUGYO(j).CRLT(0).intL > 0 And JUGYO(j).CRLT(0).intL <= gintLesson Then
                            chkSenPrn2(JUGYO(j).CRLT(0).intL).Enabled = True
                        End If
                    End If
                Next
                For j = 1 To gintSJyugyo
                    For k = 1 To Sentaku(j).intCRLTMAX
                        If Sentaku(j).CRLT(k).intT = i Then
                            If Sentaku(j).CRLT(k).intL > 0 And Sentaku(j).CRLT(k).intL <= gintLesson Then
                                chkSenPrn2(Sentaku(j).CRLT(k).intL).Enabled = True
                            End If
                        End If
                    Next
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' The Tag holds the lesson index, so that box's flag stays in step before the form closes.
    ''' </summary>
    Private Sub chkSenPrn2_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Dim i As Integer
        i = eventSender.Tag
        If chkSenPrn2(i).CheckState = CheckState.Checked Then
            gintSELLesson(i).FLG = 1
        Else
            gintSELLesson(i).FLG = 0
        End If
    End Sub
    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Combo2.SelectedIndexChanged
        Dim i, ansA As Integer
        ' Index 1 is the placeholder inserted at load, and index 0 is also skipped. The Enabled
        ' test stops the prompt when load sets the selection.
        If Combo2.SelectedIndex > 1 And Combo2.Enabled = True Then
            ansA = MsgBox(CMBGetItemString(Combo2, Combo2.SelectedIndex) & "の科目を追加します", MsgBoxStyle.OkCancel, "学年指定")
            Select Case ansA
                Case MsgBoxResult.Ok
                    ' Adds and never removes: every lesson whose trimmed strZoku1 equals the
                    ' chosen item text gets checked, including boxes that are disabled.
                    For i = 1 To gintLesson
                        If Trim(Lesson(i).strZoku1) = Trim(CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
                            chkSenPrn2(i).CheckState = System.Windows.Forms.CheckState.Checked
                            gintSELLesson(i).FLG = 1
                        End If
                    Next i
                Case MsgBoxResult.Cancel
                    '何もしない
            End Select
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        subHELPOpen("html/050711v4.htm")
    End Sub

    Private Sub comSenPrn2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _comSenPrn2_5.Click, _comSenPrn2_4.Click, _comSenPrn2_3.Click, _comSenPrn2_2.Click, _comSenPrn2_1.Click, _comSenPrn2_0.Click
        Dim Index, i As Integer
        Index = eventSender.Tag
        ' Tag picks the action: 0 OK, 1 cancel, 2 check all enabled boxes, 3 uncheck all, 4 next
        ' page.
        Select Case Index
            Case 0
                Dim sw As Integer
                For i = 1 To gintLesson
                    If chkSenPrn2(i).CheckState = CheckState.Checked Then
                        sw = 1
                    End If
                Next i
                ' OK needs at least one checked box; if none is checked, the message shows and the
                ' form stays open.
                If sw = 0 Then
GMSG0:
                    MsgBox("何も選択されていません。対象のチェックボックスをクリックして選択してください。" & vbCrLf & vbCrLf & "科目を指定しないときは、全科目にチェックをつけてください。", , "印刷対象を選択してください")
                Else
                    closetype = 1
                    Me.Close()
                End If
            Case 1
                closetype = 2
                Me.Close()
            Case 2
                For i = 1 To gintLesson
                    If chkSenPrn2(i).Enabled = True Then
                        chkSenPrn2(i).CheckState = CheckState.Checked
                    End If
                Next i
            Case 3
                For i = 1 To gintLesson
                    chkSenPrn2(i).CheckState = CheckState.Unchecked
                Next i
            Case 4
                ' Example with PagePer 20, PageMax 3 and 45 lessons: from page 3 this hides 41 to
                ' 45, wraps to page 1, then shows 1 to 20. Exit For handles a short last page.
                For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If i > gintLesson Then
                        Exit For
                    End If
                    chkSenPrn2(i).Visible = False
                Next
                PageNow = PageNow + 1
                If PageMax < PageNow Then
                    PageNow = 1
                End If
                For i = (PageNow - 1) * PagePer + 1 To PageNow * PagePer
                    If i > gintLesson Then
                        Exit For
                    End If
                    chkSenPrn2(i).Visible = True
                Next

        End Select
    End Sub

    Private Sub frmAIL_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        ' Preserve keeps flags from earlier openings; element 0 holds the count written on close.
        ReDim Preserve gintSELLesson(gintLesson + 1)
        _comSenPrn2_5.Visible = False
        Call CheckBoxARM(chkSenPrn2, gintLesson)
        ' Disabled so that filling the combo and selecting the placeholder do not trigger the add
        ' prompt.
        Combo2.Enabled = False
        sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True
        ' Only case 42 changes the layout, showing the sixth button and moving Command1.
        Select Case gintPrnBANGO
            Case 2
GAIL020:    '全科目

            Case 5
GAIL050:    '確認

            Case 8
GAIL080:    '全科目（総合）

            Case 42
                _comSenPrn2_5.Visible = True
                Command1.Left = 360
GAIL420:

        End Select
        Call DialogDesign(Me, 554, 500, 500, 800, chkSenPrn2, _comSenPrn2_4, 10, gintLesson, New Task(Sub() LDialogCheckBoxD(500, 800, chkSenPrn2, gintSELLesson, 10, PageLow, 20, PagePer, PageMax, WidthMax, PageNow, AddressOf chkSenPrn2_CheckStateChanged, Nothing, Nothing, Nothing)), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)
        Me.Controls.AddRange(chkSenPrn2)
        ' Must run after the boxes exist, because it indexes chkSenPrn2.
        Call subLblTeach()
    End Sub

    Private Sub frmAIL_FormClosing(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Integer
        ' closetype starts as 2, so closing any way other than a valid OK counts as cancel.
        If closetype = 2 Then   'キャンセルボタン
            gintSELLesson(0).iNum = 0
            Exit Sub
        End If
        ' Because the OK path requires a checked box, iNum ends as the total number of checked
        ' lessons.
        Dim cntTotal = 0
        For i = 1 To gintLesson
            If chkSenPrn2(i).CheckState = CheckState.Checked Then
                gintSELLesson(i).FLG = 1
                cntTotal += 1
                gintSELLesson(0).iNum = cntTotal
            Else
                gintSELLesson(i).FLG = 0
            End If
        Next i
    End Sub

    Private Sub frmAIL_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        ' The boxes are added to Controls at load, and they are disposed here after the form
        ' closes.
        Array.ForEach(chkSenPrn2, Sub(cBox) cBox.Dispose())
    End Sub

    Shared _instance As frmAIL
    Public Shared ReadOnly Property Instance() As frmAIL
        Get
            ' A disposed form cannot be shown again, so a closed and disposed one is replaced.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmAIL()
            End If
            Return _instance
        End Get
    End Property
End Class

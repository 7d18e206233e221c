' Holds shared helpers for MDI child forms and combo boxes. It enables or disables sibling child
' windows, repaints open child views that show a changed lesson record, and fills combo boxes from
' the global Teach, Lesson, Class_Renamed, Room and gstrDay arrays or from a fixed grade list. The
' combo fillers that dedupe turn the box off while they rebuild it and restore its state
' afterwards. They also put a blank entry at index 0 and select the last distinct value added.
' With Option Strict Off, form-specific members such as lblClass and the *_Paint methods are
' called late-bound through Object variables.
Option Strict Off
Option Explicit On

Partial Module MainAndSub

    ''' <summary>
    ''' Re-entrancy guard for sfrmEnableALLnMe: a call made while the loop is still running, for
    ''' example from an event the loop raises, returns at once and changes nothing.
    ''' </summary>
    Private EnableAllBusy As Boolean

    ''' <summary>
    ''' Sets Enabled to BTorF on each MDI child whose Name differs from Meform's, then brings Meform
    ''' to the front. Forms are matched by Name, so another child with the same Name as Meform is
    ''' skipped too.
    ''' </summary>
    Sub sfrmEnableALLnMe(ByRef Meform As Form, ByRef BTorF As Boolean)

        Dim i As Object
        If EnableAllBusy = True Then
            Exit Sub
        End If
        EnableAllBusy = True

        For Each i In mdi2020.Instance.MdiChildren
            If i.Name <> Meform.Name Then
                i.Enabled = BTorF
            End If
        Next
        Meform.BringToFront()

        EnableAllBusy = False

    End Sub

    ''' <summary>
    ''' Does nothing unless numMAX is positive and at least one entry from 1 to numMAX has both
    ''' intDnum and intHnum above zero; index 0 of those arrays is not checked. Single-item views
    ''' repaint only when the number in their label matches the matching field of CRLT(0). For
    ''' example, lblClass "3" and CRLT(0).intC = 3 repaints that frmClassS. The frmClassJA and
    ''' frmTeachJA views always repaint.
    ''' </summary>
    Sub sfrmPaintCRLT(ByRef jyuCRLT As TblAllJYUGYO)
        Dim myFrm As Object
        Dim i As Integer
        Dim mynum As Integer
        If jyuCRLT.numMAX <= 0 Then
            Exit Sub
        End If
        mynum = 0
        For i = 1 To jyuCRLT.numMAX
            If jyuCRLT.intDnum(i) > 0 And jyuCRLT.intHnum(i) > 0 Then
                mynum = 1
                Exit For
            End If
        Next i
        If mynum = 1 Then
            For Each myFrm In mdi2020.Instance.MdiChildren
                If myFrm.Name = "frmClassS" Then
                    ' Val reads the leading number of the label text. A label that starts with no
                    ' digits gives 0, so it matches only a record field that is 0.
                    If Val(myFrm.lblClass.Text) = jyuCRLT.CRLT(0).intC Then myFrm.frmClassS_Paint(myFrm)
                ElseIf myFrm.Name = "frmClassJS" Then
                    If Val(myFrm.lblClass.Text) = jyuCRLT.CRLT(0).intC Then myFrm.frmClassJS_Paint(myFrm)
                ElseIf myFrm.Name = "frmClassJA" Then
                    myFrm.frmClassJA_Paint(myFrm)
                ElseIf myFrm.Name = "frmRoomS" Then
                    If Val(myFrm.lblRoom.Text) = jyuCRLT.CRLT(0).intR Then myFrm.frmRoomS_Paint(myFrm)
                ElseIf myFrm.Name = "frmLessonS" Then
                    If Val(myFrm.lblLesson.Text) = jyuCRLT.CRLT(0).intL Then myFrm.frmLessonS_Paint(myFrm)
                ElseIf myFrm.Name = "frmTeachS" Then
                    If Val(myFrm.LblTeach.Text) = jyuCRLT.CRLT(0).intT Then myFrm.frmTeachS_Paint(myFrm)
                ElseIf myFrm.Name = "frmTeachJS" Then
                    If Val(myFrm.LblTeach.Text) = jyuCRLT.CRLT(0).intT Then myFrm.frmTeachJS_Paint(myFrm)
                ElseIf myFrm.Name = "frmTeachJA" Then
                    myFrm.frmTeachJA_Paint(myFrm)
                End If
            Next myFrm
        End If

    End Sub
    ''' <summary>
    ''' Builds a list of distinct trimmed strZoku2 values from Teach(1..gintTeach) in first-seen
    ''' order, after a blank at index 0. Teach(1)'s value is added even if it is blank. For example,
    ''' the values A, "", B, A give the items "", A, B, with imax = 2, so B is selected.
    ''' </summary>
    Sub sComb1Set(ByRef comb1 As ComboBox, ByVal strA As String)
        Dim i As Integer
        Dim imax As Integer
        Dim j As Integer
        Dim myflg As Boolean
        Dim myFrm As Form
        Dim myctls As Control
        myFrm = comb1.FindForm()
        myflg = comb1.Enabled
        ' Enabled is turned off during the rebuild and restored on both exit paths, so the box
        ' ends in the state it started in.
        If myflg Then comb1.Enabled = False
        comb1.Items.Clear()
        comb1.Items.Insert(0, "")
        imax = 0
        ' With no teachers, only the blank item remains and nothing is selected.
        If gintTeach <= 0 Then
            If myflg Then comb1.Enabled = myflg
            Exit Sub
        End If
        For j = 1 To gintTeach
            If j = 1 Then
                comb1.Items.Insert(1, Trim(Teach(j).strZoku2))
                imax = 1
            Else
                If Trim(Teach(j).strZoku2) <> "" Then
                    For i = 1 To imax
                        If Trim(Teach(j).strZoku2) = comb1.Items.Item(i).ToString() Then
                            Exit For
                        End If
                    Next i
                    ' When the inner For runs to completion without Exit For, i ends at imax + 1,
                    ' so i > imax means no earlier item matched. For example, imax = 2 with no
                    ' match leaves i = 3, and the value is inserted at index 3.
                    If i > imax Then
                        imax = imax + 1
                        comb1.Items.Insert(imax, Trim(Teach(j).strZoku2))
                    End If
                End If
            End If
        Next j
        ' Any control on the owning form named ToolTip1 gets a message that depends on the count.
        ' imax = 1 means only Teach(1)'s value was collected.
        For Each myctls In myFrm.Controls
            If myctls.Name = "ToolTip1" Then
                If imax = 1 Then
                    myctls.Text = "科コメントの登録がありませんでした"
                Else
                    myctls.Text = "登録されている科コメントにチェックをつけます"
                End If
            End If
        Next
        ' Selects the last distinct value added. With imax = 0 this would be the blank item, but
        ' that case has already returned above.
        comb1.SelectedIndex = imax
        If myflg Then comb1.Enabled = myflg
    End Sub
    ''' <summary>
    ''' Same procedure as sComb1Set, but it collects distinct strZoku2 values from
    ''' Lesson(1..gintLesson) and sets the same ToolTip1 messages.
    ''' </summary>
    Sub sComb1LSNSet(ByRef comb1 As ComboBox, ByVal strA As String)
        Dim i As Integer
        Dim imax As Integer
        Dim j As Integer
        Dim myflg As Boolean
        Dim myFrm As Form
        Dim myctls As Control
        myFrm = comb1.FindForm()
        myflg = comb1.Enabled
        If myflg Then comb1.Enabled = False
        comb1.Items.Clear()
        comb1.Items.Insert(0, "")
        imax = 0
        If gintLesson <= 0 Then
            If myflg Then comb1.Enabled = myflg
            Exit Sub
        End If
        For j = 1 To gintLesson
            If j = 1 Then
                comb1.Items.Insert(1, Trim(Lesson(j).strZoku2))
                imax = 1
            Else
                If Trim(Lesson(j).strZoku2) <> "" Then
                    For i = 1 To imax
                        If Trim(Lesson(j).strZoku2) = comb1.Items.Item(i).ToString() Then
                            Exit For
                        End If
                    Next i
                    If i > imax Then
                        imax = imax + 1
                        comb1.Items.Insert(imax, Trim(Lesson(j).strZoku2))
                    End If
                End If
            End If
        Next j
        For Each myctls In myFrm.Controls
            If myctls.Name = "ToolTip1" Then
                If imax = 1 Then
                    myctls.Text = "科コメントの登録がありませんでした"
                Else
                    myctls.Text = "登録されている科コメントにチェックをつけます"
                End If
            End If
        Next
        comb1.SelectedIndex = imax
        If myflg Then comb1.Enabled = myflg

    End Sub
    ''' <summary>
    ''' type 0 lists teacher names, 1 lists class names and 2 lists room names. Any other type
    ''' leaves the box empty. Items are 0-based, so item k is array entry k + 1. indexofitem is
    ''' applied only when it is below Count, and -1 clears the selection.
    ''' </summary>
    Sub SCombSetTCR(ByRef comb2 As ComboBox, ByVal type As Integer, ByVal indexofitem As Integer)

        Dim i As Integer

        comb2.Items.Clear()
        Select Case type
            Case 0
                For i = 1 To gintTeach
                    comb2.Items.Add(Teach(i).strName)
                Next
            Case 1
                For i = 1 To gintClass
                    comb2.Items.Add(Class_Renamed(i).strName)
                Next
            Case 2
                For i = 1 To gintRoom
                    comb2.Items.Add(Room(i).strName)
                Next
        End Select
        If comb2.Items.Count > indexofitem Then comb2.SelectedIndex = indexofitem
    End Sub
    ''' <summary>
    ''' Lists each non-empty entry of gstrDay in array order. strA is selected only when it is one
    ''' of those entries. Otherwise nothing is selected, because clearing the items also clears the
    ''' selection.
    ''' </summary>
    Sub SCombSetDays(ByRef comb2 As ComboBox, ByVal strA As String)

        comb2.Items.Clear()
        For Each strF As String In gstrDay
            If strF IsNot Nothing AndAlso strF <> "" Then
                comb2.Items.Add(strF)
            End If
        Next
        If strA IsNot Nothing AndAlso comb2.Items.Contains(strA) Then
            comb2.SelectedItem = strA
        End If
    End Sub
    ''' <summary>
    ''' Fills 20 fixed grade labels, with the blank at index 0. "ほか" is at 16 and "７年" to "９年" come
    ''' after it at 17–19, so indexes do not follow grade order. i tracks the index of a matching
    ''' label and falls back to 1 ("１年").
    ''' </summary>
    Sub sComb2Set(ByRef comb2 As ComboBox, ByVal strA As String)
        Dim myflg As Boolean
        Dim i As Integer

        myflg = comb2.Enabled
        If myflg Then comb2.Enabled = False
        comb2.Items.Clear()
        comb2.Items.Insert(0, "")
        i = 1
        comb2.Items.Insert(1, "１年")
        If strA = "１年" Then
            i = 1
        End If
        comb2.Items.Insert(2, "２年")
        If strA = "２年" Then
            i = 2
        End If
        comb2.Items.Insert(3, "３年")
        If strA = "３年" Then
            i = 3
        End If
        comb2.Items.Insert(4, "４年")
        If strA = "４年" Then
            i = 4
        End If
        comb2.Items.Insert(5, "５年")
        If strA = "５年" Then
            i = 5
        End If
        comb2.Items.Insert(6, "６年")
        If strA = "６年" Then
            i = 6
        End If
        comb2.Items.Insert(7, "中１年")
        If strA = "中１年" Then
            i = 7
        End If
        comb2.Items.Insert(8, "中２年")
        If strA = "中２年" Then
            i = 8
        End If
        comb2.Items.Insert(9, "中３年")
        If strA = "中３年" Then
            i = 9
        End If
        comb2.Items.Insert(10, "高１年")
        If strA = "高１年" Then
            i = 10
        End If
        comb2.Items.Insert(11, "高２年")
        If strA = "高２年" Then
            i = 11
        End If
        comb2.Items.Insert(12, "高３年")
        If strA = "高３年" Then
            i = 12
        End If
        comb2.Items.Insert(13, "高４年")
        If strA = "高４年" Then
            i = 13
        End If
        comb2.Items.Insert(14, "短１年")
        If strA = "短１年" Then
            i = 14
        End If
        comb2.Items.Insert(15, "短２年")
        If strA = "短２年" Then
            i = 15
        End If
        comb2.Items.Insert(16, "ほか")
        If strA = "ほか" Then
            i = 16
        End If
        comb2.Items.Insert(17, "７年")
        If strA = "７年" Then
            i = 17
        End If
        comb2.Items.Insert(18, "８年")
        If strA = "８年" Then
            i = 18
        End If
        comb2.Items.Insert(19, "９年")
        If strA = "９年" Then
            i = 19
        End If


        ' Turns Nothing into "" so that IndexOf finds the blank item and selects index 0. An
        ' unknown non-empty strA gives IndexOf -1 and falls back to i, which is 1.
        If strA = Nothing Then strA = ""
        Try
            If comb2.Items.Count > 0 AndAlso comb2.Items.IndexOf(strA) >= 0 Then
                comb2.SelectedIndex = comb2.Items.IndexOf(strA)
            Else
                comb2.SelectedIndex = i
            End If
        Catch ex As Exception
            ' If setting the index throws, it is retried once with i. A second failure is
            ' swallowed, and the Enabled state is still restored below.
            Try
                comb2.SelectedIndex = i
            Catch ex1 As Exception

            End Try
        End Try
        If myflg Then comb2.Enabled = myflg
    End Sub
    ''' <summary>
    ''' Overload for a grid column. It rebuilds the column's Items with the same 20 labels at the
    ''' same indexes as the ComboBox version, and sets no selection.
    ''' </summary>
    Sub sComb2Set(ByRef comb2 As DataGridViewComboBoxColumn, ByVal strA As String)
        Dim i As Integer
        comb2.Items.Clear()
        comb2.Items.Insert(0, "")
        i = 16
        comb2.Items.Insert(1, "１年")
        If strA = "１年" Then
            i = 1
        End If
        comb2.Items.Insert(2, "２年")
        If strA = "２年" Then
            i = 2
        End If
        comb2.Items.Insert(3, "３年")
        If strA = "３年" Then
            i = 3
        End If
        comb2.Items.Insert(4, "４年")
        If strA = "４年" Then
            i = 4
        End If
        comb2.Items.Insert(5, "５年")
        If strA = "５年" Then
            i = 5
        End If
        comb2.Items.Insert(6, "６年")
        If strA = "６年" Then
            i = 6
        End If
        comb2.Items.Insert(7, "中１年")
        If strA = "中１年" Then
            i = 7
        End If
        comb2.Items.Insert(8, "中２年")
        If strA = "中２年" Then
            i = 8
        End If
        comb2.Items.Insert(9, "中３年")
        If strA = "中３年" Then
            i = 9
        End If
        comb2.Items.Insert(10, "高１年")
        If strA = "高１年" Then
            i = 10
        End If
        comb2.Items.Insert(11, "高２年")
        If strA = "高２年" Then
            i = 11
        End If
        comb2.Items.Insert(12, "高３年")
        If strA = "高３年" Then
            i = 12
        End If
        comb2.Items.Insert(13, "高４年")
        If strA = "高４年" Then
            i = 13
        End If
        comb2.Items.Insert(14, "短１年")
        If strA = "短１年" Then
            i = 14
        End If
        comb2.Items.Insert(15, "短２年")
        If strA = "短２年" Then
            i = 15
        End If
        comb2.Items.Insert(16, "ほか")
        If strA = "ほか" Then
            i = 16
        End If
        comb2.Items.Insert(17, "７年")
        If strA = "７年" Then
            i = 17
        End If
        comb2.Items.Insert(18, "８年")
        If strA = "８年" Then
            i = 18
        End If
        comb2.Items.Insert(19, "９年")
        If strA = "９年" Then
            i = 19
        End If
        If strA <> "" And i = 0 Then i = 16

    End Sub
    Sub sComb3Set(ByRef comb3 As ComboBox, ByVal strA As String)
        Dim i As Integer
        Dim imax As Integer
        Dim j As Integer
        Dim myflg As Boolean
        Dim myFrm As Form
        Dim myctls As Control
        myFrm = comb3.FindForm()
        myflg = comb3.Enabled
        If myflg Then comb3.Enabled = False
        comb3.Items.Clear()
        comb3.Items.Insert(0, "")
        imax = 0
        If gintTeach <= 0 Then
            If myflg Then comb3.Enabled = myflg
            Exit Sub
        End If
        For j = 1 To gintTeach
            If j = 1 Then
                comb3.Items.Insert(1, Trim(Teach(j).strZoku4))
                imax = 1
            Else
                If Trim(Teach(j).strZoku4) <> "" Then
                    For i = 1 To imax
                        If Trim(Teach(j).strZoku4) = comb3.Items.Item(i) Then
                            Exit For
                        End If
                    Next i
                    If i > imax Then
                        imax = imax + 1
                        comb3.Items.Insert(imax, Trim(Teach(j).strZoku4))
                    End If
                End If
            End If
        Next j
        For Each myctls In myFrm.Controls
            If myctls.Name = "ToolTip1" Then
                If imax = 1 Then
                    myctls.Text = "校務の登録がありませんでした"
                Else
                    myctls.Text = "登録されている校務にチェックをつけます"
                End If
            End If
        Next
        comb3.SelectedIndex = imax
        If myflg Then comb3.Enabled = myflg
    End Sub
    ''' <summary>
    ''' Pads strAA with full-width spaces, cuts it to iNN characters, then converts it to
    ''' full-width. For example, "AB" with iNN 4 gives "ＡＢ" plus two full-width spaces. The result
    ''' is shorter than iNN only when iNN is larger than the padded length, and a negative iNN makes
    ''' Left throw.
    ''' </summary>
    Function fSTRNW(ByVal strAA As String, ByVal iNN As Integer) As String
        Dim strNN As String
        strNN = strAA + "　　　　　　　　　　　　　　　　　　　　　"
        strNN = Microsoft.VisualBasic.Left(strNN, iNN)
        fSTRNW = StrConv(strNN, VbStrConv.Wide) ' 全角にする
    End Function

    ''' <summary>
    ''' Rebuilds class CC's strZoku3 as the trimmed names of every teacher whose intRoom equals CC,
    ''' joined by "、" in teacher order. For example, if teachers 2 and 5 match, it holds teacher 2's
    ''' name, "、", then teacher 5's name. If no teacher matches, it is left empty.
    ''' </summary>
    Sub sTanninSet(ByRef CC As Integer)
        Dim i As Integer
        Class_Renamed(CC).strZoku3 = ""
        For i = 1 To gintTeach
            If Teach(i).intRoom = CC Then
                If Trim(Class_Renamed(CC).strZoku3) = "" Then
                    Class_Renamed(CC).strZoku3 = Trim(Teach(i).strName)
                Else
                    Class_Renamed(CC).strZoku3 = Trim(Class_Renamed(CC).strZoku3) & "、" & Trim(Teach(i).strName)
                End If
            End If
        Next
    End Sub

End Module

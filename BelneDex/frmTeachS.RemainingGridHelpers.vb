' Saves grid column widths to application settings, steers other open MDI windows to a class or
' room number, and builds the grid's row subset from a shared table. sSaveRegS writes widths of
' columns 1 to 7 of grdNokori under the "belneDexT" key. sRendo only acts when gintRENDO is 1 and
' relies on late binding, which Option Strict Off permits, to reach members of child forms typed
' as Object. tNOKORISET copies the NOKORI entries whose intT equals tNO into tNOKORI. Both arrays
' keep their entry count in element 0's intNum, with data from index 1, and tNOKORISET calls
' sJSSETNOKORI first when NOKORI's count is 0.
Option Strict Off
Option Explicit On 
Partial Public Class frmTeachS
    Inherits System.Windows.Forms.Form

    Public WithEvents Command10 As System.Windows.Forms.Button
    Public WithEvents _Command9_1 As System.Windows.Forms.Button
    Public WithEvents _Command9_0 As System.Windows.Forms.Button
    Public WithEvents _Option2_6 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_5 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_3 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_2 As System.Windows.Forms.RadioButton
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents _Option2_1 As System.Windows.Forms.RadioButton
    Public WithEvents _Option2_4 As System.Windows.Forms.RadioButton
    Public WithEvents grdNokori As BelneDex.DBDataGridView
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Panel4 As System.Windows.Forms.Panel
    Public WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Panel5 As System.Windows.Forms.Panel
    Public WithEvents Panel3 As System.Windows.Forms.Panel
    Public WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TabKihon As System.Windows.Forms.TabPage
    Public WithEvents TabKobetsu As System.Windows.Forms.TabPage
    Public WithEvents TabNokori As System.Windows.Forms.TabPage
    Public WithEvents Label1 As System.Windows.Forms.Label


    Private Sub sSaveRegS()
        ' Column 0 is not saved. Each pixel width is multiplied by 15 before storing, so a
        ' 100-pixel column is saved as 1500, and code reading these values back must divide by the
        ' same factor.
        Call SaveSetting("belneDexT", "TSSIZE", "COLW01", grdNokori.Columns(1).Width * 15)    'addinsert 2010/04/20 addinsert 2011/01/31    'COL1
        Call SaveSetting("belneDexT", "TSSIZE", "COLW02", grdNokori.Columns(2).Width * 15)    'addinsert 2010/04/20 addinsert 2011/01/31    'COL2
        Call SaveSetting("belneDexT", "TSSIZE", "COLW03", grdNokori.Columns(3).Width * 15)    'addinsert 2010/04/20 addinsert 2011/01/31    'COL3
        Call SaveSetting("belneDexT", "TSSIZE", "COLW04", grdNokori.Columns(4).Width * 15)    'addinsert 2010/04/20 addinsert 2011/01/31    'COL4
        Call SaveSetting("belneDexT", "TSSIZE", "COLW05", grdNokori.Columns(5).Width * 15)    'addinsert 2010/04/20 addinsert 2011/01/31    'COL5
        Call SaveSetting("belneDexT", "TSSIZE", "COLW06", grdNokori.Columns(6).Width * 15)    'addinsert 2010/04/20 addinsert 2011/01/31    'COL6
        Call SaveSetting("belneDexT", "TSSIZE", "COLW07", grdNokori.Columns(7).Width * 15)    'addinsert 2010/04/20 addinsert 2011/01/31    'COL7
    End Sub

    ''' <summary>
    ''' CC selects a class and RR a room; a value of 0 or less skips that kind of window, so the
    ''' caller can update one kind without touching the other.
    ''' </summary>
    Private Sub sRendo(ByVal CC As Integer, ByVal LL As Integer, ByVal RR As Integer)
        Dim wCLASS As Integer
        Dim wROOM As Integer
        ' Any exception ends the walk over the child forms without reaching the caller, so windows
        ' after the failing one are not updated.
        Try    'add 2012/02/23
            '20110907
            If gintRENDO = 1 Then
                Dim frm As Object
                ' frm is declared as Object so that lblClass, lblRoom and the Paint methods
                ' resolve at run time against whichever form type matches by Name.
                For Each frm In mdi2020.Instance.MdiChildren
                    If "frmJyugyo" = frm.Name Then
                    ElseIf "frmSJyugyo" = frm.Name Then
                    ElseIf frm.Name = "frmClassS" Then
                        If CC > 0 Then
                            ' wCLASS starts at 0 and is set to 1 after the first update, so only
                            ' the first visible frmClassS is redirected even if several are open.
                            If wCLASS = 0 Then
                                If frm.Visible = True Then
                                    ' The lock value 11 is written to the class entry before the
                                    ' form is repainted, so the paint call sees it.
                                    Class_Renamed(CC).iLock = 11
                                    Call frm.Show()
                                    frm.WindowState = FormWindowState.Normal
                                    'frmClassSに他の画面の情報を表示する。
                                    frm.lblClass.Text = CStr(CC)
                                    Call frm.frmClassS_Paint(frm)
                                    wCLASS = 1
                                End If
                            End If
                        End If
                    ElseIf frm.Name = "frmRoomS" Then
                        If RR > 0 Then
                            ' wROOM limits the update to the first visible frmRoomS, in the same
                            ' way wCLASS does for classes.
                            If wROOM = 0 Then
                                If frm.Visible = True Then
                                    Room(RR).iLock = 11
                                    Call frm.Show()
                                    frm.WindowState = FormWindowState.Normal
                                    'frmRoomSに他の画面の情報を表示する。
                                    frm.lblRoom.Text = CStr(RR)
                                    Call frm.frmRoomS_Paint(frm)
                                    wROOM = 1
                                End If
                            End If
                        End If
                    ElseIf frm.Name = "frmLessonS" Then
                    End If
                Next
            End If
        Catch ex As Exception    'add 2012/02/23
        End Try
    End Sub

    Private Sub tNOKORISET()
        ' Clearing first stops entries from an earlier call with a different tNO from remaining
        ' past the new count.
        Array.Clear(tNOKORI, 0, tNOKORI.Length)
        If NOKORI(0).intNum = 0 Then
            Call sJSSETNOKORI()
        End If

        Dim wcnt As Integer
        Dim k As Integer
        ' NOKORI(0).intNum gives the number of entries, which are scanned from index 1 in order.
        For k = 1 To NOKORI(0).intNum
            If tNO = NOKORI(k).intT Then
                wcnt += 1
                ' wcnt is incremented before the store, so matches fill tNOKORI(1) upward. For
                ' example, if only NOKORI(2) and NOKORI(4) match tNO, they land in tNOKORI(1) and
                ' tNOKORI(2).
                tNOKORI(wcnt) = tblNOKORIClones(NOKORI(k))
            End If
            ' Checked after each store, so at most 32 matches are kept, in indices 1 to 32, and
            ' any later matches are ignored.
            If wcnt = 32 Then Exit For
        Next k

        ' The count goes in the header slot. In the two-match example it is 2, and it is 0 when
        ' nothing matches.
        tNOKORI(0).intNum = wcnt
    End Sub

End Class

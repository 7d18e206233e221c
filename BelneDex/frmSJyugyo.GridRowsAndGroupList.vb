' Drives the lesson grid grdSJyu, its count labels and the ComboS/ComboZ lists, reading all data
' from the shared Sentaku array at index SNo. grdSJyu_INS, grdSJyu_DEL and grdSJyu_PASTE first
' pass every entry of the current Sentaku with positive intDnum and intHnum to
' komaCHK.sOutKakutei2. They then set or keep the row count and blank column 0 of every row after
' row 0. SentakuCHG and SentakuCHG2 rebuild ComboS so that an item's index equals its Sentaku
' index, with a blank item 0, and pull SNo down to gintSJyugyo when it is too large. subSJCount
' fills the teacher and class labels for one CRLT row.
Imports System.Math
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Drawing.Drawing2D.Matrix
Imports System.Drawing.Imaging.ImageLockMode
Imports System.IO.Directory
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Drawing.Imaging
Imports System.Drawing.Bitmap
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Image
Imports WB = InterfaceLibrary.Lists

Partial Public Class frmSJyugyo
    Inherits System.Windows.Forms.Form

    Public WithEvents grdSJyu As DBDataGridView
    Public WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents TxtintG As BelneDex.REMOVEcrlfTextBox
    Public WithEvents ChkGroup As System.Windows.Forms.CheckBox
    Public WithEvents JyuNum As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuID As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuTeaName As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuLesName As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuClaName As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuRomName As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuTanISu As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents JyuGroup As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues１ As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents TanIValues32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Public WithEvents ButtonDeleteCircle As System.Windows.Forms.Button

    '代表(単体)インスタンスへのアクセスポイント
    Public Shared ReadOnly Property Instance() As BelneDex.frmSJyugyo
        Get
            ' A disposed form is replaced with a new one, so a caller never receives a closed
            ' form.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New BelneDex.frmSJyugyo
            End If
            Return _instance
        End Get
    End Property


#Region "授業"


    ''' <summary>
    ''' Fills the teacher labels (_lblT_0, _lblT_1) and class labels (_lblC_0, _lblC_1) for row JJ
    ''' of Sentaku(SNo).CRLT. A label turns red when the matching AIgogo check returns a positive
    ''' value. The counts shown are whatever the checks leave in their arguments.
    ''' </summary>
    Public Sub subSJCount(ByRef JJ As Integer)

        Dim DD As Integer
        Dim HH As Integer

        Dim intC As Integer
        Dim intT As Integer

        Dim intCt As Integer
        Dim intHt As Integer
        Dim intTD As Integer

        Dim CHH As Integer
        Dim CDD As Integer
        Dim intCCt As Integer
        Dim intCHt As Integer

        intC = Sentaku(SNo).CRLT(JJ).intC
        intT = Sentaku(SNo).CRLT(JJ).intT

        DD = Sentaku(SNo).numMAX

        ' The "intHt / intCt" text below shows these variables as they stand after this call. If
        ' the call does not set them, both show 0.
        If AIgogo.fTJcheck(intT, HH, intHt, intCt, intTD) > 0 Then
            _lblT_0.ForeColor = System.Drawing.ColorTranslator.FromOle(vbRed)
        Else
            ' &H80000012 has the OLE system-colour flag set, so the normal colour follows the
            ' Windows theme. vbRed (&HFF) is pure red in OLE's BGR order.
            _lblT_0.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
        End If
        ' The 1..gintTeach range check keeps the Teach lookup in bounds. An intT of 0, or one
        ' above gintTeach, blanks the name label, but the count label is still written.
        If intT <= gintTeach And intT > 0 Then
            _lblT_0.Text = Trim(Teach(intT).strName) + "先生の授業"
        Else
            _lblT_0.Text = ""
        End If

        _lblT_1.Text = CStr(intHt) + " / " + CStr(intCt)


        If AIgogo.fCJcheck(intC, CHH, intCHt, intCCt, CDD) > 0 Then
            _lblC_0.ForeColor = System.Drawing.ColorTranslator.FromOle(vbRed)
        Else
            _lblC_0.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
        End If
        ' Same bounds rule as for teachers, against gintClass and Class_Renamed.
        If intC <= gintClass And intC > 0 Then
            _lblC_0.Text = Trim(Class_Renamed(intC).strName) + " の授業"
        Else
            _lblC_0.Text = ""
        End If

        _lblC_1.Text = CStr(intCHt) + " / " + CStr(intCCt)

    End Sub


    Public Sub grdSJyu_INS()
        Dim I, H, D, DMax As Integer

        ' Every entry from 1 to numMAX is visited. An entry is skipped unless both its intDnum and
        ' intHnum are above 0, and a numMAX of 0 skips the whole pass.
        If Sentaku(SNo).numMAX > 0 Then
            DMax = Sentaku(SNo).numMAX
            For D = 1 To DMax
                I = Sentaku(SNo).intDnum(D)
                H = Sentaku(SNo).intHnum(D)
                If I > 0 And H > 0 Then komaCHK.sOutKakutei2(2, SNo, D, 0, I, H)
            Next D
        End If

        ' Two rows are added beyond intCRLTMAX, capped at 51. For example, 10 gives 12 rows, 49
        ' gives 51 and 60 also gives 51.
        If Sentaku(SNo).intCRLTMAX < 50 Then
            grdSJyu.RowCount = Sentaku(SNo).intCRLTMAX + 2
        Else
            grdSJyu.RowCount = 51
        End If

        ' Row 0 is left as it is; only column 0 of rows 1 and up is blanked.
        For I = 1 To grdSJyu.RowCount - 1
            grdSJyu(0, I).Value = ""
        Next I

    End Sub
    ''' <summary>
    ''' Like grdSJyu_INS, but it rebuilds the row count from scratch inside a Try. Any exception is
    ''' swallowed, and layout is resumed and the grid shown afterwards whatever happened.
    ''' </summary>
    Public Sub grdSJyu_DEL()
        Dim I, H, D, DMax As Integer
        Try
            grdSJyu.SuspendLayout()

            If Sentaku(SNo).numMAX > 0 Then
                DMax = Sentaku(SNo).numMAX
                For D = 1 To DMax
                    I = Sentaku(SNo).intDnum(D)
                    H = Sentaku(SNo).intHnum(D)
                    If I > 0 And H > 0 Then komaCHK.sOutKakutei2(2, SNo, D, 0, I, H)
                Next D
            End If

            ' Dropping to one row first means that with SNo 0 only row 0 remains. Mono's grid
            ' throws when the rows under its current cell are removed.
            grdSJyu.CurrentCell = Nothing
            grdSJyu.RowCount = 1
            ' With SNo 0 the grid keeps a single row. Otherwise it gets intCRLTMAX + 2 rows with
            ' no 51-row cap, so 60 gives 62.
            If SNo > 0 Then
                grdSJyu.RowCount = Sentaku(SNo).intCRLTMAX + 2
            End If

            For I = 1 To grdSJyu.RowCount - 1
                grdSJyu(0, I).Value = ""
            Next I

        Catch ex As Exception

        End Try
        grdSJyu.ResumeLayout(True)
        grdSJyu.Visible = True

    End Sub
    ''' <summary>
    ''' Resizes the grid as grdSJyu_DEL does, but skips the sOutKakutei2 pass. Selection is cleared
    ''' before the current cell is dropped.
    ''' </summary>
    Public Sub grdSJyu_ALL()

        grdSJyu.SuspendLayout()

        grdSJyu.ClearSelection()
        ' Mono's grid throws when the rows under its current cell are removed.
        grdSJyu.CurrentCell = Nothing

        grdSJyu.RowCount = 1

        If SNo > 0 Then
            grdSJyu.RowCount = Sentaku(SNo).intCRLTMAX + 2
        End If

        For I = 1 To grdSJyu.RowCount - 1
            grdSJyu(0, I).Value = ""
        Next I

        grdSJyu.ResumeLayout(True)

    End Sub

    ''' <summary>
    ''' Runs the same sOutKakutei2 pass and blanks column 0, but leaves the row count unchanged.
    ''' </summary>
    Public Sub grdSJyu_PASTE()
        Dim I, H, D, DMax As Integer

        If Sentaku(SNo).numMAX > 0 Then
            DMax = Sentaku(SNo).numMAX
            For D = 1 To DMax
                I = Sentaku(SNo).intDnum(D)
                H = Sentaku(SNo).intHnum(D)
                If I > 0 And H > 0 Then komaCHK.sOutKakutei2(2, SNo, D, 0, I, H)
            Next D
        End If

        For I = 1 To grdSJyu.RowCount - 1
            grdSJyu(0, I).Value = ""
        Next I
    End Sub

    ''' <summary>
    ''' Rebuilds both combo boxes. Each is disabled while its items are replaced and re-enabled at
    ''' the end. Any exception is swallowed, which can leave a combo disabled or partly filled.
    ''' </summary>
    Public Sub SentakuCHG()
        Try

            ComboS.Enabled = False

            ' Items are inserted at their Sentaku index after a blank item 0, so SelectedIndex and
            ' SNo can be used for each other.
            ComboS.Items.Clear()
            ComboS.Items.Insert(0, "")
            For I = 1 To gintSJyugyo
                ComboS.Items.Insert(I, Trim(Sentaku(I).strName))
            Next I

            ' SNo is pulled down to the last existing entry. For example, with gintSJyugyo 3 and
            ' SNo 5, SNo becomes 3 and item 3 is selected.
            If SNo > gintSJyugyo Then
                SNo = gintSJyugyo
                ' When grdSJyu reports CausedByMouse, the selection is left as it is; SNo is still
                ' clamped.
                If Not grdSJyu.CausedByMouse Then
                    ComboS.SelectedIndex = SNo
                End If
            Else
                If Not grdSJyu.CausedByMouse Then
                    ComboS.SelectedIndex = SNo
                End If
            End If

            ComboZ.Enabled = False

            ' ComboZ gets a fixed list of 15 items, indices 0 to 14, with a blank item 0, so its
            ' indices do not depend on the Sentaku data.
            ComboZ.Items.Clear()
            ComboZ.Items.Insert(0, "")
            ComboZ.Items.Insert(1, "同時展開")
            ComboZ.Items.Insert(2, "男女別展開")
            ComboZ.Items.Insert(3, "ＴＴ(ﾁｰﾑﾃｨｰﾁﾝｸﾞ)")
            ComboZ.Items.Insert(4, "少人数指導")
            ComboZ.Items.Insert(5, "習熟度別")
            ComboZ.Items.Insert(6, "選択")
            ComboZ.Items.Insert(7, "合同")
            ComboZ.Items.Insert(8, "総合")
            ComboZ.Items.Insert(9, "実習")
            ComboZ.Items.Insert(10, "抱き合わせ")
            ComboZ.Items.Insert(11, "会議")
            ComboZ.Items.Insert(12, "研修")
            ComboZ.Items.Insert(13, "行事")
            ComboZ.Items.Insert(14, "その他")

            ComboS.Visible = True
            ComboZ.Visible = True

            ComboS.Enabled = True
            ComboZ.Enabled = True

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds ComboS only. Unlike SentakuCHG, it also defaults an unset SNo to 1 and sets
    ''' SelectedIndex regardless of how the change was caused.
    ''' </summary>
    Public Sub SentakuCHG2()
        Try

            ComboS.Enabled = False

            ComboS.Items.Clear()
            ComboS.Items.Insert(0, "")
            For I = 1 To gintSJyugyo
                ComboS.Items.Insert(I, Trim(Sentaku(I).strName))
            Next I

            '既定 SNo 未指定時は先頭項目（＝1）を選択
            If SNo <= 0 AndAlso gintSJyugyo > 0 AndAlso Sentaku.Length > 1 AndAlso ComboS.Items.Count > 1 Then
                SNo = 1
            End If

            ' When gintSJyugyo is 0 and SNo is 0, the default to 1 does not apply, and the blank
            ' item 0 is selected.
            If SNo > gintSJyugyo Then
                SNo = gintSJyugyo
                ComboS.SelectedIndex = SNo
            Else
                ComboS.SelectedIndex = SNo
            End If

            ComboS.Visible = True
            ComboS.Enabled = True
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class

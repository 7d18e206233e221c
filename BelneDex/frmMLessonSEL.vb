' Shows a paged grid of radio buttons, one per lesson, from which the user picks a single lesson
' into gintKamokuLL, and cancelling resets it to 0. On load, JSNokoCHK scans the JUGYO and Sentaku
' tables and records in gintSenLesson which lessons are enabled and which are marked done.
' frmMLessonSELchkbox then places, labels and styles each button from those flags, and it runs
' through DialogDesigner.DialogDesign, which receives it as a Task along with the paging fields.
' The size options rescale the grid and store the ratio in the FontRatioL setting, and the page
' button cycles through the pages.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class frmMLessonSEL
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------------
    Dim closetype As Integer = closeNO
    Const closeOK As Integer = 1
    Const closeNO As Integer = 2

    Dim WidthMax As Integer
    ''' <summary>
    ''' PagePer is the number of buttons on one page and PageNow is the 1-based page shown; both set
    ''' the visible range in frmMLessonSELchkbox and in the page button.
    ''' </summary>
    Dim PagePer As Integer
    Dim PageMax As Integer
    Dim PageLow As Integer
    Dim PageNow As Integer
    ''' <summary>
    ''' Buttons per column, from 20 + (10 - ratio) * 2: 26 at ratio 7, 20 at ratio 10, 14 at ratio
    ''' 13.
    ''' </summary>
    Dim LowPer As Integer
    Dim teaRes As Integer
    Dim intTjunMax As Integer

    '1999/02/14 ADD START

    Public OptionLL() As RadioButton
    '1999/02/14 ADD E N D

    Dim sFin As Boolean = False

    Private Shared _instance As frmMLessonSEL

    ''' <summary>
    ''' Returns the one live form, creating a new one when none exists or the previous one has been
    ''' disposed.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmMLessonSEL
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New frmMLessonSEL()
            Return _instance
        End Get
    End Property

    Private Sub JSNokoCHK()

        Dim I As Integer
        Dim C As Integer
        Dim J As Integer
        Dim Z As Integer

        'setting jugyo   2003
        For I = 0 To gintJyugyo
            ' intL indexes gintSenLesson, which runs from 0 to gintLesson + 1, so entries for
            ' lessons beyond gintLesson are skipped.
            If JUGYO(I).CRLT(0).intL <= gintLesson Then
                If JUGYO(I).CRLT(0).intC > 0 And JUGYO(I).CRLT(0).intR > 0 And JUGYO(I).CRLT(0).intT > 0 Then
                    ' The first complete entry for a lesson enables it and provisionally marks it
                    ' done. FLG then stays 1, so later entries can only clear iNum and never set
                    ' it back.
                    If gintSenLesson(JUGYO(I).CRLT(0).intL).FLG = 0 Then
                        gintSenLesson(JUGYO(I).CRLT(0).intL).iNum = 1
                        gintSenLesson(JUGYO(I).CRLT(0).intL).iJUN = 1
                        gintSenLesson(JUGYO(I).CRLT(0).intL).FLG = 1
                    End If
                    OptionLL(0).Enabled = True
                    For Z = 1 To JUGYO(I).numMAX
                        ' Any zero count clears the done mark, so a lesson shows as done only when
                        ' no matching entry has a zero intDnum.
                        If JUGYO(I).intDnum(Z) = 0 Then gintSenLesson(JUGYO(I).CRLT(0).intL).iNum = 0
                    Next
                End If
            End If
        Next

        For C = 0 To gintSJyugyo
            For J = 1 To Sentaku(C).intCRLTMAX
                If Sentaku(C).CRLT(J).intL <= gintLesson Then
                    If Sentaku(C).CRLT(J).intC > 0 And Sentaku(C).CRLT(J).intR > 0 And Sentaku(C).CRLT(J).intT > 0 Then
                        If gintSenLesson(Sentaku(C).CRLT(J).intL).FLG = 0 Then
                            gintSenLesson(Sentaku(C).CRLT(J).intL).iNum = 1
                            gintSenLesson(Sentaku(C).CRLT(J).intL).iJUN = 1
                            gintSenLesson(Sentaku(C).CRLT(J).intL).FLG = 1
                        End If
                        OptionLL(0).Enabled = True
                        For Z = 1 To Sentaku(C).numMAX
                            ' Only positions whose jFlg character is ○ count here, so a zero in an
                            ' unmarked position leaves the done mark in place.
                            If (Sentaku(C).intDnum(Z) = 0) And (Mid(Sentaku(C).CRLT(J).jFlg, Z, 1) = "○") Then gintSenLesson(Sentaku(C).CRLT(J).intL).iNum = 0
                        Next
                    End If
                End If
            Next
        Next

    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        subHELPOpen("")

    End Sub

    Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_4.Click, _comSenPrn1_1.Click, _comSenPrn1_0.Click
        Dim I As Integer
        Dim SS As Integer
        Dim EE As Integer
        Select Case CInt(eventSender.Tag)
            Case 0
                closetype = closeOK
                Me.Close()
            Case 1
                closetype = closeNO
                Me.Close()
            Case 4
                ' Example: PagePer 40 and PageNow 2 give buttons 41 to 80, and on the last page
                ' the loop stops early at gintLesson.
                SS = ((PageNow - 1) * PagePer) + 1
                EE = (PageNow * PagePer)
                For I = SS To EE
                    If I > gintLesson Then Exit For
                    OptionLL(I).Visible = False
                Next I

                PageNow = PageNow + 1
                ' Wraps from the last page back to page 1.
                If PageMax < PageNow Then PageNow = 1

                SS = ((PageNow - 1) * PagePer) + 1
                EE = (PageNow * PagePer)

                For I = SS To EE
                    If I > gintLesson Then Exit For
                    OptionLL(I).Visible = True
                Next

        End Select

    End Sub
    Private Sub frmMLessonSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' A fresh array on each load resets every FLG and iNum to 0 before JSNokoCHK runs.
        ReDim gintSenLesson(gintLesson + 1)
        Call CntMake.RadioButtonARM(OptionLL, gintLesson)

        ' Defaults to 10 when no setting is stored. Setting Checked below raises
        ' Option4_CheckedChanged, which returns at once because sFin is still False.
        gintFontRatioL = CShort(GetSetting("belneDexT", "SIZE", "FontRatioL", 10))
        OptionLL(0) = _OptionLL_0
        Select Case gintFontRatioL
            Case 7
                _Option4_7.Checked = True
            Case 10
                _Option4_10.Checked = True
            Case 13
                _Option4_13.Checked = True
        End Select

        LowPer = 20 + (10 - gintFontRatioL) * 2

        PageNow = 1

        Call JSNokoCHK()

        Call frmMLessonSEL_Paint(Me)

        ' Set only after the first layout, so both CheckedChanged handlers ignore events raised
        ' while loading.
        sFin = True

        Me.Controls.AddRange(OptionLL)
    End Sub
    ''' <summary>
    ''' Lays out buttons 1 to gintLesson; button 0 serves as the template for font size, height and
    ''' width.
    ''' </summary>
    Private Sub frmMLessonSELchkbox()

        Dim I As Integer
        For I = 1 To gintLesson

            '1999/02/18 ADD START
            If gintLColorFlg = 0 Then
                OptionLL(I).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012) '黒赤系統一
            Else
                OptionLL(I).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(I).lngColor)
            End If
            '1999/02/18 ADD E N D
            OptionLL(I).Top = 1 / 15 * ((((((I - 1) Mod PagePer) Mod LowPer) * 300 / LowPer) * 20) + 750) / GSngSysFntHRatio
            ' Column within the page times 1700 / divisor * 20 twips, plus 500. CShort(True) is
            ' -1, so at ratio 7 the divisor is LowPer - 1 = 25.
            OptionLL(I).Left = 1 / 15 * ((Int(((I - 1) Mod PagePer) / LowPer)) * 1700 / (LowPer + CShort(gintFontRatioL = 7)) * 20 + 500) / GSngSysFntHRatio
            OptionLL(I).Text = Trim(Lesson(I).strName)
            ' Example: with PagePer 40, button 41 gives Int(40 / 40) + 1 = 2, so it shows only on
            ' page 2.
            OptionLL(I).Visible = ((Int((I - 1) / PagePer) + 1) = PageNow)
            OptionLL(I).TabIndex = I

            OptionLL(I).Font = NFontSize(OptionLL(I).Font, OptionLL(0).Font.SizeInPoints * gintFontRatioL / 10)
            OptionLL(I).Height = OptionLL(0).Height * gintFontRatioL / 10
            ' Because CShort(True) is -1, the subtractions add 80 twips whenever the ratio is not
            ' 10 and another 100 at ratio 13.
            OptionLL(I).Width = 1 / 15 * (15 * OptionLL(0).Width * gintFontRatioL / 10 - CShort(gintFontRatioL <> 10) * 80 - CShort(gintFontRatioL = 13) * 100)

            If gintSenLesson(I).iNum = 1 Then
                OptionLL(I).Text = OptionLL(I).Text + "(済)"
                ' The else branch rebuilds the font without a style, so a strikeout from an
                ' earlier layout is dropped.
                OptionLL(I).Font = New Font(OptionLL(I).Font.FontFamily, OptionLL(I).Font.SizeInPoints, FontStyle.Strikeout)
            Else
                OptionLL(I).Font = New Font(OptionLL(I).Font.FontFamily, OptionLL(I).Font.SizeInPoints)
            End If
            ' Names of 6 or more characters get a tooltip with the full name and a font 2 points
            ' smaller; names of 9 or more lose another 1.5 points.
            If Len(Trim(Lesson(I).strName)) >= 6 Then
                ToolTip1.SetToolTip(OptionLL(I), Trim(Lesson(I).strName))
                OptionLL(I).Font = NFontSize(OptionLL(I).Font, OptionLL(I).Font.SizeInPoints - 2)
                If Len(Trim(Lesson(I).strName)) >= 9 Then
                    OptionLL(I).Font = NFontSize(OptionLL(I).Font, OptionLL(I).Font.SizeInPoints - 1.5)
                End If
            End If
            If gintSenLesson(I).FLG = 1 Then
                OptionLL(I).Enabled = True
            Else
                OptionLL(I).Enabled = False
            End If
            ' Removing the handler first keeps one subscription per button, since this runs again
            ' on every relayout.
            RemoveHandler OptionLL(I).CheckedChanged, AddressOf OptionLL_CheckedChanged
            AddHandler OptionLL(I).CheckedChanged, AddressOf OptionLL_CheckedChanged
        Next

    End Sub
    Private Sub frmMLessonSEL_Paint(ByVal eventSender As System.Object)
        DialogDesigner.DialogDesign(Me, 554, 500, 1700, 800, OptionLL, _comSenPrn1_4, gintFontRatioL, gintLesson, New Task(AddressOf Me.frmMLessonSELchkbox), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, False)
    End Sub
    Private Sub frmMLessonSEL_FormClosing(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' On cancel the selection is cleared, so callers see 0.
        If closetype = closeNO Then
            gintKamokuLL = 0
        End If
    End Sub
    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_13.CheckedChanged, _Option4_10.CheckedChanged, _Option4_7.CheckedChanged
        If sFin = False Then Exit Sub
        If eventSender.Checked Then
            Dim I As Integer = CInt(eventSender.Tag)
            gintFontRatioL = I
            SaveSetting("belneDexT", "SIZE", "FontRatioL", CStr(gintFontRatioL))
            LowPer = 20 + (10 - gintFontRatioL) * 2
            ' Example: 50 lessons at LowPer 20 give 3 columns of 1700 twips, 5100 + 1668 = 6768
            ' twips. Against a 554-pixel form (8310 twips) the quotient is below 1, so PageMax is
            ' 1.
            PageMax = Int(((Int(gintLesson / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width) + 1)

            Call frmMLessonSEL_Paint(Me)
        End If
    End Sub
    Private Sub OptionLL_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)

        If sFin = False Then Exit Sub
        If eventSender.Checked Then
            ' The sender's Tag is used as the index into OptionLL.
            Dim I As Integer = CInt(eventSender.Tag)
            If OptionLL(I).Checked = True Then
                gintKamokuLL = I
            End If
        End If
    End Sub

    Private Sub frmMLessonSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposes every button in the array, including the designer's _OptionLL_0 held in slot 0.
        Array.ForEach(OptionLL, Sub(ByVal rbn As RadioButton)
                                    rbn.Dispose()
                                End Sub)
    End Sub
End Class

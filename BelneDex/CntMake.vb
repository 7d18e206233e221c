''' <summary>
''' Creates, recreates and indexes arrays of runtime-built controls, and draws day and hour labels
''' into picture-box images. Each Pre* routine removes from the form and disposes only those old
''' array elements the form still holds, then calls the matching *ARM routine. That routine replaces
''' the caller's array with num+1 new controls, tagged 0..num by a shared ByRef counter, and hides
''' element 0. ReduceTextLength trims control text by its Shift-JIS byte count. The two paint
''' routines read the global day and hour counts and labels, and need Pict.Image to already hold a
''' bitmap, as PictureBoxARM makes with MakeImg True.
''' </summary>
Module CntMake
    Public Sub PrePictureBox(ByRef frm As Form, ByRef pBox() As PictureBox, num As Integer)
        For Each Pic As PictureBox In pBox
            If frm.Controls.Contains(Pic) Then
                frm.Controls.Remove(Pic)
                Pic.Dispose()
            End If
        Next
        PictureBoxARM(pBox, num)
    End Sub
    Public Sub PictureBoxARM(ByRef pBox() As PictureBox, num As Integer, Optional MakeImg As Boolean = False)
        Dim i = 0
        ' The upper bound is num, so there are num+1 slots; num=5 gives six boxes tagged 0 to 5.
        ReDim pBox(num)
        ' The old elements are ignored. The lambda captures i and PBARMnew increments it ByRef, so
        ' each new box gets the next index.
        pBox = Array.ConvertAll(pBox, Function(pb) PBARMnew(i))
        If MakeImg Then
            ' No size is set before this, so each bitmap takes the box's size at creation.
            Array.ForEach(pBox, Sub(pb As PictureBox) pb.Image = New System.Drawing.Bitmap(pb.Width, pb.Height))
        End If
        ' Index 0 is always hidden, leaving elements 1 to num visible.
        pBox(0).Visible = False
    End Sub

    ''' <summary>
    ''' Text is trimmed only when it exceeds RistrictBytes and is also longer than 12 characters or
    ''' over 20 bytes. With the default of 16, ten double-byte characters (20 bytes) stay unchanged.
    ''' Eleven (22 bytes) are cut to eight characters (16 bytes), and then "..." is added.
    ''' </summary>
    Public Sub ReduceTextLength(ByRef CntrolARRAY() As System.Windows.Forms.Control, Optional RistrictBytes As Integer = 16)
        Dim TextBuff As String = ""
        Try
            Dim B_Len As Integer = 0
            Dim sjisEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
            For Each Ctrl In CntrolARRAY
                TextBuff = Ctrl.Text
                B_Len = sjisEnc.GetBytes(TextBuff).Length
                If B_Len > RistrictBytes Then
                    If TextBuff.Length > 12 OrElse B_Len > 20 Then
                        Do While sjisEnc.GetBytes(TextBuff).Length > RistrictBytes
                            ' Characters are removed one at a time until the encoded length fits,
                            ' so a double-byte character is never split.
                            TextBuff = TextBuff.Substring(0, TextBuff.Length - 1)
                        Loop
                        TextBuff += "..."
                        Ctrl.Text = TextBuff
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Public Function PBARMnew(ByRef i As Integer) As PictureBox
        Dim Pb As New PictureBox
        Pb.BorderStyle = BorderStyle.Fixed3D
        Pb.Name = "PictureBox" & i.ToString
        Pb.Tag = i
        i += 1
        Return Pb
    End Function
    Public Delegate Sub PicHND()

    Public Sub PreCheckBox(ByRef frm As Form, ByRef cBox() As CheckBox, num As Integer)
        For Each Pic As CheckBox In cBox
            If frm.Controls.Contains(Pic) Then
                frm.Controls.Remove(Pic)
                Pic.Dispose()
            End If
        Next
        CheckBoxARM(cBox, num)
    End Sub
    Public Sub CheckBoxARM(ByRef cBox() As CheckBox, num As Integer)
        Dim i = 0
        ' A fresh array of num+1 nulls is converted, which has the same effect as the ReDim in the
        ' other *ARM routines.
        cBox = Array.ConvertAll(New CheckBox(num) {}, Function(pb) CBARMnew(i))
        cBox(0).Visible = False
    End Sub
    Public Function CBARMnew(ByRef i As Integer) As CheckBox
        Dim Pb As New CheckBox
        Pb.Name = "CheckBox" & i.ToString
        Pb.AutoSize = True
        Pb.Margin = New Padding(0, 0, 0, 0)
        Pb.Tag = i
        Pb.MinimumSize = New Drawing.Size(5, 14)
        i += 1
        Return Pb
    End Function

    Public Sub PreRadioButton(ByRef frm As Form, ByRef rBtn() As RadioButton, num As Integer)
        For Each Pic As RadioButton In rBtn
            If frm.Controls.Contains(Pic) Then
                frm.Controls.Remove(Pic)
                Pic.Dispose()
            End If
        Next
        RadioButtonARM(rBtn, num)
    End Sub
    Public Sub RadioButtonARM(ByRef rBtn() As RadioButton, num As Integer)
        Dim i = 0
        ReDim rBtn(num)
        rBtn = Array.ConvertAll(rBtn, Function(pb) RBARMnew(i))
        rBtn(0).Visible = False
    End Sub
    Public Function RBARMnew(ByRef i As Integer) As RadioButton
        Dim Pb As New RadioButton
        Pb.Tag = i
        i += 1
        Return Pb
    End Function

    Public Sub PreTextBox(ByRef frm As Form, ByRef tBox() As REMOVEcrlfTextBox, num As Integer)
        For Each Pic As REMOVEcrlfTextBox In tBox
            If frm.Controls.Contains(Pic) Then
                frm.Controls.Remove(Pic)
                Pic.Dispose()
            End If
        Next
        TextBoxARM(tBox, num)
    End Sub
    Public Sub TextBoxARM(ByRef tBox() As REMOVEcrlfTextBox, num As Integer)
        Dim i = 0
        ReDim tBox(num)
        tBox = Array.ConvertAll(tBox, Function(tb) TBARMnew(i))
        tBox(0).Visible = False
    End Sub
    Public Function TBARMnew(ByRef i As Integer) As REMOVEcrlfTextBox
        Dim tb As New REMOVEcrlfTextBox
        tb.Tag = i
        i += 1
        Return tb
    End Function

    Public Sub PictY_Paint(ByRef Pict As PictureBox)
        ClsP(Pict)
        Dim i As Integer
        Dim ci, ct, cp, cy As Single
        Dim PG As Graphics = Graphics.FromImage(Pict.Image)
        ' Drawing happens only for 1 to 12 days; otherwise the image is just cleared.
        If gintDay <= 12 And gintDay > 0 Then
            ' ct is the full column width and ci is the font size, capped so the text fits the
            ' height. For example, width 300, height 60 and 5 days give ct=60 and ci=45, so column
            ' 2 starts at 60+(60-45)*0.5=67.5.
            ci = Pict.Width / gintDay
            ct = ci
            If ci > (Pict.Height / 1.333F) Then ci = Pict.Height / 1.333F
            Pict.Font = CFontSize(Pict.Font, ci)
            cy = 0
            If gintOBIFLG > 0 Then
                If gintHour * gintDay > 99 Then
                    Pict.Font = CFontSize(Pict.Font, ci * 0.6F)
                    cy = 0
                End If
            End If
            For i = 1 To gintDay
                cp = (ct * (i - 1)) + (ct - ci) * 0.5
                If gintOBIFLG <= 0 Then
                    ' A label starting with a weekday character draws only that character; any
                    ' other label draws up to three characters.
                    Select Case Microsoft.VisualBasic.Left(gstrDay(i), 1)
                        Case "月", "火", "水", "木", "金", "土", "日"
                            Call PSTRMaker(cp, cy, Pict.Font, Pict.ForeColor, PG, Left(gstrDay(i), 1))
                        Case Else
                            Call PSTRMaker(cp, cy, Pict.Font, Pict.ForeColor, PG, Left(gstrDay(i), 3))
                    End Select
                End If
            Next
        End If
        PG.Dispose()
    End Sub
    Public Sub PictJ_Paint(ByRef Pict As PictureBox)
        Dim i As Integer
        Dim ci, ct, cp As Single
        ' Only 1 to 16 rows are drawn, and the image is cleared only in that case.
        If gintHour > 0 And gintHour < 17 Then
            ClsP(Pict)
            Dim cy As Single
            Dim PG As Graphics = Graphics.FromImage(Pict.Image)
            ' The row height has a 2% margin. Font size is capped at half the width above 9 rows,
            ' or at 73% of the width otherwise.
            ci = Pict.ClientRectangle.Height / gintHour * 0.98F
            ct = ci
            If gintHour > 9 AndAlso ci > Pict.Width * 0.5F Then
                ci = Pict.Width * 0.5F
            ElseIf ci > Pict.Width * 0.73F Then
                ci = Pict.Width * 0.73F
            End If
            Pict.Font = CFontSize(Pict.Font, ci)
            For i = 1 To gintHour
                cy = ct * (i - 1) + (ct - ci) * 0.5F
                ' cp is not reset between rows before this test, so this branch depends on the cp
                ' value left by the previous row.
                If Len(gstrHour(i)) > 1 And cp > 10 Then
                    cp = 0
                    Call PSTRMaker(cp, cy, Pict.Font, Pict.ForeColor, PG, Microsoft.VisualBasic.Left(gstrHour(i), 1))
                    If gintOBIFLG <= 0 Then
                        Call PSTRMaker(cp, cy, Pict.Font, Pict.ForeColor, PG, Mid(gstrHour(i), 2, 1))
                    Else
                        ' When gintOBIFLG is positive, the row number is drawn instead of the
                        ' second label character.
                        Call PSTRMaker(cp, cy, Pict.Font, Pict.ForeColor, PG, i)
                    End If
                Else
                    cp = 0
                    If gintOBIFLG <= 0 AndAlso i > 9 Then
                        Call PSTRMaker(cp, cy, Pict.Font, Pict.ForeColor, PG, gstrHour(i).ToString)
                    Else
                        If gintOBIFLG <= 0 Then
                            If gintHour > 9 Then
                                ' With more than 9 rows, single-character labels are shifted right
                                ' by the font's point size.
                                cp = Pict.Font.SizeInPoints
                            End If
                            Call PSTRMaker(cp, cy, Pict.Font, Pict.ForeColor, PG, Microsoft.VisualBasic.Left(gstrHour(i), 1))
                        Else
                            Call PSTRMaker(cp, cy, Pict.Font, Pict.ForeColor, PG, i)
                        End If
                    End If
                End If
            Next
            PG.Dispose()
        End If
    End Sub
End Module

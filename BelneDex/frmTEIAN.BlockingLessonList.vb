Option Strict Off
Option Explicit On

Partial Public Class frmTEIAN
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' After the reason a slot cannot be used is written (sPicture2Mes), lists the lessons that hold
    ''' it, after the pattern of sMesMAKEabc. TENAOSI.TeOSI slot 1 is sTeianO moved to (selDD,
    ''' selHH); the later slots are the lessons found in the periods it would cover on selDD in the
    ''' timetables of its classes and teachers, and with withRoom (codes 21 and 25) also of its
    ''' rooms, each listed once. They are drawn in Picture2 from row 4 and TenatblV is rebuilt.
    ''' TeOSIMAX is 0 again on return.
    ''' </summary>
    Private Sub sMesMAKE(ByRef sTeianO As TENAOSI.tblTEIAN, ByVal withRoom As Boolean)
        Dim cells As New List(Of Define2.tblINDH2020)
        Dim ln As Integer = sTeianO.intLEN
        Dim i, e, p, DD, II, j, pX As Integer
        Dim wk As TENAOSI.tblTEIAN
        Dim sShori As Integer = Me.Height

        TENAOSI.TeOSIMAX = 1
        ReDim TENAOSI.TeOSI(TENAOSI.TeOSIMAX + 1)
        TENAOSI.TeOSI(1) = sTeianO.Clones
        TENAOSI.TeOSI(1).intDDD = selDD
        TENAOSI.TeOSI(1).intDHH = selHH

        If ln = 0 Then ln = fMesLen(sTeianO.intSJ, sTeianO.intNum, sTeianO.intJnum)
        If ln = 0 Then ln = 1
        For p = selHH To System.Math.Min(selHH + ln - 1, Define.gintHour)
            cells.Clear()
            If sTeianO.intSJ = 1 Then
                With Define.JUGYO(sTeianO.intNum).CRLT(0)
                    cells.Add(Define2.InClass2020(.intC).DDHH(selDD)(p))
                    If .intT > 0 Then cells.Add(Define2.InTeach2020(.intT).DDHH(selDD)(p))
                    If withRoom AndAlso .intR > 0 Then cells.Add(Define2.InRoom2020(.intR).DDHH(selDD)(p))
                End With
            ElseIf sTeianO.intSJ = 2 Then
                ' The rows of the selection marked "○" in the block's slots.
                For i = 1 To Define.Sentaku(sTeianO.intNum).intCRLTMAX
                    With Define.Sentaku(sTeianO.intNum).CRLT(i)
                        For II = sTeianO.intJnum To sTeianO.intJnum + ln - 1
                            If .jFlg IsNot Nothing AndAlso II >= 1 AndAlso .jFlg.Length >= II AndAlso .jFlg(II - 1) = "○"c Then
                                If .intC > 0 Then cells.Add(Define2.InClass2020(.intC).DDHH(selDD)(p))
                                If .intT > 0 Then cells.Add(Define2.InTeach2020(.intT).DDHH(selDD)(p))
                                If withRoom AndAlso .intR > 0 Then cells.Add(Define2.InRoom2020(.intR).DDHH(selDD)(p))
                                Exit For
                            End If
                        Next II
                    End With
                Next i
            End If
            For Each cell As Define2.tblINDH2020 In cells
                For e = 1 To cell.intNum(0)
                    wk = New TENAOSI.tblTEIAN
                    wk.intNum = cell.intNum(e)
                    wk.intSJ = 1 - CShort(cell.intHOPT(e) > 29)
                    wk.intJnum = cell.intJnum(e)
                    ' Slot 1 included, so the lesson itself and a lesson met twice are not added.
                    If Array.Exists(TENAOSI.TeOSI, Function(x) x.intSJ = wk.intSJ AndAlso x.intNum = wk.intNum AndAlso x.intJnum = wk.intJnum) Then Continue For
                    wk.intKnum = cell.intKnum(e)
                    wk.intLEN = fMesLen(wk.intSJ, wk.intNum, wk.intJnum)
                    wk.intSDD = selDD
                    wk.intSHH = fMesHnum(wk.intSJ, wk.intNum, wk.intJnum)
                    If wk.intSHH = 0 Then wk.intSHH = p
                    TENAOSI.TeOSIMAX = TENAOSI.TeOSIMAX + 1
                    ReDim Preserve TENAOSI.TeOSI(TENAOSI.TeOSIMAX + 1)
                    TENAOSI.TeOSI(TENAOSI.TeOSIMAX) = wk
                Next e
            Next
        Next p

        '一旦、今の表示をクリア
        Call Picture1_Paint(Picture1)

        Dim bL As Single = Picture2.Font.SizeInPoints * 1.2F / Define.GSngSysFntHRatio
        Dim bM As Single = Picture2.Font.SizeInPoints * 1.25F / Define.GSngSysFntHRatio
        Dim bmp As System.Drawing.Bitmap
        Dim gr As System.Drawing.Graphics
        TENAOSI.TenatblVCnt = 0
        If Picture2.Image Is Nothing Then
            bmp = New System.Drawing.Bitmap(Picture2.Width, Picture2.Height)
        Else
            bmp = CType(Picture2.Image.Clone, System.Drawing.Bitmap)
        End If
        gr = System.Drawing.Graphics.FromImage(bmp)
        Picture2.ForeColor = System.Drawing.ColorTranslator.FromOle(0)

        ' The header sits on row 3, under the reason on row 1; entries start on row 4.
        j = 3
        Call FenteRio.PSTRMaker(0, (j - 1) * bM, Picture2.Font, Picture2.ForeColor, gr, "この時間にある授業：")

        For DD = 2 To TENAOSI.TeOSIMAX
            wk = TENAOSI.TeOSI(DD)
            pX = 0
            For II = 1 To System.Math.Max(wk.intLEN, 1)
                If wk.intSJ = 1 Then
                    sMesRow(j, bM, bmp, gr, sShori)
                    If II = 1 Then Call FenteRio.PSTRMaker(0, (j - 1) * bM, Picture2.Font, Picture2.ForeColor, gr, String.Format("{0:000}", (DD - 1)) & ": " & MainAndSub.fSTRNW(Define.JUGYO(wk.intNum).strName, 5))
                    sMesSlot(wk, II, j, bL, bM, gr)
                    sMesCRLT(Define.JUGYO(wk.intNum).CRLT(0), j, bL, bM, gr)
                Else
                    ' Each row of the selection marked "○" for this slot gets its own line.
                    For i = 1 To Define.Sentaku(wk.intNum).intCRLTMAX
                        With Define.Sentaku(wk.intNum).CRLT(i)
                            e = wk.intKnum + II - 1
                            If .jFlg IsNot Nothing AndAlso e >= 1 AndAlso .jFlg.Length >= e AndAlso .jFlg(e - 1) = "○"c Then
                                sMesRow(j, bM, bmp, gr, sShori)
                                ' The number and name go on the entry's first row, "(選択)" on its second.
                                If pX = 1 Then Call FenteRio.PSTRMaker(bL * 3, (j - 1) * bM, Picture2.Font, Picture2.ForeColor, gr, "(選択)") : pX = 2
                                If pX = 0 Then Call FenteRio.PSTRMaker(0, (j - 1) * bM, Picture2.Font, Picture2.ForeColor, gr, String.Format("{0:000}", (DD - 1)) & ": " & MainAndSub.fSTRNW(Define.Sentaku(wk.intNum).strName, 5)) : pX = 1
                                sMesSlot(wk, II, j, bL, bM, gr)
                                sMesCRLT(Define.Sentaku(wk.intNum).CRLT(i), j, bL, bM, gr)
                            End If
                        End With
                    Next i
                End If
            Next II
        Next DD

        If Define.gintTEIANV = 1 Then
            Dim chldCHK As Object
            For Each chldCHK In mdi2020.Instance.MdiChildren
                If chldCHK.Name = "frmTeianV" Then
                    chldCHK.Close()
                    Call sCom7Enabled(0)
                    Exit For
                End If
            Next chldCHK
        End If

        TENAOSI.TeOSIMAX = 0
        Picture2.Image = bmp.Clone
        Picture2.Refresh()
        If Me.Height <> sShori Then
            Me.Height = sShori
        End If
    End Sub

    ''' <summary>
    ''' Moves to the next row; when it passes the bottom of Picture2, the picture and the target
    ''' form height grow as in sMesMAKEabc, keeping what is drawn.
    ''' </summary>
    Private Sub sMesRow(ByRef j As Integer, ByVal bM As Single, ByRef bmp As System.Drawing.Bitmap, ByRef gr As System.Drawing.Graphics, ByRef sShori As Integer)
        j = j + 1
        If j * bM > Picture2.ClientSize.Height Then
            sShori = Me.Height + bM * (j + 1) - Picture2.ClientSize.Height
            Picture2.Height = Me.Height - 208 / Define.GSngSysFntHRatio
            Picture2.Image = New System.Drawing.Bitmap(Picture2.Width, Picture2.Height)
            Call System.Drawing.Graphics.FromImage(Picture2.Image).DrawImage(bmp, 0, 0, bmp.Width, bmp.Height)
            bmp = CType(Picture2.Image.Clone, System.Drawing.Bitmap)
            gr = System.Drawing.Graphics.FromImage(bmp)
        End If
    End Sub

    ''' <summary>
    ''' Draws the 連 mark and the day and period of period II of the listed lesson wk on row j.
    ''' </summary>
    Private Sub sMesSlot(ByRef wk As TENAOSI.tblTEIAN, ByVal II As Integer, ByVal j As Integer, ByVal bL As Single, ByVal bM As Single, ByRef gr As System.Drawing.Graphics)
        Dim tmpY As Single = (j - 1) * bM
        If wk.intLEN > 1 Then Call FenteRio.PSTRMaker(bL * 8, tmpY, Picture2.Font, Picture2.ForeColor, gr, "連")
        If wk.intSDD > 0 AndAlso wk.intSHH > 0 AndAlso wk.intSHH + II - 1 <= Define.gintHour Then
            Call FenteRio.PSTRMaker(bL * 10, tmpY, Picture2.Font, Picture2.ForeColor, gr, MainAndSub.fSTRNW(Define.gstrDay(wk.intSDD), 2))
            Call FenteRio.PSTRMaker(bL * 12.5F, tmpY, Picture2.Font, Picture2.ForeColor, gr, MainAndSub.fSTRNW(Define.gstrHour(wk.intSHH + II - 1), 2))
        End If
    End Sub

    ''' <summary>
    ''' Draws teacher, lesson, class and room of one CRLT row on row j and records them in TenatblV
    ''' (4 teacher, 3 lesson, 1 class, 2 room); teacher and room only when set, as in sMesMAKEabc.
    ''' </summary>
    Private Sub sMesCRLT(ByVal crlt As Define2.tblCRLT, ByVal j As Integer, ByVal bL As Single, ByVal bM As Single, ByRef gr As System.Drawing.Graphics)
        Dim tmpY As Single = (j - 1) * bM
        Call TENAOSI.TenatblReDim(TENAOSI.TenatblVCnt + 5)
        Call FenteRio.PSTRMaker(bL * 21, tmpY, Picture2.Font, Picture2.ForeColor, gr, "　" & MainAndSub.fSTRNW(Define.Teach(crlt.intT).strName, 4))
        If crlt.intT > 0 Then sMesTblV(4, crlt.intT)
        Call FenteRio.PSTRMaker(bL * 26, tmpY, Picture2.Font, Picture2.ForeColor, gr, "　" & MainAndSub.fSTRNW(Define.Lesson(crlt.intL).strName, 4))
        sMesTblV(3, crlt.intL)
        Call FenteRio.PSTRMaker(bL * 32, tmpY, Picture2.Font, Picture2.ForeColor, gr, "　" & MainAndSub.fSTRNW(Define.Class_Renamed(crlt.intC).strName, 4))
        sMesTblV(1, crlt.intC)
        Call FenteRio.PSTRMaker(bL * 36, tmpY, Picture2.Font, Picture2.ForeColor, gr, "　" & MainAndSub.fSTRNW(Define.Room(crlt.intR).strName, 4))
        If crlt.intR > 0 Then sMesTblV(2, crlt.intR)
    End Sub

    Private Sub sMesTblV(ByVal kind As Integer, ByVal num As Integer)
        TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = kind
        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = num
    End Sub

    ''' <summary>The number of slots of the lesson (sj 1 JUGYO, 2 Sentaku) that share intJnum jn.</summary>
    Private Function fMesLen(ByVal sj As Integer, ByVal num As Integer, ByVal jn As Integer) As Integer
        Dim n As Integer = 0
        If sj = 1 Then
            For k As Integer = 1 To Define.JUGYO(num).numMAX
                If Define.JUGYO(num).intJnum(k) = jn Then n += 1
            Next
        Else
            For k As Integer = 1 To Define.Sentaku(num).numMAX
                If Define.Sentaku(num).intJnum(k) = jn Then n += 1
            Next
        End If
        Return n
    End Function

    ''' <summary>The period of the first slot of the lesson that has intJnum jn (its start), or 0.</summary>
    Private Function fMesHnum(ByVal sj As Integer, ByVal num As Integer, ByVal jn As Integer) As Integer
        If sj = 1 Then
            For k As Integer = 1 To Define.JUGYO(num).numMAX
                If Define.JUGYO(num).intJnum(k) = jn Then Return Define.JUGYO(num).intHnum(k)
            Next
        Else
            For k As Integer = 1 To Define.Sentaku(num).numMAX
                If Define.Sentaku(num).intJnum(k) = jn Then Return Define.Sentaku(num).intHnum(k)
            Next
        End If
        Return 0
    End Function
End Class

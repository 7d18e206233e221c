''' <summary>
''' Moves colors and a Jun value between the main window's color dialog, drawn text and a packed
''' digit layout. comColorSetl passes an OLE color integer through the shared color dialog and
''' returns the choice. picPrnSentakuT and picPrnSentakuC walk the CRLT entries of one Sentaku
''' record and output at most two linked names separated by commas, then "他" if a third match
''' exists. picPrnSentakuT draws through FenteRio.PSTRMaker on a Graphics and moves x by itself;
''' picPrnSentakuC calls the target's own Print. The CONV routines pack and unpack a color and a Jun
''' value from row 0, columns 9 to 16 of an integer table, two decimal digits per cell;
''' olColorJunCONV reverses ilColorJunCONV and ilColorJunCONV2.
''' </summary>
Module colorSet
    ''' <summary>
    ''' loutColor is both input and output: it preloads the dialog, and only a confirmed choice
    ''' overwrites it, converted back to the OLE integer layout (0x00BBGGRR) that ColorTranslator
    ''' uses.
    ''' </summary>
    Public Sub comColorSetl(ByRef loutColor As Integer) '子Form-->メニュー


        '-------------------------- 色彩パレットワークシートへの出力
        mdi2020.Instance.CmnDialogColor.Color = System.Drawing.ColorTranslator.FromOle(loutColor)
        If mdi2020.Instance.CmnDialogColor.ShowDialog(mdi2020.Instance) = DialogResult.Cancel Then Exit Sub '共通ダイアログ表示
        loutColor = System.Drawing.ColorTranslator.ToOle(mdi2020.Instance.CmnDialogColor.Color)
        '-------------------------- 色彩設定 Dec.15,'18
    End Sub

    ''' <summary>
    ''' CRLflg chooses which CRLT field must equal iCRLNo: 1 intC, 2 intR, 3 intL, 4 intT; any other
    ''' value draws nothing. The entry's jFlg must also hold "○" at character position Jn. Cases 1
    ''' to 3 show names from Teach(intT), and case 4 shows names from Class_Renamed(intC). locX is
    ''' ByVal, so the x advances stay inside this call and the caller's position does not move.
    ''' </summary>
    Public Sub picPrnSentakuT(ByRef picP As Object, ByRef SS As Integer, ByRef Jn As Integer, ByRef CRLflg As Integer, ByRef iCRLNo As Integer, ByRef KN As Integer, ByVal locX As Single, ByVal locY As Single, ByVal kmGRP As Graphics) '小クラス探し
        Dim n As Object
        Dim i As Integer
        Dim So, j As Integer
        Select Case CRLflg
            Case 1
                j = 0
                So = Sentaku(SS).intCRLTMAX
                ' Entries are read from 1 to intCRLTMAX, so index 0 is never checked, and an
                ' intCRLTMAX of 0 draws nothing.
                For i = 1 To So
                    If Sentaku(SS).CRLT(i).intC = iCRLNo And Mid(Sentaku(SS).CRLT(i).jFlg, Jn, 1) = "○" Then
                        ' Name fallback: strName2 if it is not blank after Trim and is not the
                        ' placeholder "新規", otherwise strName1 under the same test, otherwise
                        ' strName as it is, even if blank.
                        If Trim(Teach(Sentaku(SS).CRLT(i).intT).strName2) <> "" And Trim(Teach(Sentaku(SS).CRLT(i).intT).strName2) <> "新規" Then
                            n = Trim(Teach(Sentaku(SS).CRLT(i).intT).strName2)
                        ElseIf Trim(Teach(Sentaku(SS).CRLT(i).intT).strName1) <> "" And Trim(Teach(Sentaku(SS).CRLT(i).intT).strName1) <> "新規" Then
                            n = Trim(Teach(Sentaku(SS).CRLT(i).intT).strName1)
                        Else
                            n = Trim(Teach(Sentaku(SS).CRLT(i).intT).strName)
                        End If

                        picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        ' Every name after the first gets a black comma drawn before it, so the
                        ' commas stay black whatever color the names use.
                        If j > 0 Then
                            Dim delSIZE As SizeF
                            FenteRio.PSTRMaker(locX, locY, picP.Font, picP.ForeColor, kmGRP, delSIZE, ",") '新規 Dec.27,'21
                            ' Case 1 alone packs the text tighter: it moves x by half the comma's
                            ' width here and by width/1.2 after a name (a 60-wide name moves x by
                            ' 50). Cases 2 to 4 move by the full measured widths.
                            locX = locX + (delSIZE.Width / 2)
                        End If

                        ' Names stay black while gintTColorFlg is 0; any other value draws each
                        ' name in its Teach record's lngColor, an OLE color integer.
                        If gintTColorFlg = 0 Then
                            picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        Else
                            picP.ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(Sentaku(SS).CRLT(i).intT).lngColor)
                        End If
                        ' j counts the names already drawn, so a third match draws "他" in black
                        ' instead of a name and ends the loop. Four matches A, B, C, D give
                        ' "A,B,他"; exactly two matches give "A,B" with no "他".
                        If j = 2 Then
                            picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                            FenteRio.PSTRMaker(locX, locY, picP.Font, picP.ForeColor, kmGRP, "他")
                            Exit For
                        End If

                        Dim delSIZE2 As SizeF
                        FenteRio.PSTRMaker(locX, locY, picP.Font, picP.ForeColor, kmGRP, delSIZE2, n) '新規 Dec.27,'21
                        locX = locX + (delSIZE2.Width / 1.2)

                        j = j + 1
                        ' ForeColor goes back to black so the next comma and any later drawing on
                        ' picP start black.
                        picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If
                Next i
            ' Same as case 1, except entries match on intR and x moves by the full measured
            ' widths.
            Case 2
                j = 0
                So = Sentaku(SS).intCRLTMAX
                For i = 1 To So
                    If Sentaku(SS).CRLT(i).intR = iCRLNo And Mid(Sentaku(SS).CRLT(i).jFlg, Jn, 1) = "○" Then
                        If Trim(Teach(Sentaku(SS).CRLT(i).intT).strName2) <> "" And Trim(Teach(Sentaku(SS).CRLT(i).intT).strName2) <> "新規" Then
                            n = Trim(Teach(Sentaku(SS).CRLT(i).intT).strName2)
                        ElseIf Trim(Teach(Sentaku(SS).CRLT(i).intT).strName1) <> "" And Trim(Teach(Sentaku(SS).CRLT(i).intT).strName1) <> "新規" Then
                            n = Trim(Teach(Sentaku(SS).CRLT(i).intT).strName1)
                        Else
                            n = Trim(Teach(Sentaku(SS).CRLT(i).intT).strName)
                        End If
                        picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        If j > 0 Then
                            Dim delSIZE As SizeF
                            FenteRio.PSTRMaker(locX, locY, picP.Font, picP.ForeColor, kmGRP, delSIZE, ",") '新規 Dec.27,'21
                            locX = locX + delSIZE.Width
                        End If

                        If gintTColorFlg = 0 Then
                            picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        Else
                            picP.ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(Sentaku(SS).CRLT(i).intT).lngColor)
                        End If
                        If j = 2 Then
                            picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                            FenteRio.PSTRMaker(locX, locY, picP.Font, picP.ForeColor, kmGRP, "他")
                            Exit For
                        End If

                        Dim delSIZE2 As SizeF
                        FenteRio.PSTRMaker(locX, locY, picP.Font, picP.ForeColor, kmGRP, delSIZE2, n) '新規 Dec.27,'21
                        locX = locX + delSIZE2.Width

                        j = j + 1
                        picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If
                Next i
            ' Same as case 2, except entries match on intL.
            Case 3
                j = 0
                So = Sentaku(SS).intCRLTMAX
                For i = 1 To So
                    If Sentaku(SS).CRLT(i).intL = iCRLNo And Mid(Sentaku(SS).CRLT(i).jFlg, Jn, 1) = "○" Then
                        If Trim(Teach(Sentaku(SS).CRLT(i).intT).strName2) <> "" And Trim(Teach(Sentaku(SS).CRLT(i).intT).strName2) <> "新規" Then
                            n = Trim(Teach(Sentaku(SS).CRLT(i).intT).strName2)
                        ElseIf Trim(Teach(Sentaku(SS).CRLT(i).intT).strName1) <> "" And Trim(Teach(Sentaku(SS).CRLT(i).intT).strName1) <> "新規" Then
                            n = Trim(Teach(Sentaku(SS).CRLT(i).intT).strName1)
                        Else
                            n = Trim(Teach(Sentaku(SS).CRLT(i).intT).strName)
                        End If
                        picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        If j > 0 Then
                            Dim delSIZE As SizeF
                            FenteRio.PSTRMaker(locX, locY, picP.Font, picP.ForeColor, kmGRP, delSIZE, ",") '新規 Dec.27,'21
                            locX = locX + delSIZE.Width
                        End If

                        If gintTColorFlg = 0 Then
                            picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        Else
                            picP.ForeColor = System.Drawing.ColorTranslator.FromOle(Teach(Sentaku(SS).CRLT(i).intT).lngColor)
                        End If
                        If j = 2 Then
                            picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                            FenteRio.PSTRMaker(locX, locY, picP.Font, picP.ForeColor, kmGRP, "他")
                            Exit For
                        End If

                        Dim delSIZE2 As SizeF
                        FenteRio.PSTRMaker(locX, locY, picP.Font, picP.ForeColor, kmGRP, delSIZE2, n) '新規 Dec.27,'21
                        locX = locX + delSIZE2.Width

                        j = j + 1
                        picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If
                Next i
            ' The roles are reversed here: entries match on intT, the names come from
            ' Class_Renamed(intC), and the color switch is gintCColorFlg instead of gintTColorFlg.
            Case 4
                j = 0
                So = Sentaku(SS).intCRLTMAX
                For i = 1 To So
                    If Sentaku(SS).CRLT(i).intT = iCRLNo And Mid(Sentaku(SS).CRLT(i).jFlg, Jn, 1) = "○" Then
                        If Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName2) <> "" And Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName2) <> "新規" Then
                            n = Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName2)
                        ElseIf Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName1) <> "" And Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName1) <> "新規" Then
                            n = Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName1)
                        Else
                            n = Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName)
                        End If
                        picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        If j > 0 Then
                            Dim delSIZE As SizeF
                            FenteRio.PSTRMaker(locX, locY, picP.Font, picP.ForeColor, kmGRP, delSIZE, ",") '新規 Dec.27,'21
                            locX = locX + delSIZE.Width
                        End If

                        If gintCColorFlg = 0 Then
                            picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                        Else
                            picP.ForeColor = System.Drawing.ColorTranslator.FromOle(Class_Renamed(Sentaku(SS).CRLT(i).intC).lngColor)
                        End If
                        If j = 2 Then
                            picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                            FenteRio.PSTRMaker(locX, locY, picP.Font, picP.ForeColor, kmGRP, "他")
                            Exit For
                        End If

                        Dim delSIZE2 As SizeF
                        FenteRio.PSTRMaker(locX, locY, picP.Font, picP.ForeColor, kmGRP, delSIZE2, n) '新規 Dec.27,'21
                        locX = locX + delSIZE2.Width

                        j = j + 1
                        picP.ForeColor = System.Drawing.ColorTranslator.FromOle(0)
                    End If
                Next i
        End Select
    End Sub
    ''' <summary>
    ''' Works like picPrnSentakuT with the same name fallback, comma rule and two-name cap. The
    ''' differences: the jFlg character is taken at position KN, names always come from
    ''' Class_Renamed(intC), and text goes out through picP.Print, which handles placement. Only
    ''' CRLflg 2 (intR), 3 (intL) and 4 (intT) print anything.
    ''' </summary>
    Public Sub picPrnSentakuC(ByRef picP As Object, ByRef SS As Integer, ByRef Jn As Integer, ByRef CRLflg As Integer, ByRef iCRLNo As Integer, ByRef KN As Integer) '小クラス探し
        Dim n As Object
        Dim i As Integer
        Dim So, j As Integer
        Select Case CRLflg
            Case 2
                j = 0
                So = Sentaku(SS).intCRLTMAX
                For i = 1 To So
                    If Sentaku(SS).CRLT(i).intR = iCRLNo And Mid(Sentaku(SS).CRLT(i).jFlg, KN, 1) = "○" Then
                        If Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName2) <> "" And Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName2) <> "新規" Then
                            n = Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName2)
                        ElseIf Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName1) <> "" And Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName1) <> "新規" Then
                            n = Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName1)
                        Else
                            n = Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName)
                        End If

                        ' picP is typed Object, so the call is late-bound, and plain integers (0
                        ' and lngColor) go straight to ForeColor with no ColorTranslator
                        ' conversion as in picPrnSentakuT.
                        picP.ForeColor = 0
                        If j > 0 Then
                            picP.Print(",")
                            '出力
                        End If
                        '出力
                        If gintCColorFlg = 0 Then
                            picP.ForeColor = 0
                        Else
                            picP.ForeColor = Class_Renamed(Sentaku(SS).CRLT(i).intC).lngColor
                        End If
                        ' The third match prints "他" after the comma already printed for it, then
                        ' stops, so at most two names appear.
                        If j = 2 Then
                            picP.ForeColor = 0
                            picP.Print("他")
                            '出力
                            Exit For
                        End If
                        picP.Print(n)
                        j = j + 1
                        picP.ForeColor = 0
                    End If
                Next i
            Case 3
                j = 0
                So = Sentaku(SS).intCRLTMAX
                For i = 1 To So
                    If Sentaku(SS).CRLT(i).intL = iCRLNo And Mid(Sentaku(SS).CRLT(i).jFlg, KN, 1) = "○" Then
                        If Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName2) <> "" And Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName2) <> "新規" Then
                            n = Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName2)
                        ElseIf Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName1) <> "" And Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName1) <> "新規" Then
                            n = Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName1)
                        Else
                            n = Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName)
                        End If

                        picP.ForeColor = 0
                        If j > 0 Then
                            picP.Print(",")
                            '出力
                        End If
                        '出力
                        If gintCColorFlg = 0 Then
                            picP.ForeColor = 0
                        Else
                            picP.ForeColor = Class_Renamed(Sentaku(SS).CRLT(i).intC).lngColor
                        End If
                        If j = 2 Then
                            picP.ForeColor = 0
                            picP.Print("他")
                            '出力
                            Exit For
                        End If
                        picP.Print(n)
                        j = j + 1
                        picP.ForeColor = 0
                    End If
                Next i
            ' Even when matching on intT, this routine prints class names, unlike case 4 of
            ' picPrnSentakuT, which matches the same way and also prints class names.
            Case 4
                j = 0
                So = Sentaku(SS).intCRLTMAX
                For i = 1 To So
                    If Sentaku(SS).CRLT(i).intT = iCRLNo And Mid(Sentaku(SS).CRLT(i).jFlg, KN, 1) = "○" Then
                        If Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName2) <> "" And Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName2) <> "新規" Then
                            n = Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName2)
                        ElseIf Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName1) <> "" And Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName1) <> "新規" Then
                            n = Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName1)
                        Else
                            n = Trim(Class_Renamed(Sentaku(SS).CRLT(i).intC).strName)
                        End If

                        picP.ForeColor = 0
                        If j > 0 Then
                            picP.Print(",")
                            '出力
                        End If
                        '出力
                        If gintCColorFlg = 0 Then
                            picP.ForeColor = 0
                        Else
                            picP.ForeColor = Class_Renamed(Sentaku(SS).CRLT(i).intC).lngColor
                        End If
                        If j = 2 Then
                            picP.ForeColor = 0
                            picP.Print("他")
                            '出力
                            Exit For
                        End If
                        picP.Print(n)
                        j = j + 1
                        picP.ForeColor = 0
                    End If
                Next i
        End Select
    End Sub
    ''' <summary>
    ''' Builds each color byte from two cells as high*100 + low: 6553600 = 100*65536 and 25600 =
    ''' 100*256. Cells 11/12 form bits 16–23, 13/14 bits 8–15 and 15/16 bits 0–7. Example: 0,64 |
    ''' 1,28 | 2,55 gives 64*65536 + 128*256 + 255 = 4227327. Cell values above 99, or pairs above
    ''' 255, spill into the next byte.
    ''' </summary>
    Public Sub ilColorJunCONV(ByRef INiOpt As tbl1416, ByRef Outcolor As Integer, ByRef OutJun As Integer)
        Outcolor = 0
        Outcolor = INiOpt.iNM(0, 11) * 6553600
        Outcolor = Outcolor + INiOpt.iNM(0, 12) * 65536
        Outcolor = Outcolor + INiOpt.iNM(0, 13) * 25600
        Outcolor = Outcolor + INiOpt.iNM(0, 14) * 256
        Outcolor = Outcolor + INiOpt.iNM(0, 15) * 100
        Outcolor = Outcolor + INiOpt.iNM(0, 16)
        ' OutJun is cell 9 as the hundreds part and cell 10 as the units, e.g. 23 and 45 give
        ' 2345.
        OutJun = INiOpt.iNM(0, 9) * 100
        OutJun = OutJun + INiOpt.iNM(0, 10)
    End Sub
    ''' <summary>
    ''' Same packing as ilColorJunCONV, but it reads a bare two-dimensional Integer array instead of
    ''' the iNM member of a tbl1416.
    ''' </summary>
    Public Sub ilColorJunCONV2(ByRef INiOpt(,) As Integer, ByRef Outcolor As Integer, ByRef OutJun As Integer)
        Outcolor = 0
        Outcolor = INiOpt(0, 11) * 6553600
        Outcolor = Outcolor + INiOpt(0, 12) * 65536
        Outcolor = Outcolor + INiOpt(0, 13) * 25600
        Outcolor = Outcolor + INiOpt(0, 14) * 256
        Outcolor = Outcolor + INiOpt(0, 15) * 100
        Outcolor = Outcolor + INiOpt(0, 16)
        OutJun = INiOpt(0, 9) * 100
        OutJun = OutJun + INiOpt(0, 10)
    End Sub
    ''' <summary>
    ''' Reverse of ilColorJunCONV: each byte of Incolor is split into byte\100 and byte Mod 100.
    ''' Example: 4227327 has bytes 64, 128, 255 from high to low, which gives cells 11..16 = 0, 64,
    ''' 1, 28, 2, 55, and packing those again returns 4227327.
    ''' </summary>
    Public Sub olColorJunCONV(ByRef OUTiOpt As tbl1416, ByRef Incolor As Integer, ByRef InJun As Integer)
        Dim a, R, G, B As Integer
        ' a holds bits 0–7, R holds bits 8–15 and G holds bits 16–23; the top byte of Incolor is
        ' dropped by the Mod 256 on G. Int floors the division results, so the byte split is exact
        ' for non-negative colors.
        a = (Incolor Mod 256)
        OUTiOpt.iNM(0, 16) = CInt(a Mod 100)
        OUTiOpt.iNM(0, 15) = CInt(Int(a / 100))
        R = CInt((Int(Incolor / 256) Mod 256))
        OUTiOpt.iNM(0, 14) = CInt(R Mod 100)
        OUTiOpt.iNM(0, 13) = CInt(Int(R / 100))
        G = CInt((Int(Incolor / 65536) Mod 256))
        OUTiOpt.iNM(0, 12) = CInt(G Mod 100)
        OUTiOpt.iNM(0, 11) = CInt(Int(G / 100))
        ' Only the last four digits of InJun survive: 12345 becomes 2345, stored as 23 and 45. A
        ' round trip through ilColorJunCONV therefore gives back the same value only for 0 to
        ' 9999.
        B = CInt(InJun Mod 10000)
        OUTiOpt.iNM(0, 10) = CInt(B Mod 100)
        OUTiOpt.iNM(0, 9) = CInt(Int(B / 100))
    End Sub
    ''' <summary>
    ''' Overload for a bare Integer(,) array, matching ilColorJunCONV2, with the same cell layout
    ''' and the same four-digit limit on InJun.
    ''' </summary>
    Public Sub olColorJunCONV(ByRef OUTiOpt(,) As Integer, ByRef Incolor As Integer, ByRef InJun As Integer)
        Dim a, R, G, B As Integer
        a = (Incolor Mod 256)
        OUTiOpt(0, 16) = CInt(a Mod 100)
        OUTiOpt(0, 15) = CInt(Int(a / 100))
        R = CInt((Int(Incolor / 256) Mod 256))
        OUTiOpt(0, 14) = CInt(R Mod 100)
        OUTiOpt(0, 13) = CInt(Int(R / 100))
        G = CInt((Int(Incolor / 65536) Mod 256))
        OUTiOpt(0, 12) = CInt(G Mod 100)
        OUTiOpt(0, 11) = CInt(Int(G / 100))
        B = CInt(InJun Mod 10000)
        OUTiOpt(0, 10) = CInt(B Mod 100)
        OUTiOpt(0, 9) = CInt(Int(B / 100))
    End Sub

End Module

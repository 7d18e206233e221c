' Handles clicks on, and drawing of, a day-by-hour grid in Picture1, where TenaARI.iNM(day, hour)
' holds a status code for each cell. Picture1_Paint sizes the cells from the client area into
' pXX/pYY (full cell) and pX/pY (drawn block). It colours each cell by its code, marks masked
' cells with red diagonals and outlines the selected cell. Picture1_MouseUp maps the click
' position back to a cell using the same pXX/pYY, so a paint must have run before a click is
' handled. It then sets the shared selection fields selDD, selHH, selANN, selAnnE, selMO, selNO
' and selMAX from the cell's code, and either builds candidate data and refreshes Picture1,
' Picture2 and the optional frmTeianV view, or writes a message to Picture2.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmTEIAN
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts once per press: it needs DwnFlg to be nonzero and clears it at once. Clicks outside the
    ''' drawn grid are ignored, and busy stays True while the handler works.
    ''' </summary>
    Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
        ' MouseButtons values divided by &H100000 give the VB6-style button numbers: Left 1, Right
        ' 2, Middle 4.
        Dim Button As Integer = eventArgs.Button \ &H100000
        ' Evaluates to 1 while Shift is held, otherwise 0.
        Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim x As Single = eventArgs.X
        Dim y As Single = eventArgs.Y
        If DwnFlg = 0 Or x < 0 Or y < 0 Then Exit Sub

        DwnFlg = 0
        ' Checks the right and bottom edges of the grid: with pXX = 100 and gintDay = 5, any x of
        ' 500 or more lies past the last day column.
        If x >= pXX * gintDay Or y >= pYY * gintHour Then Exit Sub
        busy = True

        ' A runtime error below moves on to the next statement, so BringToFront and busy = False
        ' are still reached.
        On Error Resume Next

        Dim iDD, iHH As Integer
        ' When the side view option is on, an open frmTeianV child is closed first and
        ' sCom7Enabled(False) is called. The matching True call comes only in the branches that
        ' rebuild the view.
        If gintTEIANV = 1 Then
            For Each frm As Object In mdi2020.Instance.MdiChildren
                If frm.Name = "frmTeianV" Then
                    frm.Close()
                    sCom7Enabled(False)
                    Exit For
                End If
            Next
        End If


        ' CallFromP2 is True only around the change to the form's minimum height.
        CallFromP2 = True
        Me.Height = Me.MinimumSize.Height
        CallFromP2 = False

        ' Cell indices are 1-based: with pXX = 100, x = 250 gives Int(2.5) + 1 = 3, the third day
        ' column. iHH comes from y and pYY the same way.
        iDD = Int(x / pXX) + 1
        iHH = Int(y / pYY) + 1
        ' Any nonzero code selects the clicked cell with selMO = 1 before the Select, so
        ' message-only cases such as 10 or 30 still have Picture1_Paint outline the clicked cell.
        If TenaARI.iNM(iDD, iHH) <> 0 Then
            selDD = iDD
            selHH = iHH
            selANN = 0
            selAnnE = 0
            selMO = 1
        End If


        Select Case TenaARI.iNM(iDD, iHH)
            ' A free cell: find its block of candidates in TeNA. selANN is the first level-1 entry
            ' whose intDDD/intDHH match the cell, and selAnnE is the entry just before the next
            ' level-1 entry.
            Case 0
                selDD = iDD
                selHH = iHH
                selANN = 0
                selAnnE = 0
                ' TeSU is rebuilt for this cell: column 0 holds the alternative number and column
                ' 1 the level that alternative reaches.
                ReDim TeSU(TeNAMAX, 1)
                Dim i As Integer
                For i = 1 To TeNAMAX
                    If TeNA(i).intLeveL = 1 Then
                        If selANN = 0 Then
                            If TeNA(i).intDDD = selDD And TeNA(i).intDHH = selHH Then
                                selANN = i
                            End If
                        Else
                            selAnnE = i - 1
                            Exit For
                        End If
                    End If
                Next i

                ' Without a later level-1 entry the block runs to TeNAMAX.
                If selAnnE = 0 Then selAnnE = TeNAMAX
                Dim lastLeveL, bufLeveL, bufLeveL2 As Integer
                Dim oKeinNO As Integer
                oKeinNO = 0
                lastLeveL = 0
                ' Counts alternatives inside the block: each time an entry's level does not rise
                ' above the previous one, a new branch starts. Levels 1,2,3,2,3 contain one such
                ' drop, so selMAX = 1, meaning alternatives 0 and 1.
                For i = selANN To selAnnE
                    ' To count max number
                    If TeNA(i).intLeveL > lastLeveL Then
                        lastLeveL = TeNA(i).intLeveL
                    Else
                        oKeinNO = oKeinNO + 1
                        TeSU(oKeinNO, 0) = oKeinNO
                        lastLeveL = TeNA(i).intLeveL
                    End If
                Next i
                selMAX = oKeinNO

                ' For each alternative jjj, walks the block again and stops at the drop that ends
                ' branch jjj, so TeSU(jjj, 1) gets that branch's deepest level. The last branch
                ' runs to the block's end, so for 1,2,3,2,3 both TeSU(0,1) and TeSU(1,1) become 3.
                For jjj As Integer = 0 To selMAX
                    ' To count max number
                    lastLeveL = 0
                    bufLeveL = 0
                    bufLeveL2 = 0
                    oKeinNO = 0
                    For i = selANN To selAnnE
                        ' To count max number
                        If TeNA(i).intLeveL > lastLeveL Then
                            lastLeveL = TeNA(i).intLeveL
                        Else
                            If oKeinNO = jjj Then
                                bufLeveL = lastLeveL
                                Exit For
                            End If
                            oKeinNO = oKeinNO + 1
                            lastLeveL = TeNA(i).intLeveL
                        End If
                    Next i
                    If bufLeveL = 0 Then bufLeveL = 1
                    TeSU(jjj, 1) = lastLeveL
                Next
                ' Command3 and Command4 are enabled only when there is more than one alternative.
                If selMAX > 0 Then
                    Command3.Enabled = True
                    Command4.Enabled = True
                Else
                    Command3.Enabled = False
                    Command4.Enabled = False
                End If

                ' Starts at the first alternative; sSrtTeNA is called before both pictures
                ' repaint.
                selMO = 0
                selNO = 0
                Call sSrtTeNA()
                Call Picture1_Paint(Picture1)
                Call Picture2_Paint(Picture2)
                ' selMO is 0 here, so the side view opens when selAnnE > 0. That holds whenever
                ' TeNAMAX is positive, because of the fallback above.
                If gintTEIANV = 1 And (selAnnE > 0 Or selMO = 1) Then
                    Call sTenatblV()
                    If Not frmTeianV.Instance.Visible Then frmTeianV.Instance.Show()
                    frmTeianV.Instance.frmTeianV_Paint(frmTeianV.Instance)
                    sCom7Enabled(True)
                End If

            ' Codes 10 and 11 only repaint and report a forbidden time for the teacher or the
            ' subject.
            Case 10
                Call Picture1_Paint(Picture1)
                MESSTR = "先生の禁制時間です"
                Call sPicture2Mes(MESSTR)
            Case 11
                Call Picture1_Paint(Picture1)
                MESSTR = "科目の禁制時間です"
                Call sPicture2Mes(MESSTR)
            ' Codes 20, 22 and 24 follow one pattern. In TeachTeNaMode 2 or 5, sOsiMAKE builds a
            ' single candidate (selMAX = 1) for the cell from TEACHTeNA, and the views are
            ' refreshed. In any other mode the message says another class blocks the swap, and
            ' sMesMAKE is called with False and without a repaint here.
            Case 20
                If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then
                    selDD = iDD
                    selHH = iHH
                    selANN = 0
                    selAnnE = 0
                    selMO = 1

                    Call sOsiMAKE(TEACHTeNA, selDD, selHH, selANN)
                    ' The Others events makes all by TeldTenaD
                    selNO = 0
                    selMAX = 1
                    Call Picture1_Paint(Picture1)
                    Call Picture2_Paint(Picture2)
                    If gintTEIANV = 1 And (selAnnE > 0 Or selMO = 1) Then
                        Call sTenatblV()
                        If Not frmTeianV.Instance.Visible Then frmTeianV.Instance.Show()
                        frmTeianV.Instance.frmTeianV_Paint(frmTeianV.Instance)
                        sCom7Enabled(True)
                    End If
                Else
                    MESSTR = "他の授業があり、この授業を振替できません"
                    Call sPicture2Mes(MESSTR)
                    selDD = iDD
                    selHH = iHH
                    selANN = 0
                    selAnnE = 0
                    selMO = 1

                    Call sMesMAKE(TEACHTeNA, False)
                    ' The Others events makes all by TeldTenaD
                End If

            ' Code 21 (no free classroom) calls sMesMAKE with True, as code 25 (a confirmed class)
            ' does. Neither one repaints here.
            Case 21
                MESSTR = "使用する教室に空きがありません"
                Call sPicture2Mes(MESSTR)
                selDD = iDD
                selHH = iHH
                selANN = 0
                selAnnE = 0
                selMO = 1

                Call sMesMAKE(TEACHTeNA, True)
                ' The Others events makes all by TeldTenaD

            Case 22
                If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then
                    selDD = iDD
                    selHH = iHH
                    selANN = 0
                    selAnnE = 0
                    selMO = 1

                    Call sOsiMAKE(TEACHTeNA, selDD, selHH, selANN)
                    selNO = 0
                    selMAX = 1
                    Call Picture1_Paint(Picture1)
                    Call Picture2_Paint(Picture2)
                    If gintTEIANV = 1 And (selAnnE > 0 Or selMO = 1) Then
                        Call sTenatblV()
                        If Not frmTeianV.Instance.Visible Then frmTeianV.Instance.Show()
                        frmTeianV.Instance.frmTeianV_Paint(frmTeianV.Instance)
                        sCom7Enabled(True)
                    End If
                Else
                    MESSTR = "他の授業があり、この授業を振替できません"
                    Call sPicture2Mes(MESSTR)
                    selDD = iDD
                    selHH = iHH
                    selANN = 0
                    selAnnE = 0
                    selMO = 1

                    Call sMesMAKE(TEACHTeNA, False)
                End If

            Case 24
                If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then

                    selDD = iDD
                    selHH = iHH
                    selANN = 0
                    selAnnE = 0
                    selMO = 1

                    Call sOsiMAKE(TEACHTeNA, selDD, selHH, selANN)
                    selNO = 0
                    selMAX = 1
                    Call Picture1_Paint(Picture1)
                    Call Picture2_Paint(Picture2)
                    If gintTEIANV = 1 And (selAnnE > 0 Or selMO = 1) Then
                        Call sTenatblV()
                        If Not frmTeianV.Instance.Visible Then frmTeianV.Instance.Show()
                        frmTeianV.Instance.frmTeianV_Paint(frmTeianV.Instance)
                        sCom7Enabled(True)
                    End If
                Else
                    MESSTR = "他の授業があり、この授業を振替できません"
                    Call sPicture2Mes(MESSTR)
                    selDD = iDD
                    selHH = iHH
                    selANN = 0
                    selAnnE = 0
                    selMO = 1

                    Call sMesMAKE(TEACHTeNA, False)
                End If
            ' Code 27 follows the 20/22/24 pattern but also needs gintOSIDASI = 0; otherwise it
            ' reports an elective class.
            Case 27
                If (TeachTeNaMode = 2 Or TeachTeNaMode = 5) And gintOSIDASI = 0 Then

                    selDD = iDD
                    selHH = iHH
                    selANN = 0
                    selAnnE = 0
                    selMO = 1

                    ' すでに授業があり、コマの選択授業がある
                    Call sOsiMAKE(TEACHTeNA, selDD, selHH, selANN)
                    selNO = 0
                    selMAX = 1
                    Call Picture1_Paint(Picture1)
                    Call Picture2_Paint(Picture2)
                    If gintTEIANV = 1 And (selAnnE > 0 Or selMO = 1) Then
                        Call sTenatblV()
                        If Not frmTeianV.Instance.Visible Then frmTeianV.Instance.Show()
                        frmTeianV.Instance.frmTeianV_Paint(frmTeianV.Instance)
                        sCom7Enabled(True)
                    End If
                Else
                    ' すでに授業があり、コマの選択授業がある'
                    MESSTR = "選択授業があります"
                    Call sPicture2Mes(MESSTR)
                    selDD = iDD
                    selHH = iHH
                    selANN = 0
                    selAnnE = 0
                    selMO = 1

                    Call sMesMAKE(TEACHTeNA, False)
                End If

            Case 25
                MESSTR = "確定授業があります"
                Call sPicture2Mes(MESSTR)
                selDD = iDD
                selHH = iHH
                selANN = 0
                selAnnE = 0
                selMO = 1

                Call sMesMAKE(TEACHTeNA, True)
            Case 30
                Call Picture1_Paint(Picture1)
                MESSTR = "すでに同じ授業がこの日にあります"
                Call sPicture2Mes(MESSTR)
            ' Code 31 also selects the cell and calls sMesMAKEabc with TEACHTeNA after the
            ' message.
            Case 31
                Call Picture1_Paint(Picture1)
                MESSTR = "同じ日に授業できない科目があるで指定された科目があります"
                Call sPicture2Mes(MESSTR)
                selDD = iDD
                selHH = iHH
                selANN = 0
                selAnnE = 0
                selMO = 1

                Call sMesMAKEabc(TEACHTeNA)

            ' Codes 32 to 43 only repaint and name the placement rule the cell would break.
            Case 32
                Call Picture1_Paint(Picture1)
                MESSTR = "指定された授業時数の制限を越えます"
                Call sPicture2Mes(MESSTR)
            Case 33
                Call Picture1_Paint(Picture1)
                MESSTR = "指定された連続する授業時数の制限を越えます"
                Call sPicture2Mes(MESSTR)
            Case 34
                Call Picture1_Paint(Picture1)
                MESSTR = "帯(スライド)指定で指定された授業間隔が確保できません"
                Call sPicture2Mes(MESSTR)

            Case 35
                Call Picture1_Paint(Picture1)
                MESSTR = "オプションで指定された１日の空き時間が確保できません"
                Call sPicture2Mes(MESSTR)
            Case 36
                Call Picture1_Paint(Picture1)
                MESSTR = "この科目はこの日に２時間配置済みです"
                Call sPicture2Mes("この科目はこの日に２時間配置済みです")
            Case 37
                Call Picture1_Paint(Picture1)
                MESSTR = "この科目は１日以上の間隔を確保するためここには配置出来ません"
                Call sPicture2Mes("この科目は１日以上の間隔を確保するためここには配置出来ません")
            Case 38
                Call Picture1_Paint(Picture1)
                MESSTR = "同じクラスの授業が連続するためここには配置出来ません"
                Call sPicture2Mes("同じクラスの授業が連続するためここには配置出来ません")
            Case 39
                Call Picture1_Paint(Picture1)
                MESSTR = "この日に同じクラスの授業があるためここには配置できません"
                Call sPicture2Mes("この日に同じクラスの授業があるためここには配置できません")
            Case 40
                Call Picture1_Paint(Picture1)
                MESSTR = "二単位のうち一つは午前に配置しなければなりません"
                Call sPicture2Mes("二単位のうち一つは午前に配置しなければなりません")
            Case 42
                Call Picture1_Paint(Picture1)
                MESSTR = "同じ教科の授業が連続するのでここには配置できません"
                Call sPicture2Mes("同じ教科の授業が連続するのでここには配置できません")
            Case 43
                Call Picture1_Paint(Picture1)
                MESSTR = "違う学年の授業が連続するのでここには配置できません"
                Call sPicture2Mes("違う学年の授業が連続するのでここには配置できません")
            ' Codes 62 and 63 mark the original lesson and a lesson identical to it.
            Case 62
                Call Picture1_Paint(Picture1)
                MESSTR = "もとの授業です"
                Call sPicture2Mes("もとの授業です")
            Case 63
                Call Picture1_Paint(Picture1)
                MESSTR = "もとの授業と同じ授業です"
                Call sPicture2Mes("もとの授業と同じ授業です")
            ' Code 99 reports that no class fits here. A code with no Case, such as 51 to 54 or
            ' 98, only gets the selection set before the Select and no repaint.
            Case 99
                Call Picture1_Paint(Picture1)
                MESSTR = "ここには授業が入りません"
                Call sPicture2Mes("ここには授業が入りません")
        End Select

        Me.BringToFront()
        busy = False
    End Sub
	
''' <summary>
''' Also refreshes the geometry that MouseUp uses for hit-testing. pXX/pYY are full cell sizes and
''' pX/pY are 80% of them, which leaves a gap between blocks: a width of 500 with gintDay = 5 gives
''' pXX = 100 and pX = 80. Picture1.Image must exist, because drawing goes through
''' Graphics.FromImage.
''' </summary>
Private Sub Picture1_Paint(ByVal eventSender As System.Object) 
    Dim bufDay, bufHour As Integer
    Dim x0, y0 As Single
    Dim ColorMode As Integer
    Dim penSize As Single = 2
    pX = Picture1.ClientSize.Width / gintDay * 0.8
    pXX = Picture1.ClientSize.Width / gintDay
    pY = Picture1.ClientSize.Height / gintHour * 0.8
    pYY = Picture1.ClientSize.Height / gintHour

    ' The font size is worked out only while fonSZ is 0: a width of 840 with 5 days gives
    ' 15*840/20/4.2/5 = 30.
    If fonSZ = 0 Then fonSZ = 15 * Picture1.Width / 20 / 4.2 / gintDay

    Call ClsP(Picture1)
    Dim g As Graphics = Graphics.FromImage(Picture1.Image)
    Picture1.Font = CFontSize(Picture1.Font, fonSZ)

    For bufDay = 1 To gintDay
        ' Each block starts 10% into its cell horizontally and 5% vertically.
        x0 = pXX * (bufDay - 1) + pXX * 0.1F
        For bufHour = 1 To gintHour
            y0 = pYY * (bufHour - 1) + pYY * 0.05F
            ' A code with no Case below keeps its own value as ColorMode.
            ColorMode = TenaARI.iNM(bufDay, bufHour)
            Select Case TenaARI.iNM(bufDay, bufHour)
                Case 0
                    ColorMode = 10
                Case 10, 11
                    ColorMode = 33
                Case 20, 22
                    If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then
                        ColorMode = 18
                    Else
                        ColorMode = 26

                    End If

                Case 21
                    ColorMode = 25
                Case 24
                    If TeachTeNaMode = 2 Or TeachTeNaMode = 5 Then
                        ColorMode = 22

                    Else
                        ' Outside TeachTeNaMode 2 or 5, painting rewrites a code 24 cell to 21 in
                        ' TenaARI, so later clicks on that cell take the code 21 path.
                        TenaARI.iNM(bufDay, bufHour) = 21
                        ColorMode = 25
                    End If
                Case 25
                    ColorMode = 6
                Case 27
                    If (TeachTeNaMode = 2 Or TeachTeNaMode = 5) And gintOSIDASI = 0 Then

                        ColorMode = 18
                    Else
                        ColorMode = 3

                    End If

                ' Every rule-violation code from 30 to 43 except 35 shares ColorMode 34.
                Case 30, 31, 32, 33
                    ColorMode = 34
                Case 35
                    ColorMode = 35
                Case 36
                    ColorMode = 34
                Case 37
                    ColorMode = 34
                Case 38
                    ColorMode = 34
                Case 39
                    ColorMode = 34
                Case 40
                    ColorMode = 34
                Case 42
                    ColorMode = 34
                Case 43
                    ColorMode = 34
                Case 51
                    ColorMode = 24
                Case 52
                    ColorMode = 24
                Case 53
                    ColorMode = 24
                Case 54
                    ColorMode = 24
                Case 62, 63
                    ColorMode = 5
                Case 98, 99
                    ColorMode = 0
            End Select
            ' Each cell is drawn at its inset position with size pX by pY, using the ClsO entry
            ' for ColorMode.
            Call FenteRio.PRcaMaker(ClsO(ColorMode), g, x0, y0, pX, pY)
            ' When the mask flag gintMASK.iNM(0, 0) is set and a candidate block is selected,
            ' masked cells get a red line from the top-left to 20 pixels past the block's
            ' bottom-right.
            If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(bufDay, bufHour) > 0 And selANN > 0 Then
                Call FenteRio.POLNMaker(g, x0, y0, x0 + pX + 20, y0 + pY + 20, RGB(255, 0, 0), penSize)
            End If
            ' Code 52 adds the opposite diagonal, so a masked code 52 cell shows a red cross.
            If TenaARI.iNM(bufDay, bufHour) = 52 Then
                Call FenteRio.POLNMaker(g, x0 + pX + 20, y0, x0, y0 + pY + 20, RGB(255, 0, 0), penSize)
            End If
        Next bufHour
    Next bufDay
    ' The cell selected by MouseUp is outlined in blue one pixel outside its block.
    If selDD > 0 And selHH > 0 Then
        x0 = pXX * (selDD - 1) + pXX * 0.1
        y0 = pYY * (selHH - 1) + pYY * 0.05
        Call FenteRio.PRLNMaker(g, x0 - 1, y0 - 1, x0 + pX + 1, y0 + pY + 1, RGB(0, 5, 255), penSize)
    End If
    ' The Graphics object from FromImage is released at the end of each paint.
    g.Dispose()
End Sub

End Class

Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Public Class frmTEIAN
    Inherits System.Windows.Forms.Form
	''' <summary>
	''' Rebuilds the proposal panel for the chosen day and period. It shows either a reason the
	''' lesson cannot go there or the list of moves: from and to slot, teacher, subject, class and
	''' room. Each listed teacher, subject, class and room is also stored in TenatblV for
	''' highlighting, and the form height is fitted to the number of rows.
	''' </summary>
	Private Sub Picture2_Paint(ByVal eventSender As System.Object)
		
        ' j walks entries, i counts drawn rows, o counts finished runs during the TENA scan, s
        ' walks elective members, x walks the periods of one entry, y is a flag position, RR is a
        ' JUGYO index and LL a Sentaku index.
        Dim j, i, o, s, x, y, C, RR, LL, CC As Integer
		' MSGFG is cleared at the start of each elective period and set once that period's slot
		' and arrow columns have been drawn.
		Dim MSGFG As Integer
		' Indexed by intLeveL, so levels in TENA must stay within 0 to 50.
		Dim TENAOSITBL(50) As TENAOSI.tblTEIAN
		Dim OK_FG As Integer
		Dim PointY, PointY2 As Single
		Dim ii, ML As Integer
		Dim SBL As Single
		Dim SBL2 As Single
		Dim CRLT(100) As Integer
		Dim 見本色 As Integer
		Dim Pointx, PointX2 As Single
		' Non_BUSY_J is the height the form is given at the end; the size checks may rewrite it
		' several times, and the last value written is the one applied.
		Dim Non_BUSY_J As Integer
        Dim APICH As Integer

        ' Starts at the current form height. It changes only when the list needs a different
        ' picture height, and the form is resized at the end only if it differs.
        Non_BUSY_J = Me.Height
		
        ' Errors are not trapped here; any failure goes to the caller.
        On Error GoTo 0
		
		' With no slot chosen, nothing is cleared or drawn.
		If selDD = 0 Or selHH = 0 Then Exit Sub
		
        ' busy stays True while the picture is rebuilt and the form resized.
        busy = True

        ' ClsP runs before the Graphics object is taken from the image, so every branch below,
        ' including those that only write a reason, follows it.
        Call ClsP(Picture2)
		
        ' g is disposed at OUT_abc and again just before the end, so each path that gets past this
        ' point releases it before returning.
        Dim g As Graphics
        ' All text goes to Picture2's image, and nothing shows until the Refresh near the end.
        g = Graphics.FromImage(Me.Picture2.Image)

        ' TenaLV is rebuilt on every paint, so entries from a previous slot or proposal do not
        ' survive.
        System.Array.Clear(TENAOSI.TenaLV, 0, TENAOSI.TenaLV.Length)

        ' SBL2 is the column unit and SBL the row height, both taken from the font size and
        ' GSngSysFntHRatio. With a 10 pt font and a ratio of 1, SBL2 = 12 and SBL = 12.5, so the
        ' teacher column (SBL2 * 21) starts at 252 and row 3 starts at 25.
        SBL2 = Picture2.Font.SizeInPoints * 1.2F / GSngSysFntHRatio
        ' Row height is slightly larger than the column unit (1.25 against 1.2), so rows are
        ' taller than one column step is wide.
        SBL = Picture2.Font.SizeInPoints * 1.25F / GSngSysFntHRatio

        ' The status code of the chosen slot decides the screen. 0 lists the proposal from TENA.
        ' 20, 22, 24 and 27 list a push-out proposal when TeachTeNaMode is 2 or 5; otherwise they,
        ' like 21 and 25, write the reason and call sMesMAKE without listing moves. The other
        ' listed codes only write their reason.
        Select Case TENAOSI.TenaARI.iNM(selDD, selHH)
            ' Code 0 keeps selMO, selNO, selANN and selAnnE as they were before this paint, so the
            ' list shows whatever proposal those values already select.
            Case 0
                GoTo 選択最大
            ' Most reason-only codes repaint Picture1 before writing the reason into Picture2;
            ' codes 21 and 25, and the message branches of 20, 22, 24 and 27, do not repaint it.
            Case 10
                Call Picture1_Paint(Picture1)
                MESSTR = "先生の禁制時間です"
                Call sPicture2Mes(MESSTR)
                ' Jumping to OUT_abc skips the list completely, so Picture2 keeps only the cleared
                ' image and the reason text.
                GoTo OUT_abc
            Case 11
                Call Picture1_Paint(Picture1)
                MESSTR = "科目の禁制時間です"
                Call sPicture2Mes(MESSTR)
                GoTo OUT_abc
            Case 20
                ' TeachTeNaMode is tested on every paint, so the same status code can list moves
                ' in one mode and only give a reason in another.
                If TENAOSI.TeachTeNaMode = 2 Or TENAOSI.TeachTeNaMode = 5 Then
                    ' selMO = 1 makes the list below come from TeOSI as filled by sOsiMAKE, not
                    ' from TENA.
                    selANN = 0
                    selAnnE = 0
                    selMO = 1
                    ' selANN is set to 0 before this call and is passed in, so sOsiMAKE always
                    ' starts from that value.
                    Call sOsiMAKE(TENAOSI.TEACHTeNA, selDD, selHH, selANN)
                    ' In the push-out branch the label is fixed at 1/1 and the footer test needs
                    ' selMAX above 1, so with selMAX = 1 neither the counter text nor a
                    ' next-proposal line depends on selNO here.
                    selNO = 0 : selMAX = 1 '1/2
                    ' Picture1 is repainted only after sOsiMAKE has run, and before the list is
                    ' drawn.
                    Call Picture1_Paint(Picture1)
                    GoTo 選択最大
                Else
                    ' The message branch still sets selMO = 1 and clears selANN and selAnnE, and
                    ' those values stay after this paint even though no list is drawn.
                    MESSTR = "他の授業があり、この授業を振替できません"
                    Call sPicture2Mes(MESSTR)
                    selANN = 0
                    selAnnE = 0
                    selMO = 1
                    ' The second argument is False for codes 20, 22, 24 and 27 and True for 21 and
                    ' 25; nothing else in this method tells those groups apart.
                    Call sMesMAKE(TENAOSI.TEACHTeNA, False)
                End If
            ' Code 21 never lists moves, whatever TeachTeNaMode is.
            Case 21
                MESSTR = "使用する教室に空きがありません"
                Call sPicture2Mes(MESSTR)
                selANN = 0
                selAnnE = 0
                selMO = 1
                ' After sMesMAKE the Select ends and control drops through to OUT_abc.
                Call sMesMAKE(TENAOSI.TEACHTeNA, True)
            ' Code 22 is handled exactly like code 20.
            Case 22
                If TENAOSI.TeachTeNaMode = 2 Or TENAOSI.TeachTeNaMode = 5 Then
                    selANN = 0
                    selAnnE = 0
                    selMO = 1
                    Call sOsiMAKE(TENAOSI.TEACHTeNA, selDD, selHH, selANN)
                    selNO = 0 : selMAX = 1 '1/2
                    Call Picture1_Paint(Picture1)
                    GoTo 選択最大
                Else
                    MESSTR = "他の授業があり、この授業を振替できません"
                    Call sPicture2Mes(MESSTR)
                    selANN = 0
                    selAnnE = 0
                    selMO = 1
                    Call sMesMAKE(TENAOSI.TEACHTeNA, False)
                End If
            ' Code 24 is handled exactly like codes 20 and 22.
            Case 24
                If TENAOSI.TeachTeNaMode = 2 Or TENAOSI.TeachTeNaMode = 5 Then
                    selANN = 0
                    selAnnE = 0
                    selMO = 1
                    Call sOsiMAKE(TENAOSI.TEACHTeNA, selDD, selHH, selANN)
                    selNO = 0 : selMAX = 1 '1/2
                    Call Picture1_Paint(Picture1)
                    GoTo 選択最大
                Else
                    MESSTR = "他の授業があり、この授業を振替できません"
                    Call sPicture2Mes(MESSTR)
                    selANN = 0
                    selAnnE = 0
                    selMO = 1
                    Call sMesMAKE(TENAOSI.TEACHTeNA, False)
                End If
            Case 27
                ' Unlike 20, 22 and 24, code 27 also needs gintOSIDASI to be 0 before a push-out
                ' proposal is made.
                If (TENAOSI.TeachTeNaMode = 2 Or TENAOSI.TeachTeNaMode = 5) And gintOSIDASI = 0 Then
                    selANN = 0
                    selAnnE = 0
                    selMO = 1
                    ' The push-out list is built for the slot selDD, selHH, the same slot whose
                    ' status code was read above.
                    Call sOsiMAKE(TENAOSI.TEACHTeNA, selDD, selHH, selANN)
                    selNO = 0 : selMAX = 1 '1/2
                    Call Picture1_Paint(Picture1)
                    GoTo 選択最大
                Else
                    MESSTR = "選択授業があります"
                    Call sPicture2Mes(MESSTR)
                    selANN = 0
                    selAnnE = 0
                    selMO = 1
                    Call sMesMAKE(TENAOSI.TEACHTeNA, False)
                End If
            ' Like 21, code 25 writes its reason and calls sMesMAKE with True, with no mode test.
            Case 25
                MESSTR = "確定授業があります"
                Call sPicture2Mes(MESSTR)
                selANN = 0
                selAnnE = 0
                selMO = 1
                Call sMesMAKE(TENAOSI.TEACHTeNA, True)
            ' From here on, each code repaints Picture1, writes one fixed reason and leaves
            ' through OUT_abc without changing any sel values.
            Case 30
                Call Picture1_Paint(Picture1)
                MESSTR = "すでに同じ授業がこの日にあります"
                Call sPicture2Mes(MESSTR)
                GoTo OUT_abc
            ' Code 31 is the only reason-only code that also resets selMO, selANN and selAnnE.
            Case 31
                Call Picture1_Paint(Picture1)
                MESSTR = "同じ日に授業できない科目があるで指定された科目があります"
                Call sPicture2Mes(MESSTR)
                selANN = 0
                selAnnE = 0
                selMO = 1
                ' Code 31 shows its reason and calls sMesMAKEabc, then stops without a list.
                Call sMesMAKEabc(TENAOSI.TEACHTeNA)
                GoTo OUT_abc
            ' Codes 32 to 35 differ only in the reason text.
            Case 32
                Call Picture1_Paint(Picture1)
                MESSTR = "指定された授業時数の制限を越えます"
                Call sPicture2Mes(MESSTR)
                GoTo OUT_abc
            Case 33
                Call Picture1_Paint(Picture1)
                MESSTR = "指定された連続する授業時数の制限を越えます"
                Call sPicture2Mes(MESSTR)
                GoTo OUT_abc
            Case 34
                Call Picture1_Paint(Picture1)
                MESSTR = "帯(スライド)指定で指定された授業間隔が確保できません"
                Call sPicture2Mes(MESSTR)
                GoTo OUT_abc
            Case 35
                Call Picture1_Paint(Picture1)
                MESSTR = "オプションで指定された１日の空き時間が確保できません"
                Call sPicture2Mes(MESSTR)
                GoTo OUT_abc
            Case 36
                Call Picture1_Paint(Picture1)
                MESSTR = "この科目はこの日に２時間配置済みです"
                ' From code 36 on, the literal is passed directly, but MESSTR is still set to the
                ' same text, so MESSTR holds the reason for every listed code.
                Call sPicture2Mes("この科目はこの日に２時間配置済みです")
                GoTo OUT_abc
            Case 37
                Call Picture1_Paint(Picture1)
                MESSTR = "この科目は１日以上の間隔を確保するためここには配置出来ません"
                Call sPicture2Mes("この科目は１日以上の間隔を確保するためここには配置出来ません")
                GoTo OUT_abc
            Case 38
                Call Picture1_Paint(Picture1)
                MESSTR = "同じクラスの授業が連続するためここには配置出来ません"
                Call sPicture2Mes("同じクラスの授業が連続するためここには配置出来ません")
                GoTo OUT_abc
            Case 39
                Call Picture1_Paint(Picture1)
                MESSTR = "この日に同じクラスの授業があるためここには配置できません"
                Call sPicture2Mes("この日に同じクラスの授業があるためここには配置できません")
                GoTo OUT_abc
            Case 40
                Call Picture1_Paint(Picture1)
                MESSTR = "二単位のうち一つは午前に配置しなければなりません"
                Call sPicture2Mes("二単位のうち一つは午前に配置しなければなりません")
                GoTo OUT_abc
            Case 42
                Call Picture1_Paint(Picture1)
                MESSTR = "同じ教科の授業が連続するのでここには配置できません"
                Call sPicture2Mes("同じ教科の授業が連続するのでここには配置できません")
                GoTo OUT_abc
            Case 43
                Call Picture1_Paint(Picture1)
                MESSTR = "違う学年の授業が連続するのでここには配置できません"
                Call sPicture2Mes("違う学年の授業が連続するのでここには配置できません")
                GoTo OUT_abc
            Case 62
                Call Picture1_Paint(Picture1)
                MESSTR = "もとの授業です"
                Call sPicture2Mes("もとの授業です")
                GoTo OUT_abc
            Case 63
                Call Picture1_Paint(Picture1)
                MESSTR = "もとの授業と同じ授業です"
                Call sPicture2Mes("もとの授業と同じ授業です")
                GoTo OUT_abc
            ' Code 99 is handled like the other reason-only codes; any code missing from this list
            ' writes nothing at all.
            Case 99
                Call Picture1_Paint(Picture1)
                MESSTR = "ここには授業が入りません"
                Call sPicture2Mes("ここには授業が入りません")
                GoTo OUT_abc
        End Select
' Every code that does not jump to 選択最大, including any code not listed above, ends here without
' drawing a list.
OUT_abc:
        ' This is the only exit for the reason paths, so disposing g here balances the FromImage
        ' call above.
        g.Dispose()
        ' busy is cleared without the Refresh or resize at the end of the list path, so the form
        ' keeps its current height.
        busy = False
        ' Exit Sub stops control from running on into the list code under 選択最大.
        Exit Sub
選択最大:
        ' selMO = 0 lists proposal selNO from TENA; otherwise the push-out list in TeOSI is shown.
        If selMO = 0 Then
            ' Each proposal in TENA(selANN..selAnnE) is a run of entries whose intLeveL keeps
            ' rising. A level that does not rise starts the next run and is counted in o.
            ' TENAOSITBL keeps one entry per level, so after the scan levels 1 to ii hold run
            ' number TeSU(selNO, 0), counted from 0. Example: levels 1,2,3,1,2 with TeSU(selNO, 0)
            ' = 1 leave the second run and ii = 2.
            Do
                ' ML holds the highest level seen in the current run; starting at 0 makes the
                ' first entry always count as rising.
                ML = 0
                ii = 0
                '各対象レベル(ML)にもっとも大きいindexの時講師授業があればそれを配列TENAOSITBLに登録する
                o = 0
                ' If selANN is greater than selAnnE the loop does not run, o stays 0 and ii stays
                ' 0.
                For j = selANN To selAnnE
                    ' Only a strictly greater level extends the run, so two equal levels in a row
                    ' start a new run.
                    If TeNA(j).intLeveL > ML Then
                        ML = TENA(j).intLeveL
                        ' The slot is chosen by level, so a later run that reaches the same level
                        ' overwrites the slot left by an earlier run.
                        TENAOSITBL(ML) = TENA(j).Clones()
                    Else
                        '授業数加算(時間制限はいるため)
                        If o = TeSU(selNO, 0) Then ii = ML : Exit For
                        o += 1
                        ' The new run starts at this entry's own level, which may be above 1, and
                        ' lower slots keep what an earlier run stored there.
                        ML = TENA(j).intLeveL
                        TENAOSITBL(ML) = TENA(j).Clones()
                    End If
                Next j
                ' If the entries end before run TeSU(selNO, 0) is reached, selNO is reset to 0 and
                ' the scan repeats, so stepping past the last proposal shows the first one again.
                If o >= TeSU(selNO, 0) Then Exit Do
                selNO = 0
            Loop
            ' ii is still 0 when the scan reached selAnnE without meeting another run; the level
            ' of the last entry then ends the list.
            If ii = 0 Then ii = ML
            ' The count is reset before any row is drawn, so TenatblV holds only the records of
            ' the rows shown in this paint.
            TENAOSI.TenatblVCnt = 0
            ' Shown 1-based: selNO = 0 and selMAX = 1 read 1/2.
            lblTEIAN.Text = CStr(1 + selNO) & "/" & CStr(1 + selMAX) '1/2
            ' i = 0 puts the first drawn row at PointY2 = 0.
            i = 0
            ' Slot 0 of TenaLV holds how many levels follow, so readers take entries 1 to ii.
            TenaLV(0).intNum = ii
            ' i counts drawn rows and only grows; it sizes the picture at the end. Entries with
            ' intSJ other than 1 or 2 are still copied to TenaLV but add no row.
            For j = 1 To ii
                ' Every level from 1 to ii is copied, even one with intSJ other than 1 or 2, so
                ' TenaLV can hold more entries than there are rows.
                TENAOSI.TenaLV(j) = TENAOSITBL(j).Clones()
                ' intSJ = 1 takes the ordinary lesson layout, with RR pointing into JUGYO; intSJ =
                ' 2 takes the elective layout below.
                If TENAOSITBL(j).intSJ = 1 Then
                    i += 1
                    PointY = 0
                    ' PointY steps across in multiples of SBL2 and PointY2 steps down in multiples
                    ' of SBL; row i starts at (i - 1) * SBL.
                    PointY2 = (i - 1) * SBL
                    ' Reset to black so the entry number never inherits the previous row's colour.
                    Picture2.ForeColor = ColorTranslator.FromOle(0)
                    ' intNum is used as a JUGYO index here, but as a Sentaku index in the elective
                    ' branch.
                    RR = TENAOSITBL(j).intNum
                    ' Three-digit index, so entry 7 prints as 007: .
                    Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, String.Format("{0:000}: ", j))
                    ' gintJColorFlg picks which record colours the lesson name: 1 class, 2 room, 3
                    ' subject, 4 teacher. Any other value gives black.
                    If gintTEIANColor = 1 Then
                        ' When gintTEIANColor is not 1 this Select is skipped and the name keeps
                        ' the black set just above.
                        Select Case gintJColorFlg
                            Case 0
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            Case 1
                                ' Each colour comes from CRLT(0), the first record of the lesson,
                                ' even if it has others.
                                Picture2.ForeColor = ColorTranslator.FromOle(CLASS_RENAMED(JUGYO(RR).CRLT(0).intC).lngColor)
                            Case 2
                                Picture2.ForeColor = ColorTranslator.FromOle(ROOM(JUGYO(RR).CRLT(0).intR).lngColor)
                            Case 3
                                Picture2.ForeColor = ColorTranslator.FromOle(LESSON(JUGYO(RR).CRLT(0).intL).lngColor)
                            Case 4
                                Picture2.ForeColor = ColorTranslator.FromOle(TEACH(JUGYO(RR).CRLT(0).intT).lngColor)
                            Case Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                        End Select
                    End If
                    ' Columns in SBL2 units: 0 number, 2 name, 8 連, 9 or 10 from-day, 12.5
                    ' from-period, 14 arrow, 16.5 or 17.5 to-day, 20 to-period, 21 teacher, 26
                    ' subject, 32 class, 36 room.
                    PointY = CSng(SBL2 * 2)
                    ' The name column passes 5 to FSTRNW; the teacher, subject, class and room
                    ' columns pass 4, and the day and period columns pass 2.
                    Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(JUGYO(RR).strName, 5))
                    ' A lesson of intLEN periods takes intLEN rows. The first shares the name row,
                    ' and each row shows period intSHH + x - 1. Example: intSHH = 3 and intLEN = 2
                    ' print periods 3 and 4 on rows i and i + 1.
                    For x = 1 To TENAOSITBL(j).intLEN
                        ' For x = 1 this gives (i - 1) * SBL, the same row as the number and name.
                        PointY2 = (i + x - 2) * SBL
                        If TENAOSITBL(j).intLEN > 1 Then
                            ' The 連 mark appears on every period row of a lesson longer than one
                            ' period, not only on the first.
                            PointY = CSng(SBL2 * 8)
                            ' With colours off, each colour set earlier in the row was black, so
                            ' the mark is black too.
                            If gintTEIANColor = 1 Then Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(80, 80, 255))
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "連")
                        End If
                        ' Column 9 is used only for ＝残駒＝; a real source day is drawn one unit
                        ' further right, at column 10.
                        PointY = CSng(SBL2 * 9)
                        ' Day and period both 0 mean the entry has no slot, and it is shown as
                        ' ＝残駒＝ instead. Black is restored afterwards so the arrow is not drawn in
                        ' the warning colour.
                        If TENAOSITBL(j).intSDD = 0 And TENAOSITBL(j).intSHH = 0 Then
                            If gintTEIANColor = 1 Then
                                Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(255, 80, 0))
                            Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            End If
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "＝残駒＝")
                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                        Else
                            ' glngColorTBL is read only for indices 1 to 32; any other day value
                            ' prints in black. gstrDay is still indexed with the raw value.
                            If gintTEIANColor = 1 And TENAOSITBL(j).intSDD > 0 And TENAOSITBL(j).intSDD < 33 Then
                                ' glngColorTBL is indexed by the day number itself, so day 3 takes
                                ' colour entry 3.
                                Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSITBL(j).intSDD)))
                            Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            End If
                            PointY = CSng(SBL2 * 10)
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrDay(CInt(TENAOSITBL(j).intSDD)), 2))
                            If gintTEIANColor = 1 And TENAOSITBL(j).intSHH > 0 And TENAOSITBL(j).intSHH < 33 Then
                                Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSITBL(j).intSHH)))
                            Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            End If
                            PointY = CSng(SBL2 * 12.5)
                            ' The colour test uses intSHH alone, so each row of a multi-period
                            ' lesson has the colour of its first period while the text shows
                            ' intSHH + x - 1.
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrHour(CInt(TENAOSITBL(j).intSHH) + x - 1), 2))
                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                        End If
                        ' The arrow uses the current colour, which both source branches have just
                        ' set back to black.
                        PointY = CSng(SBL2 * 14)
                        ' The arrow is drawn on every period row, even when the source is ＝残駒＝.
                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, " → ")
                        PointY = CSng(SBL2 * 16.5)
                        ' The same no-slot rule applies to the destination. The colour is not
                        ' reset here because the teacher column sets its own.
                        If TENAOSITBL(j).intDDD = 0 And TENAOSITBL(j).intDHH = 0 Then
                            If gintTEIANColor = 1 Then
                                Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(255, 80, 0))
                            Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            End If
                            ' ForeColor stays orange after this, but the teacher column sets its
                            ' own colour before drawing anything.
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "＝残駒＝")
                        Else
                            If gintTEIANColor = 1 And TENAOSITBL(j).intDDD > 0 And TENAOSITBL(j).intDDD < 33 Then
                                Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSITBL(j).intDDD)))
                            Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            End If
                            PointY = CSng(SBL2 * 17.5)
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrDay(CInt(TENAOSITBL(j).intDDD)), 2))
                            PointY = CSng(SBL2 * 20)
                            If gintTEIANColor = 1 And TENAOSITBL(j).intDHH > 0 And TENAOSITBL(j).intDHH < 33 Then
                                Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSITBL(j).intDHH)))
                            Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            End If
                            ' As on the source side, the period text steps with x but its colour
                            ' follows intDHH only.
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrHour(CInt(TENAOSITBL(j).intDHH) + x - 1), 2))
                        End If
                        ' Grows TenatblV before this row's records. A row adds at most four
                        ' records (teacher, subject, class, room), which stays within the margin
                        ' of five.
                        Call TENAOSI.TenatblReDim(TENAOSI.TenatblVCnt + 5)
                        PointY = CSng(SBL2 * 21)
                        ' The teacher colour needs both its own flag and gintTEIANColor; if either
                        ' is not 1 the name is black.
                        If gintTColorFlg = 1 And gintTEIANColor = 1 Then
                            Picture2.ForeColor = ColorTranslator.FromOle(TEACH(JUGYO(RR).CRLT(0).intT).lngColor)
                        Else
                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                        End If
                        ' The leading full-width space keeps a gap between this column and the one
                        ' before.
                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(TEACH(JUGYO(RR).CRLT(0).intT).strName, 4))
                        ' Teacher and room are recorded only when their index is above 0; subject
                        ' and class are always recorded. crltV tags the kind: 4 teacher, 3
                        ' subject, 1 class, 2 room.
                        If JUGYO(RR).CRLT(0).intT > 0 Then
                            ' TenatblReDim was called with a margin of five just above, so this
                            ' index stays within the grown size.
                            TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                            TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 4
                            TENAOSI.TenatblV(TenatblVCnt).crltNumV = JUGYO(RR).CRLT(0).intT
                        End If
                        ' Subject starts five units after teacher, class six after subject and
                        ' room four after class.
                        PointY = CSng(SBL2 * 26)
                        If gintLColorFlg = 1 And gintTEIANColor = 1 Then
                            Picture2.ForeColor = ColorTranslator.FromOle(LESSON(JUGYO(RR).CRLT(0).intL).lngColor)
                        Else
                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                        End If
                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(LESSON(JUGYO(RR).CRLT(0).intL).strName, 4))
                        ' Subject and class are counted even when their index is 0, so a lesson
                        ' with no teacher and no room still adds two records per row.
                        TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 3
                        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = JUGYO(RR).CRLT(0).intL
                        PointY = CSng(SBL2 * 32)
                        If gintCColorFlg = 1 And gintTEIANColor = 1 Then
                            Picture2.ForeColor = ColorTranslator.FromOle(CLASS_RENAMED(JUGYO(RR).CRLT(0).intC).lngColor)
                        Else
                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                        End If
                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(CLASS_RENAMED(JUGYO(RR).CRLT(0).intC).strName, 4))
                        TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 1
                        ' Records repeat for each period row, so a two-period lesson adds its
                        ' teacher, subject, class and room twice.
                        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = JUGYO(RR).CRLT(0).intC
                        PointY = CSng(SBL2 * 36)
                        If gintRColorFlg = 1 And gintTEIANColor = 1 Then
                            Picture2.ForeColor = ColorTranslator.FromOle(ROOM(JUGYO(RR).CRLT(0).intR).lngColor)
                        Else
                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                        End If
                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(ROOM(JUGYO(RR).CRLT(0).intR).strName, 4))
                        ' Room records need intR above 0, the same rule as teacher records.
                        If JUGYO(RR).CRLT(0).intR > 0 Then
                            TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                            TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 2
                            TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = JUGYO(RR).CRLT(0).intR
                        End If
                    Next x
                    ' Moves i to the last period row of this lesson so the next entry starts below
                    ' it. Example: i = 2 and intLEN = 3 use rows 2 to 4 and leave i = 4.
                    i = i + CShort(TENAOSITBL(j).intLEN) - 1
                ElseIf TENAOSITBL(j).intSJ = 2 Then  '選択授業の場合
                    ' LL indexes Sentaku, not JUGYO, and the member records come from
                    ' Sentaku(LL).CRLT.
                    LL = TENAOSITBL(j).intNum
                    ' CC is reset once per elective, not per period, so the number, name and (選択)
                    ' tag appear only on its first two member rows across all periods.
                    CC = 0
                    ' An elective gets one row per member whose jFlg has ○ at position y, for each
                    ' of its periods. A period with no flagged member adds no row. Period x reads
                    ' character intKnum + x - 1.
                    For x = 1 To TENAOSITBL(j).intLEN
                        y = CInt(TENAOSITBL(j).intKnum) + x - 1
                        ' MSGFG is cleared for each period, so the slot columns are drawn once per
                        ' period and not once per elective.
                        MSGFG = 0
                        ' Members are read from index 1, so CRLT(0) is never used for an elective;
                        ' with intCRLTMAX of 0 or less no rows are added.
                        For s = 1 To CShort(Sentaku(LL).intCRLTMAX)
                            ' New String turns the flag array into text. Mid is 1-based and
                            ' returns an empty string past the end, so a short jFlg simply skips
                            ' that member.
                            If VB.Mid(New String(Sentaku(LL).CRLT(s).jFlg), y, 1) = "○" Then
                                ' Each flagged member adds exactly one row, so a period with three
                                ' flagged members uses three rows.
                                i = i + 1
                                PointY = 0
                                PointY2 = (i - 1) * SBL
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                                ' CC steps 0, 1, 2. The first member row carries the number and
                                ' elective name, the second the (選択) tag, and later rows leave
                                ' that column empty. The CC = 1 test comes before the CC = 0 block
                                ' so the tag lands on the next row, not on the name row.
                                If CC = 1 Then
                                    ' The tag is drawn at column 3, one unit right of where the
                                    ' name starts, so it sits under the name.
                                    PointY = CSng(SBL2 * 3)
                                    ' With colours off, the tag keeps the black set just above.
                                    If gintTEIANColor = 1 Then Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(200, 100, 0))
                                    Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "(" & "選択" & ")")
                                    CC = 2
                                End If
                                ' PointY is still 0 from the start of the row, so the number
                                ' starts at the left edge.
                                If CC = 0 Then
                                    Picture2.ForeColor = ColorTranslator.FromOle(0)
                                    Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, String.Format("{0:000}: ", j))
                                    If gintSColorFlg = 1 And gintTEIANColor = 1 Then
                                        Picture2.ForeColor = ColorTranslator.FromOle(Sentaku(LL).lngColor)
                                    Else
                                        Picture2.ForeColor = ColorTranslator.FromOle(0)
                                    End If
                                    PointY = CSng(SBL2 * 2)
                                    Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(Sentaku(LL).strName, 5))
                                    ' Once CC is 1 the next flagged member row, in this or a later
                                    ' period, carries the tag.
                                    CC = 1
                                End If
                                ' The slot and arrow columns are drawn once per period, on its
                                ' first member row.
                                If MSGFG = 0 Then
                                    MSGFG = 1
                                    ' The 連 mark is drawn on the first member row of each period
                                    ' when the elective has more than one period.
                                    If TENAOSITBL(j).intLEN > 1 Then
                                        PointY = CSng(SBL2 * 8)
                                        If gintTEIANColor = 1 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(80, 80, 255))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "連")
                                    End If
                                    PointY = CSng(SBL2 * 9)
                                    ' These columns follow the ordinary lesson layout: ＝残駒＝ at 9
                                    ' and 16.5, days at 10 and 17.5, periods at 12.5 and 20.
                                    If TENAOSITBL(j).intSDD = 0 And TENAOSITBL(j).intSHH = 0 Then
                                        If gintTEIANColor = 1 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(255, 80, 0))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "＝残駒＝")
                                        Picture2.ForeColor = ColorTranslator.FromOle(0)
                                    Else
                                        If gintTEIANColor = 1 And TENAOSITBL(j).intSDD > 0 And TENAOSITBL(j).intSDD < 33 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSITBL(j).intSDD)))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        PointY = CSng(SBL2 * 10)
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrDay(CInt(TENAOSITBL(j).intSDD)), 2))
                                        If gintTEIANColor = 1 And TENAOSITBL(j).intSHH > 0 And TENAOSITBL(j).intSHH < 33 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSITBL(j).intSHH)))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        PointY = CSng(SBL2 * 12.5)
                                        ' The period text shows intSHH + x - 1, so a two-period
                                        ' elective starting at period 2 shows periods 2 and 3 on
                                        ' the first member rows of its two periods.
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrHour(CInt(TENAOSITBL(j).intSHH) + x - 1), 2))
                                        Picture2.ForeColor = ColorTranslator.FromOle(0)
                                    End If
                                    PointY = CSng(SBL2 * 14)
                                    Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, " → ")
                                    PointY = CSng(SBL2 * 16.5)
                                    If TENAOSITBL(j).intDDD = 0 And TENAOSITBL(j).intDHH = 0 Then
                                        If gintTEIANColor = 1 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(255, 80, 0))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "＝残駒＝")
                                    Else
                                        If gintTEIANColor = 1 And TENAOSITBL(j).intDDD > 0 And TENAOSITBL(j).intDDD < 33 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSITBL(j).intDDD)))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        PointY = CSng(SBL2 * 17.5)
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrDay(CInt(TENAOSITBL(j).intDDD)), 2))
                                        PointY = CSng(SBL2 * 20)
                                        If gintTEIANColor = 1 And TENAOSITBL(j).intDHH > 0 And TENAOSITBL(j).intDHH < 33 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSITBL(j).intDHH)))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrHour(CInt(TENAOSITBL(j).intDHH) + x - 1), 2))
                                    End If
                                End If
                                ' TenatblV is grown before every member row, since each one can
                                ' add up to four records.
                                Call TENAOSI.TenatblReDim(TENAOSI.TenatblVCnt + 5)
                                PointY = CSng(SBL2 * 21)
                                If gintTColorFlg = 1 And gintTEIANColor = 1 Then
                                    ' Each member's teacher, subject, class and room come from its
                                    ' own CRLT(s), not from CRLT(0) as in the ordinary lesson
                                    ' branch.
                                    Picture2.ForeColor = ColorTranslator.FromOle(TEACH(Sentaku(LL).CRLT(s).intT).lngColor)
                                Else
                                    Picture2.ForeColor = ColorTranslator.FromOle(0)
                                End If
                                Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(TEACH(Sentaku(LL).CRLT(s).intT).strName, 4))
                                If Sentaku(LL).CRLT(s).intT > 0 Then
                                    TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                                    TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 4
                                    TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = Sentaku(LL).CRLT(s).intT
                                End If 
                                PointY = CSng(SBL2 * 26)
                                If gintLColorFlg = 1 And gintTEIANColor = 1 Then
                                    Picture2.ForeColor = ColorTranslator.FromOle(LESSON(Sentaku(LL).CRLT(s).intL).lngColor)
                                Else
                                    Picture2.ForeColor = ColorTranslator.FromOle(0)
                                End If
                                Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(LESSON(Sentaku(LL).CRLT(s).intL).strName, 4))
                                ' As in the ordinary branch, subject and class are recorded even
                                ' when their index is 0.
                                TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                                TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 3
                                TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = Sentaku(LL).CRLT(s).intL
                                PointY = CSng(SBL2 * 32)
                                If gintCColorFlg = 1 And gintTEIANColor = 1 Then
                                    Picture2.ForeColor = ColorTranslator.FromOle(CLASS_RENAMED(Sentaku(LL).CRLT(s).intC).lngColor)
                                Else
                                    Picture2.ForeColor = ColorTranslator.FromOle(0)
                                End If
                                Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(CLASS_RENAMED(Sentaku(LL).CRLT(s).intC).strName, 4))
                                TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                                TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 1
                                TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = Sentaku(LL).CRLT(s).intC
                                PointY = CSng(SBL2 * 36)
                                If gintRColorFlg = 1 And gintTEIANColor = 1 Then
                                    Picture2.ForeColor = ColorTranslator.FromOle(ROOM(Sentaku(LL).CRLT(s).intR).lngColor)
                                Else
                                    Picture2.ForeColor = ColorTranslator.FromOle(0)
                                End If
                                Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(ROOM(Sentaku(LL).CRLT(s).intR).strName, 4))
                                ' A member with room index 0 shows its name column but adds no
                                ' room record.
                                If Sentaku(LL).CRLT(s).intR > 0 Then
                                    TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                                    TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 2
                                    TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = Sentaku(LL).CRLT(s).intR
                                End If
                            End If
                        Next s
                    Next x
                End If
            Next j
            ' A footer line points to the next proposal while selNO is below selMAX. It takes row
            ' i + 1, which the height check below already allows for.
            If selNO < selMAX And selMAX > 0 Then
                ' Row i is the last drawn row, so i * SBL places the footer on the row below it.
                PointY2 = i * SBL
                PointY = 0
                ' The two sides are compared exactly; with SBL = 12.5 and an odd number of rows
                ' such as 3, the target 37.5 can never equal an Integer height, so this block
                ' always runs.
                If Not Picture2.ClientSize.Height = (i + 1) * SBL Then
                    ' Non_BUSY_J adds the shortfall to the current form height. Example: form 400,
                    ' picture 50, 4 rows of 12.5 give 400 + 62.5 - 50 = 412.5, which CInt rounds
                    ' to 412.
                    Non_BUSY_J = CInt(Me.Height + SBL * (i + 1) - Picture2.ClientSize.Height)
                    ' The picture takes the form height minus 208 / GSngSysFntHRatio. Example:
                    ' form 400 with a ratio of 1 gives 192; with a ratio of 2 it gives 296.
                    Picture2.Height = CInt(Me.Height - (208 / GSngSysFntHRatio))
                End If
                ' The footer uses whatever colour the last drawn column left in ForeColor, since
                ' nothing resets it here.
                Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & "[次提案]ボタンで次の提案を表示します")
            End If
        Else
            ' In the push-out list all TeOSIMAX entries of TeOSI appear at once, so the counter
            ' always reads 1/1.
            TENAOSI.TenatblVCnt = 0
            ' The push-out list never reads selNO or selMAX for its counter text.
            lblTEIAN.Text = "1/1"
            i = 0
            ' Slot 0 gets the push-out entry count, so readers take entries 1 to TeOSIMAX.
            TEnaLV(0).intNum = TeOSIMAX
            ' With TeOSIMAX of 0 the loop does not run, i stays 0, and the final fit sizes the
            ' picture for one empty row.
            For j = 1 To TeOSIMAX
                ' Each TeOSI entry is copied to TenaLV whatever its intSJ, in the same way as the
                ' TENA list does with its levels.
                TENAOSI.TenaLV(j) = TENAOSI.TeOSI(j).Clones()
                If TENAOSI.TeOSI(j).intSJ = 1 Then
                    i += 1
                    PointY = 0
                    PointY2 = (i - 1) * SBL
                    Picture2.ForeColor = ColorTranslator.FromOle(0)
                    ' RR indexes JUGYO as in the TENA list, and every column below reads its
                    ' record CRLT(0).
                    RR = TENAOSI.TeOSI(j).intNum
                    ' Number and name go out as one black string; gintJColorFlg is not applied in
                    ' this list.
                    Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, String.Format("{0:000}: ", j) & FSTRNW(JUGYO(RR).strName, 5))
                    For x = 1 To TENAOSI.TeOSI(j).intLEN
                        ' Each period row is placed as in the TENA list, starting on the name row
                        ' for x = 1.
                        PointY2 = (i + x - 2) * SBL
                        If TENAOSI.TeOSI(j).intLEN > 1 Then
                            PointY = CSng(SBL2 * 8)
                            ' With colours off, ForeColor is still the black set just above, so
                            ' the 連 mark is black.
                            If gintTEIANColor = 1 Then Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(80, 80, 255))
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "連")
                        End If
                        PointY = CSng(SBL2 * 9)
                        ' ＝残駒＝ needs both day and period to be 0, the same test as in the TENA
                        ' list.
                        If TENAOSI.TeOSI(j).intSDD = 0 And TENAOSI.TeOSI(j).intSHH = 0 Then
                            If gintTEIANColor = 1 Then
                                Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(255, 80, 0))
                            Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            End If
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "＝残駒＝")
                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                        Else
                            If gintTEIANColor = 1 And TENAOSI.TeOSI(j).intSDD > 0 And TENAOSI.TeOSI(j).intSDD < 33 Then
                                Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSI.TeOSI(j).intSDD)))
                            Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            End If
                            PointY = CSng(SBL2 * 10)
                            ' The source day is drawn at column 10 and coloured only for days 1 to
                            ' 32.
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrDay(CInt(TENAOSI.TeOSI(j).intSDD)), 2))
                            If gintTEIANColor = 1 And TENAOSI.TeOSI(j).intSHH > 0 And TENAOSI.TeOSI(j).intSHH < 33 Then
                                Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSI.TeOSI(j).intSHH)))
                            Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            End If
                            PointY = CSng(SBL2 * 12.5)
                            ' The period text steps with x, while its colour is taken from intSHH
                            ' alone.
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrHour(CInt(TENAOSI.TeOSI(j).intSHH) + x - 1), 2))
                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                        End If
                        PointY = CSng(SBL2 * 14)
                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, " → ")
                        ' The destination columns use the same offsets as in the TENA list.
                        PointY = CSng(SBL2 * 16.5)
                        If TENAOSI.TeOSI(j).intDDD = 0 And TENAOSI.TeOSI(j).intDHH = 0 Then
                            If gintTEIANColor = 1 Then
                                Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(255, 80, 0))
                            Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            End If
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "＝残駒＝")
                        Else
                            If gintTEIANColor = 1 And TENAOSI.TeOSI(j).intDDD > 0 And TENAOSI.TeOSI(j).intDDD < 33 Then
                                Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSI.TeOSI(j).intDDD)))
                            Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            End If
                            PointY = CSng(SBL2 * 17.5)
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrDay(CInt(TENAOSI.TeOSI(j).intDDD)), 2))
                            If gintTEIANColor = 1 And TENAOSI.TeOSI(j).intDHH > 0 And TENAOSI.TeOSI(j).intDHH < 33 Then
                                Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSI.TeOSI(j).intDHH)))
                            Else
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                            End If
                            PointY = CSng(SBL2 * 20)
                            ' This list sets the colour before moving PointY to column 20; the
                            ' order does not change the output.
                            Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrHour(CInt(TENAOSI.TeOSI(j).intDHH) + x - 1), 2))
                        End If
                        ' TenatblV is grown by five before each period row, ahead of up to four
                        ' records.
                        Call TENAOSI.TenatblReDim(TENAOSI.TenatblVCnt + 5)
                        PointY = CSng(SBL2 * 21)
                        If gintTColorFlg = 1 And gintTEIANColor = 1 Then
                            ' Teacher, subject, class and room colours depend on the same flags as
                            ' in the TENA list.
                            Picture2.ForeColor = ColorTranslator.FromOle(TEACH(JUGYO(RR).CRLT(0).intT).lngColor)
                        Else
                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                        End If
                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(TEACH(JUGYO(RR).CRLT(0).intT).strName, 4))
                        If JUGYO(RR).CRLT(0).intT > 0 Then
                            TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                            TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 4
                            TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = JUGYO(RR).CRLT(0).intT
                        End If
                        PointY = CSng(SBL2 * 26)
                        If gintLColorFlg = 1 And gintTEIANColor = 1 Then
                            Picture2.ForeColor = ColorTranslator.FromOle(LESSON(JUGYO(RR).CRLT(0).intL).lngColor)
                        Else
                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                        End If
                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(LESSON(JUGYO(RR).CRLT(0).intL).strName, 4))
                        ' Subject and class are again recorded whatever their index.
                        TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 3
                        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = JUGYO(RR).CRLT(0).intL
                        PointY = CSng(SBL2 * 32)
                        If gintCColorFlg = 1 And gintTEIANColor = 1 Then
                            Picture2.ForeColor = ColorTranslator.FromOle(CLASS_RENAMED(JUGYO(RR).CRLT(0).intC).lngColor)
                        Else
                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                        End If
                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(CLASS_RENAMED(JUGYO(RR).CRLT(0).intC).strName, 4))
                        TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 1
                        TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = JUGYO(RR).CRLT(0).intC
                        PointY = CSng(SBL2 * 36)
                        If gintRColorFlg = 1 And gintTEIANColor = 1 Then
                            Picture2.ForeColor = ColorTranslator.FromOle(ROOM(JUGYO(RR).CRLT(0).intR).lngColor)
                        Else
                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                        End If
                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(ROOM(JUGYO(RR).CRLT(0).intR).strName, 4))
                        ' Only a room index above 0 adds a room record.
                        If JUGYO(RR).CRLT(0).intR > 0 Then
                            TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                            TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 2
                            TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = JUGYO(RR).CRLT(0).intR
                        End If
                    Next x
                    ' This is the same adjustment as in the TENA list: i moves to the lesson's
                    ' last period row.
                    i += CShort(TENAOSI.TeOSI(j).intLEN) - 1
                ElseIf TENAOSI.TeOSI(j).intSJ = 2 Then  '選択授業の場合
                    ' LL indexes Sentaku for this elective; its members come from CRLT(1) to
                    ' CRLT(intCRLTMAX).
                    LL = TENAOSI.TeOSI(j).intNum
                    CC = 0
                    ' CC is reset once per elective, so its number, name and tag are drawn across
                    ' its first member rows only.
                    For x = 1 To TENAOSI.TeOSI(j).intLEN
                        ' Here the flag position counts from intJnum, not from intKnum as in the
                        ' TENA list.
                        y = CInt(TENAOSI.TeOSI(j).intJnum) + x - 1
                        MSGFG = 0
                        ' SENTAKU and Sentaku name the same thing, since Visual Basic ignores case
                        ' in identifiers.
                        For s = 1 To CShort(Sentaku(LL).intCRLTMAX)
                            If VB.Mid(New String(SENTAKU(LL).CRLT(s).jFlg), y, 1) = "○" Then
                                i = i + 1
                                PointY = 0
                                PointY2 = (i - 1) * SBL
                                Picture2.ForeColor = ColorTranslator.FromOle(0)
                                ' As in the TENA list, the CC = 1 test comes first so the tag goes
                                ' on the row after the name.
                                If CC = 1 Then
                                    PointY = CSng(SBL2 * 3)
                                    If gintTEIANColor = 1 Then Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(200, 100, 0))
                                    Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "(" & "選択" & ")")
                                    CC = 2
                                End If
                                If CC = 0 Then
                                    Picture2.ForeColor = ColorTranslator.FromOle(0)
                                    Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, String.Format("{0:000}: ", j))
                                    If gintSColorFlg = 1 And gintTEIANColor = 1 Then
                                        Picture2.ForeColor = ColorTranslator.FromOle(SENTAKU(LL).lngColor)
                                    Else
                                        Picture2.ForeColor = ColorTranslator.FromOle(0)
                                    End If
                                    PointY = CSng(SBL2 * 2)
                                    Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(SENTAKU(LL).strName, 5))
                                    CC = 1
                                End If
                                ' The 連 mark, slot and arrow are drawn once per period, on its
                                ' first flagged member row.
                                If MSGFG = 0 Then
                                    MSGFG = 1
                                    If TENAOSI.TeOSI(j).intLEN > 1 Then
                                        PointY = CSng(SBL2 * 8)
                                        If gintTEIANColor = 1 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(80, 80, 255))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "連")
                                    End If
                                    PointY = CSng(SBL2 * 9)
                                    If TENAOSI.TeOSI(j).intSDD = 0 And TENAOSI.TeOSI(j).intSHH = 0 Then
                                        If gintTEIANColor = 1 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(255, 80, 0))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "＝残駒＝")
                                        Picture2.ForeColor = ColorTranslator.FromOle(0)
                                    Else
                                        If gintTEIANColor = 1 And TENAOSI.TeOSI(j).intSDD > 0 And TENAOSI.TeOSI(j).intSDD < 33 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSI.TeOSI(j).intSDD)))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        PointY = CSng(SBL2 * 10)
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrDay(CInt(TENAOSI.TeOSI(j).intSDD)), 2))
                                        If gintTEIANColor = 1 And TENAOSI.TeOSI(j).intSHH > 0 And TENAOSI.TeOSI(j).intSHH < 33 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSI.TeOSI(j).intSHH)))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        PointY = CSng(SBL2 * 12.5)
                                        ' The period shown is intSHH + x - 1, so each period of
                                        ' the elective shows its own period number.
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrHour(CInt(TENAOSI.TeOSI(j).intSHH) + x - 1), 2))
                                        Picture2.ForeColor = ColorTranslator.FromOle(0)
                                    End If
                                    PointY = CSng(SBL2 * 14)
                                    Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, " → ")
                                    PointY = CSng(SBL2 * 16.5)
                                    If TENAOSI.TeOSI(j).intDDD = 0 And TENAOSI.TeOSI(j).intDHH = 0 Then
                                        If gintTEIANColor = 1 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(VB.RGB(255, 80, 0))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "＝残駒＝")
                                    Else
                                        If gintTEIANColor = 1 And TENAOSI.TeOSI(j).intDDD > 0 And TENAOSI.TeOSI(j).intDDD < 33 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSI.TeOSI(j).intDDD)))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        PointY = CSng(SBL2 * 17.5)
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrDay(CInt(TENAOSI.TeOSI(j).intDDD)), 2))
                                        If gintTEIANColor = 1 And TENAOSI.TeOSI(j).intDHH > 0 And TENAOSI.TeOSI(j).intDHH < 33 Then
                                            Picture2.ForeColor = ColorTranslator.FromOle(glngColorTBL(CInt(TENAOSI.TeOSI(j).intDHH)))
                                        Else
                                            Picture2.ForeColor = ColorTranslator.FromOle(0)
                                        End If
                                        PointY = CSng(SBL2 * 20)
                                        Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, FSTRNW(gstrHour(CInt(TENAOSI.TeOSI(j).intDHH) + x - 1), 2))
                                    End If
                                End If
                                ' TenatblV is grown before each member row, keeping room for four
                                ' records.
                                Call TENAOSI.TenatblReDim(TENAOSI.TenatblVCnt + 5)
                                PointY = CSng(SBL2 * 21)
                                If gintTColorFlg = 1 And gintTEIANColor = 1 Then
                                    ' Colours for each member come from its own CRLT(s) indexes.
                                    Picture2.ForeColor = ColorTranslator.FromOle(TEACH(SENTAKU(LL).CRLT(s).intT).lngColor)
                                Else
                                    Picture2.ForeColor = ColorTranslator.FromOle(0)
                                End If
                                Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(TEACH(SENTAKU(LL).CRLT(s).intT).strName, 4))
                                If SENTAKU(LL).CRLT(s).intT > 0 Then
                                    TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                                    TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 4
                                    TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = SENTAKU(LL).CRLT(s).intT
                                End If
                                PointY = CSng(SBL2 * 26)
                                If gintLColorFlg = 1 And gintTEIANColor = 1 Then
                                    Picture2.ForeColor = ColorTranslator.FromOle(LESSON(SENTAKU(LL).CRLT(s).intL).lngColor)
                                Else
                                    Picture2.ForeColor = ColorTranslator.FromOle(0)
                                End If
                                Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(LESSON(SENTAKU(LL).CRLT(s).intL).strName, 4))
                                ' Subject and class are recorded for every member row; teacher and
                                ' room only when their index is above 0.
                                TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                                TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 3
                                TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = SENTAKU(LL).CRLT(s).intL
                                PointY = CSng(SBL2 * 32)
                                If gintCColorFlg = 1 And gintTEIANColor = 1 Then
                                    Picture2.ForeColor = ColorTranslator.FromOle(CLASS_RENAMED(SENTAKU(LL).CRLT(s).intC).lngColor)
                                Else
                                    Picture2.ForeColor = ColorTranslator.FromOle(0)
                                End If
                                Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(CLASS_RENAMED(SENTAKU(LL).CRLT(s).intC).strName, 4))
                                TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                                TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 1
                                TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = SENTAKU(LL).CRLT(s).intC
                                PointY = CSng(SBL2 * 36)
                                If gintRColorFlg = 1 And gintTEIANColor = 1 Then
                                    Picture2.ForeColor = ColorTranslator.FromOle(ROOM(SENTAKU(LL).CRLT(s).intR).lngColor)
                                Else
                                    Picture2.ForeColor = ColorTranslator.FromOle(0)
                                End If
                                Call PSTRMaker(PointY, PointY2, Picture2.Font, Picture2.ForeColor, g, "　" & FSTRNW(ROOM(SENTAKU(LL).CRLT(s).intR).strName, 4))
                                If SENTAKU(LL).CRLT(s).intR > 0 Then
                                    TENAOSI.TenatblVCnt = TENAOSI.TenatblVCnt + 1
                                    TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltV = 2
                                    TENAOSI.TenatblV(TENAOSI.TenatblVCnt).crltNumV = SENTAKU(LL).CRLT(s).intR
                                End If
                            End If
                        Next s
                    Next x
                End If
            Next j
            ' This needs selMAX above 1, so after the push-out cases set selMAX = 1 the block is
            ' skipped. It draws no footer line.
            If selNO < selMAX And selMAX > 1 Then
                ' No footer is drawn here, so PointY and PointY2 are set but not used for text.
                PointY2 = i * SBL
                PointY = 0
                If Not Picture2.ClientSize.Height = (i + 1) * SBL Then
                    Non_BUSY_J = CInt(Me.Height + SBL * (i + 1) - Picture2.ClientSize.Height)
                    ' This is the same picture height formula as in the TENA footer block.
                    Picture2.Height = CInt(Me.Height - (208 / GSngSysFntHRatio))
                End If
            End If
        End If
        ' Final fit for every list: i rows plus one more. Non_BUSY_J becomes the current form
        ' height plus the shortfall. Example: 4 rows at SBL = 12.5 need 62.5, so a picture 50 high
        ' grows the form by 12.5, rounded by CInt.
        If Not Picture2.ClientSize.Height = (i + 1) * SBL Then
            ' If an earlier block has already changed Picture2.Height, this test is checked
            ' against the new height, and when it still fails this value replaces the earlier
            ' Non_BUSY_J.
            Non_BUSY_J = CInt(Me.Height + SBL * (i + 1) - Picture2.ClientSize.Height)
            ' The picture height is taken from the form height before the form is resized below.
            Picture2.Height = CInt(Me.Height - (208 / GSngSysFntHRatio))
        End If
        ' Shows the finished image before the form height changes.
        Call Picture2.Refresh()
        ' The form is resized only when the target differs, so a list that already fits causes no
        ' resize.
        If Not Me.Height = Non_BUSY_J Then
            ' CallFromP2 is True only while this height change runs, so code reacting to the
            ' resize can tell it came from here.
            CallFromP2 = True
            ' The new height is applied while CallFromP2 is True and busy is still True.
            Me.Height = Non_BUSY_J
            ' CallFromP2 is cleared right after the assignment, so only code that runs during the
            ' resize sees it as True.
            CallFromP2 = False
        End If
        ' g is released only after Refresh and the resize.
        g.Dispose()


        ' busy is cleared last, after drawing, the Refresh and any resize have finished.
        busy = False
		
	End Sub
End Class

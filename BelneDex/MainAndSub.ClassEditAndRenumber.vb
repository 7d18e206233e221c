' Maintains the class, room and teacher tables held in module-level arrays, plus small helpers
' that split paths, decode 96-character option strings and count timetable slots. Deleting a class
' shifts later entries down and then calls ReNumClass. ReNumClass renumbers entries 1..n and
' remaps every stored reference through the temporary TranTBL. ReNumRoom and ReNumTeach repeat
' that pattern for rooms and teachers. These routines share the global counts and arrays, hold
' gintDAME at 1 while renumbering and restore it afterwards. The edit routines drop lessons or
' selected-subject slots tied to a CRLT, and ERASE_BY_CRLT resets per-slot state.
Imports System.Math
Partial Module MainAndSub

    ' フルパスをパスとファイル名に切り離す
    Public Sub SeparatePathAndFile(ByVal FullPath As String, Optional ByRef strGetPath As String = "", Optional ByRef strGetFile As String = "")
        ' Characters are peeled off the end one at a time until a separator or a two-character
        ' remainder is reached. For example, "C:\data\a.txt" gives path "C:\data\" and file
        ' "a.txt".
        Dim i As Integer = 0

        strGetPath = FullPath
        strGetFile = ""

        Do While Len(strGetPath) > 2 And Right$(strGetPath, 1) <> "\" And Right$(strGetPath, 1) <> "/" And Right$(strGetPath, 1) <> ":"
            strGetFile = Right$(strGetPath, 1) & strGetFile
            strGetPath = Left$(strGetPath, Len(strGetPath) - 1)
        Loop
        ' When no separator was found, as with "ab.txt" stopping at "ab", the path becomes the
        ' current directory with a trailing backslash and the file is the whole trimmed input. An
        ' input of "C:" keeps "C:" as the path with an empty file.
        If Right$(strGetPath, 1) <> "\" And Right$(strGetPath, 1) <> "/" And Right$(strGetPath, 1) <> ":" Then
            ' パス情報なし（カレントディレクトリ指定？）
            strGetPath = CurDir()
            If Right$(strGetPath, 1) <> "\" Then strGetPath = strGetPath & "\"
            strGetFile = Trim(FullPath)
        End If
    End Sub

    Public Sub subiddOptSet(ByRef iOPT As tbl1416, sOPT As String, ByVal FDflg As Integer)
        Dim sMB As String
        Dim ii1 As Integer
        Dim ii2 As Integer
        Dim SS As Integer

        ' Each of the 96 characters fills one cell of a 12-by-8 grid in row order. For example,
        ' SS=10 gives row Int(9/8)+1=2 and column (9 Mod 8)+1=2.
        For SS = 1 To 96
            ii1 = Int((SS - 1) / 8) + 1
            ii2 = ((SS - 1) Mod 8) + 1


            ' Mid$ past the end of a short string returns "", which clears the cell to 0. Any
            ' character not listed leaves the cell unchanged.
            sMB = Mid$(sOPT, SS, 1)
            Select Case sMB
                Case "0", " ", ""
                    iOPT.iNM(ii1, ii2) = 0
                Case "1", "2", "3", "4", "5", "6", "7", "8", "9"
                    iOPT.iNM(ii1, ii2) = 1
                Case "K"
                    iOPT.iNM(ii1, ii2) = 90
                Case "F"
                    ' F and S become plain 1 when FDflg is 0, and distinct codes otherwise.
                    If FDflg = 0 Then
                        iOPT.iNM(ii1, ii2) = 1
                    Else
                        iOPT.iNM(ii1, ii2) = 50
                    End If
                Case "S"
                    If FDflg = 0 Then
                        iOPT.iNM(ii1, ii2) = 1
                    Else
                        iOPT.iNM(ii1, ii2) = 52
                    End If
            End Select
        Next SS

    End Sub

    Public Sub subiddOptSetS(ByRef iOPT(,) As Integer, sOPT As String, ByVal FDflg As Integer)
        Dim sMB As String
        Dim ii1 As Integer
        Dim ii2 As Integer
        Dim SS As Integer

        ' Uses the same 96-to-12x8 mapping as subiddOptSet, but only "S" cells are written. All
        ' other cells keep their current values.
        For SS = 1 To 96
            ii1 = Int((SS - 1) / 8) + 1
            ii2 = ((SS - 1) Mod 8) + 1

            sMB = Mid$(sOPT, SS, 1)
            Select Case sMB
                Case "S"
                    If FDflg = 0 Then
                        iOPT(ii1, ii2) = 1
                    Else
                        iOPT(ii1, ii2) = 52
                    End If
            End Select
        Next SS
    End Sub
    '＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊
    '＊ KOMA カウント及び必要コマ判定
    '＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊＊
    Public Sub sCountKOMA()
        Dim SS As Integer, ZZ As Integer
        Try
            ' Both counters are reset first, so the early exit leaves them at zero.
            gintKOMA = 0
            gintNOKORI = 0
            If gintJyugyo = 0 And gintSJyugyo = 0 Then Exit Sub
            For SS = 1 To gintJyugyo
                For ZZ = 1 To JUGYO(SS).numMAX
                    ' A slot counts when intKnum equals intJnum. It also counts as remaining when
                    ' intDnum is still 0.
                    If JUGYO(SS).intKnum(ZZ) = JUGYO(SS).intJnum(ZZ) Then
                        gintKOMA = gintKOMA + 1
                        If JUGYO(SS).intDnum(ZZ) = 0 Then
                            gintNOKORI = gintNOKORI + 1
                        End If
                    End If
                Next ZZ
            Next SS
            For SS = 1 To gintSJyugyo
                For ZZ = 1 To Sentaku(SS).numMAX
                    If Sentaku(SS).intKnum(ZZ) = Sentaku(SS).intJnum(ZZ) Then
                        gintKOMA = gintKOMA + 1
                        ' Selected subjects count as remaining only when intHnum is 0 and the
                        ' subject has at least one CRLT entry.
                        If Sentaku(SS).intHnum(ZZ) = 0 Then
                            If Sentaku(SS).intCRLTMAX > 0 Then
                                gintNOKORI = gintNOKORI + 1
                            End If
                        End If
                    End If
                Next ZZ
            Next SS
        Catch ex As Exception
        End Try
    End Sub

    Public Function CopyClass(RemoveSJ As Boolean) As Boolean
        ' クラスコピー処理
        mdi2020.Instance.popCPASTE.Enabled = True
        ' Clones put the buffered class and its required counts apart from the live arrays, so
        ' later edits to the class do not alter the paste buffer.
        popupDEF1.popClass = Class_Renamed(popupDEF1.popCINDEX).Clones                       ' クラスエリア
        popupDEF1.popInClass = InClass2020(popupDEF1.popCINDEX).Clones                       ' クラス内必要人数
        popupDEF1.popInClass = InClass2020(popupDEF1.popCINDEX).Clones                       ' クラス内必要人数
        mdi2020.Instance.popCCUT.Enabled = True
        mdi2020.Instance.popCINS.Text = "挿入"
        ' A flag of 2 marks the buffer as holding a copy (1 is a cut), and DELClass sets it back to 0.
        popupDEF1.cutCFLG = 2
        ' The function never assigns a result, so it returns the Boolean default False.
        If RemoveSJ Then ' 関連する選択科目を解除する場合
        End If
    End Function

    Public Sub DELClass()
        Dim SS As Integer
        '画面上から消去処理
        TesuCNT = TesuCNT + 1 : ItteCount = ItteCount + 1
        gintUpdateFlg = 1

        ' For a middle class, every later entry moves down one slot. For example, with 5 classes
        ' and popCINDEX 2, entries 3..5 move to 2..4 and the count becomes 4. sItteC is called on
        ' each slot before that slot is overwritten. The last picture box is hidden because its
        ' slot is now unused.
        If popupDEF1.popCINDEX < gintClass Then
            frmClassA.Instance.Picture1(gintClass).Visible = False
            For SS = popupDEF1.popCINDEX + 1 To gintClass
                sItteC(SS - 1)
                Class_Renamed(SS - 1) = Class_Renamed(SS).Clones
                InClass2020(SS - 1) = InClass2020(SS).Clones
                InClass2020(SS - 1) = InClass2020(SS).Clones
            Next SS
            sItteC(gintClass) : gintClass = gintClass - 1
        Else
            frmClassA.Instance.Picture1(gintClass).Visible = False
            sItteC(gintClass) : gintClass = gintClass - 1
        End If
        mdi2020.Instance.popCCUT.Enabled = True
        mdi2020.Instance.popCINS.Text = "新規挿入"
        popupDEF1.cutCFLG = 0

        ' If the current pointer is now past the end, the form's Command3 handler is invoked
        ' directly to move it.
        If popupDEF1.gcurPoint > gintClass Then
            frmClassA.Instance.Command3_Click(frmClassA.Instance._Command3_1, New System.EventArgs())
        End If
        ' Renumbering must follow the shift so that stored class numbers match the new positions
        ' before repainting.
        ReNumClass()
        sfrmPaintALL()
        updateCJAJS()
        Exit Sub
    End Sub
    ''' <summary>
    ''' 選択済科目の指定されたコマを移動処理
    ''' </summary>
    ''' <param name="CRLT"></param>
    Public Sub SentakuEditAt(ByVal CRLT As tblCRLT)
        ' The loop reads from the unchanged Sentaku array but deletes from the copy. Positions
        ' seen by intId therefore stay stable while items are removed.
        Dim lstTemp As List(Of TblAllJYUGYO) = New List(Of TblAllJYUGYO)(Sentaku)
        Dim i As Integer, intId As Integer
        ' VB evaluates the For bound once, so decrementing gintSJyugyo inside the loop does not
        ' shorten it.
        For intId = 1 To gintSJyugyo
            i = lstTemp.IndexOf(Sentaku(intId))
            ' RemoveCRLT's result picks the action: -2 skips the item, -1 reinitializes it, 0
            ' deletes it and lowers the count, and a positive value only calls sItteS.
            Select Case lstTemp(i).RemoveCRLT(CRLT)
                Case -2
                    Continue For ' 該当する不可能アイテムが無い
                Case -1
                    Sentaku(intId).Initialize()
                Case 0
                    sItteS(intId)
                    lstTemp.Remove(Sentaku(intId))
                    gintSJyugyo -= 1
                Case Is > 0
                    sItteS(intId)
            End Select
        Next intId
        ' The surviving items replace Sentaku before SentakuPrepareAI runs.
        Sentaku = lstTemp.ToArray
        SentakuPrepareAI()
    End Sub

    ''' <summary>
    ''' 授業の指定されたコマを移動処理
    ''' </summary>
    ''' <param name="CRLT"></param>
    Public Sub JyugyoEditAt(ByVal CRLT As tblCRLT)
        Dim lstTemp As ArrayList = New ArrayList(JUGYO)
        Dim i As Integer, intId As Integer
        If gintJyugyo > 0 Then sItteJ(0)
        For intId = 1 To gintJyugyo
            i = lstTemp.IndexOf(JUGYO(intId))
            ' AndAlso binds tighter than OrElse, so a lesson is removed when any one nonzero C, L,
            ' R or T field equals the same field of CRLT. Zero fields never match. For example,
            ' intC=3 against CRLT.intC=3 removes the lesson even if the other fields differ.
            If JUGYO(intId).CRLT(0).intC <> 0 AndAlso JUGYO(intId).CRLT(0).intC = CRLT.intC OrElse
                JUGYO(intId).CRLT(0).intL <> 0 AndAlso JUGYO(intId).CRLT(0).intL = CRLT.intL OrElse
                JUGYO(intId).CRLT(0).intR <> 0 AndAlso JUGYO(intId).CRLT(0).intR = CRLT.intR OrElse
                JUGYO(intId).CRLT(0).intT <> 0 AndAlso JUGYO(intId).CRLT(0).intT = CRLT.intT Then
                lstTemp.RemoveAt(i)
                gintJyugyo -= 1
            End If
        Next intId
        JUGYO = lstTemp.ToArray(GetType(TblAllJYUGYO))
    End Sub

    Public Sub ReNumClass()
        Dim xx As Object
        Dim ZZ As Integer, SS As Integer
        Dim DAME As Integer

        ' gintDAME is forced to 1 for the duration and restored at the end.
        DAME = gintDAME : gintDAME = 1
        If BackFLG = 0 Then
            sItteC(0)
            If gintJyugyo > 0 Then sItteJ(0)
            If gintSJyugyo > 0 Then sItteS(0)
            If gintTeach > 0 Then sItteT(0)
        End If

        ' TranTBL maps each old number to its new position. For example, after class 2 of 5 is
        ' deleted, classes numbered 3, 4 and 5 sit at positions 2, 3 and 4. TranTBL(3)=2,
        ' TranTBL(4)=3 and TranTBL(5)=4, while TranTBL(2) stays 0. References to the deleted class
        ' therefore become 0.
        ReDim TranTBL(gintClass + 1)
        For SS = 1 To gintClass
            ' The table grows when an old number is past its bound, so that the index fits.
            If Class_Renamed(SS).intNum > UBound(TranTBL) Then
                ReDim Preserve TranTBL(Class_Renamed(SS).intNum + 1)
            End If
            TranTBL(Class_Renamed(SS).intNum) = SS
            ' Numbers are reassigned as 1..gintClass in array order.
            Class_Renamed(SS).intNum = SS
        Next SS

        '授業
        If gintJyugyo > 0 Then
            For SS = 1 To gintJyugyo
                ' Regular lessons keep their class in CRLT(0). Selected subjects keep it in slots
                ' 1..intCRLTMAX.
                JUGYO(SS).CRLT(0).intC = TranTBL(JUGYO(SS).CRLT(0).intC)
            Next SS
        End If

        '選択
        If gintSJyugyo > 0 Then
            For SS = 1 To gintSJyugyo
                For ZZ = 1 To Sentaku(SS).intCRLTMAX
                    Sentaku(SS).CRLT(ZZ).intC = TranTBL(Sentaku(SS).CRLT(ZZ).intC)
                Next ZZ
            Next SS
        End If

        '教師
        If gintTeach > 0 Then
            For SS = 1 To gintTeach
                ' A teacher's intRoom holds a class number here. A value past the end of TranTBL is
                ' reset to 0 and then maps to 0.
                If Teach(SS).intRoom > UBound(TranTBL) Then
                    sItteT(SS)
                    Teach(SS).intRoom = 0
                End If
                Teach(SS).intRoom = TranTBL(Teach(SS).intRoom)
            Next SS
        End If

        '再描画
        For Each xx In mdi2020.Instance.MdiChildren
            If xx.Name = "frmClassS" Then
                xx.lblClass.Text = CStr(TranTBL(Val(xx.lblClass.Text)))
                xx.frmClassS_Paint(xx)
            End If
        Next xx

        ' The table is released only after every reference, including the open windows, has been
        ' remapped.
        Erase TranTBL
        gintDAME = DAME

        sJSSETALL(True)
        sJSSETALL(True)
    End Sub

    Public Sub ReNumRoom()
        Dim xx As Object
        Dim ZZ As Integer, SS As Integer
        Dim DAME As Integer

        DAME = gintDAME : gintDAME = 1
        If BackFLG = 0 Then
            sItteR(0)
            If gintClass > 0 Then sItteC(0)
            If gintLesson > 0 Then sItteL(0)
            If gintJyugyo > 0 Then sItteJ(0)
            If gintSJyugyo > 0 Then sItteS(0)
        End If

        ' Works like ReNumClass, but for rooms. It also remaps the room held by each class and
        ' each lesson.
        ReDim TranTBL(gintRoom + 1)
        For SS = 1 To gintRoom
            If Room(SS).intNum > UBound(TranTBL) Then
                ReDim Preserve TranTBL(Room(SS).intNum + 1)
            End If
            TranTBL(Room(SS).intNum) = SS
            Room(SS).intNum = SS
        Next SS

        '授業
        If gintJyugyo > 0 Then
            For SS = 1 To gintJyugyo
                JUGYO(SS).CRLT(0).intR = TranTBL(JUGYO(SS).CRLT(0).intR)
            Next SS
        End If

        '選択
        If gintSJyugyo > 0 Then
            For SS = 1 To gintSJyugyo
                For ZZ = 1 To Sentaku(SS).intCRLTMAX
                    Sentaku(SS).CRLT(ZZ).intR = TranTBL(Sentaku(SS).CRLT(ZZ).intR)
                Next ZZ
            Next SS
        End If

        'クラス
        If gintClass > 0 Then
            For SS = 1 To gintClass
                Class_Renamed(SS).intRoom = TranTBL(Class_Renamed(SS).intRoom)
            Next SS
        End If

        '講座
        If gintLesson > 0 Then
            For SS = 1 To gintLesson
                Lesson(SS).intRoom = TranTBL(Lesson(SS).intRoom)
            Next SS
        End If

        '再描画
        For Each xx In mdi2020.Instance.MdiChildren
            ' Room windows are refreshed by calling their double-click handler after the label
            ' number is mapped.
            If xx.Name = "frmRoomS" Then
                xx.lblRoom.Text = CStr(TranTBL(Val(xx.lblRoom.Text)))
                xx.frmRoomS_DoubleClick(xx, New System.EventArgs())
            End If
        Next xx

        Erase TranTBL
        gintDAME = DAME

        sJSSETALL(True)
        sJSSETALL(True)
    End Sub

    Public Sub ReNumTeach()
        Dim xx As Object
        Dim ZZ As Integer, SS As Integer

        Dim DAME As Integer

        DAME = gintDAME : gintDAME = 1

        If BackFLG = 0 Then
            sItteT(0)
            If gintJyugyo > 0 Then sItteJ(0)
            If gintSJyugyo > 0 Then sItteS(0)
        End If


        ' Works like ReNumClass, but for teachers. It remaps the T field of lesson and
        ' selected-subject slots.
        ReDim TranTBL(gintTeach + 1)

        For SS = 1 To gintTeach
            If Teach(SS).intNum > UBound(TranTBL) Then
                ReDim Preserve TranTBL(Teach(SS).intNum + 1)
            End If
            TranTBL(Teach(SS).intNum) = SS
            Teach(SS).intNum = SS
        Next SS

        '授業
        If gintJyugyo > 0 Then
            For SS = 1 To gintJyugyo
                JUGYO(SS).CRLT(0).intT = TranTBL(JUGYO(SS).CRLT(0).intT)
            Next SS
        End If


        '選択
        If gintSJyugyo > 0 Then
            For SS = 1 To gintSJyugyo
                For ZZ = 1 To Sentaku(SS).intCRLTMAX
                    Sentaku(SS).CRLT(ZZ).intT = TranTBL(Sentaku(SS).CRLT(ZZ).intT)
                Next ZZ
            Next SS
        End If

        '再描画
        For Each xx In mdi2020.Instance.MdiChildren
            If xx.Name = "frmTeachS" Then
                xx.LblTeach.Text = CStr(TranTBL(Val(xx.LblTeach.Text)))
                xx.frmTeachS_DoubleClick(xx, New System.EventArgs())
            End If
        Next xx

        Erase TranTBL
        gintDAME = DAME

        sJSSETALL(True)
        sJSSETALL(True)
    End Sub


    '禁止割当
    Public Sub ERASE_BY_CRLT(ByVal CReplace As Boolean, ByVal RReplace As Boolean, ByVal LReplace As Boolean, ByVal TReplace As Boolean)
        Dim BasedItem As tblCRLT ' 基準となるCORT

        ' 基準データを設定
        BasedItem = New tblCRLT()
        ' Abs(-Not X) turns True into 0 and False into 1. Not False is True, which VB treats as
        ' -1, so its negation is 1. Each field of BasedItem is therefore 1 where that dimension is
        ' not to be replaced.
        BasedItem.intC = Abs(-Not CReplace)
        BasedItem.intR = Abs(-Not RReplace)
        BasedItem.intL = Abs(-Not LReplace)
        BasedItem.intT = Abs(-Not TReplace)
        ' 選択科目の禁止割当てを解除
        Sentaku = Array.ConvertAll(Sentaku, Function(TA As TblAllJYUGYO) As TblAllJYUGYO
                                                TA.DeadOrAliveCRLT(BasedItem)
                                                Return TA
                                            End Function)
        ' 授業の禁止割当てを解除
        JUGYO = Array.ConvertAll(JUGYO, Function(TA As TblAllJYUGYO) As TblAllJYUGYO
                                            TA.DeadOrAliveCRLT(BasedItem)
                                            Return TA
                                        End Function)
        ' Every NOKORI entry is replaced with a fresh tblNOKORI, and the array keeps its length.
        NOKORI = Array.ConvertAll(NOKORI, Function(NK As tblNOKORI) As tblNOKORI
                                              Return New tblNOKORI
                                          End Function)
        ' The intDnum and intHnum values of each lesson slot 1..numMAX are cleared.
        If gintJyugyo > 0 Then
            For JJ As Integer = 1 To gintJyugyo
                If JUGYO(JJ).numMAX = 0 Then Continue For
                For KK As Integer = 1 To JUGYO(JJ).numMAX
                    JUGYO(JJ).intDnum(KK) = 0 : JUGYO(JJ).intHnum(KK) = 0
                Next KK
            Next JJ
        End If
        If gintSJyugyo > 0 Then
            For JJ As Integer = 1 To gintSJyugyo
                ' Selected subjects are cleared only when they have at least one CRLT entry.
                If Sentaku(JJ).intCRLTMAX > 0 Then
                    For KK As Integer = 1 To Sentaku(JJ).numMAX
                        Sentaku(JJ).intDnum(KK) = 0 : Sentaku(JJ).intHnum(KK) = 0
                    Next KK
                End If
            Next JJ
        End If
    End Sub
End Module

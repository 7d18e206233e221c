' Defines the records used while settling a timetable proposal, and the routines that take lessons
' and elective courses out of time slots and put them back. A tblTEIAN names an item by intSJ (1
' for a lesson, otherwise an elective course), intNum and the block intJnum, and also holds its
' start slot, period count and room. subRSel fills TeTable with such records from one room's
' occupancy at a given day and hour, and opens frmRSel only when more than one distinct block is
' found. The sTei* routines apply the records through sJOutTujyo/sJSetTujyo or their …2
' counterparts, and each one removes before it places. subMakeJisyu uses the shared Jisyu* values
' to add or split a supplementary item, then zeroes them all and refreshes the screens.
Imports System.Runtime.CompilerServices

Partial Module TENAOSI
    ' Dictionary of Room -> Dictionary of (DD,HH) -> NeededVacancy
#Region "定案作業"
#Region "定案用"
    ''' <summary>
    ''' Every equality path (Equals, CompareTo, =, &lt;&gt; and the IEquatable implementation)
    ''' compares only intSJ, intNum and intJnum. Two records for the same block are therefore equal
    ''' even when their start slot, length or room differ.
    ''' </summary>
    Friend Structure tblTEIAN
        Implements IEquatable(Of tblTEIAN)
        Dim intEDABAN As Integer '枝番
        Dim intSJ As Int16 '1=授業,2=選択講座
        Dim intNum As Int16 '授業または選択講座のnum
        Dim intJnum As Int16 '13分割中のどの部分かを示すnum
        Dim intKnum As Int16 '2分割中のどの部分かを示すnum
        Dim intLEN As Integer '13分割中の占める数
        ''' <summary>
        ''' intSDD/intSHH hold the start day and first hour. IsThis62 and IsLikeNokori read them,
        ''' and subRSel sets them from the queried day and the block's first matching hour.
        ''' </summary>
        Dim intSDD As Int16
        Dim intSHH As Int16
        Dim intDDD As Int16
        Dim intDHH As Int16
        Dim intLeveL As Integer
        ''' <summary>
        ''' Despite the comment, subRSel stores Room(i).intLEN here, the same value it checks the
        ''' slot's occupancy count against.
        ''' </summary>
        Dim intRSel As Integer '選択できる教室の数
        ''' <summary>
        ''' Index of the room the record was collected from; subRSel copies it from
        ''' TeOSI(iOSI).intRR.
        ''' </summary>
        Dim intRR As Integer
        ''' <summary>
        ''' No routine here sets or clears these four, ClearAs included.
        ''' </summary>
        Dim intCNum, intRNum, intLNum, intTNum As Integer

        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Sub ClearAsInGTT(ByVal SDD As Integer, ByVal SHH As Integer)
            Me.intSJ = Nothing
            Me.intNum = Nothing
            Me.intJnum = Nothing
            Me.intKnum = Nothing
            Me.intLEN = Nothing
            Me.intSDD = SDD
            Me.intSHH = SHH
        End Sub
        ''' <summary>
        ''' Does the same as ClearAsInGTT and also zeroes intEDABAN, intDDD/intDHH, level, intRSel
        ''' and intRR. intCNum through intTNum are left untouched.
        ''' </summary>
        Friend Sub ClearAs(ByVal SDD As Integer, ByVal SHH As Integer)
            Me.intEDABAN = Nothing
            Me.intSJ = Nothing
            Me.intNum = Nothing
            Me.intJnum = Nothing
            Me.intKnum = Nothing
            Me.intLEN = Nothing
            Me.intSDD = SDD
            Me.intSHH = SHH
            Me.intDDD = Nothing
            Me.intDHH = Nothing
            Me.intLeveL = Nothing
            Me.intRSel = Nothing
            Me.intRR = Nothing
        End Sub
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Overloads Function Equals(ByVal other As tblTEIAN) As Boolean
            Return other.intSJ = intSJ AndAlso other.intNum = intNum AndAlso other.intJnum = intJnum
        End Function
        Friend Shared Function CompareTo(left As tblTEIAN, right As tblTEIAN) As Boolean
            Return left.intSJ = right.intSJ AndAlso left.intNum = right.intNum AndAlso left.intJnum = right.intJnum
        End Function
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Public Shared Operator =(ByVal left As tblTEIAN, ByVal right As tblTEIAN) As Boolean
            Return left.intSJ = right.intSJ AndAlso left.intNum = right.intNum AndAlso left.intJnum = right.intJnum
        End Operator
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Public Shared Operator <>(ByVal left As tblTEIAN, ByVal right As tblTEIAN) As Boolean
            ' By De Morgan this is exactly Not (left = right): the result is True when kind or
            ' number differ, or when the block differs.
            Return Not (left.intSJ = right.intSJ AndAlso left.intNum = right.intNum) OrElse left.intJnum <> right.intJnum
        End Operator
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function Clones() As tblTEIAN
            ' MemberwiseClone returns a boxed Object, which converts back to a tblTEIAN with the
            ' same field values.
            Return Me.MemberwiseClone()
        End Function
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function IsEmpty() As Boolean
            '全てのメンバーを調べるバージョン
            If Me.intSJ = Nothing AndAlso Me.intNum = Nothing AndAlso
                Me.intJnum = Nothing AndAlso Me.intKnum = Nothing AndAlso Me.intLEN = Nothing Then Return True
            Return False
        End Function
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function IsLikeNokori() As Boolean
            If Me.intSDD = Nothing AndAlso Me.intSHH = Nothing Then Return True
            Return False
        End Function
        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Friend Function IsThis62(ByVal jLen As Integer, ByVal IHT As Integer, ByVal iDD As Integer) As Boolean

            Return Me.intSDD > Nothing AndAlso Me.intSHH > Nothing AndAlso
                iDD = Me.intSDD AndAlso (Me.intSHH <= IHT AndAlso IHT <= Me.intSHH + jLen - 1)
        End Function

        <MethodImpl(MethodImplOptions.AggressiveInlining)>
        Private Overloads Function IEquatable_Equals(ByVal other As tblTEIAN) As Boolean Implements IEquatable(Of tblTEIAN).Equals
            Return other.intNum = intNum AndAlso other.intSJ = intSJ AndAlso other.intJnum = intJnum
        End Function

    End Structure
    Friend Structure tblJIKAN
        Dim DDx As Integer
        Dim HHx As Integer
        Friend Function Clones() As tblJIKAN
            Return Me.MemberwiseClone()
        End Function
    End Structure
    Friend Structure TenaDDS
        Dim sHH As Integer
        Dim sDD As Integer
        Dim sSJ As Integer
        Dim sJJ As Integer
        Dim sjNUM As Integer
        Dim sKnum As Integer
        Dim sLEN As Integer
        Dim sTC As Integer
        Dim sTT As Integer
        Dim sCC As Integer
        Dim sLL As Integer
        Dim sRR As Integer
        Dim sRk As Integer
        Dim sOPT As Integer
        Dim Shift As Integer
        Dim JNO As Integer
        Dim sCRLT As Integer 'CRLTの配列番口（0は防止）
        Friend Function Clones() As TenaDDS
            Return Me.MemberwiseClone()
        End Function
        ''' <summary>
        ''' True when sCC, sRR, sLL and sTT are all 0; the other fields are ignored.
        ''' </summary>
        Friend Function CRLTisEmpty() As Boolean
            Return Me.sCC = Nothing AndAlso Me.sRR = Nothing AndAlso Me.sLL = Nothing AndAlso Me.sTT = Nothing
        End Function
        ''' <summary>
        ''' An sRk of either 0 or 1 counts as cleared. sHH, sDD, sSJ, sjNUM, sKnum, sLEN and JNO are
        ''' not checked.
        ''' </summary>
        Friend Function IsCleared() As Boolean
            Return Me.sJJ = Nothing AndAlso Me.sCC = Nothing AndAlso Me.sTT = Nothing AndAlso
                Me.sRR = Nothing AndAlso Me.sLL = Nothing AndAlso (Me.sRk = 1 OrElse Me.sRk = Nothing) AndAlso
                Me.sTC = Nothing AndAlso Me.sOPT = Nothing AndAlso Me.Shift = Nothing AndAlso
                Me.sCRLT = Nothing
        End Function
    End Structure
    Friend Structure TenaTBL
        Dim SNumV As Integer
        Dim crltV As Integer
        Dim crltNumV As Integer
        Friend Function Clones() As TenaTBL
            Return Me.MemberwiseClone()
        End Function
    End Structure
#End Region
#End Region

#Region "定案作業用関数"
    ''' <summary>
    ''' Takes wkTeian2 and then wkTeian3 out of day i and puts wkTeian in. Each hour is j shifted by
    ''' the record's intJnum minus intKnum: j = 3, intJnum = 2, intKnum = 1 gives hour 4. Both
    ''' removals finish before the placement runs. A record whose intSJ is anything other than 1
    ''' goes to the elective routines.
    ''' </summary>
    Friend Sub sTeiIN2(ByRef wkTeian As tblTEIAN, ByRef wkTeian2 As tblTEIAN, ByRef wkTeian3 As tblTEIAN, ByRef i As Integer, ByRef j As Integer)
        Dim y As Integer = j + wkTeian2.intJnum - wkTeian2.intKnum
        If wkTeian2.intSJ = 1 Then '講座設定＝定案作業からの授業データ設定にてMOVE
            sJOutTujyo(wkTeian2.intNum, wkTeian2.intJnum, wkTeian2.intLEN, i, y)
        Else '講座設定＝定案作業からの選択講座データ設定にてMOVE
            sJOutTujyo2(wkTeian2.intNum, wkTeian2.intJnum, wkTeian2.intLEN, i, y)
        End If

        y = j + wkTeian3.intJnum - wkTeian3.intKnum
        If wkTeian3.intSJ = 1 Then
            sJOutTujyo(wkTeian3.intNum, wkTeian3.intJnum, wkTeian3.intLEN, i, y)
        Else
            sJOutTujyo2(wkTeian3.intNum, wkTeian3.intJnum, wkTeian3.intLEN, i, y)
        End If

        y = j + wkTeian.intJnum - wkTeian.intKnum
        If wkTeian.intSJ = 1 Then
            sJSetTujyo(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, i, y, wkTeian.intKnum)
        Else
            sJSetTujyo2(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, i, y)
        End If
    End Sub
    ''' <summary>
    ''' Takes wkTeian out and puts wkTeian2 in on day i, each at j + intJnum − intKnum. The
    ''' placement call also passes intKnum for lessons.
    ''' </summary>
    Friend Sub sTeiOUT(ByRef wkTeian As tblTEIAN, ByRef wkTeian2 As tblTEIAN, ByRef i As Integer, ByRef j As Integer)
        Dim y As Integer = j + wkTeian.intJnum - wkTeian.intKnum
        If wkTeian.intSJ = 1 Then '講座設定＝定案作業からの授業データ設定にてMOVE
            sJOutTujyo(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, i, y)
        Else '講座設定＝定案作業からの選択講座データ設定にてMOVE
            sJOutTujyo2(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, i, y)
        End If
        y = j + wkTeian2.intJnum - wkTeian2.intKnum
        If wkTeian2.intSJ = 1 Then '講座設定＝定案作業ajust2下からの授業データ設定にてMOVE
            sJSetTujyo(wkTeian2.intNum, wkTeian2.intJnum, wkTeian2.intLEN, i, y, wkTeian2.intKnum)
        Else '講座設定＝定案作業ajust2下からの選択講座データ設定にてMOVE
            sJSetTujyo2(wkTeian2.intNum, wkTeian2.intJnum, wkTeian2.intLEN, i, y)
        End If
    End Sub
    ''' <summary>
    ''' Unlike sTeiOUT, no offset is applied. wkTeian is removed at hour j exactly, and wkTeian2 is
    ''' placed at its own recorded start hour intSHH.
    ''' </summary>
    Friend Sub sTeiOUT_Next(ByRef wkTeian As tblTEIAN, ByRef wkTeian2 As tblTEIAN, ByRef i As Integer, ByRef j As Integer)
        Dim y As Integer = j
        If wkTeian.intSJ = 1 Then '講座設定＝定案作業からの授業データ設定にてMOVE
            sJOutTujyo(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, i, y)
        Else '講座設定＝定案作業からの選択講座データ設定にてMOVE
            sJOutTujyo2(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, i, y)
        End If
        y = wkTeian2.intSHH
        If wkTeian2.intSJ = 1 Then '講座設定＝定案作業ajust2下からの授業データ設定にてMOVE
            sJSetTujyo(wkTeian2.intNum, wkTeian2.intJnum, wkTeian2.intLEN, i, y, wkTeian2.intKnum)
        Else '講座設定＝定案作業ajust2下からの選択講座データ設定にてMOVE
            sJSetTujyo2(wkTeian2.intNum, wkTeian2.intJnum, wkTeian2.intLEN, i, y)
        End If
    End Sub
    ''' <summary>
    ''' Takes wkTeian out, then places wkTeian3 and after it wkTeian2 on day i, each at its own
    ''' offset hour.
    ''' </summary>
    Friend Sub sTeiOUT2(ByRef wkTeian As tblTEIAN, ByRef wkTeian2 As tblTEIAN, ByRef wkTeian3 As tblTEIAN, ByRef i As Integer, ByRef j As Integer)
        Dim y As Integer = j + wkTeian.intJnum - wkTeian.intKnum
        If wkTeian.intSJ = 1 Then '講座設定＝定案作業からの授業データ設定にてMOVE
            sJOutTujyo(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, i, y)
        Else '講座設定＝定案作業からの選択講座データ設定にてMOVE
            sJOutTujyo2(wkTeian.intNum, wkTeian.intJnum, wkTeian.intLEN, i, y)
        End If
        y = j + wkTeian3.intJnum - wkTeian3.intKnum
        If wkTeian3.intSJ = 1 Then '講座設定＝定案作業からの授業データ設定にてMOVE
            sJSetTujyo(wkTeian3.intNum, wkTeian3.intJnum, wkTeian3.intLEN, i, y, wkTeian3.intKnum)
        Else '講座設定＝定案作業からの選択講座データ設定にてMOVE
            sJSetTujyo2(wkTeian3.intNum, wkTeian3.intJnum, wkTeian3.intLEN, i, y)
        End If
        y = j + wkTeian2.intJnum - wkTeian2.intKnum
        If wkTeian2.intSJ = 1 Then '講座設定＝定案作業ajust2下からの授業データ設定にてMOVE
            sJSetTujyo(wkTeian2.intNum, wkTeian2.intJnum, wkTeian2.intLEN, i, y, wkTeian2.intKnum)
        Else '講座設定＝定案作業ajust2下からの選択講座データ設定にてMOVE
            sJSetTujyo2(wkTeian2.intNum, wkTeian2.intJnum, wkTeian2.intLEN, i, y)
        End If
    End Sub
    ''' <summary>
    ''' Recounts intLEN as the number of period entries of that lesson or course whose intJnum
    ''' matches. For example, entries with blocks {1,1,2} and intJnum = 1 give 2. The count starts
    ''' from 0, so an unmatched block yields 0.
    ''' </summary>
    Friend Sub sTeiLenSet(ByRef wkTeian2 As tblTEIAN)
        wkTeian2.intLEN = 0
        If wkTeian2.intSJ = 1 Then
            For j As Integer = 1 To JUGYO(wkTeian2.intNum).numMAX
                If JUGYO(wkTeian2.intNum).intJnum(j) = wkTeian2.intJnum Then
                    wkTeian2.intLEN += 1
                End If
            Next
        Else
            For j As Integer = 1 To Sentaku(wkTeian2.intNum).numMAX
                If Sentaku(wkTeian2.intNum).intJnum(j) = wkTeian2.intJnum Then
                    wkTeian2.intLEN += 1
                End If
            Next
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Reads the shared Jisyu* values and acts on JisyuSJ. When it is 0, it creates a new
    ''' one-period lesson. When it is 1, it detaches the chosen lesson period and reassigns it. Any
    ''' other value splits an elective course row. Every path except the cap exit then clears all
    ''' Jisyu* values, rebuilds with sJSSETALL and repaints.
    ''' </summary>
    Friend Sub subMakeJisyu()
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1
        Dim i As Integer
        Dim x As Integer
        If JisyuSJ = 0 Then
            sItteJ(0)
            Dim k As Integer = 0
            For i = 1 To gintLesson
                ' Reuses an existing lesson named 補充 or 自習監督 if one exists. Otherwise k stays 0
                ' and a new 自習監督 entry is appended.
                If Trim(Lesson(i).strName) = "補充" Or Trim(Lesson(i).strName) = "自習監督" Then
                    k = i
                    Exit For
                End If
            Next i
            If k = 0 Then
                gintLesson = gintLesson + 1
                k = gintLesson
                ' Lesson and InLesson2020 are re-dimensioned to one slot beyond the new count,
                ' keeping existing entries.
                ReDim Preserve Lesson(gintLesson + 1)
                InitTbLesson(Lesson)
                ReDim Preserve InLesson2020(gintLesson + 1)
                InitTbINand2(InLesson2020)
                Lesson(gintLesson) = tLesClones(New tblLesson(True))
                Lesson(gintLesson).strName = "自習監督"
                Lesson(gintLesson).strName1 = "自習"
                Lesson(gintLesson).strName2 = "自"
            End If
            gintJyugyo = gintJyugyo + 1 'MAX授業数＋１
            ReDim Preserve JUGYO(gintJyugyo + 1)
            InitTbJYUGYO(JUGYO)
            ' The new lesson has exactly one period at JisyuDD/JisyuHH with block and part 1 and
            ' HOPT 10, so fTKHantei rates it 1 and fSJHantei rates it 1.
            JUGYO(gintJyugyo).numMAX = 1
            JUGYO(gintJyugyo).intDnum(1) = JisyuDD
            JUGYO(gintJyugyo).intHnum(1) = JisyuHH
            JUGYO(gintJyugyo).intJnum(1) = 1
            JUGYO(gintJyugyo).intKnum(1) = 1
            JUGYO(gintJyugyo).intHOPT(1) = 10
            JUGYO(gintJyugyo).CRLT(0).intC = JisyuCC
            ' With no room given, the code first looks for a room whose trimmed name equals the
            ' class name. Failing that, it uses the room with the same index as the class when
            ' that index is within the room count. For example, class 3 with no name match and 10
            ' rooms gives room 3.
            If JisyuRR = Nothing Then
                For i = 1 To gintRoom
                    If Trim(Class_Renamed(JUGYO(gintJyugyo).CRLT(0).intC).strName) = Trim(Room(i).strName) Then
                        JisyuRR = i
                        Exit For
                    End If
                Next i
                If JisyuRR = Nothing And JUGYO(gintJyugyo).CRLT(0).intC <= gintRoom Then
                    JisyuRR = JUGYO(gintJyugyo).CRLT(0).intC
                End If
            End If
            JUGYO(gintJyugyo).CRLT(0).intR = JisyuRR
            JUGYO(gintJyugyo).CRLT(0).intL = k
            JUGYO(gintJyugyo).CRLT(0).intT = JisyuTTH
            JUGYO(gintJyugyo).strName = "補充"
        ElseIf JisyuSJ = 1 Then
            sItteJ(0)
            x = JisyuJJ
            Dim j_value As Integer = JisyuJJ
            Dim k_value As Integer = JisyuJnum
            Dim l_value As Integer = Nothing
            ' Removes the period at JisyuDD/JisyuHH; l_value starts at 0 and is passed as the
            ' length.
            sJOutTujyo(j_value, k_value, l_value, JisyuDD, JisyuHH)
            ' A lesson with more than one period is split first. The new lesson, taken as the last
            ' index gintJyugyo, is then the one reassigned and renamed. A single-period lesson is
            ' changed in place.
            If JUGYO(JisyuJJ).numMAX > 1 Then
                i = JisyuJJ
                fJSplit(i, JisyuJnum)
                x = gintJyugyo
            End If
            sJchange(x, 4, JisyuTT, JisyuTTH)
            JUGYO(x).strName = Trim("補:" & JUGYO(JisyuJJ).strName)

        Else 'JisyuSJ=2
            ' Course rows are capped at 50. When the cap is reached, a warning is shown, the count
            ' is clamped to 50, all Jisyu* values are zeroed and the routine exits without the
            ' refresh at the end.
            If Sentaku(JisyuJJ).intCRLTMAX >= 50 Then
                MsgBox("これ以上分割できません。処理を中断します", MsgBoxStyle.Exclamation, "分割可能数を超過しました")
                Sentaku(JisyuJJ).intCRLTMAX = 50
                JisyuTT = Nothing
                JisyuCC = Nothing
                JisyuLL = Nothing
                JisyuRR = Nothing
                JisyuSJ = Nothing
                JisyuJNO = Nothing
                JisyuJJ = Nothing
                JisyuJnum = Nothing
                JisyuKnum = Nothing
                JisyuHOPT = Nothing
                JisyuHH = Nothing
                JisyuDD = Nothing
                Exit Sub
            End If
            sItteS(JisyuJJ)
            ' A new row is appended as a copy of row JisyuJNO, names included.
            Sentaku(JisyuJJ).intCRLTMAX = Sentaku(JisyuJJ).intCRLTMAX + 1
            Sentaku(JisyuJJ).CRLT(Sentaku(JisyuJJ).intCRLTMAX) = Sentaku(JisyuJJ).CRLT(JisyuJNO).Clones
            Sentaku(JisyuJJ).JName(Sentaku(JisyuJJ).intCRLTMAX) = Sentaku(JisyuJJ).JName(JisyuJNO)
            Sentaku(JisyuJJ).JName1(Sentaku(JisyuJJ).intCRLTMAX) = Sentaku(JisyuJJ).JName1(JisyuJNO)
            Sentaku(JisyuJJ).JName2(Sentaku(JisyuJJ).intCRLTMAX) = Sentaku(JisyuJJ).JName2(JisyuJNO)
            With Sentaku(JisyuJJ)
                ' The new row's jFlg is blanked for every period. The single period JisyuJnum is
                ' then moved: its mark is cleared in the source row and set to ○ in the new one.
                For i = 1 To .numMAX
                    Mid(.CRLT(.intCRLTMAX).jFlg, i, 1) = "　"
                Next i
                Mid(.CRLT(JisyuJNO).jFlg, JisyuJnum, 1) = "　"
                Mid(.CRLT(.intCRLTMAX).jFlg, JisyuJnum, 1) = "○"
                sSchange(JisyuJJ, 4, JisyuTT, JisyuTTH, .intCRLTMAX)
            End With
            Sentaku(JisyuJJ).JName(Sentaku(JisyuJJ).intCRLTMAX) = Trim("補:" & Sentaku(JisyuJJ).JName(JisyuJNO))
        End If
        ' Zeroing these values ends the pending request, so a repeated call does nothing until
        ' they are set again.
        JisyuTT = Nothing
        JisyuCC = Nothing
        JisyuLL = Nothing
        JisyuRR = Nothing
        JisyuSJ = Nothing
        JisyuJNO = Nothing
        JisyuJJ = Nothing
        JisyuJnum = Nothing
        JisyuKnum = Nothing
        JisyuHOPT = Nothing
        JisyuHH = Nothing
        JisyuDD = Nothing
        sJSSETALL(False)
        sfrmPaintALL()
        System.Windows.Forms.Application.DoEvents()
    End Sub
#Region "定案用関数"


    ''' <summary>
    ''' Maps a HOPT code to a rank from 1 to 9. For example, 32 falls in 31–33 and gives 4. Codes
    ''' 14–19 and 34–39 have empty branches, and any unlisted code also returns 0.
    ''' </summary>
    Friend Function fTKHantei(ByRef iHOpt As Byte) As Integer
        Dim i As Integer = Nothing
        Select Case iHOpt
            Case 10 '(試行(固定に一番近い))
                i = 1
            Case 30 '(試行(教師に一番近い))
                i = 2
            Case 11, 12, 13
                i = 3
            Case 31, 32, 33
                i = 4
            Case 20
                i = 5
            Case 40
                i = 6
            Case 21, 22, 23
                i = 7
            Case 41, 42, 43
                i = 8
            Case 14, 15, 16, 17, 18, 19
            Case 34, 35, 36, 37, 38, 39
            Case 90 To 99
                i = 9
        End Select
        Return i
    End Function
    ''' <summary>
    ''' Returns 1 for 0, 10–13 and 20–23, and 2 for 30–33 and 40–43. Any other code gives 0.
    ''' </summary>
    Friend Function fSJHantei(ByRef iHOpt As Byte) As Integer
        Dim i As Integer = Nothing
        Select Case iHOpt
            Case 0, 10, 11, 12, 13, 20, 21, 22, 23
                i = 1
            Case 30, 31, 32, 33, 40, 41, 42, 43
                i = 2
        End Select
        Return i
    End Function
#End Region
#Region "定案作業用サブルーチン"
    ''' <summary>
    ''' Rebuilds TeTable with the distinct lesson and course blocks sitting in room
    ''' TeOSI(iOSI).intRR at day DD, hour HH. It does so only when the slot is full. If more than
    ''' one block is found, it records iOSI in gintiOSI and shows frmRSel modally over mdi2020.
    ''' </summary>
    Friend Sub subRSel(ByRef iOSI As Integer, ByVal DD As Integer, ByVal HH As Integer)
        ' Any runtime error, such as an index outside an array, makes execution continue at the
        ' next statement instead of stopping the routine.
        On Error Resume Next

        ' TeTable is emptied and its count reset first, so an early exit leaves an empty table.
        Array.Clear(TeTable, 0, TeTable.Length)
        gintTeTableMAX = 0
        Dim i As Integer
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim p As Integer
        Dim o As Integer
        Dim hOptData() As Int16 = {}
        If TeOSI(iOSI).intRR = Nothing Or TeOSI(iOSI).intRR > gintRoom Then Exit Sub

        i = TeOSI(iOSI).intRR
        ' 定案作業中、一時的な変化を反映するDictionaryから該当値の取得
        Dim AdditionalInfo As Int16 = Nothing
        ' If the per-room dictionary holds an entry for (DD, HH), TryUpdate lowers the stored
        ' value by one, but only while it still equals the value just read. The check below still
        ' uses the value as it was before the decrement. With no entry, the extra is 0.
        If Not (OsiDicDHRNeededVacancy Is Nothing) AndAlso OsiDicDHRNeededVacancy.ContainsKey(i) AndAlso OsiDicDHRNeededVacancy(i).TryGetValue(New Tuple(Of Integer, Integer)(DD, HH), AdditionalInfo) Then
            If OsiDicDHRNeededVacancy(i).TryUpdate(New Tuple(Of Integer, Integer)(DD, HH), AdditionalInfo - 1, AdditionalInfo) Then
            End If
        Else
            AdditionalInfo = 0
        End If
        ' Continues only when the occupancy count plus the extra reaches the room's intLEN. For
        ' example, 2 occupants + 1 extra against intLEN 3 gives 3 < 3 = False, so collection goes
        ' on.
        If InRoom2020(i).DDHH(DD)(HH).intNum(0) + AdditionalInfo < Room(i).intLEN Then Exit Sub

        ' intNum(0) holds the number of entries, and entries 1..that count are scanned.
        For z = 1 To InRoom2020(i).DDHH(DD)(HH).intNum(Nothing)
            Select Case InRoom2020(i).DDHH(DD)(HH).intHOPT(z)
                ' Only HOPT codes 10–13 and 30–33 are collected.
                Case 10, 11, 12, 13, 30, 31, 32, 33
                    gintTeTableMAX = gintTeTableMAX + 1
                    TeTable(gintTeTableMAX).intNum = InRoom2020(i).DDHH(DD)(HH).intNum(z)
                    ' A VB True is −1, so HOPT above 29 gives 1 − (−1) = 2 (course) and otherwise
                    ' 1 − 0 = 1 (lesson).
                    TeTable(gintTeTableMAX).intSJ = 1 - (InRoom2020(i).DDHH(DD)(HH).intHOPT(z) > 29)
                    TeTable(gintTeTableMAX).intJnum = InRoom2020(i).DDHH(DD)(HH).intJnum(z)
                    x = 0
                    ' A block already in the table sets x = 1. The count is then stepped back and
                    ' the slot is overwritten by the next match, so each (intSJ, intNum, intJnum)
                    ' appears once.
                    If gintTeTableMAX > 1 Then
                        For o = 1 To (gintTeTableMAX - 1)
                            If TeTable(o).intSJ = TeTable(gintTeTableMAX).intSJ And TeTable(o).intNum = TeTable(gintTeTableMAX).intNum And TeTable(o).intJnum = TeTable(gintTeTableMAX).intJnum Then
                                x = 1
                                Exit For
                            End If
                        Next
                    End If
                    If x = 0 Then
                        TeTable(gintTeTableMAX).intKnum = InRoom2020(i).DDHH(DD)(HH).intKnum(z)
                        TeTable(gintTeTableMAX).intLEN = Nothing
                        p = 0
                        If TeTable(gintTeTableMAX).intSJ = 1 Then
                            For j As Integer = 1 To JUGYO(TeTable(gintTeTableMAX).intNum).numMAX
                                If JUGYO(TeTable(gintTeTableMAX).intNum).intJnum(j) = TeTable(gintTeTableMAX).intJnum Then
                                    ' p keeps the hour of the first period of the block, which
                                    ' becomes intSHH. intLEN counts every period of the block.
                                    If p = Nothing Then
                                        p = JUGYO(TeTable(gintTeTableMAX).intNum).intHnum(j)
                                    End If
                                    TeTable(gintTeTableMAX).intLEN = TeTable(gintTeTableMAX).intLEN + 1
                                End If
                            Next
                        Else
                            For j As Integer = 1 To Sentaku(TeTable(gintTeTableMAX).intNum).numMAX
                                If Sentaku(TeTable(gintTeTableMAX).intNum).intJnum(j) = TeTable(gintTeTableMAX).intJnum Then
                                    If p = Nothing Then
                                        p = Sentaku(TeTable(gintTeTableMAX).intNum).intHnum(j)
                                    End If
                                    TeTable(gintTeTableMAX).intLEN = TeTable(gintTeTableMAX).intLEN + 1
                                End If
                            Next
                        End If
                        TeTable(gintTeTableMAX).intSDD = DD
                        TeTable(gintTeTableMAX).intSHH = p
                        TeTable(gintTeTableMAX).intDDD = Nothing
                        TeTable(gintTeTableMAX).intDHH = Nothing
                        TeTable(gintTeTableMAX).intRSel = Room(i).intLEN
                        TeTable(gintTeTableMAX).intRR = i
                    Else
                        gintTeTableMAX = gintTeTableMAX - 1
                    End If
            End Select
        Next
        ' With zero or one candidate there is nothing to choose from, so no dialog is shown.
        If gintTeTableMAX > 1 Then
            gintiOSI = iOSI
            Call frmRSel.Instance.ShowDialog(mdi2020.Instance)
        End If
    End Sub
#End Region


End Module

' Keeps a step-numbered history of the timetable master data so that edits can be undone and
' redone. Each sItte recorder appends deep-copied snapshots of one table to its own history array
' and stamps them with the module's TesuCNT. The tables are basic settings, options, classes,
' rooms, lessons, teachers, Sentaku and JUGYO entries. Every recorder then resets all eight
' ItteXNUMAX markers to the current tops, which cuts off redo past that point. sItteModosi walks
' each stack down through the entries of the current step, swapping live data with each snapshot;
' sItteModosiUndo walks forward and swaps them back, so an applied slot holds the state the next
' move over it needs. sItteCLEAR wipes the history or drops its oldest step, and sItteModosiTZN
' compares one placed entry with recent snapshots.
Imports System.String


Module ItteModosi


    ''' <summary>
    ''' Snapshot of the basic settings block. sItteK and sItteKWK fill it from the matching Define
    ''' globals, and undo and redo copy it back into them. Initialize must run before the record is
    ''' filled, because it allocates gintGakko with upper bound 6 and prepares gintKihon. The day
    ''' and hour name arrays are only ever set by assignment.
    ''' </summary>
    Structure ItteKIHONTBL
        ''' <summary>
        ''' Step number copied from the module's TesuCNT when the snapshot is taken. Undo and redo
        ''' pick the entries whose stamp equals the current step. The same field plays this role in
        ''' every Itte record type below.
        ''' </summary>
        Dim TesuCNT As Integer                'アクションカウンター
        Dim gintGakko() As Integer                 '学年による組み分け数
        Dim gstrGName As String           '学年の組み合わせ名
        Dim gintHiruyasumi As Integer           '昼休みの有無（0=あり なし＝番号）
        Dim gstrJName As String            '授業の時間割名
        Dim gintDay As Integer                 '時間割の日数
        Dim gstrDay() As String           '～曜日の名前
        Dim gintHour As Integer                '一日の時限数
        Dim gstrHour() As String          '～時間目の表示
        Dim gintMAX As Integer                '授業の総数
        Dim gstrLHRname As String          'ＨＲ名
        Dim gintKihon As Define.tbl1416        '参照TBLの授業名の長さ
        Public Sub Initialize()
            ReDim gintGakko(6)
            gintKihon.Initialize()
        End Sub
    End Structure

    ''' <summary>
    ''' Snapshot of the option and constraint settings, taken by sItteO and sItteOWK. Initialize
    ''' sizes gintOPTKam to rows 0..3 and columns 0..100. sItteOWK copies exactly that range element
    ''' by element, so that loop depends on this shape.
    ''' </summary>
    Structure ItteOPTTBL
        Dim TesuCNT As Integer                 'アクションカウンター
        Dim gintOPTKamMAX As Integer       '禁止組合せ数
        Dim gintOPTKam(,) As Integer        '禁止組合せ
        Dim gintSIKO As Integer               '教師優先順位
        Dim gintABC As Integer                'Ａ組＝１、ＢＣ組＝０
        Dim gintONAJI As Integer          '同時禁止クラス
        Dim gintOBIFLG As Integer             '重複登校禁止制約
        Dim gintOPTMAX As Integer         'クラスの制約
        Dim gintOPTREN As Integer         'クラスの制約
        Dim gintOPTRENBRK As Integer
        Dim gintOPTDBLV As Integer
        Dim gintOPTGOZEN As Integer       '終日禁止クラス
        Dim gintOPTYOKO As Integer            '横禁則クラス
        Dim gintTCLSRen As Integer        '教師クラス連続数
        Dim gintOPTMASK As Define.tbl1416           '制約マスク
        Public Sub Initialize()
            ' ReDim Preserve keeps any values already present. On a fresh record the array is
            ' Nothing, and the statement simply allocates it.
            ReDim Preserve gintOPTKam(3, 100)
            gintOPTMASK.Initialize()
        End Sub
        ''' <summary>
        ''' Returns an independent copy. MemberwiseClone copies every field, but the two array
        ''' fields would still refer to the same arrays as the source. Both are therefore replaced
        ''' with their own clones before returning, and since the elements are Integers, a shallow
        ''' Array.Clone is enough.
        ''' </summary>
        Public Function Clones() As ItteOPTTBL
            Dim cln As Object = Me.MemberwiseClone

            Clones = DirectCast(cln, ItteOPTTBL)

            Clones.gintOPTMASK.iNM = CType(Me.gintOPTMASK.iNM.Clone, Integer(,))
            Clones.gintOPTKam = CType(Me.gintOPTKam.Clone, Integer(,))

        End Function
    End Structure

    ''' <summary>
    ''' Snapshot of one class. gintClass holds how many classes existed at save time, and iNum holds
    ''' which class (1-based) the copy in Class_Renamed belongs to. The class's TblIN2020 record is
    ''' kept at the same index in ItteC1, and throughout this module the two arrays are resized and
    ''' shifted together.
    ''' </summary>
    Structure ItteClassTBL
        Dim TesuCNT As Integer
        Dim gintClass As Integer                      'クラス数（複数授業バー数）
        Dim iNum As Integer
        Dim Class_Renamed As Define.tblClass        'クラスマスター
        Public Sub Initialize()
            Class_Renamed.Initialize()
        End Sub
    End Structure

    ''' <summary>
    ''' Room counterpart of ItteClassTBL, with its companion records in ItteR1 and gintRoom holding
    ''' the room count at save time.
    ''' </summary>
    Structure ItteRoomTBL
        Dim TesuCNT As Integer
        Dim gintRoom As Integer
        Dim iNum As Integer
        ''' <summary>
        ''' Rooms use the same record type as classes, which is why tClaClones copies both.
        ''' </summary>
        Dim Room As Define.tblClass
        Public Sub Initialize()
            Room.Initialize()
        End Sub
    End Structure

    ''' <summary>
    ''' Lesson counterpart of ItteClassTBL. Its companion records live in ItteL1, and gintLesson
    ''' holds the lesson count at save time.
    ''' </summary>
    Structure ItteLessonTBL
        Dim TesuCNT As Integer
        Dim gintLesson As Integer
        Dim iNum As Integer
        Dim Lesson As Define.tblLesson
        Public Sub Initialize()
            Lesson.Initialize()
        End Sub
    End Structure

    ''' <summary>
    ''' Teacher counterpart of ItteClassTBL. Its companion records live in ItteT1, and the teacher
    ''' record is deep-copied through its own Clones method.
    ''' </summary>
    Structure ItteTeachTBL
        Dim TesuCNT As Integer
        Dim gintTeach As Integer
        Dim iNum As Integer
        Dim Teach As Define.tblTeach
        Public Sub Initialize()
            Teach.Initialize()
        End Sub
    End Structure
    ''' <summary>
    ''' Snapshot of one Sentaku entry. Unlike classes, rooms, lessons and teachers, it has no
    ''' companion TblIN2020 array, so only this structure is shifted and swapped.
    ''' </summary>
    Structure ItteSentakuTBL
        Dim TesuCNT As Integer
        Dim gintSJyugyo As Integer
        Dim iNum As Integer
        Dim Sentaku As Define2.TblAllJYUGYO
        Public Sub Initialize()
            Sentaku.Initialize()
        End Sub
    End Structure
    ''' <summary>
    ''' Snapshot of one JUGYO entry. Like Sentaku, it has no companion array, and its record is
    ''' deep-copied through Define.tJYUGYOClones.
    ''' </summary>
    Structure ItteJugyoTBL
        Dim TesuCNT As Integer
        Dim gintJyugyo As Integer                      '授業数
        Dim iNum As Integer
        Dim JUGYO As Define2.TblAllJYUGYO
        Public Sub Initialize()
            JUGYO.Initialize()
        End Sub
    End Structure

    ''' <summary>
    ''' When True, the recorders skip the call to sItteCLEAR that would otherwise drop the oldest
    ''' step once a stack passes its limit in mode gintItteFLG = 2.
    ''' </summary>
    Public GBoolCancelCLEAR As Boolean = False

    ''' <summary>
    ''' A value of 0 turns recording, undo and redo off, and sItteCLEAR then wipes everything. A
    ''' value of 2 makes the recorders cap each stack at its ItteXMAX by dropping the oldest step.
    ''' Any other nonzero value records without that cap.
    ''' </summary>
    Public gintItteFLG As Integer         '一手戻し切り替え
    ''' <summary>
    ''' Default for the ITV argument of sItteModosiTZN. A value of 1 compares only the current
    ''' step's snapshots; 2 compares every snapshot from the top of the stack down.
    ''' </summary>
    Public gintItteView As Integer
    ''' <summary>
    ''' Current step number. This module stamps it on snapshots, lowers it by one per undo and
    ''' raises it by one per redo, up to TesuCNTMAX. Nothing here raises it for a new edit, so every
    ''' snapshot taken before the next increment belongs to the same undoable step.
    ''' </summary>
    Public TesuCNT As Integer             '一手戻し　ワーク
    ''' <summary>
    ''' Highest step redo may return to. Each recorder sets it to TesuCNT, so a new edit makes
    ''' previously undone steps unreachable by redo.
    ''' </summary>
    Public TesuCNTMAX As Integer          '一手戻し　ワーク
    ''' <summary>
    ''' Undo refuses to run while this is 0 and lowers it by one per step. Redo raises it, and
    ''' sItteCLEAR lowers it when it drops the oldest step.
    ''' </summary>
    Public ItteCount As Integer        '一手戻し回数 = Undo回数
    ''' <summary>
    ''' Redo stops once ItteCount has climbed back to this value. Each recorder resets it to
    ''' ItteCount.
    ''' </summary>
    Public ItteCountMAX As Integer     '一手戻し回数 = Undo回数
    ''' <summary>
    ''' Set to 1 when the user agrees, after an allocation failure, to discard old history. From
    ''' then on the recorders' error handlers skip the dialog and take the clear-and-retry path
    ''' directly.
    ''' </summary>
    Public mMflg As Integer               'エラーフラグ

    ''' <summary>
    ''' History stacks, one per table, used from index 1 up to their ItteXNUM counters. Entries are
    ''' appended in recording order, so stamps rise or repeat with the index, and the undo and redo
    ''' walks rely on that order. The recorders never write slot 0.
    ''' </summary>
    Public ItteK() As ItteKIHONTBL         '移動マスター
    Public ItteO() As ItteOPTTBL           '制約マスター
    Public ItteC() As ItteClassTBL         '移動マスター
    ''' <summary>
    ''' Companion records for ItteC, matched index for index.
    ''' </summary>
    Public ItteC1() As Define2.TblIN2020
    Public ItteR() As ItteRoomTBL         '移動マスター
    Public ItteR1() As Define2.TblIN2020
    Public ItteL() As ItteLessonTBL         '移動マスター
    Public ItteL1() As Define2.TblIN2020
    Public ItteT() As ItteTeachTBL         '移動マスター
    Public ItteT1() As Define2.TblIN2020
    Public ItteS() As ItteSentakuTBL       'クラス一覧（複数クラス一覧に分割）一手戻し
    Public ItteJ() As ItteJugyoTBL        '移動マスター

    ''' <summary>
    ''' Work records that capture the live state of one item just before undo or redo overwrites it.
    ''' The captured state is then stored back into the history slot that was applied.
    ''' </summary>
    Public wkItteK As ItteKIHONTBL         '移動マスター
    Public wkItteO As ItteOPTTBL           '制約マスター
    Public wkItteC As ItteClassTBL         '移動マスター
    Public wkItteC1 As Define2.TblIN2020
    Public wkItteR As ItteRoomTBL         '移動マスター
    Public wkItteR1 As Define2.TblIN2020
    Public wkItteL As ItteLessonTBL         '移動マスター
    Public wkItteL1 As Define2.TblIN2020
    Public wkItteT As ItteTeachTBL         '移動マスター
    Public wkItteT1 As Define2.TblIN2020
    ''' <summary>
    ''' One-element arrays that sItteSWK and sItteJWK reallocate on every call.
    ''' </summary>
    Public wkItteS() As ItteSentakuTBL       'クラス一覧（複数クラス一覧に分割）一手戻し
    Public wkItteJ() As ItteJugyoTBL        '移動マスター

    ''' <summary>
    ''' Top used index of each stack; 0 means the stack is empty.
    ''' </summary>
    Public ItteKNUM As Integer
    Public ItteONUM As Integer
    Public ItteCNUM As Integer
    Public ItteRNUM As Integer
    Public ItteLNUM As Integer
    Public ItteTNUM As Integer
    Public ItteSNUM As Integer
    Public ItteJNUM As Integer

    ''' <summary>
    ''' Highest index redo may walk to in each stack. Undo leaves these unchanged so that undone
    ''' entries stay reachable, while any new recording resets all eight to the current tops.
    ''' </summary>
    Public ItteKNUMAX As Integer       '一手戻し最大
    Public ItteONUMAX As Integer       '一手戻し最大
    Public ItteCNUMAX As Integer       '一手戻し最大
    Public ItteRNUMAX As Integer       '一手戻し最大
    Public ItteLNUMAX As Integer       '一手戻し最大
    Public ItteTNUMAX As Integer       '一手戻し最大
    Public ItteSNUMAX As Integer       '一手戻し最大
    Public ItteJNUMAX As Integer       '一手戻し最大
    ''' <summary>
    ''' History limits, compared only when gintItteFLG is 2. This module reads them but does not
    ''' assign them.
    ''' </summary>
    Public ItteKMAX As Integer         '一手戻し最大
    Public ItteOMAX As Integer         '一手戻し最大
    Public ItteCMAX As Integer         '一手戻し最大
    Public ItteRMAX As Integer         '一手戻し最大
    Public ItteLMAX As Integer         '一手戻し最大
    Public ItteTMAX As Integer         '一手戻し最大
    Public ItteSMAX As Integer         '一手戻し最大
    Public ItteJMAX As Integer         '一手戻し最大

    ''' <summary>
    ''' Sets filled by sUpDispReg. Element 0 holds the count and elements 1..count hold the distinct
    ''' values, and appends stop at 199 values.
    ''' </summary>
    Public updateCC(200) As Integer          '更新クラスの発生
    Public updateRR(200) As Integer          '更新クラスの発生
    Public updateLL(200) As Integer          '更新クラスの発生
    Public updateTT(200) As Integer          '更新クラスの発生

    ''' <summary>
    ''' Deep copy of a basic-settings snapshot. Scalars and strings are copied directly and each
    ''' array is cloned, so later edits to either record cannot reach the other. The source's
    ''' gstrDay, gstrHour and gintKihon.iNM must be allocated, because Clone is called on them
    ''' without a Nothing check.
    ''' </summary>
    Public Function ItteKIHONTBLClones(ByVal target As ItteKIHONTBL) As ItteKIHONTBL
        ItteKIHONTBLClones = New ItteKIHONTBL
        ItteKIHONTBLClones.Initialize()
        ItteKIHONTBLClones.TesuCNT = target.TesuCNT
        ItteKIHONTBLClones.gintGakko = target.gintGakko.Clone
        ItteKIHONTBLClones.gstrGName = target.gstrGName
        ItteKIHONTBLClones.gintHiruyasumi = target.gintHiruyasumi
        ItteKIHONTBLClones.gstrJName = target.gstrJName
        ItteKIHONTBLClones.gintDay = target.gintDay
        ItteKIHONTBLClones.gstrDay = target.gstrDay.Clone
        ItteKIHONTBLClones.gintHour = target.gintHour
        ItteKIHONTBLClones.gstrHour = target.gstrHour.Clone
        ItteKIHONTBLClones.gintMAX = target.gintMAX
        ItteKIHONTBLClones.gstrLHRname = target.gstrLHRname
        ItteKIHONTBLClones.gintKihon.iNM = CType(target.gintKihon.iNM.Clone, Integer(,))
    End Function

    ''' <summary>
    ''' Field-by-field version of ItteOPTTBL.Clones. Initialize first allocates a 4 by 101
    ''' gintOPTKam, which is then replaced by a clone of the source's array, so the copy takes the
    ''' source's shape.
    ''' </summary>
    Public Function ItteOPTTBLClones(ByVal target As ItteOPTTBL) As ItteOPTTBL
        ItteOPTTBLClones = New ItteOPTTBL
        ItteOPTTBLClones.Initialize()
        ItteOPTTBLClones.TesuCNT = target.TesuCNT
        ItteOPTTBLClones.gintOPTKamMAX = target.gintOPTKamMAX
        ItteOPTTBLClones.gintOPTKam = CType(target.gintOPTKam.Clone, Integer(,))
        ItteOPTTBLClones.gintSIKO = target.gintSIKO
        ItteOPTTBLClones.gintABC = target.gintABC
        ItteOPTTBLClones.gintONAJI = target.gintONAJI
        ItteOPTTBLClones.gintOBIFLG = target.gintOBIFLG
        ItteOPTTBLClones.gintOPTMAX = target.gintOPTMAX
        ItteOPTTBLClones.gintOPTREN = target.gintOPTREN
        ItteOPTTBLClones.gintOPTRENBRK = target.gintOPTRENBRK
        ItteOPTTBLClones.gintOPTDBLV = target.gintOPTDBLV
        ItteOPTTBLClones.gintOPTGOZEN = target.gintOPTGOZEN
        ItteOPTTBLClones.gintOPTYOKO = target.gintOPTYOKO
        ItteOPTTBLClones.gintTCLSRen = target.gintTCLSRen
        ItteOPTTBLClones.gintOPTMASK.iNM = CType(target.gintOPTMASK.iNM.Clone, Integer(,))
    End Function

    ''' <summary>
    ''' Copies the header fields and deep-copies the class record through Define.tClaClones. The
    ''' ItteC1 companion record is not part of this structure, so callers copy it separately with
    ''' tINClones, as sItteCLEAR does.
    ''' </summary>
    Public Function ItteClassTBLClones(ByVal target As ItteClassTBL) As ItteClassTBL
        ItteClassTBLClones = New ItteClassTBL
        ItteClassTBLClones.Initialize()
        ItteClassTBLClones.TesuCNT = target.TesuCNT
        ItteClassTBLClones.gintClass = target.gintClass
        ItteClassTBLClones.iNum = target.iNum
        ItteClassTBLClones.Class_Renamed = Define.tClaClones(target.Class_Renamed)
    End Function
    ''' <summary>
    ''' Same as ItteClassTBLClones for a room; the room record goes through tClaClones because it
    ''' shares the class record type.
    ''' </summary>
    Public Function ItteRoomTBLClones(ByVal target As ItteRoomTBL) As ItteRoomTBL
        ItteRoomTBLClones = New ItteRoomTBL
        ItteRoomTBLClones.Initialize()
        ItteRoomTBLClones.TesuCNT = target.TesuCNT
        ItteRoomTBLClones.gintRoom = target.gintRoom
        ItteRoomTBLClones.iNum = target.iNum
        ItteRoomTBLClones.Room = Define.tClaClones(target.Room)
    End Function

    ''' <summary>
    ''' Same pattern for a lesson, using Define.tLesClones for the deep copy.
    ''' </summary>
    Public Function ItteLessonTBLClones(ByVal target As ItteLessonTBL) As ItteLessonTBL
        ItteLessonTBLClones = New ItteLessonTBL
        ItteLessonTBLClones.Initialize()
        ItteLessonTBLClones.TesuCNT = target.TesuCNT
        ItteLessonTBLClones.gintLesson = target.gintLesson
        ItteLessonTBLClones.iNum = target.iNum
        ItteLessonTBLClones.Lesson = Define.tLesClones(target.Lesson)
    End Function

    ''' <summary>
    ''' Same pattern for a teacher, using the teacher record's own Clones method.
    ''' </summary>
    Public Function ItteTeachTBLClones(ByVal target As ItteTeachTBL) As ItteTeachTBL
        ItteTeachTBLClones = New ItteTeachTBL
        ItteTeachTBLClones.Initialize()
        ItteTeachTBLClones.TesuCNT = target.TesuCNT
        ItteTeachTBLClones.gintTeach = target.gintTeach
        ItteTeachTBLClones.iNum = target.iNum
        ItteTeachTBLClones.Teach = target.Teach.Clones
    End Function

    ''' <summary>
    ''' Same pattern for a Sentaku snapshot, using the record's Clones method.
    ''' </summary>
    Public Function ItteSentakuTBLClones(ByVal target As ItteSentakuTBL) As ItteSentakuTBL
        ItteSentakuTBLClones = New ItteSentakuTBL
        ItteSentakuTBLClones.Initialize()
        ItteSentakuTBLClones.TesuCNT = target.TesuCNT
        ItteSentakuTBLClones.gintSJyugyo = target.gintSJyugyo
        ItteSentakuTBLClones.iNum = target.iNum
        ItteSentakuTBLClones.Sentaku = target.Sentaku.Clones
    End Function

    ''' <summary>
    ''' Same pattern for a JUGYO snapshot, using Define.tJYUGYOClones.
    ''' </summary>
    Public Function ItteJugyoTBLClones(ByVal target As ItteJugyoTBL) As ItteJugyoTBL
        ItteJugyoTBLClones = New ItteJugyoTBL
        ItteJugyoTBLClones.Initialize()
        ItteJugyoTBLClones.TesuCNT = target.TesuCNT
        ItteJugyoTBLClones.gintJyugyo = target.gintJyugyo
        ItteJugyoTBLClones.iNum = target.iNum
        ItteJugyoTBLClones.JUGYO = Define.tJYUGYOClones(target.JUGYO)
    End Function

    ''' <summary>
    ''' Adds the intC, intR, intL and intT fields of UpCRLT to updateCC, updateRR, updateLL and
    ''' updateTT, skipping values a list already holds. When no match is found, the For loop leaves
    ''' i one past the count, which is the append position; a match exits early with i no larger
    ''' than the count. Example: updateCC(0) = 2 with 7 and 9 stored and intC = 5 ends with i = 3,
    ''' so the count becomes 3 and updateCC(3) = 5. With intC = 9 the loop exits at i = 2 and
    ''' nothing is added.
    ''' </summary>
    Public Sub sUpDispReg(ByRef UpCRLT As Define2.tblCRLT)
        Dim i As Integer

        If updateCC(0) > 0 Then
            For i = 1 To updateCC(0)
                If updateCC(i) = UpCRLT.intC Then Exit For
            Next
        Else
            ' An empty list skips the search and appends at index 1.
            i = 1
        End If
        ' The i < 200 test keeps appends inside the 0..200 array, so a full list silently ignores
        ' new values.
        If i > updateCC(0) And i < 200 Then
            updateCC(0) = updateCC(0) + 1
            updateCC(i) = UpCRLT.intC
        End If
        ' Same search-then-append for the other three lists. Each block sets i itself before its
        ' test, because i carries over from the block above.
        If updateRR(0) > 0 Then
            For i = 1 To updateRR(0)
                If updateRR(i) = UpCRLT.intR Then Exit For
            Next
        Else
            i = 1
        End If
        If i > updateRR(0) And i < 200 Then
            updateRR(0) = updateRR(0) + 1
            updateRR(i) = UpCRLT.intR
        End If
        If updateLL(0) > 0 Then
            For i = 1 To updateLL(0)
                If updateLL(i) = UpCRLT.intL Then Exit For
            Next
        Else
            i = 1
        End If
        If i > updateLL(0) And i < 200 Then
            updateLL(0) = updateLL(0) + 1
            updateLL(i) = UpCRLT.intL
        End If
        If updateTT(0) > 0 Then
            For i = 1 To updateTT(0)
                If updateTT(i) = UpCRLT.intT Then Exit For
            Next
        Else
            i = 1
        End If
        If i > updateTT(0) And i < 200 Then
            updateTT(0) = updateTT(0) + 1
            updateTT(i) = UpCRLT.intT
        End If

    End Sub

    ''' <summary>
    ''' Records the current basic settings as one new entry on ItteK under the current step. After
    ''' storing, it enables both undo menu items. It also sets every stack's redo marker to its
    ''' current top.
    ''' </summary>
    Public Sub sItteK()
        Dim i As Integer
        ' Static so that the count of consecutive failures survives the Resume jumps. The handler
        ' sets it back to 0 when it stops retrying silently.
        Static wz As Integer

        gintUpdateFlg = 1
        On Error GoTo fError
        ' Returns when recording is off (gintItteFLG = 0) or gintModeFLG is 1. gintUpdateFlg is
        ' already 1 by then, so the update flag is raised even when nothing is recorded.
        If gintItteFLG = 0 Or gintModeFLG = 1 Then
            Exit Sub
        End If
        ' In mode 2 the stack is capped: once ItteKNUM is past ItteKMAX, the oldest step is
        ' dropped before adding, unless GBoolCancelCLEAR is set.
        If gintItteFLG = 2 Then
            If GBoolCancelCLEAR = False Then
                If ItteKNUM > ItteKMAX Then sItteCLEAR()
            End If
        End If

        ' A new recording moves the redo limits to the present, so redo cannot pass this point.
        ItteCountMAX = ItteCount
        TesuCNTMAX = TesuCNT
10:
        ' Label 10 is the retry point. After the handler asks for a clear, the allocation is
        ' attempted again on the shortened history.
        i = 0
        ' Grows the stack by one slot above the current top. The slots from ItteKNUM + 1 up are
        ' initialized so the new entry has its arrays allocated before the field copies.
        ReDim Preserve ItteK(ItteKNUM + 1)
        For ii As Integer = ItteKNUM + 1 To ItteK.Length - 1
            ItteK(ii).Initialize()
        Next

' The handler sets i to 1 when it gives up retrying silently. Execution that resumes through here
' calls sItteCLEAR, which with recording on drops the oldest step, and then jumps back to label
' 10.
OnError10:
        If i = 1 Then
            sItteCLEAR()
            GoTo 10
        End If

        ' The counter is raised before writing, so entries start at index 1 and slot 0 is left
        ' alone.
        ItteKNUM = ItteKNUM + 1
        ItteK(ItteKNUM).TesuCNT = TesuCNT  '一手戻し
        ' Arrays are cloned so that later edits to the live settings cannot alter the snapshot.
        ItteK(ItteKNUM).gintGakko = Define.gintGakko.Clone
        ItteK(ItteKNUM).gstrGName = Define.gstrGName
        ItteK(ItteKNUM).gintHiruyasumi = Define.gintHiruyasumi
        ItteK(ItteKNUM).gstrJName = Define.gstrJName
        ItteK(ItteKNUM).gintDay = Define.gintDay
        ItteK(ItteKNUM).gstrDay = Define.gstrDay.Clone
        ItteK(ItteKNUM).gstrLHRname = Define2.GSTRLHRname
        ItteK(ItteKNUM).gintHour = Define.gintHour
        ItteK(ItteKNUM).gstrHour = Define.gstrHour.Clone
        ItteK(ItteKNUM).gintMAX = Define.gintMAX
        ItteK(ItteKNUM).gintKihon.iNM = CType(Define.gintKihon.iNM.Clone, Integer(,))

        ' Both undo menu items become available once something has been recorded.
        mdi2020.Instance.menuItteModosi.Enabled = True
        mdi2020.Instance.menuIttecls.Enabled = True
        ItteKNUMAX = ItteKNUM
        ItteONUMAX = ItteONUM        '一手戻し
        ItteCNUMAX = ItteCNUM        '一手戻し
        ItteRNUMAX = ItteRNUM        '一手戻し
        ItteLNUMAX = ItteLNUM        '一手戻し
        ItteTNUMAX = ItteTNUM        '一手戻し
        ItteSNUMAX = ItteSNUM        '一手戻し
        ItteJNUMAX = ItteJNUM        '一手戻し

        Exit Sub

' The first four failures retry the failing statement with Resume. On the fifth failure, unless
' mMflg is already 1, a Yes/No dialog asks whether to discard old steps. Yes records the choice in
' mMflg and sets i, so that resuming with the next statement leads into the clear-and-retry code
' at OnError10. No resets the counter and retries the statement, and any other result leaves the
' sub. With mMflg already 1, the handler takes the clear-and-retry path without asking.
fError:
        wz = wz + 1
        If wz < 5 Then Resume
        If mMflg = 0 Then
            Select Case MsgBox("メモリ不足で一手戻しの記憶領域が確保できません。" & _
                     "古い手順を無効にしますか？　「いいえ」で再実行します。", _
                     MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "作業領域が不足しました")
                Case MsgBoxResult.Yes
                    wz = 0
                    i = 1
                    mMflg = 1
                    Resume Next
                Case MsgBoxResult.No
                    wz = 0
                    Resume
                Case Else
                    Exit Sub
            End Select
        End If
        wz = 0
        i = 1
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies the live basic settings into wkItteK, stamped with the current step. Undo and redo
    ''' call it just before overwriting the live settings from a history slot. They then store
    ''' wkItteK back into that slot, which turns the slot into the state needed to reverse the move.
    ''' </summary>
    Public Sub sItteKWK()

        wkItteK.Initialize()
        wkItteK.TesuCNT = TesuCNT  '一手戻し
        wkItteK.gintGakko = Define.gintGakko.Clone
        wkItteK.gstrGName = Define.gstrGName
        wkItteK.gintHiruyasumi = Define.gintHiruyasumi
        wkItteK.gstrJName = Define.gstrJName
        wkItteK.gintDay = Define.gintDay
        wkItteK.gstrDay = Define.gstrDay.Clone
        wkItteK.gstrLHRname = Define2.GSTRLHRname
        wkItteK.gintHour = Define.gintHour
        wkItteK.gstrHour = Define.gstrHour.Clone
        wkItteK.gintMAX = Define.gintMAX
        wkItteK.gintKihon.iNM = CType(Define.gintKihon.iNM.Clone, Integer(,))

    End Sub

    ''' <summary>
    ''' Records the option and constraint settings as a new ItteO entry. Gating, capping, redo reset
    ''' and error handling follow the same order as in sItteK, with label 20 as the retry point.
    ''' </summary>
    Public Sub sItteO()
        Dim i As Integer
        Static xa As Integer
        gintUpdateFlg = 1

        On Error GoTo fError
        If gintItteFLG = 0 Or gintModeFLG = 1 Then
            Exit Sub
        End If
        If gintItteFLG = 2 Then
            If GBoolCancelCLEAR = False Then
                If ItteONUM > ItteOMAX Then sItteCLEAR()
            End If
        End If

        ItteCountMAX = ItteCount
        TesuCNTMAX = TesuCNT

20:
        i = 0

        ReDim Preserve ItteO(ItteONUM + 1)  '制約マスター
        ' Only the new top slot is initialized here, whereas sItteK initializes every slot above
        ' the old top.
        ItteO(ItteONUM + 1).Initialize()

OnError20:
        If i = 1 Then
            sItteCLEAR()
            GoTo 20
        End If

        ItteONUM = ItteONUM + 1
        ItteO(ItteONUM).TesuCNT = TesuCNT  '一手戻し
        ItteO(ItteONUM).gintOPTKamMAX = Define.gintOPTKamMAX '禁止組合せ数
        ItteO(ItteONUM).gintOPTKam = CType(Define.gintOPTKam.Clone, Integer(,))
        ItteO(ItteONUM).gintSIKO = Define.gintSIKO '教師優先順位
        ItteO(ItteONUM).gintABC = Define.gintABC 'Ａ組＝１、ＢＣ組＝０
        ItteO(ItteONUM).gintONAJI = Define.gintONAJI '同時禁止クラス
        ' gintOBIFLG is read from prin, and the constraint mask below comes from Define.gintMASK;
        ' undo and redo write them back to the same places.
        ItteO(ItteONUM).gintOBIFLG = prin.gintOBIFLG '重複登校禁止制約
        ItteO(ItteONUM).gintOPTMAX = Define.gintOPTMAX 'クラスの制約
        ItteO(ItteONUM).gintOPTREN = Define.gintOPTREN 'クラスの制約
        ItteO(ItteONUM).gintOPTRENBRK = Define.gintOPTRENBRK
        ItteO(ItteONUM).gintOPTDBLV = Define.gintOPTDBLV
        ItteO(ItteONUM).gintOPTGOZEN = Define.gintOPTGOZEN '終日禁止クラス
        ItteO(ItteONUM).gintOPTYOKO = Define.gintOPTYOKO '横禁則クラス
        ItteO(ItteONUM).gintTCLSRen = Define.gintTCLSRen '教師クラス連続数
        ItteO(ItteONUM).gintOPTMASK.iNM = CType(Define.gintMASK.iNM.Clone, Integer(,)) '制約マスク

        mdi2020.Instance.menuItteModosi.Enabled = True
        mdi2020.Instance.menuIttecls.Enabled = True
        ItteKNUMAX = ItteKNUM            '一手戻し
        ItteONUMAX = ItteONUM            '一手戻し
        ItteCNUMAX = ItteCNUM            '一手戻し
        ItteRNUMAX = ItteRNUM            '一手戻し
        ItteLNUMAX = ItteLNUM            '一手戻し
        ItteTNUMAX = ItteTNUM            '一手戻し
        ItteSNUMAX = ItteSNUM            '一手戻し
        ItteJNUMAX = ItteJNUM            '一手戻し


        Exit Sub

' Same retry, ask, and clear-and-retry handling as in sItteK, with xa as the failure counter and
' OnError20 as the clear point.
fError:

        xa = xa + 1
        If xa < 5 Then Resume
        If mMflg = 0 Then

            Select Case MsgBox("メモリ不足で一手戻しの記憶領域が確保できません。" & _
                     "古い手順を無効にしますか？　「いいえ」で再実行します。", _
                     MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "作業領域が不足しました")
                Case MsgBoxResult.Yes
                    xa = 0
                    i = 1
                    mMflg = 1
                    Resume Next
                Case MsgBoxResult.No
                    xa = 0
                    Resume
                Case Else
                    Exit Sub
            End Select
        End If
        xa = 0
        i = 1
        Resume Next

    End Sub
    ''' <summary>
    ''' Fills wkItteO from the live option settings for the undo and redo swap. Initialize must run
    ''' first, because the copy loop writes into the 4 by 101 array it allocates.
    ''' </summary>
    Public Sub sItteOWK()

        wkItteO.Initialize()
        wkItteO.TesuCNT = TesuCNT     '一手戻し
        wkItteO.gintOPTKamMAX = Define.gintOPTKamMAX '禁止組合せ数
        ' Copies rows 0..3 and columns 0..100 one element at a time, so Define.gintOPTKam must
        ' reach at least those bounds or the indexing fails.
        For i As Integer = 0 To 100
            wkItteO.gintOPTKam(0, i) = Define.gintOPTKam(0, i)
            wkItteO.gintOPTKam(1, i) = Define.gintOPTKam(1, i)
            wkItteO.gintOPTKam(2, i) = Define.gintOPTKam(2, i)
            wkItteO.gintOPTKam(3, i) = Define.gintOPTKam(3, i)
        Next

        wkItteO.gintSIKO = Define.gintSIKO '教師優先順位
        wkItteO.gintABC = Define.gintABC 'Ａ組＝１、ＢＣ組＝０
        wkItteO.gintONAJI = Define.gintONAJI '同時禁止クラス
        wkItteO.gintOBIFLG = prin.gintOBIFLG '重複登校禁止制約
        wkItteO.gintOPTMAX = Define.gintOPTMAX 'クラスの制約
        wkItteO.gintOPTREN = Define.gintOPTREN 'クラスの制約
        wkItteO.gintOPTRENBRK = Define.gintOPTRENBRK
        wkItteO.gintOPTDBLV = Define.gintOPTDBLV
        wkItteO.gintOPTGOZEN = Define.gintOPTGOZEN '終日禁止クラス
        wkItteO.gintOPTYOKO = Define.gintOPTYOKO '横禁則クラス
        wkItteO.gintTCLSRen = Define.gintTCLSRen '教師クラス連続数
        wkItteO.gintOPTMASK.iNM = CType(Define.gintMASK.iNM.Clone, Integer(,)) '制約マスク
    End Sub

    ''' <summary>
    ''' Records classes. cNO = 0 snapshots every class 1..gintClass as consecutive entries, and any
    ''' other number records just that class; negative numbers are treated as 0. Each entry keeps
    ''' the class count at save time, the class number in iNum, and the matching InClass2020 record
    ''' in ItteC1. A number above gintClass still creates a stamped entry, but its class data stays
    ''' as initialized.
    ''' </summary>
    Public Sub sItteC(ByVal cNO As Integer)
        Dim i As Integer
        Static xb As Integer
        gintUpdateFlg = 1
        ' CCHGFlg3 is bumped even when recording is off, and it wraps from 10000 back to 1. For
        ' example, 10000 becomes 10001 and is reset to 1, so the value stays in 1..10000.
        CCHGFlg3 = CCHGFlg3 + 1           '変更検出用カウンター
        If CCHGFlg3 > 10000 Then CCHGFlg3 = 1
        On Error GoTo fError
        If gintItteFLG = 0 Or gintModeFLG = 1 Then
            Exit Sub
        End If
        If gintItteFLG = 2 Then
            If GBoolCancelCLEAR = False Then
                If ItteCNUM > ItteCMAX Then sItteCLEAR()
            End If
        End If
        ' Negative class numbers fall into the record-all-classes case.
        If cNO < 0 Then cNO = 0

        ItteCountMAX = ItteCount
        TesuCNTMAX = TesuCNT
50:
        i = 0
        ' Makes room for all classes. For example, ItteCNUM = 4 and gintClass = 3 give upper bound
        ' 7, and slots 5..7 will hold classes 1..3. Every slot from 0 up whose nested arrays are
        ' still Nothing is initialized, so the field copies and later clones find allocated
        ' arrays.
        If cNO = 0 Then
            ReDim Preserve ItteC(ItteCNUM + gintClass)
            ReDim Preserve ItteC1(ItteCNUM + gintClass)
            For ii As Integer = 0 To ItteCNUM + gintClass
                If ItteC(ii).Class_Renamed.iOPT.iNM Is Nothing Then ItteC(ii).Initialize()
                If ItteC1(ii).DDHH Is Nothing Then ItteC1(ii).Initialize()

            Next
        Else
            ' A single class needs only one more slot above the current top.
            ReDim Preserve ItteC(ItteCNUM + 1)
            ReDim Preserve ItteC1(ItteCNUM + 1)
            For ii As Integer = 0 To ItteCNUM + 1
                If ItteC(ii).Class_Renamed.iOPT.iNM Is Nothing Then ItteC(ii).Initialize()
                If ItteC1(ii).DDHH Is Nothing Then ItteC1(ii).Initialize()
            Next
        End If


OnError50:
        If i = 1 Then
            sItteCLEAR()
            GoTo 50
        End If

        ' Entries are written in class order, each stamped with the same step, so undo restores
        ' them together and in reverse.
        If cNO = 0 Then
            For ittei As Integer = 1 To gintClass
                ItteCNUM = ItteCNUM + 1
                ItteC(ItteCNUM).TesuCNT = TesuCNT  '一手戻し
                ItteC(ItteCNUM).gintClass = gintClass
                ItteC(ItteCNUM).iNum = ittei
                ItteC(ItteCNUM).Class_Renamed = Define.Class_Renamed(ittei).Clones
                ItteC1(ItteCNUM) = InClass2020(ittei).Clones
            Next
        Else

            ItteCNUM = ItteCNUM + 1
            ItteC(ItteCNUM).TesuCNT = TesuCNT  '一手戻し
            ItteC(ItteCNUM).gintClass = gintClass
            ItteC(ItteCNUM).iNum = cNO
            ' Numbers above gintClass have no live class to copy, so only the header fields are
            ' written for them.
            If cNO <= gintClass Then
                ItteC(ItteCNUM).Class_Renamed = Define.Class_Renamed(cNO).Clones
                ItteC1(ItteCNUM) = InClass2020(cNO).Clones
            End If

        End If


        mdi2020.Instance.menuItteModosi.Enabled = True
        mdi2020.Instance.menuIttecls.Enabled = True
        ItteKNUMAX = ItteKNUM            '一手戻し
        ItteONUMAX = ItteONUM            '一手戻し
        ItteCNUMAX = ItteCNUM            '一手戻し
        ItteRNUMAX = ItteRNUM            '一手戻し
        ItteLNUMAX = ItteLNUM            '一手戻し
        ItteTNUMAX = ItteTNUM            '一手戻し
        ItteSNUMAX = ItteSNUM            '一手戻し
        ItteJNUMAX = ItteJNUM            '一手戻し

        Exit Sub
' Same retry, ask, and clear-and-retry handling as in sItteK, with xb as the counter and OnError50
' as the clear point.
fError:

        xb = xb + 1
        If xb < 5 Then Resume
        If mMflg = 0 Then

            Select Case MsgBox("メモリ不足で一手戻しの記憶領域が確保できません。" & _
                     "古い手順を無効にしますか？　「いいえ」で再実行します。", _
                     MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "作業領域が不足しました")
                Case MsgBoxResult.Yes
                    xb = 0
                    i = 1
                    mMflg = 1
                    Resume Next
                Case MsgBoxResult.No
                    xb = 0
                    Resume
                Case Else
                    Exit Sub
            End Select
        End If
        xb = 0
        i = 1
        Resume Next
    End Sub

    ''' <summary>
    ''' Captures live class cNO and its InClass2020 record into wkItteC and wkItteC1 for the undo
    ''' and redo swap. The header fields are set on every call.
    ''' </summary>
    Public Sub sItteCWK(ByVal cNO As Integer, ByVal ExtraGint As Integer)

        wkItteC.TesuCNT = TesuCNT  '一手戻し
        wkItteC.iNum = cNO
        wkItteC.gintClass = gintClass
        ' The class data is copied only when cNO is at most ExtraGint + 1. Undo and redo pass the
        ' class count in use as ExtraGint.
        If cNO <= ExtraGint + 1 Then
            wkItteC.Class_Renamed = Define.tClaClones(Define.Class_Renamed(cNO))
            wkItteC1 = Define.tINClones(InClass2020(cNO))
        End If

    End Sub

    ''' <summary>
    ''' Records rooms exactly as sItteC records classes. It uses RCHGFlg3 as the change counter,
    ''' keeps InRoom2020 records in ItteR1, and uses label 60 as the retry point.
    ''' </summary>
    Public Sub sItteR(ByVal rNO As Integer)
        Dim i As Integer
        Static xc As Integer
        gintUpdateFlg = 1
        RCHGFlg3 = RCHGFlg3 + 1           '変更検出用カウンター
        If RCHGFlg3 > 10000 Then RCHGFlg3 = 1
        On Error GoTo fError

        If gintItteFLG = 0 Or gintModeFLG = 1 Then
            Exit Sub
        End If
        If gintItteFLG = 2 Then
            If GBoolCancelCLEAR = False Then
                If ItteRNUM > ItteRMAX Then sItteCLEAR()
            End If
        End If
        If rNO < 0 Then rNO = 0

        ItteCountMAX = ItteCount
        TesuCNTMAX = TesuCNT
60:
        i = 0


        If rNO = 0 Then
            ReDim Preserve ItteR(ItteRNUM + gintRoom)
            ReDim Preserve ItteR1(ItteRNUM + gintRoom)
        Else
            ReDim Preserve ItteR(ItteRNUM + 1)
            ReDim Preserve ItteR1(ItteRNUM + 1)
        End If
        ' The Nothing check runs over the whole array length, which covers the same slots as
        ' sItteC's explicit bounds.
        For ii As Integer = 0 To ItteR.Length - 1
            If ItteR(ii).Room.iOPT.iNM Is Nothing Then ItteR(ii).Initialize()
            If ItteR1(ii).DDHH Is Nothing Then ItteR1(ii).Initialize()
        Next

OnError60:
        If i = 1 Then
            sItteCLEAR()
            GoTo 60
        End If

        If rNO = 0 Then
            For ittei As Integer = 1 To gintRoom
                ItteRNUM = ItteRNUM + 1
                ItteR(ItteRNUM).TesuCNT = TesuCNT  '一手戻し
                ItteR(ItteRNUM).gintRoom = gintRoom
                ItteR(ItteRNUM).iNum = ittei
                ItteR(ItteRNUM).Room = Define.tClaClones(Define.Room(ittei))
                ItteR1(ItteRNUM) = Define.tINClones(InRoom2020(ittei))
            Next
        Else
            ItteRNUM = ItteRNUM + 1
            ItteR(ItteRNUM).TesuCNT = TesuCNT  '一手戻し
            ItteR(ItteRNUM).gintRoom = gintRoom
            ItteR(ItteRNUM).iNum = rNO
            If rNO <= gintRoom Then
                ItteR(ItteRNUM).Room = Define.tClaClones(Define.Room(rNO))
                ItteR1(ItteRNUM) = Define.tINClones(InRoom2020(rNO))
            End If

        End If

        mdi2020.Instance.menuItteModosi.Enabled = True
        mdi2020.Instance.menuIttecls.Enabled = True
        ItteKNUMAX = ItteKNUM            '一手戻し
        ItteONUMAX = ItteONUM            '一手戻し
        ItteCNUMAX = ItteCNUM            '一手戻し
        ItteRNUMAX = ItteRNUM            '一手戻し
        ItteLNUMAX = ItteLNUM            '一手戻し
        ItteTNUMAX = ItteTNUM            '一手戻し
        ItteSNUMAX = ItteSNUM            '一手戻し
        ItteJNUMAX = ItteJNUM            '一手戻し

        Exit Sub

' Same retry, ask, and clear-and-retry handling as in sItteK, with xc as the counter and OnError60
' as the clear point.
fError:

        xc = xc + 1
        If xc < 5 Then Resume
        If mMflg = 0 Then

            Select Case MsgBox("メモリ不足で一手戻しの記憶領域が確保できません。" & _
                     "古い手順を無効にしますか？　「いいえ」で再実行します。", _
                     MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "作業領域が不足しました")
                Case MsgBoxResult.Yes
                    xc = 0
                    i = 1
                    mMflg = 1
                    Resume Next
                Case MsgBoxResult.No
                    xc = 0
                    Resume
                Case Else
                    Exit Sub
            End Select
        End If
        xc = 0
        i = 1
        Resume Next

    End Sub

    ''' <summary>
    ''' Room counterpart of sItteCWK. ExtraGint defaults to -1, which limits the copy to rNO 0 or
    ''' below, so callers that want a real room captured must pass the room count.
    ''' </summary>
    Public Sub sItteRWK(ByVal rNO As Integer, Optional ByVal ExtraGint As Integer = -1)

        wkItteR.TesuCNT = TesuCNT  '一手戻し
        wkItteR.gintRoom = gintRoom
        wkItteR.iNum = rNO
        ' When the test fails, only the header fields of wkItteR are updated.
        If rNO <= ExtraGint + 1 Then
            wkItteR.Room = Define.tClaClones(Define.Room(rNO))
            wkItteR1 = Define.tINClones(InRoom2020(rNO))
        End If
    End Sub

    ''' <summary>
    ''' Records lessons the same way sItteC records classes. It uses LCHGFlg3 as the change counter,
    ''' keeps InLesson2020 records in ItteL1, and retries from label 60.
    ''' </summary>
    Public Sub sItteL(ByVal lNO As Integer)
        Dim i As Integer
        Static xd As Integer
        gintUpdateFlg = 1
        LCHGFlg3 = LCHGFlg3 + 1           '変更検出用カウンター
        If LCHGFlg3 > 10000 Then LCHGFlg3 = 1
        On Error GoTo fError
        If gintItteFLG = 0 Or gintModeFLG = 1 Then
            Exit Sub
        End If
        If gintItteFLG = 2 Then
            If GBoolCancelCLEAR = False Then
                If ItteLNUM > ItteLMAX Then sItteCLEAR()
            End If
        End If
        If lNO < 0 Then lNO = 0

        ItteCountMAX = ItteCount
        TesuCNTMAX = TesuCNT
60:
        i = 0


        If lNO = 0 Then
            ReDim Preserve ItteL(ItteLNUM + gintLesson)
            ReDim Preserve ItteL1(ItteLNUM + gintLesson)
        Else
            ReDim Preserve ItteL(ItteLNUM + 1)
            ReDim Preserve ItteL1(ItteLNUM + 1)
        End If
        For ii As Integer = 0 To ItteL.Length - 1
            If ItteL(ii).Lesson.iOPT.iNM Is Nothing Then ItteL(ii).Initialize()
            If ItteL1(ii).DDHH Is Nothing Then ItteL1(ii).Initialize()
        Next

OnError60:
        If i = 1 Then
            sItteCLEAR()
            GoTo 60
        End If

        If lNO = 0 Then
            For ittei As Integer = 1 To gintLesson
                ItteLNUM = ItteLNUM + 1
                ItteL(ItteLNUM).TesuCNT = TesuCNT  '一手戻し
                ItteL(ItteLNUM).gintLesson = gintLesson
                ItteL(ItteLNUM).iNum = ittei
                ItteL(ItteLNUM).Lesson = Define.Lesson(ittei).Clones
                ItteL1(ItteLNUM) = Define.tINClones(InLesson2020(ittei))
            Next
        Else
            ItteLNUM = ItteLNUM + 1
            ItteL(ItteLNUM).TesuCNT = TesuCNT  '一手戻し
            ItteL(ItteLNUM).gintLesson = gintLesson
            ItteL(ItteLNUM).iNum = lNO
            If lNO <= gintLesson Then
                ItteL(ItteLNUM).Lesson = Define.tLesClones(Define.Lesson(lNO))
                ItteL1(ItteLNUM) = Define.tINClones(InLesson2020(lNO))
            End If

        End If

        mdi2020.Instance.menuItteModosi.Enabled = True
        mdi2020.Instance.menuIttecls.Enabled = True
        ItteKNUMAX = ItteKNUM            '一手戻し
        ItteONUMAX = ItteONUM            '一手戻し
        ItteCNUMAX = ItteCNUM            '一手戻し
        ItteRNUMAX = ItteRNUM            '一手戻し
        ItteLNUMAX = ItteLNUM            '一手戻し
        ItteTNUMAX = ItteTNUM            '一手戻し
        ItteSNUMAX = ItteSNUM            '一手戻し
        ItteJNUMAX = ItteJNUM            '一手戻し

        Exit Sub

' Same retry, ask, and clear-and-retry handling as in sItteK, with xd as the counter.
fError:

        xd = xd + 1
        If xd < 5 Then Resume
        If mMflg = 0 Then

            Select Case MsgBox("メモリ不足で一手戻しの記憶領域が確保できません。" & _
                     "古い手順を無効にしますか？　「いいえ」で再実行します。", _
                     MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "作業領域が不足しました")
                Case MsgBoxResult.Yes
                    xd = 0
                    i = 1
                    mMflg = 1
                    Resume Next
                Case MsgBoxResult.No
                    xd = 0
                    Resume
                Case Else
                    Exit Sub
            End Select
        End If
        xd = 0
        i = 1
        Resume Next

    End Sub

    ''' <summary>
    ''' Lesson counterpart of sItteCWK. With the default ExtraGint of -1, only lNO 0 or below gets
    ''' its data captured.
    ''' </summary>
    Public Sub sItteLWK(ByVal lNO As Integer, Optional ByVal ExtraGint As Integer = -1)

        wkItteL.TesuCNT = TesuCNT  '一手戻し
        wkItteL.gintLesson = gintLesson
        wkItteL.iNum = lNO
        If lNO <= ExtraGint + 1 Then
            wkItteL.Lesson = Define.tLesClones(Define.Lesson(lNO))
            wkItteL1 = Define.tINClones(InLesson2020(lNO))
        End If

    End Sub

    ''' <summary>
    ''' Records teachers like sItteC records classes. It uses TCHGFlg3 as the change counter, keeps
    ''' InTeach2020 records in ItteT1, and retries from label 70.
    ''' </summary>
    Public Sub sItteT(ByVal tNO As Integer)
        Dim i As Integer
        Static xe As Integer
        gintUpdateFlg = 1

        TCHGFlg3 = TCHGFlg3 + 1           '変更検出用カウンター
        If TCHGFlg3 > 10000 Then TCHGFlg3 = 1
        On Error GoTo fError

        If gintItteFLG = 0 Or gintModeFLG = 1 Then
            Exit Sub
        End If
        If gintItteFLG = 2 Then
            If GBoolCancelCLEAR = False Then
                If ItteTNUM > ItteTMAX Then sItteCLEAR()
            End If
        End If
        If tNO < 0 Then tNO = 0

        ItteCountMAX = ItteCount
        TesuCNTMAX = TesuCNT

70:
        i = 0


        If tNO = 0 Then
            ReDim Preserve ItteT(ItteTNUM + gintTeach)
            ReDim Preserve ItteT1(ItteTNUM + gintTeach)
        Else
            ReDim Preserve ItteT(ItteTNUM + 1)
            ReDim Preserve ItteT1(ItteTNUM + 1)
        End If
        For ii As Integer = 0 To ItteT.Length - 1
            If ItteT(ii).Teach.iOPT.iNM Is Nothing Then ItteT(ii).Initialize()
            If ItteT1(ii).DDHH Is Nothing Then ItteT1(ii).Initialize()
        Next

OnError70:
        If i = 1 Then
            sItteCLEAR()
            GoTo 70
        End If

        If tNO = 0 Then
            For ittei As Integer = 1 To gintTeach
                ItteTNUM = ItteTNUM + 1
                ItteT(ItteTNUM).TesuCNT = TesuCNT  '一手戻し
                ItteT(ItteTNUM).gintTeach = gintTeach
                ItteT(ItteTNUM).iNum = ittei
                ItteT(ItteTNUM).Teach = Define.Teach(ittei).Clones
                ItteT1(ItteTNUM) = Define.tINClones(InTeach2020(ittei))
            Next
        Else
            ItteTNUM = ItteTNUM + 1
            ItteT(ItteTNUM).TesuCNT = TesuCNT  '一手戻し
            ItteT(ItteTNUM).gintTeach = gintTeach
            ItteT(ItteTNUM).iNum = tNO
            If tNO <= gintTeach Then
                ItteT(ItteTNUM).Teach = Define.Teach(tNO).Clones
                ItteT1(ItteTNUM) = Define.tINClones(InTeach2020(tNO))
            End If

        End If

        mdi2020.Instance.menuItteModosi.Enabled = True
        mdi2020.Instance.menuIttecls.Enabled = True
        ItteKNUMAX = ItteKNUM            '一手戻し
        ItteONUMAX = ItteONUM            '一手戻し
        ItteCNUMAX = ItteCNUM            '一手戻し
        ItteRNUMAX = ItteRNUM            '一手戻し
        ItteLNUMAX = ItteLNUM            '一手戻し
        ItteTNUMAX = ItteTNUM            '一手戻し
        ItteSNUMAX = ItteSNUM            '一手戻し
        ItteJNUMAX = ItteJNUM            '一手戻し

        Exit Sub

' Same retry, ask, and clear-and-retry handling as in sItteK, with xe as the counter and OnError70
' as the clear point.
fError:

        xe = xe + 1
        If xe < 5 Then Resume
        If mMflg = 0 Then

            Select Case MsgBox("メモリ不足で一手戻しの記憶領域が確保できません。" & _
                     "古い手順を無効にしますか？　「いいえ」で再実行します。", _
                     MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "作業領域が不足しました")
                Case MsgBoxResult.Yes
                    xe = 0
                    i = 1
                    mMflg = 1
                    Resume Next
                Case MsgBoxResult.No
                    xe = 0
                    Resume
                Case Else
                    Exit Sub
            End Select
        End If
        xe = 0
        i = 1
        Resume Next

    End Sub

    ''' <summary>
    ''' Teacher counterpart of sItteCWK.
    ''' </summary>
    Public Sub sItteTWK(ByVal tNO As Integer, Optional ByVal ExtraGint As Integer = -1)

        ' wkItteT1 is reset first, so when no teacher is captured the companion work record holds
        ' initialized data rather than an earlier capture.
        wkItteT1.Initialize()
        wkItteT.TesuCNT = TesuCNT  '一手戻し
        wkItteT.gintTeach = gintTeach
        wkItteT.iNum = tNO
        If tNO <= ExtraGint + 1 Then
            wkItteT.Teach = Define.Teach(tNO).Clones
            wkItteT1 = Define.tINClones(InTeach2020(tNO))
        End If
    End Sub

    ''' <summary>
    ''' Records Sentaku entries like the other per-item recorders, but with no companion array and
    ''' no change counter. Label 80 is the retry point.
    ''' </summary>
    Public Sub sItteS(ByVal SNo As Integer)
        Dim i As Integer
        Static xf As Integer
        gintUpdateFlg = 1
        On Error GoTo fError

        If gintItteFLG = 0 Or gintModeFLG = 1 Then
            Exit Sub
        End If
        If gintItteFLG = 2 Then
            If GBoolCancelCLEAR = False Then
                If ItteSNUM > ItteSMAX Then sItteCLEAR()
            End If
        End If
        If SNo < 0 Then SNo = 0

        ItteCountMAX = ItteCount
        TesuCNTMAX = TesuCNT

80:
        i = 0

        ' New slots are initialized outright, not only when their arrays are Nothing, and only the
        ' slots above the old top are touched.
        If SNo = 0 Then
            ReDim Preserve ItteS(ItteSNUM + gintSJyugyo)
            For ii As Integer = ItteSNUM + 1 To ItteSNUM + gintSJyugyo
                ItteS(ii).Initialize()
            Next
        Else
            ReDim Preserve ItteS(ItteSNUM + 1)
            For ii As Integer = ItteSNUM + 1 To ItteSNUM + 1
                ItteS(ii).Initialize()
            Next
        End If

OnError80:
        If i = 1 Then
            sItteCLEAR()
            GoTo 80
        End If

        If SNo = 0 Then
            For ittei As Integer = 1 To gintSJyugyo
                ItteSNUM = ItteSNUM + 1
                ItteS(ItteSNUM).TesuCNT = TesuCNT  '一手戻し
                ItteS(ItteSNUM).gintSJyugyo = gintSJyugyo
                ItteS(ItteSNUM).iNum = ittei
                ItteS(ItteSNUM).Sentaku = Define.Sentaku(ittei).Clones
            Next
        Else
            ItteSNUM = ItteSNUM + 1
            ItteS(ItteSNUM).TesuCNT = TesuCNT  '一手戻し
            ItteS(ItteSNUM).gintSJyugyo = gintSJyugyo
            ItteS(ItteSNUM).iNum = SNo
            If SNo <= gintSJyugyo Then
                ItteS(ItteSNUM).Sentaku = Define.Sentaku(SNo).Clones
            End If
        End If

        mdi2020.Instance.menuItteModosi.Enabled = True
        mdi2020.Instance.menuIttecls.Enabled = True
        ItteKNUMAX = ItteKNUM            '一手戻し
        ItteONUMAX = ItteONUM            '一手戻し
        ItteCNUMAX = ItteCNUM            '一手戻し
        ItteRNUMAX = ItteRNUM            '一手戻し
        ItteLNUMAX = ItteLNUM            '一手戻し
        ItteTNUMAX = ItteTNUM            '一手戻し
        ItteSNUMAX = ItteSNUM            '一手戻し
        ItteJNUMAX = ItteJNUM            '一手戻し

        Exit Sub

' Same retry, ask, and clear-and-retry handling as in sItteK, with xf as the counter and OnError80
' as the clear point.
fError:
        xf = xf + 1
        If xf < 5 Then Resume
        If mMflg = 0 Then

            Select Case MsgBox("メモリ不足で一手戻しの記憶領域が確保できません。" & _
                     "古い手順を無効にしますか？　「いいえ」で再実行します。", _
                     MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "作業領域が不足しました")
                Case MsgBoxResult.Yes
                    xf = 0
                    i = 1
                    mMflg = 1
                    Resume Next
                Case MsgBoxResult.No
                    xf = 0
                    Resume
                Case Else
                    Exit Sub
            End Select
        End If
        xf = 0
        i = 1
        Resume Next

    End Sub

    ''' <summary>
    ''' Rebuilds wkItteS as a one-element array and fills element 0 for the undo and redo swap. The
    ''' Sentaku copy is made only when SNo is at most ExtraGint + 1.
    ''' </summary>
    Public Sub sItteSWK(ByVal SNo As Integer, Optional ByVal ExtraGint As Integer = -1)
        ReDim wkItteS(0)
        wkItteS(0).Initialize()
        wkItteS(0).TesuCNT = TesuCNT  '一手戻し
        wkItteS(0).gintSJyugyo = gintSJyugyo
        wkItteS(0).iNum = SNo
        If SNo <= ExtraGint + 1 Then wkItteS(0).Sentaku = Define.Sentaku(SNo).Clones
    End Sub

    ''' <summary>
    ''' Records JUGYO entries with the same gating, capping and redo reset as the other recorders,
    ''' with label 90 as the retry point.
    ''' </summary>
    Public Sub sItteJ(ByVal JNO As Integer)
        Dim i As Integer
        Static xg As Integer
        gintUpdateFlg = 1

        On Error GoTo fError
        If gintItteFLG = 0 Or gintModeFLG = 1 Then
            Exit Sub
        End If
        If gintItteFLG = 2 Then
            If GBoolCancelCLEAR = False Then
                If ItteJNUM > ItteJMAX Then sItteCLEAR()
            End If
        End If
        If JNO < 0 Then JNO = 0

        ItteCountMAX = ItteCount
        TesuCNTMAX = TesuCNT

90:
        i = 0
        If JNO = 0 Then
            ReDim Preserve ItteJ(ItteJNUM + gintJyugyo)
            ' The Nothing check starts at the old top ItteJNUM instead of the slot above it, so
            ' the current top slot is checked too.
            For ii As Integer = ItteJNUM To ItteJNUM + gintJyugyo
                If ItteJ(ii).JUGYO.iOPT Is Nothing Then ItteJ(ii).Initialize()
            Next
        Else
            ReDim Preserve ItteJ(ItteJNUM + 1)
            For ii As Integer = ItteJNUM To ItteJNUM + 1
                If ItteJ(ii).JUGYO.iOPT Is Nothing Then ItteJ(ii).Initialize()
            Next
        End If

OnError90:
        If i = 1 Then
            sItteCLEAR()
            GoTo 90
        End If

        If JNO = 0 Then
            For ittei As Integer = 1 To gintJyugyo
                ItteJNUM = ItteJNUM + 1
                ItteJ(ItteJNUM).TesuCNT = TesuCNT  '一手戻し
                ItteJ(ItteJNUM).gintJyugyo = gintJyugyo
                ItteJ(ItteJNUM).iNum = ittei
                ItteJ(ItteJNUM).JUGYO = Define.tJYUGYOClones(Define.JUGYO(ittei))
            Next
        Else
            ItteJNUM = ItteJNUM + 1
            ItteJ(ItteJNUM).TesuCNT = TesuCNT  '一手戻し
            ItteJ(ItteJNUM).gintJyugyo = gintJyugyo
            ItteJ(ItteJNUM).iNum = JNO
            If JNO <= gintJyugyo Then
                ItteJ(ItteJNUM).JUGYO = Define.tJYUGYOClones(Define.JUGYO(JNO))
            End If

        End If

        mdi2020.Instance.menuItteModosi.Enabled = True
        mdi2020.Instance.menuIttecls.Enabled = True
        ItteKNUMAX = ItteKNUM            '一手戻し
        ItteONUMAX = ItteONUM            '一手戻し
        ItteCNUMAX = ItteCNUM            '一手戻し
        ItteRNUMAX = ItteRNUM            '一手戻し
        ItteLNUMAX = ItteLNUM            '一手戻し
        ItteTNUMAX = ItteTNUM            '一手戻し
        ItteSNUMAX = ItteSNUM            '一手戻し
        ItteJNUMAX = ItteJNUM            '一手戻し

        Exit Sub

' Same retry, ask, and clear-and-retry handling as in sItteK, with xg as the counter and OnError90
' as the clear point.
fError:

        xg = xg + 1
        If xg < 5 Then Resume
        If mMflg = 0 Then

            Select Case MsgBox("メモリ不足で一手戻しの記憶領域が確保できません。" & _
                     "古い手順を無効にしますか？　「いいえ」で再実行します。", _
                     MsgBoxStyle.YesNo + MsgBoxStyle.Critical, "作業領域が不足しました")
                Case MsgBoxResult.Yes
                    xg = 0
                    i = 1
                    mMflg = 1
                    Resume Next
                Case MsgBoxResult.No
                    xg = 0
                    Resume
                Case Else
                    Exit Sub
            End Select
        End If
        xg = 0
        i = 1
        Resume Next

    End Sub

    ''' <summary>
    ''' Like sItteSWK for JUGYO entries, rebuilding wkItteJ as a one-element array on each call.
    ''' </summary>
    Public Sub sItteJWK(ByVal JNO As Integer, Optional ByVal ExtraGint As Integer = -1)
        ReDim wkItteJ(0)
        wkItteJ(0).Initialize()
        wkItteJ(0).TesuCNT = TesuCNT  '一手戻し
        wkItteJ(0).gintJyugyo = gintJyugyo
        wkItteJ(0).iNum = JNO
        ' The copy also needs JNO above 0, so JUGYO(0) is not read here.
        If JNO <= ExtraGint + 1 And JNO > 0 Then wkItteJ(0).JUGYO = Define.tJYUGYOClones(Define.JUGYO(JNO))
    End Sub

    ''' <summary>
    ''' With recording on, drops the oldest undoable step, or does nothing when ItteCount is 0. Both
    ''' paths end by moving the redo limits to the present and calling GC.Collect twice.
    ''' </summary>
    Public Sub sItteCLEAR()
        Dim jj As Integer
        Dim cleared As Integer = 0
        ' Recording off wipes all history. The step counters go back to 0, all twelve history
        ' arrays are reallocated with initialized slots 0..10, and every stack counter returns to
        ' 0.
        If gintItteFLG = 0 Then
            cleared = 1
            TesuCNT = 0
            ItteCount = 0
            ReDim ItteK(10)    '移動
            ReDim ItteO(10)    '制約
            ReDim ItteC(10)
            ReDim ItteC1(10)
            ReDim ItteR(10)
            ReDim ItteR1(10)
            ReDim ItteL(10)
            ReDim ItteL1(10)
            ReDim ItteT(10)
            ReDim ItteT1(10)
            ReDim ItteJ(10)   '一手戻し
            ReDim ItteS(10)   '一手戻し
            For jj = 0 To 10
                ItteK(jj).Initialize()
                ItteO(jj).Initialize()
                ItteC(jj).Initialize()
                ItteC1(jj).Initialize()
                ItteR(jj).Initialize()
                ItteR1(jj).Initialize()
                ItteL(jj).Initialize()
                ItteL1(jj).Initialize()
                ItteT(jj).Initialize()
                ItteT1(jj).Initialize()
                ItteJ(jj).Initialize()
                ItteS(jj).Initialize()
            Next
            ItteKNUM = 0
            ItteONUM = 0
            ItteCNUM = 0
            ItteRNUM = 0
            ItteLNUM = 0
            ItteTNUM = 0
            ItteSNUM = 0
            ItteJNUM = 0
        Else
            ' Dropping requires at least one undoable step. ItteCountMAX is lowered along with
            ' ItteCount, so the number of redoable steps is unchanged.
            If ItteCount > 0 Then
                ItteCount = ItteCount - 1
                ItteCountMAX = ItteCountMAX - 1
                cleared = 1
            Else
                Exit Sub
            End If
            ' itte is the newest step being dropped. Example: TesuCNT = 10 and ItteCount = 5
            ' before the call give ItteCount = 4 and itte = 6. With ItteK stamps 5, 6, 6, 7, 8 at
            ' indices 1..5, the scan stops at index 4; entries 4 and 5 move to 1 and 2, and
            ' ItteKNUM becomes 2.
            Dim itte As Integer = TesuCNT - ItteCount
            Dim itteNo As Integer
            Dim icount As Integer
            If ItteKNUM > 0 Then
                itteNo = 0
                ' When no entry is stamped above itte, the scan ends with itteNo equal to
                ' ItteKNUM, and only the last entry survives the shift.
                For icount = 1 To ItteKNUM
                    itteNo = icount
                    If ItteK(icount).TesuCNT > itte Then Exit For
                Next
                If itteNo > 0 Then
                    For icount = itteNo To ItteKNUM
                        ' Entries move to lower indices in rising order, so each source is read
                        ' before anything overwrites it. ItteKIHONTBLClones gives every moved slot
                        ' its own arrays.
                        ItteK(icount - itteNo + 1) = ItteKIHONTBLClones(ItteK(icount))
                    Next
                    ItteKNUM = ItteKNUM - itteNo + 1
                    ' Shrinks the array to the new top, then initializes any slot whose arrays are
                    ' Nothing so that later clones of it succeed.
                    ReDim Preserve ItteK(ItteKNUM)
                    For jj = 0 To ItteKNUM
                        If ItteK(jj).gintGakko Is Nothing Then ItteK(jj).Initialize()
                    Next
                    cleared = 0
                End If
            End If
            If ItteONUM > 0 Then
                itteNo = 0
                For icount = 1 To ItteONUM
                    itteNo = icount
                    If ItteO(icount).TesuCNT > itte Then Exit For
                Next
                If itteNo > 0 Then
                    For icount = itteNo To ItteONUM
                        ItteO(icount - itteNo + 1) = ItteOPTTBLClones(ItteO(icount))
                    Next
                    ItteONUM = ItteONUM - itteNo + 1
                    ReDim Preserve ItteO(ItteONUM)
                    For jj = 0 To ItteONUM
                        If ItteO(jj).gintOPTKam Is Nothing Then ItteO(jj).Initialize()
                    Next
                    cleared = 0
                End If
            End If
            ' Classes, rooms, lessons and teachers repeat the same scan and shift.
            If ItteCNUM > 0 Then
                itteNo = 0
                For icount = 1 To ItteCNUM
                    itteNo = icount
                    If ItteC(icount).TesuCNT > itte Then Exit For
                Next
                If itteNo > 0 Then
                    For icount = itteNo To ItteCNUM
                        ItteC(icount - itteNo + 1) = ItteClassTBLClones(ItteC(icount))
                        ' The companion record moves with tINClones to the same new index, keeping
                        ' ItteC1 aligned with ItteC.
                        ItteC1(icount - itteNo + 1) = tINClones(ItteC1(icount))

                    Next
                    ItteCNUM = ItteCNUM - itteNo + 1
                    ReDim Preserve ItteC(ItteCNUM)
                    ReDim Preserve ItteC1(ItteCNUM)
                    For jj = 0 To ItteCNUM
                        If ItteC(jj).Class_Renamed.iOPT.iNM Is Nothing Then ItteC(jj).Initialize()
                        If ItteC1(jj).DDHH Is Nothing Then ItteC1(jj).Initialize()
                    Next
                    cleared = 0
                End If
            End If
            If ItteRNUM > 0 Then
                itteNo = 0
                For icount = 1 To ItteRNUM
                    itteNo = icount
                    If ItteR(icount).TesuCNT > itte Then Exit For
                Next
                If itteNo > 0 Then
                    For icount = itteNo To ItteRNUM
                        ItteR(icount - itteNo + 1) = ItteRoomTBLClones(ItteR(icount))
                        ItteR1(icount - itteNo + 1) = tINClones(ItteR1(icount))

                    Next
                    ItteRNUM = ItteRNUM - itteNo + 1
                    ReDim Preserve ItteR(ItteRNUM)
                    ReDim Preserve ItteR1(ItteRNUM)
                    For jj = 0 To ItteRNUM
                        If ItteR(jj).Room.iOPT.iNM Is Nothing Then ItteR(jj).Initialize()
                        If ItteR1(jj).DDHH Is Nothing Then ItteR1(jj).Initialize()
                    Next
                    cleared = 0
                End If
            End If
            If ItteLNUM > 0 Then
                itteNo = 0
                For icount = 1 To ItteLNUM
                    itteNo = icount
                    If ItteL(icount).TesuCNT > itte Then Exit For
                Next
                If itteNo > 0 Then
                    For icount = itteNo To ItteLNUM
                        ItteL(icount - itteNo + 1) = ItteLessonTBLClones(ItteL(icount))
                        ItteL1(icount - itteNo + 1) = tINClones(ItteL1(icount))

                    Next
                    ItteLNUM = ItteLNUM - itteNo + 1
                    ReDim Preserve ItteL(ItteLNUM)
                    ReDim Preserve ItteL1(ItteLNUM)
                    For jj = 0 To ItteLNUM
                        If ItteL(jj).Lesson.iOPT.iNM Is Nothing Then ItteL(jj).Initialize()
                        If ItteL1(jj).DDHH Is Nothing Then ItteL1(jj).Initialize()
                    Next
                    cleared = 0
                End If
            End If
            If ItteTNUM > 0 Then
                itteNo = 0
                For icount = 1 To ItteTNUM
                    itteNo = icount
                    If ItteT(icount).TesuCNT > itte Then Exit For
                Next
                If itteNo > 0 Then
                    For icount = itteNo To ItteTNUM
                        ItteT(icount - itteNo + 1) = ItteTeachTBLClones(ItteT(icount))
                        ItteT1(icount - itteNo + 1) = tINClones(ItteT1(icount))

                    Next
                    ItteTNUM = ItteTNUM - itteNo + 1
                    ReDim Preserve ItteT(ItteTNUM)
                    ReDim Preserve ItteT1(ItteTNUM)
                    For jj = 0 To ItteTNUM
                        If ItteT(jj).Teach.iOPT.iNM Is Nothing Then ItteT(jj).Initialize()
                        If ItteT1(jj).DDHH Is Nothing Then ItteT1(jj).Initialize()
                    Next
                    cleared = 0
                End If
            End If
            ' Sentaku and JUGYO stacks are shifted the same way, without a companion array.
            If ItteSNUM > 0 Then
                itteNo = 0
                For icount = 1 To ItteSNUM
                    itteNo = icount
                    If ItteS(icount).TesuCNT > itte Then Exit For
                Next
                If itteNo > 0 Then
                    For icount = itteNo To ItteSNUM
                        ItteS(icount - itteNo + 1) = ItteSentakuTBLClones(ItteS(icount))

                    Next
                    ItteSNUM = ItteSNUM - itteNo + 1
                    ReDim Preserve ItteS(ItteSNUM)
                    For jj = 0 To ItteSNUM
                        If ItteS(jj).Sentaku.iOPT Is Nothing Then ItteS(jj).Initialize()
                    Next
                    cleared = 0
                End If
            End If
            If ItteJNUM > 0 Then
                itteNo = 0
                For icount = 1 To ItteJNUM
                    itteNo = icount
                    If ItteJ(icount).TesuCNT > itte Then Exit For
                Next
                If itteNo > 0 Then
                    For icount = itteNo To ItteJNUM
                        ItteJ(icount - itteNo + 1) = ItteJugyoTBLClones(ItteJ(icount))
                    Next
                    ItteJNUM = ItteJNUM - itteNo + 1
                    ReDim Preserve ItteJ(ItteJNUM)
                    For jj = 0 To ItteJNUM
                        If ItteJ(jj).JUGYO.iOPT Is Nothing Then ItteJ(jj).Initialize()
                    Next
                    cleared = 0
                End If
            End If
        End If


        If cleared = 0 Then
            mdi2020.Instance.menuItteModosi.Enabled = True
        Else
            mdi2020.Instance.menuItteModosi.Enabled = False
        End If
        mdi2020.Instance.menuItteModosi.Enabled = False
        mdi2020.Instance.menuIttecls.Enabled = False
        ' Redo limits are moved to the current position, so no redo remains after a clear.
        TesuCNTMAX = TesuCNT
        ItteCountMAX = ItteCount
        ItteKNUMAX = ItteKNUM
        ItteONUMAX = ItteONUM        '一手戻し
        ItteCNUMAX = ItteCNUM        '一手戻し
        ItteRNUMAX = ItteRNUM        '一手戻し
        ItteLNUMAX = ItteLNUM        '一手戻し
        ItteTNUMAX = ItteTNUM        '一手戻し
        ItteSNUMAX = ItteSNUM        '一手戻し
        ItteJNUMAX = ItteJNUM        '一手戻し

        ' Forces collection of the snapshot arrays released by the reallocations and shifts above.
        GC.Collect()
        GC.Collect()

    End Sub

    ''' <summary>
    ''' Undoes one step. For each stack, the entries stamped with the current TesuCNT are taken from
    ''' the top down, each snapshot is written into the live data, and the live state it replaces
    ''' goes back into the same slot for redo. ItteXNUMAX is left unchanged. The stacks are handled
    ''' in this order: basic settings, options, classes, rooms, lessons, teachers, Sentaku, JUGYO.
    ''' </summary>
    Public Sub sItteModosi()
        Dim kk As Integer
        Dim ii As Integer
        Dim jj As Integer
        Dim itte As Integer
        Dim seikaiFlg As Integer
        Dim saveCount As Integer
        Dim gintClassNum As Integer
        Dim DelFlg As Boolean = False
        Dim ClassNo As Integer
        Dim classMax As Integer
        Dim csaveNo As Integer
        Dim DNo As Integer
        Dim tCLSCNT1 As Integer

        ii = 0
        jj = 0
        kk = gintRoom - classMax
        seikaiFlg = 1

        itte = 0
        ' Nothing is undone when recording is off or ItteCount is 0, and the history is left as it
        ' is.
        If gintItteFLG = 0 Or ItteCount = 0 Then
            Exit Sub
        End If
        ' BackFLG stays 1 for the whole restore and is cleared at the end.
        BackFLG = 1
        ItteCount = ItteCount - 1
        If ItteKNUM > 0 Then
            ' Pops every basic-settings entry of the current step. The loop ends at the first
            ' entry below that carries a different stamp.
            Do While TesuCNT = ItteK(ItteKNUM).TesuCNT And ItteKNUM >= 0
                ' The capture must come before the restore below, or the live state would be lost
                ' and the step could not be redone.
                sItteKWK()

                gintGakko = ItteK(ItteKNUM).gintGakko.Clone
                gstrGName = ItteK(ItteKNUM).gstrGName
                gintHiruyasumi = ItteK(ItteKNUM).gintHiruyasumi
                gstrJName = ItteK(ItteKNUM).gstrJName
                gintDay = ItteK(ItteKNUM).gintDay
                gstrDay = ItteK(ItteKNUM).gstrDay.Clone
                GSTRLHRname = ItteK(ItteKNUM).gstrLHRname
                gintHour = ItteK(ItteKNUM).gintHour
                gstrHour = ItteK(ItteKNUM).gstrHour.Clone
                gintMAX = ItteK(ItteKNUM).gintMAX
                gintKihon.iNM = CType(ItteK(ItteKNUM).gintKihon.iNM.Clone, Integer(,))

                ' The slot now holds the settings that were live before this undo, ready for redo.
                ItteK(ItteKNUM) = ItteKIHONTBLClones(wkItteK)

                ItteKNUM = ItteKNUM - 1
            Loop
        End If

        ' Option entries of this step are swapped the same way, with sItteOWK capturing the live
        ' options first.
        If ItteONUM > 0 Then
            Do While TesuCNT = ItteO(ItteONUM).TesuCNT And ItteONUM >= 0
                sItteOWK()
                gintOPTKamMAX = ItteO(ItteONUM).gintOPTKamMAX
                gintOPTKam = CType(ItteO(ItteONUM).gintOPTKam.Clone, Integer(,))

                gintSIKO = ItteO(ItteONUM).gintSIKO
                gintABC = ItteO(ItteONUM).gintABC
                gintONAJI = ItteO(ItteONUM).gintONAJI
                prin.gintOBIFLG = ItteO(ItteONUM).gintOBIFLG
                gintOPTMAX = ItteO(ItteONUM).gintOPTMAX
                gintOPTREN = ItteO(ItteONUM).gintOPTREN
                gintOPTRENBRK = ItteO(ItteONUM).gintOPTRENBRK
                gintOPTDBLV = ItteO(ItteONUM).gintOPTDBLV

                gintOPTGOZEN = ItteO(ItteONUM).gintOPTGOZEN
                gintOPTYOKO = ItteO(ItteONUM).gintOPTYOKO
                gintTCLSRen = ItteO(ItteONUM).gintTCLSRen

                gintMASK.iNM = CType(ItteO(ItteONUM).gintOPTMASK.iNM.Clone, Integer(,))
                ItteO(ItteONUM) = ItteOPTTBLClones(wkItteO)

                ItteONUM = ItteONUM - 1
            Loop
        End If
        ClassNo = 0
        ' Extends Class_Renamed to index gintClass + 1 and passes it to InitTbClass before any
        ' class is restored.
        ReDim Preserve Class_Renamed(gintClass + 1)
        InitTbClass(Class_Renamed)
        If ItteCNUM > 0 Then
            CCHGFlg3 = CCHGFlg3 + 1           '変更検出用カウンター
            If CCHGFlg3 > 10000 Then CCHGFlg3 = 1
            ' Classes added during this step have no older snapshot, so their current state would
            ' otherwise be lost. When the top entry belongs to this step and the live count
            ' exceeds the count it recorded by d, d slots are opened just above ItteCNUM. The
            ' added classes are then stored there with their live data and the current stamp.
            ' Example: a step that grew gintClass from 3 to 5 gets entries for classes 4 and 5.
            If TesuCNT = ItteC(ItteCNUM).TesuCNT And gintClass > ItteC(ItteCNUM).gintClass Then
                If ItteCNUM + 1 < ItteC.Length Then
                    ' Entries above ItteCNUM from another step are first moved up by d. Copying
                    ' runs from the highest index down, so no entry is overwritten before it is
                    ' read.
                    If Not ItteC(ItteCNUM).TesuCNT = ItteC(ItteCNUM + 1).TesuCNT Then
                        ReDim Preserve ItteC(ItteCNUMAX + gintClass - ItteC(ItteCNUM).gintClass)
                        ReDim Preserve ItteC1(ItteCNUMAX + gintClass - ItteC(ItteCNUM).gintClass)
                        For ii = ItteCNUMAX To ItteCNUM Step -1
                            ItteC(ii + gintClass - ItteC(ItteCNUM).gintClass).iNum = ItteC(ii).iNum
                            ItteC(ii + gintClass - ItteC(ItteCNUM).gintClass).gintClass = ItteC(ii).gintClass
                            ItteC(ii + gintClass - ItteC(ItteCNUM).gintClass).TesuCNT = ItteC(ii).TesuCNT
                            ItteC(ii + gintClass - ItteC(ItteCNUM).gintClass).Class_Renamed = ItteC(ii).Class_Renamed.Clones
                            ItteC1(ii + gintClass - ItteC(ItteCNUM).gintClass) = ItteC1(ii).Clones
                        Next
                    End If
                Else
                    ' At the end of the array, only the size is raised.
                    ReDim Preserve ItteC(ItteCNUMAX + gintClass - ItteC(ItteCNUM).gintClass)
                    ReDim Preserve ItteC1(ItteCNUMAX + gintClass - ItteC(ItteCNUM).gintClass)
                End If

                csaveNo = ItteCNUM
                ' These inserted entries sit above ItteCNUM, so the loop below, which starts at
                ' ItteCNUM and goes down, does not apply them. Redo uses them later to bring the
                ' added classes back.
                For ii = ItteC(ItteCNUM).gintClass + 1 To gintClass
                    csaveNo = csaveNo + 1
                    ItteC(csaveNo).iNum = ii
                    ItteC(csaveNo).gintClass = gintClass
                    ItteC(csaveNo).TesuCNT = TesuCNT
                    ItteC(csaveNo).Class_Renamed = Class_Renamed(ii).Clones
                    ItteC1(csaveNo) = InClass2020(ii).Clones
                Next


                ' The test holds whenever d > 0, which the enclosing condition guarantees, so the
                ' redo limit rises by d to cover the inserted entries.
                If ItteCNUMAX < ItteCNUMAX + gintClass - ItteC(ItteCNUM).gintClass Then ItteCNUMAX = ItteCNUMAX + gintClass - ItteC(ItteCNUM).gintClass
            End If
            ' Swaps every class entry of this step, from the top down.
            Do While TesuCNT = ItteC(ItteCNUM).TesuCNT And ItteCNUM >= 0

                DelFlg = True
                DNo = 0

                ' A step that removed classes leaves gintClass below the recorded count. The live
                ' arrays grow back to that count before the missing class is restored, and the
                ' count is passed to sItteCWK so the capture can reach it.
                If gintClass < ItteC(ItteCNUM).gintClass Then
                    classMax = ItteC(ItteCNUM).gintClass
                    csaveNo = ItteC(ItteCNUM).iNum
                    saveCount = ItteC(ItteCNUM).gintClass
                    ReDim Preserve Class_Renamed(classMax)
                    InitTbClass(Class_Renamed)
                    ReDim Preserve InClass2020(classMax)
                    InitTbINand2(InClass2020)
                Else
                    saveCount = gintClass
                    classMax = ItteC(ItteCNUM).gintClass
                    csaveNo = ItteC(ItteCNUM).iNum
                End If
                ' Captures the live class before it is overwritten, as sItteKWK does for the
                ' settings.
                sItteCWK(csaveNo, saveCount)

                DNo = Class_Renamed(csaveNo).intNum
                ' The live iLock value is saved before the restore and written back after it, so
                ' undo leaves it unchanged.
                tCLSCNT1 = Class_Renamed(csaveNo).iLock

                Class_Renamed(csaveNo) = tClaClones(ItteC(ItteCNUM).Class_Renamed)
                Class_Renamed(csaveNo).iLock = tCLSCNT1
                InClass2020(csaveNo) = tINClones(ItteC1(ItteCNUM))

                ' The slot receives the live count and class captured in wkItteC, which makes it
                ' the redo record for this class.
                ItteC(ItteCNUM).gintClass = wkItteC.gintClass
                ItteC(ItteCNUM).Class_Renamed = Define.tClaClones(wkItteC.Class_Renamed)
                ItteC1(ItteCNUM) = Define.tINClones(wkItteC1)

                ItteCNUM = ItteCNUM - 1
            Loop
            ' classMax was last taken from the lowest entry of the step, the earliest snapshot in
            ' it, so gintClass returns to that snapshot's count. Example: a step that deleted
            ' class 5 leaves gintClass = 4 while its entry recorded 5. The arrays grow back and
            ' gintClass becomes 5.
            If DelFlg Then gintClass = classMax
            DelFlg = False
        End If

        ClassNo = 0
        ' Rooms repeat the class logic with RCHGFlg3, InRoom2020 and room counts. ClassNo carries
        ' the count in use to sItteRWK.
        If ItteRNUM > 0 Then
            RCHGFlg3 = RCHGFlg3 + 1           '変更検出用カウンター
            If RCHGFlg3 > 10000 Then RCHGFlg3 = 1
            If TesuCNT = ItteR(ItteRNUM).TesuCNT And gintRoom > ItteR(ItteRNUM).gintRoom Then
                If ItteRNUM + 1 < ItteR.Length Then
                    If Not ItteR(ItteRNUM).TesuCNT = ItteR(ItteRNUM + 1).TesuCNT Then
                        ReDim Preserve ItteR(ItteRNUMAX + gintRoom - ItteR(ItteRNUM).gintRoom)
                        ReDim Preserve ItteR1(ItteRNUMAX + gintRoom - ItteR(ItteRNUM).gintRoom)
                        For ii = ItteRNUMAX To ItteRNUM Step -1
                            ItteR(ii + gintRoom - ItteR(ItteRNUM).gintRoom).iNum = ItteR(ii).iNum
                            ItteR(ii + gintRoom - ItteR(ItteRNUM).gintRoom).gintRoom = ItteR(ii).gintRoom
                            ItteR(ii + gintRoom - ItteR(ItteRNUM).gintRoom).TesuCNT = ItteR(ii).TesuCNT
                            ItteR(ii + gintRoom - ItteR(ItteRNUM).gintRoom).Room = ItteR(ii).Room.Clones
                            ItteR1(ii + gintRoom - ItteR(ItteRNUM).gintRoom) = ItteR1(ii).Clones
                        Next
                    End If
                Else
                    ReDim Preserve ItteR(ItteRNUMAX + gintRoom - ItteR(ItteRNUM).gintRoom)
                    ReDim Preserve ItteR1(ItteRNUMAX + gintRoom - ItteR(ItteRNUM).gintRoom)
                End If

                csaveNo = ItteRNUM
                For ii = ItteR(ItteRNUM).gintRoom + 1 To gintRoom
                    csaveNo = csaveNo + 1
                    ItteR(csaveNo).iNum = ii
                    ItteR(csaveNo).gintRoom = gintRoom
                    ItteR(csaveNo).TesuCNT = TesuCNT
                    ItteR(csaveNo).Room = Room(ii).Clones
                    ItteR1(csaveNo) = InRoom2020(ii).Clones
                Next

                If ItteRNUMAX < ItteRNUMAX + gintRoom - ItteR(ItteRNUM).gintRoom Then ItteRNUMAX = ItteRNUMAX + gintRoom - ItteR(ItteRNUM).gintRoom
            End If
            Do While TesuCNT = ItteR(ItteRNUM).TesuCNT And ItteRNUM >= 0

                DelFlg = True
                DNo = 0

                ' When rooms were removed, the live arrays are grown to the recorded count plus
                ' one before the restore.
                If gintRoom < ItteR(ItteRNUM).gintRoom Then
                    classMax = ItteR(ItteRNUM).gintRoom
                    ClassNo = ItteR(ItteRNUM).gintRoom
                    csaveNo = ItteR(ItteRNUM).iNum
                    ReDim Preserve Room(classMax + 1)
                    InitTbClass(Room)
                    ReDim Preserve InRoom2020(classMax + 1)
                    InitTbINand2(InRoom2020)
                Else
                    ClassNo = gintRoom
                    classMax = ItteR(ItteRNUM).gintRoom
                    csaveNo = ItteR(ItteRNUM).iNum
                End If
                ' ClassNo is the larger of the live and recorded counts here. That is what lets
                ' sItteRWK capture the room even after the arrays were grown.
                sItteRWK(csaveNo, ClassNo)

                DNo = Room(csaveNo).intNum
                tCLSCNT1 = Room(csaveNo).iLock

                Room(csaveNo) = tClaClones(ItteR(ItteRNUM).Room)
                Room(csaveNo).iLock = tCLSCNT1
                InRoom2020(csaveNo) = tINClones(ItteR1(ItteRNUM))

                ItteR(ItteRNUM).gintRoom = wkItteR.gintRoom
                ItteR(ItteRNUM).Room = Define.tClaClones(wkItteR.Room)
                ItteR1(ItteRNUM) = Define.tINClones(wkItteR1)

                ItteRNUM = ItteRNUM - 1
            Loop
            If DelFlg Then gintRoom = classMax
            DelFlg = False
        End If

        ClassNo = 0
        ' Lessons repeat the same growth handling and swap, with LCHGFlg3, InLesson2020 and lesson
        ' counts.
        If ItteLNUM > 0 Then
            LCHGFlg3 = LCHGFlg3 + 1           '変更検出用カウンター
            If LCHGFlg3 > 10000 Then LCHGFlg3 = 1

            If TesuCNT = ItteL(ItteLNUM).TesuCNT And gintLesson > ItteL(ItteLNUM).gintLesson Then
                If ItteLNUM + 1 < ItteL.Length Then
                    If Not ItteL(ItteLNUM).TesuCNT = ItteL(ItteLNUM + 1).TesuCNT Then
                        ReDim Preserve ItteL(ItteLNUMAX + gintLesson - ItteL(ItteLNUM).gintLesson)
                        ReDim Preserve ItteL1(ItteLNUMAX + gintLesson - ItteL(ItteLNUM).gintLesson)
                        For ii = ItteLNUMAX To ItteLNUM Step -1
                            ItteL(ii + gintLesson - ItteL(ItteLNUM).gintLesson).iNum = ItteL(ii).iNum
                            ItteL(ii + gintLesson - ItteL(ItteLNUM).gintLesson).gintLesson = ItteL(ii).gintLesson
                            ItteL(ii + gintLesson - ItteL(ItteLNUM).gintLesson).TesuCNT = ItteL(ii).TesuCNT
                            ItteL(ii + gintLesson - ItteL(ItteLNUM).gintLesson).Lesson = ItteL(ii).Lesson.Clones
                            ItteL1(ii + gintLesson - ItteL(ItteLNUM).gintLesson) = ItteL1(ii).Clones
                        Next
                    End If
                Else
                    ReDim Preserve ItteL(ItteLNUMAX + gintLesson - ItteL(ItteLNUM).gintLesson)
                    ReDim Preserve ItteL1(ItteLNUMAX + gintLesson - ItteL(ItteLNUM).gintLesson)
                End If
                csaveNo = ItteLNUM
                For ii = ItteL(ItteLNUM).gintLesson + 1 To gintLesson
                    csaveNo = csaveNo + 1
                    ItteL(csaveNo).iNum = ii
                    ItteL(csaveNo).gintLesson = gintLesson
                    ItteL(csaveNo).TesuCNT = TesuCNT
                    ItteL(csaveNo).Lesson = Lesson(ii).Clones
                    ItteL1(csaveNo) = InLesson2020(ii).Clones
                Next

                If ItteLNUMAX < ItteLNUMAX + gintLesson - ItteL(ItteLNUM).gintLesson Then ItteLNUMAX = ItteLNUMAX + gintLesson - ItteL(ItteLNUM).gintLesson
            End If
            Do While TesuCNT = ItteL(ItteLNUM).TesuCNT And ItteLNUM >= 0

                DelFlg = True
                DNo = 0

                If gintLesson < ItteL(ItteLNUM).gintLesson Then
                    classMax = ItteL(ItteLNUM).gintLesson
                    ClassNo = ItteL(ItteLNUM).gintLesson
                    csaveNo = ItteL(ItteLNUM).iNum
                    ReDim Preserve Lesson(classMax + 1)
                    InitTbLesson(Lesson)
                    ReDim Preserve InLesson2020(classMax + 1)
                    InitTbINand2(InLesson2020)
                Else
                    ClassNo = gintLesson
                    classMax = ItteL(ItteLNUM).gintLesson
                    csaveNo = ItteL(ItteLNUM).iNum
                End If
                sItteLWK(csaveNo, ClassNo)

                DNo = Lesson(csaveNo).intNum
                tCLSCNT1 = Lesson(csaveNo).iLock
                Lesson(csaveNo) = ItteL(ItteLNUM).Lesson
                Lesson(csaveNo).iLock = tCLSCNT1
                InLesson2020(csaveNo) = tINClones(ItteL1(ItteLNUM))

                ItteL(ItteLNUM).gintLesson = wkItteL.gintLesson
                ItteL(ItteLNUM).Lesson = Define.tLesClones(wkItteL.Lesson)
                ItteL1(ItteLNUM) = Define.tINClones(wkItteL1)

                ItteLNUM = ItteLNUM - 1
            Loop
            If DelFlg Then gintLesson = classMax
            DelFlg = False
        End If
        ClassNo = 0
        ' Teachers repeat the same growth handling and swap, with TCHGFlg3, InTeach2020 and
        ' teacher counts.
        If ItteTNUM > 0 Then
            TCHGFlg3 = TCHGFlg3 + 1           '変更検出用カウンター
            If TCHGFlg3 > 10000 Then TCHGFlg3 = 1
            If TesuCNT = ItteT(ItteTNUM).TesuCNT And gintTeach > ItteT(ItteTNUM).gintTeach Then
                If ItteTNUM + 1 < ItteT.Length Then
                    If Not ItteT(ItteTNUM).TesuCNT = ItteT(ItteTNUM + 1).TesuCNT Then
                        ReDim Preserve ItteT(ItteTNUMAX + gintTeach - ItteT(ItteTNUM).gintTeach)
                        ReDim Preserve ItteT1(ItteTNUMAX + gintTeach - ItteT(ItteTNUM).gintTeach)
                        For ii = ItteTNUMAX To ItteTNUM Step -1
                            ItteT(ii + gintTeach - ItteT(ItteTNUM).gintTeach).iNum = ItteT(ii).iNum
                            ItteT(ii + gintTeach - ItteT(ItteTNUM).gintTeach).gintTeach = ItteT(ii).gintTeach
                            ItteT(ii + gintTeach - ItteT(ItteTNUM).gintTeach).TesuCNT = ItteT(ii).TesuCNT
                            ItteT(ii + gintTeach - ItteT(ItteTNUM).gintTeach).Teach = ItteT(ii).Teach.Clones
                            ItteT1(ii + gintTeach - ItteT(ItteTNUM).gintTeach) = ItteT1(ii).Clones
                        Next
                    End If
                Else
                    ReDim Preserve ItteT(ItteTNUMAX + gintTeach - ItteT(ItteTNUM).gintTeach)
                    ReDim Preserve ItteT1(ItteTNUMAX + gintTeach - ItteT(ItteTNUM).gintTeach)
                End If

                csaveNo = ItteTNUM
                For ii = ItteT(ItteTNUM).gintTeach + 1 To gintTeach
                    csaveNo = csaveNo + 1
                    ItteT(csaveNo).iNum = ii
                    ItteT(csaveNo).gintTeach = gintTeach
                    ItteT(csaveNo).TesuCNT = TesuCNT
                    ItteT(csaveNo).Teach = Teach(ii).Clones
                    ItteT1(csaveNo) = InTeach2020(ii).Clones
                Next

                If ItteTNUMAX < ItteTNUMAX + gintTeach - ItteT(ItteTNUM).gintTeach Then ItteTNUMAX = ItteTNUMAX + gintTeach - ItteT(ItteTNUM).gintTeach
            End If
            Do While TesuCNT = ItteT(ItteTNUM).TesuCNT And ItteTNUM >= 0

                DelFlg = True
                DNo = 0

                If gintTeach < ItteT(ItteTNUM).gintTeach Then
                    classMax = ItteT(ItteTNUM).gintTeach
                    ClassNo = ItteT(ItteTNUM).gintTeach
                    csaveNo = ItteT(ItteTNUM).iNum
                    ReDim Preserve Teach(classMax + 1)
                    InitTbTeach(Teach)
                    ReDim Preserve InTeach2020(classMax + 1)
                    InitTbINand2(InTeach2020)
                Else
                    ClassNo = gintTeach
                    classMax = ItteT(ItteTNUM).gintTeach
                    csaveNo = ItteT(ItteTNUM).iNum
                End If
                sItteTWK(csaveNo, ClassNo)

                DNo = Teach(csaveNo).intNum
                tCLSCNT1 = Teach(csaveNo).iLock
                Teach(csaveNo) = ItteT(ItteTNUM).Teach.Clones
                Teach(csaveNo).iLock = tCLSCNT1
                InTeach2020(csaveNo) = tINClones(ItteT1(ItteTNUM))

                ItteT(ItteTNUM).gintTeach = wkItteT.gintTeach
                ItteT(ItteTNUM).Teach = wkItteT.Teach.Clones
                ItteT1(ItteTNUM) = Define.tINClones(wkItteT1)

                ItteTNUM = ItteTNUM - 1
            Loop
            If DelFlg Then gintTeach = classMax
            DelFlg = False
        End If
        ClassNo = 0
        ' Sentaku entries use the same growth handling and swap without a companion array or
        ' change counter.
        If ItteSNUM > 0 Then
            If TesuCNT = ItteS(ItteSNUM).TesuCNT And gintSJyugyo > ItteS(ItteSNUM).gintSJyugyo Then

                If ItteSNUM + 1 < ItteS.Length Then
                    If Not ItteS(ItteSNUM).TesuCNT = ItteS(ItteSNUM + 1).TesuCNT Then
                        ReDim Preserve ItteS(ItteSNUMAX + gintSJyugyo - ItteS(ItteSNUM).gintSJyugyo)
                        For ii = ItteSNUMAX To ItteSNUM Step -1
                            ItteS(ii + gintSJyugyo - ItteS(ItteSNUM).gintSJyugyo).iNum = ItteS(ii).iNum
                            ItteS(ii + gintSJyugyo - ItteS(ItteSNUM).gintSJyugyo).gintSJyugyo = ItteS(ii).gintSJyugyo
                            ItteS(ii + gintSJyugyo - ItteS(ItteSNUM).gintSJyugyo).TesuCNT = ItteS(ii).TesuCNT
                            ItteS(ii + gintSJyugyo - ItteS(ItteSNUM).gintSJyugyo).Sentaku = ItteS(ii).Sentaku.Clones
                        Next
                    End If
                Else
                    ReDim Preserve ItteS(ItteSNUMAX + gintSJyugyo - ItteS(ItteSNUM).gintSJyugyo)
                End If

                csaveNo = ItteSNUM
                For ii = ItteS(ItteSNUM).gintSJyugyo + 1 To gintSJyugyo
                    csaveNo = csaveNo + 1
                    ItteS(csaveNo).iNum = ii
                    ItteS(csaveNo).gintSJyugyo = gintSJyugyo
                    ItteS(csaveNo).TesuCNT = TesuCNT
                    ItteS(csaveNo).Sentaku = Sentaku(ii).Clones
                Next

                If ItteSNUMAX < ItteSNUMAX + gintSJyugyo - ItteS(ItteSNUM).gintSJyugyo Then ItteSNUMAX = ItteSNUMAX + gintSJyugyo - ItteS(ItteSNUM).gintSJyugyo
            End If
            Do While TesuCNT = ItteS(ItteSNUM).TesuCNT And ItteSNUM >= 0

                DelFlg = True

                If gintSJyugyo <> ItteS(ItteSNUM).gintSJyugyo Then
                    gintClassNum = 1
                End If

                ' When the recorded count exceeds the live one, Sentaku is grown to count + 2. The
                ' slots from the current count up are reset with Initialize before the restore.
                If gintSJyugyo < ItteS(ItteSNUM).gintSJyugyo Then
                    classMax = ItteS(ItteSNUM).gintSJyugyo
                    csaveNo = ItteS(ItteSNUM).iNum
                    ClassNo = ItteS(ItteSNUM).gintSJyugyo
                    ReDim Preserve Sentaku(classMax + 2)
                    For ii = gintSJyugyo To classMax + 2
                        Sentaku(ii).Initialize()
                    Next
                Else
                    ClassNo = gintSJyugyo
                    classMax = ItteS(ItteSNUM).gintSJyugyo
                    csaveNo = ItteS(ItteSNUM).iNum
                End If
                sItteSWK(csaveNo, ClassNo)

                Sentaku(csaveNo) = ItteS(ItteSNUM).Sentaku.Clones

                ItteS(ItteSNUM).gintSJyugyo = wkItteS(0).gintSJyugyo
                ItteS(ItteSNUM).Sentaku = wkItteS(0).Sentaku.Clones

                ItteSNUM = ItteSNUM - 1
            Loop
            If DelFlg Then gintSJyugyo = classMax
            DelFlg = False
        End If
        ClassNo = 0
        gintClassNum = 0
        ' JUGYO entries follow the Sentaku logic, with the array grown to count + 2 when entries
        ' were removed.
        If ItteJNUM > 0 Then
            If TesuCNT = ItteJ(ItteJNUM).TesuCNT And gintJyugyo > ItteJ(ItteJNUM).gintJyugyo Then

                If ItteJNUM + 1 < ItteJ.Length Then
                    If Not ItteJ(ItteJNUM).TesuCNT = ItteJ(ItteJNUM + 1).TesuCNT Then
                        ReDim Preserve ItteJ(ItteJNUMAX + gintJyugyo - ItteJ(ItteJNUM).gintJyugyo)
                        For ii = ItteJNUMAX To ItteJNUM Step -1
                            ItteJ(ii + gintJyugyo - ItteJ(ItteJNUM).gintJyugyo).iNum = ItteJ(ii).iNum
                            ItteJ(ii + gintJyugyo - ItteJ(ItteJNUM).gintJyugyo).gintJyugyo = ItteJ(ii).gintJyugyo
                            ItteJ(ii + gintJyugyo - ItteJ(ItteJNUM).gintJyugyo).TesuCNT = ItteJ(ii).TesuCNT
                            ItteJ(ii + gintJyugyo - ItteJ(ItteJNUM).gintJyugyo).JUGYO = ItteJ(ii).JUGYO.Clones
                        Next
                    End If
                Else
                    ReDim Preserve ItteJ(ItteJNUMAX + gintJyugyo - ItteJ(ItteJNUM).gintJyugyo)
                End If

                csaveNo = ItteJNUM
                For ii = ItteJ(ItteJNUM).gintJyugyo + 1 To gintJyugyo
                    csaveNo = csaveNo + 1
                    ItteJ(csaveNo).iNum = ii
                    ItteJ(csaveNo).gintJyugyo = gintJyugyo
                    ItteJ(csaveNo).TesuCNT = TesuCNT
                    ItteJ(csaveNo).JUGYO = JUGYO(ii).Clones
                Next
                If ItteJNUMAX < ItteJNUMAX + gintJyugyo - ItteJ(ItteJNUM).gintJyugyo Then ItteJNUMAX = ItteJNUMAX + gintJyugyo - ItteJ(ItteJNUM).gintJyugyo
            End If
            Do While TesuCNT = ItteJ(ItteJNUM).TesuCNT And ItteJNUM >= 0

                DelFlg = True

                If gintJyugyo <> ItteJ(ItteJNUM).gintJyugyo Then gintClassNum = 1
                If gintJyugyo < ItteJ(ItteJNUM).gintJyugyo Then
                    classMax = ItteJ(ItteJNUM).gintJyugyo
                    ClassNo = ItteJ(ItteJNUM).gintJyugyo
                    csaveNo = ItteJ(ItteJNUM).iNum
                    ReDim Preserve JUGYO(classMax + 2)
                    For ii = gintJyugyo To classMax + 2
                        JUGYO(ii).Initialize()
                    Next
                Else
                    ClassNo = gintJyugyo
                    classMax = ItteJ(ItteJNUM).gintJyugyo
                    csaveNo = ItteJ(ItteJNUM).iNum
                End If
                sItteJWK(csaveNo, ClassNo)

                JUGYO(csaveNo) = tJYUGYOClones(ItteJ(ItteJNUM).JUGYO)

                ItteJ(ItteJNUM).gintJyugyo = wkItteJ(0).gintJyugyo
                ItteJ(ItteJNUM).JUGYO = Define.tJYUGYOClones(wkItteJ(0).JUGYO)

                ItteJNUM = ItteJNUM - 1
            Loop
            If DelFlg Then gintJyugyo = classMax
            DelFlg = False
        End If
        ' The step number drops only after every stack is processed, because each loop above
        ' compares against the step being undone.
        TesuCNT = TesuCNT - 1

        ' Called once, after all tables hold the restored state.
        sJSSETALL(True)
        sfrmPaintALL()
        ' Both undo menu items are disabled once nothing remains to undo.
        If ItteCount = 0 Or TesuCNT = 0 Then
            mdi2020.Instance.menuItteModosi.Enabled = False
            mdi2020.Instance.menuIttecls.Enabled = False
        End If
        BackFLG = 0

    End Sub

    ''' <summary>
    ''' Redoes one undone step. It raises ItteCount and TesuCNT, then walks each stack forward from
    ''' its current top towards ItteXNUMAX. Entries stamped with the new step are applied with the
    ''' same swap undo uses, so each applied slot again holds the state the next undo needs. The
    ''' stacks are processed in the same order as in undo.
    ''' </summary>
    Public Sub sItteModosiUndo()
        Dim ii As Integer
        Dim jj As Integer
        Dim seikaiFlg As Integer
        Dim DelFlg As Boolean = False
        Dim ClassNo As Integer
        Dim classMax As Integer
        Dim csaveNo As Integer
        Dim DNo As Integer
        Dim wgintClass As Integer
        Dim wgintRoom As Integer
        Dim tCLSCNT As Integer
        Dim wgintLesson As Integer
        Dim wgintTeach As Integer
        Dim wgintSJyugyo As Integer
        Dim wgintJyugyo As Integer

        Dim gintClassNum As Integer


        ii = 0
        jj = 0
        seikaiFlg = 1

        ' Redo needs recording on and at least one undo recorded since the last recording.
        If gintItteFLG = 0 Or ItteCountMAX = 0 Then
            Exit Sub
        End If
        ' ItteCount already back at ItteCountMAX means every undone step has been redone.
        If ItteCount = ItteCountMAX Then
            Exit Sub
        End If
        ' A step number equal to TesuCNTMAX means there is no later step to return to.
        If TesuCNTMAX = TesuCNT Then
            Exit Sub
        End If
        BackFLG = 1
        ItteCount = ItteCount + 1
        ' TesuCNT rises only while it is below TesuCNTMAX, so the step redone is the one just
        ' above the current position.
        If TesuCNTMAX > TesuCNT Then
            TesuCNT = TesuCNT + 1
        End If

        ' The walk runs only when entries remain above the top. Older entries are skipped, entries
        ' stamped with the step are applied, and the walk ends at the first later stamp or past
        ' ItteKNUMAX.
        If ItteKNUMAX > ItteKNUM Then
            Do While TesuCNT >= ItteK(ItteKNUM).TesuCNT And ItteKNUMAX >= ItteKNUM
                If TesuCNT < ItteK(ItteKNUM).TesuCNT Then
                    ItteKNUM = ItteKNUM + 1
                    If ItteKNUMAX < ItteKNUM Then Exit Do
                ElseIf TesuCNT = ItteK(ItteKNUM).TesuCNT Then
                    ' Captures the live settings before overwriting them, so the slot can be given
                    ' back to undo afterwards.
                    sItteKWK()

                    gintGakko = ItteK(ItteKNUM).gintGakko.Clone
                    gstrGName = ItteK(ItteKNUM).gstrGName
                    gintHiruyasumi = ItteK(ItteKNUM).gintHiruyasumi
                    gstrJName = ItteK(ItteKNUM).gstrJName
                    gintDay = ItteK(ItteKNUM).gintDay
                    gstrDay = ItteK(ItteKNUM).gstrDay.Clone
                    GSTRLHRname = ItteK(ItteKNUM).gstrLHRname
                    gintHour = ItteK(ItteKNUM).gintHour
                    gstrHour = ItteK(ItteKNUM).gstrHour.Clone
                    gintMAX = ItteK(ItteKNUM).gintMAX
                    gintKihon.iNM = CType(ItteK(ItteKNUM).gintKihon.iNM.Clone, Integer(,))

                    ' The slot is swapped back to the pre-redo settings, which the next undo of
                    ' this step will restore.
                    ItteK(ItteKNUM) = ItteKIHONTBLClones(wkItteK)
                    ItteKNUM = ItteKNUM + 1
                    If ItteKNUMAX < ItteKNUM Then Exit Do

                Else
                    ItteKNUM = ItteKNUM + 1
                    If ItteKNUMAX < ItteKNUM Then Exit Do
                End If
            Loop
            ' Leaves ItteKNUM on the last entry stamped at or below the step, the same position a
            ' recording leaves. Example: stamps 3, 4, 4, 5 at indices 1..4, ItteKNUM = 1 and
            ' TesuCNT raised to 4. Index 1 is skipped, 2 and 3 are applied, the walk stops at
            ' index 4 (stamp 5), and ItteKNUM steps back to 3.
            If ItteKNUM > ItteKNUMAX Then ItteKNUM = ItteKNUMAX
            If Not TesuCNT >= ItteK(ItteKNUM).TesuCNT Then ItteKNUM = ItteKNUM - 1
        End If

        ' Option entries are walked forward and swapped the same way.
        If ItteONUMAX > ItteONUM Then
            Do While TesuCNT >= ItteO(ItteONUM).TesuCNT And ItteONUMAX >= ItteONUM

                If TesuCNT < ItteO(ItteONUM).TesuCNT Then
                    ItteONUM = ItteONUM + 1
                    If ItteONUMAX < ItteONUM Then Exit Do
                ElseIf TesuCNT = ItteO(ItteONUM).TesuCNT Then

                    sItteOWK()
                    gintOPTKamMAX = ItteO(ItteONUM).gintOPTKamMAX
                    gintOPTKam = CType(ItteO(ItteONUM).gintOPTKam.Clone, Integer(,))
                    gintSIKO = ItteO(ItteONUM).gintSIKO
                    gintABC = ItteO(ItteONUM).gintABC
                    gintONAJI = ItteO(ItteONUM).gintONAJI
                    prin.gintOBIFLG = ItteO(ItteONUM).gintOBIFLG

                    gintOPTMAX = ItteO(ItteONUM).gintOPTMAX
                    gintOPTREN = ItteO(ItteONUM).gintOPTREN
                    gintOPTRENBRK = ItteO(ItteONUM).gintOPTRENBRK
                    gintOPTDBLV = ItteO(ItteONUM).gintOPTDBLV

                    gintOPTGOZEN = ItteO(ItteONUM).gintOPTGOZEN
                    gintOPTYOKO = ItteO(ItteONUM).gintOPTYOKO
                    gintTCLSRen = ItteO(ItteONUM).gintTCLSRen

                    gintMASK.iNM = CType(ItteO(ItteONUM).gintOPTMASK.iNM.Clone, Integer(,))
                    ItteO(ItteONUM) = ItteOPTTBLClones(wkItteO)

                    ItteONUM = ItteONUM + 1
                    If ItteONUMAX < ItteONUM Then Exit Do

                Else
                    ItteONUM = ItteONUM + 1
                    If ItteONUMAX < ItteONUM Then Exit Do
                End If
            Loop
            If ItteONUM > ItteONUMAX Then ItteONUM = ItteONUMAX
            If Not TesuCNT >= ItteO(ItteONUM).TesuCNT Then ItteONUM = ItteONUM - 1
        End If

        ClassNo = 0
        ' Ensures Class_Renamed reaches index gintClass + 1 and resets that slot before any class
        ' is restored.
        ReDim Preserve Class_Renamed(gintClass + 1)
        Class_Renamed(gintClass + 1).Initialize()
        If ItteCNUMAX > ItteCNUM Then
            CCHGFlg3 = CCHGFlg3 + 1           '変更検出用カウンター
            If CCHGFlg3 > 10000 Then CCHGFlg3 = 1
            ' Same forward walk for classes. The slots now hold the state captured during undo,
            ' including the larger count of a step that added classes.
            Do While TesuCNT >= ItteC(ItteCNUM).TesuCNT And ItteCNUMAX >= ItteCNUM
                If TesuCNT < ItteC(ItteCNUM).TesuCNT Then
                    ItteCNUM = ItteCNUM + 1
                    If ItteCNUMAX < ItteCNUM Then Exit Do
                ElseIf TesuCNT = ItteC(ItteCNUM).TesuCNT Then

                    DNo = 0
                    DelFlg = True

                    ' Redoing a step that added classes grows the live arrays to the recorded
                    ' count plus one. Slots from the current count up whose arrays are still
                    ' Nothing are then prepared.
                    If gintClass < ItteC(ItteCNUM).gintClass Then

                        classMax = ItteC(ItteCNUM).gintClass
                        wgintClass = ItteC(ItteCNUM).gintClass
                        csaveNo = ItteC(ItteCNUM).iNum

                        ReDim Preserve Class_Renamed(classMax + 1)
                        ReDim Preserve InClass2020(classMax + 1)
                        InClass2020(gintClass + 1).Initialize()
                        For ci As Integer = gintClass + 1 To classMax + 1
                            If Class_Renamed(ci).iOPT.iNM Is Nothing Then Class_Renamed(ci).Initialize()
                            If InClass2020(ci).DDHH Is Nothing Then InClass2020(ci).Initialize()
                        Next
                    Else
                        wgintClass = gintClass
                        classMax = ItteC(ItteCNUM).gintClass
                        csaveNo = ItteC(ItteCNUM).iNum
                    End If
                    ' wgintClass, the larger of the live and recorded counts, lets sItteCWK
                    ' capture the class being restored.
                    sItteCWK(csaveNo, wgintClass)


                    DNo = Class_Renamed(csaveNo).intNum
                    tCLSCNT = Class_Renamed(csaveNo).iLock

                    Class_Renamed(csaveNo) = tClaClones(ItteC(ItteCNUM).Class_Renamed)
                    Class_Renamed(csaveNo).iLock = tCLSCNT
                    InClass2020(csaveNo) = tINClones(ItteC1(ItteCNUM))

                    ItteC(ItteCNUM).gintClass = wkItteC.gintClass
                    ItteC(ItteCNUM).Class_Renamed = Define.tClaClones(wkItteC.Class_Renamed)
                    ItteC1(ItteCNUM) = Define.tINClones(wkItteC1)

                    ItteCNUM = ItteCNUM + 1
                    If ItteCNUMAX < ItteCNUM Then Exit Do

                Else
                    ItteCNUM = ItteCNUM + 1
                    If ItteCNUMAX < ItteCNUM Then Exit Do
                End If
            Loop
            ' gintClass takes the count stored in the last applied entry, the highest index of the
            ' step.
            If DelFlg Then gintClass = classMax
            DelFlg = False

            If ItteCNUM > ItteCNUMAX Then ItteCNUM = ItteCNUMAX
            If Not TesuCNT >= ItteC(ItteCNUM).TesuCNT Then ItteCNUM = ItteCNUM - 1
        End If
        ClassNo = 0
        ' Rooms are redone with the same walk, growth and iLock preservation as classes.
        If ItteRNUMAX > ItteRNUM Then
            RCHGFlg3 = RCHGFlg3 + 1           '変更検出用カウンター
            If RCHGFlg3 > 10000 Then RCHGFlg3 = 1
            Do While TesuCNT >= ItteR(ItteRNUM).TesuCNT And ItteRNUMAX >= ItteRNUM
                If TesuCNT < ItteR(ItteRNUM).TesuCNT Then
                    ItteRNUM = ItteRNUM + 1
                    If ItteRNUMAX < ItteRNUM Then Exit Do
                ElseIf TesuCNT = ItteR(ItteRNUM).TesuCNT Then

                    DNo = 0
                    DelFlg = True

                    If gintRoom < ItteR(ItteRNUM).gintRoom Then

                        classMax = ItteR(ItteRNUM).gintRoom
                        wgintRoom = ItteR(ItteRNUM).gintRoom
                        csaveNo = ItteR(ItteRNUM).iNum

                        ReDim Preserve Room(classMax + 1)
                        Room(classMax + 1).Initialize()
                        ReDim Preserve InRoom2020(classMax + 1)
                        InRoom2020(gintRoom + 1).Initialize()
                        For ci As Integer = gintRoom + 1 To classMax + 1
                            If Room(ci).iOPT.iNM Is Nothing Then Room(ci).Initialize()
                            If InRoom2020(ci).DDHH Is Nothing Then InRoom2020(ci).Initialize()
                        Next
                    Else
                        wgintRoom = gintRoom
                        classMax = ItteR(ItteRNUM).gintRoom
                        csaveNo = ItteR(ItteRNUM).iNum
                    End If
                    sItteRWK(csaveNo, wgintRoom)

                    DNo = Room(csaveNo).intNum
                    tCLSCNT = Room(csaveNo).iLock
                    Room(csaveNo) = tClaClones(ItteR(ItteRNUM).Room)
                    Room(csaveNo).iLock = tCLSCNT
                    InRoom2020(csaveNo) = tINClones(ItteR1(ItteRNUM))

                    ItteR(ItteRNUM).gintRoom = wkItteR.gintRoom
                    ItteR(ItteRNUM).Room = Define.tClaClones(wkItteR.Room)
                    ItteR1(ItteRNUM) = Define.tINClones(wkItteR1)

                    ItteRNUM = ItteRNUM + 1
                    If ItteRNUMAX < ItteRNUM Then Exit Do

                Else
                    ItteRNUM = ItteRNUM + 1
                    If ItteRNUMAX < ItteRNUM Then Exit Do
                End If
            Loop
            If DelFlg Then gintRoom = classMax
            DelFlg = False
            If ItteRNUM > ItteRNUMAX Then ItteRNUM = ItteRNUMAX
            If Not TesuCNT >= ItteR(ItteRNUM).TesuCNT Then ItteRNUM = ItteRNUM - 1
        End If
        ClassNo = 0
        ' Lessons are redone with the same walk, growth and iLock preservation as classes.
        If ItteLNUMAX > ItteLNUM Then
            LCHGFlg3 = LCHGFlg3 + 1           '変更検出用カウンター
            If LCHGFlg3 > 10000 Then LCHGFlg3 = 1
            Do While TesuCNT >= ItteL(ItteLNUM).TesuCNT And ItteLNUMAX >= ItteLNUM
                If TesuCNT < ItteL(ItteLNUM).TesuCNT Then
                    ItteLNUM = ItteLNUM + 1
                    If ItteLNUMAX < ItteLNUM Then Exit Do
                ElseIf TesuCNT = ItteL(ItteLNUM).TesuCNT Then

                    DNo = 0
                    DelFlg = True

                    If gintLesson < ItteL(ItteLNUM).gintLesson Then

                        classMax = ItteL(ItteLNUM).gintLesson
                        wgintLesson = ItteL(ItteLNUM).gintLesson
                        csaveNo = ItteL(ItteLNUM).iNum

                        ReDim Preserve Lesson(classMax + 1)
                        Lesson(classMax + 1).Initialize()
                        ReDim Preserve InLesson2020(classMax + 1)
                        InLesson2020(classMax + 1).Initialize()
                        For ci As Integer = gintLesson + 1 To classMax + 1
                            If Lesson(ci).iOPT.iNM Is Nothing Then Lesson(ci).Initialize()
                            If InLesson2020(ci).DDHH Is Nothing Then InLesson2020(ci).Initialize()
                        Next
                    Else
                        wgintLesson = gintLesson
                        classMax = ItteL(ItteLNUM).gintLesson
                        csaveNo = ItteL(ItteLNUM).iNum
                    End If
                    sItteLWK(csaveNo, wgintLesson)

                    DNo = Lesson(csaveNo).intNum
                    tCLSCNT = Lesson(csaveNo).iLock
                    Lesson(csaveNo) = tLesClones(ItteL(ItteLNUM).Lesson)
                    Lesson(csaveNo).iLock = tCLSCNT
                    InLesson2020(csaveNo) = tINClones(ItteL1(ItteLNUM))

                    ItteL(ItteLNUM).gintLesson = wkItteL.gintLesson
                    ItteL(ItteLNUM).Lesson = Define.tLesClones(wkItteL.Lesson)
                    ItteL1(ItteLNUM) = Define.tINClones(wkItteL1)

                    ItteLNUM = ItteLNUM + 1
                    If ItteLNUMAX < ItteLNUM Then Exit Do

                Else
                    ItteLNUM = ItteLNUM + 1
                    If ItteLNUMAX < ItteLNUM Then Exit Do
                End If
            Loop
            If DelFlg Then gintLesson = classMax
            DelFlg = False
            If ItteLNUM > ItteLNUMAX Then ItteLNUM = ItteLNUMAX
            If Not TesuCNT >= ItteL(ItteLNUM).TesuCNT Then ItteLNUM = ItteLNUM - 1
        End If
        ClassNo = 0
        ' Teachers are redone with the same walk, growth and iLock preservation as classes.
        If ItteTNUMAX > ItteTNUM Then
            TCHGFlg3 = TCHGFlg3 + 1           '変更検出用カウンター
            If TCHGFlg3 > 10000 Then TCHGFlg3 = 1
            Do While TesuCNT >= ItteT(ItteTNUM).TesuCNT And ItteTNUMAX >= ItteTNUM
                If TesuCNT < ItteT(ItteTNUM).TesuCNT Then
                    ItteTNUM = ItteTNUM + 1
                    If ItteTNUMAX < ItteTNUM Then Exit Do
                ElseIf TesuCNT = ItteT(ItteTNUM).TesuCNT Then

                    DNo = 0
                    DelFlg = True

                    If gintTeach < ItteT(ItteTNUM).gintTeach Then

                        classMax = ItteT(ItteTNUM).gintTeach
                        wgintTeach = ItteT(ItteTNUM).gintTeach
                        csaveNo = ItteT(ItteTNUM).iNum

                        ReDim Preserve Teach(classMax + 1)
                        Teach(classMax + 1).Initialize()
                        ReDim Preserve InTeach2020(classMax + 1)
                        InTeach2020(classMax + 1).Initialize()
                        For ci As Integer = gintTeach + 1 To classMax + 1
                            If Teach(ci).iOPT.iNM Is Nothing Then Teach(ci).Initialize()
                            If InTeach2020(ci).DDHH Is Nothing Then InTeach2020(ci).Initialize()
                        Next
                    Else
                        wgintTeach = gintTeach
                        classMax = ItteT(ItteTNUM).gintTeach
                        csaveNo = ItteT(ItteTNUM).iNum
                    End If
                    sItteTWK(csaveNo, wgintTeach)

                    DNo = Teach(csaveNo).intNum
                    tCLSCNT = Teach(csaveNo).iLock
                    Teach(csaveNo) = ItteT(ItteTNUM).Teach.Clones
                    Teach(csaveNo).iLock = tCLSCNT
                    InTeach2020(csaveNo) = tINClones(ItteT1(ItteTNUM))

                    ItteT(ItteTNUM).gintTeach = wkItteT.gintTeach
                    ItteT(ItteTNUM).Teach = wkItteT.Teach.Clones
                    ItteT1(ItteTNUM) = Define.tINClones(wkItteT1)

                    ItteTNUM = ItteTNUM + 1
                    If ItteTNUMAX < ItteTNUM Then Exit Do

                Else
                    ItteTNUM = ItteTNUM + 1
                    If ItteTNUMAX < ItteTNUM Then Exit Do
                End If
            Loop
            If DelFlg Then gintTeach = classMax
            DelFlg = False

            If ItteTNUM > ItteTNUMAX Then ItteTNUM = ItteTNUMAX
            If Not TesuCNT >= ItteT(ItteTNUM).TesuCNT Then ItteTNUM = ItteTNUM - 1
        End If

        ClassNo = 0
        ' Sentaku entries are redone with the same walk. Removed entries grow the array to count +
        ' 2, and the slots from the current count up are reinitialized.
        If ItteSNUMAX > ItteSNUM Then
            Do While TesuCNT >= ItteS(ItteSNUM).TesuCNT And ItteSNUMAX >= ItteSNUM
                If TesuCNT < ItteS(ItteSNUM).TesuCNT Then
                    ItteSNUM = ItteSNUM + 1
                    If ItteSNUMAX < ItteSNUM Then Exit Do
                ElseIf TesuCNT = ItteS(ItteSNUM).TesuCNT Then

                    DelFlg = True

                    If Not gintSJyugyo = ItteS(ItteSNUM).gintSJyugyo Then
                        gintClassNum = 1
                    End If

                    If gintSJyugyo < ItteS(ItteSNUM).gintSJyugyo Then

                        classMax = ItteS(ItteSNUM).gintSJyugyo
                        wgintSJyugyo = ItteS(ItteSNUM).gintSJyugyo
                        csaveNo = ItteS(ItteSNUM).iNum

                        ReDim Preserve Sentaku(classMax + 2)
                        For ssi As Integer = gintSJyugyo To classMax + 2
                            Sentaku(ssi).Initialize()
                        Next

                    Else
                        wgintSJyugyo = gintSJyugyo
                        classMax = ItteS(ItteSNUM).gintSJyugyo
                        csaveNo = ItteS(ItteSNUM).iNum
                    End If
                    sItteSWK(csaveNo, wgintSJyugyo)

                    Sentaku(csaveNo) = ItteS(ItteSNUM).Sentaku.Clones

                    ItteS(ItteSNUM).gintSJyugyo = wkItteS(0).gintSJyugyo
                    ItteS(ItteSNUM).Sentaku = wkItteS(0).Sentaku.Clones

                    ItteSNUM = ItteSNUM + 1
                    If ItteSNUMAX < ItteSNUM Then Exit Do

                Else
                    ItteSNUM = ItteSNUM + 1
                    If ItteSNUMAX < ItteSNUM Then Exit Do
                End If
            Loop
            If DelFlg Then gintSJyugyo = classMax
            DelFlg = False
            If ItteSNUM > ItteSNUMAX Then ItteSNUM = ItteSNUMAX
            If Not TesuCNT >= ItteS(ItteSNUM).TesuCNT Then ItteSNUM = ItteSNUM - 1
        End If
        ClassNo = 0
        gintClassNum = 0
        ' JUGYO entries are redone with the same walk and growth as Sentaku.
        If ItteJNUMAX > ItteJNUM Then
            Do While TesuCNT >= ItteJ(ItteJNUM).TesuCNT And ItteJNUMAX >= ItteJNUM
                If TesuCNT < ItteJ(ItteJNUM).TesuCNT Then
                    ItteJNUM = ItteJNUM + 1
                    If ItteJNUMAX < ItteJNUM Then Exit Do
                ElseIf TesuCNT = ItteJ(ItteJNUM).TesuCNT Then

                    DelFlg = True

                    If Not gintJyugyo = ItteJ(ItteJNUM).gintJyugyo Then
                        gintClassNum = 1
                    End If

                    If gintJyugyo < ItteJ(ItteJNUM).gintJyugyo Then

                        classMax = ItteJ(ItteJNUM).gintJyugyo
                        wgintJyugyo = ItteJ(ItteJNUM).gintJyugyo
                        csaveNo = ItteJ(ItteJNUM).iNum

                        ReDim Preserve JUGYO(classMax + 2)
                        For ssi As Integer = gintJyugyo To classMax + 2
                            JUGYO(ssi).Initialize()
                        Next
                    Else
                        wgintJyugyo = gintJyugyo
                        classMax = ItteJ(ItteJNUM).gintJyugyo
                        csaveNo = ItteJ(ItteJNUM).iNum
                    End If
                    sItteJWK(csaveNo, wgintJyugyo)

                    JUGYO(csaveNo) = Define.tJYUGYOClones(ItteJ(ItteJNUM).JUGYO)

                    ItteJ(ItteJNUM).gintJyugyo = wkItteJ(0).gintJyugyo
                    ItteJ(ItteJNUM).JUGYO = Define.tJYUGYOClones(wkItteJ(0).JUGYO)

                    ItteJNUM = ItteJNUM + 1
                    If ItteJNUMAX < ItteJNUM Then Exit Do

                Else
                    ItteJNUM = ItteJNUM + 1
                    If ItteJNUMAX < ItteJNUM Then Exit Do
                End If
            Loop
            If DelFlg Then gintJyugyo = classMax
            DelFlg = False

            If ItteJNUM > ItteJNUMAX Then ItteJNUM = ItteJNUMAX
            If Not TesuCNT >= ItteJ(ItteJNUM).TesuCNT Then ItteJNUM = ItteJNUM - 1
        End If

        ' Called once all stacks have been walked, as in undo.
        sJSSETALL(True)
        sfrmPaintALL()
        ' Unlike undo, redo also re-enables the menu items when steps remain.
        If ItteCount = 0 Or TesuCNT = 0 Then
            mdi2020.Instance.menuItteModosi.Enabled = False
            mdi2020.Instance.menuIttecls.Enabled = False
        Else
            mdi2020.Instance.menuItteModosi.Enabled = True
            mdi2020.Instance.menuIttecls.Enabled = True
        End If
        BackFLG = 0

    End Sub

    ''' <summary>
    ''' Returns 1 when placement jnum of item JJ differs from one of the scanned snapshots of that
    ''' item, and 0 otherwise. SJKubun = 2 selects the Sentaku table, and SJKubun = 1 selects the
    ''' JUGYO table. The history is only read.
    ''' </summary>
    Public Function sItteModosiTZN(ByVal SJKubun As Integer, ByVal JJ As Integer, ByVal jnum As Integer, ByVal DD As Integer, ByVal HH As Integer, Optional ByVal UseITV As Boolean = False, Optional ByVal ITV As Integer = 0) As Integer
        Dim ii As Integer
        Dim jidx As Integer
        Dim itten As Integer
        Dim csaveNo As Integer
        Dim DelFlg As Boolean = False

        ' ITV 0 with UseITV False means gintItteView is used; passing UseITV True keeps an
        ' explicit 0, which scans nothing.
        If ITV = 0 AndAlso Not UseITV Then
            ITV = gintItteView
        End If

        itten = 0
        sItteModosiTZN = 0
        ' With recording off or nothing to undo, the result is 0.
        If gintItteFLG = 0 Or ItteCount = 0 Then
            Exit Function
        End If
        itten = ItteCount - 1

        ' Scans ItteS from the top down when the Sentaku table is selected and the stack is not
        ' empty.
        If ItteSNUM > 0 And SJKubun = 2 Then
            ii = ItteSNUM
            csaveNo = JJ
            ' jnum 0 means the placement is found by day and hour: the first index in 1..numMAX
            ' whose intDnum equals DD and intHnum equals HH. If none matches, jnum stays 0 and
            ' index 0 is compared.
            If jnum = 0 Then
                For jidx = 1 To Sentaku(csaveNo).numMAX
                    If Sentaku(csaveNo).intDnum(jidx) = DD And Sentaku(csaveNo).intHnum(jidx) = HH Then
                        jnum = jidx
                        Exit For
                    End If
                Next
            End If
            ' ITV = 1 scans only entries of the current step, and ITV = 2 scans every entry down
            ' to index 1 while no stamp exceeds TesuCNT; any other value scans nothing. Example:
            ' ITV = 1, TesuCNT = 7 and stamps 6, 7, 7 at indices 3..5 check entries 5 and 4 and
            ' stop at 3.
            Do While (TesuCNT = ItteS(ii).TesuCNT And ii > 0 And ITV = 1) Or (TesuCNT >= ItteS(ii).TesuCNT And ii > 0 And ITV = 2)
                ' Only snapshots of the same Sentaku item count. The first difference in day or
                ' hour at jnum, in intCRLTMAX, or in any intC, intR, intL or intT of
                ' CRLT(1..intCRLTMAX) returns 1.
                If (csaveNo = ItteS(ii).iNum) Then
                    If Sentaku(csaveNo).intDnum(jnum) <> ItteS(ii).Sentaku.intDnum(jnum) Then
                        sItteModosiTZN = 1
                        GoTo OutITTEMODOSI
                    End If
                    If Sentaku(csaveNo).intHnum(jnum) <> ItteS(ii).Sentaku.intHnum(jnum) Then
                        sItteModosiTZN = 1
                        GoTo OutITTEMODOSI
                    End If
                    If Sentaku(csaveNo).intCRLTMAX <> ItteS(ii).Sentaku.intCRLTMAX Then
                        sItteModosiTZN = 1
                        GoTo OutITTEMODOSI
                    End If
                    For jidx = 1 To Sentaku(csaveNo).intCRLTMAX
                        If Sentaku(csaveNo).CRLT(jidx).intC <> ItteS(ii).Sentaku.CRLT(jidx).intC Then
                            sItteModosiTZN = 1
                            GoTo OutITTEMODOSI
                        End If
                        If Sentaku(csaveNo).CRLT(jidx).intR <> ItteS(ii).Sentaku.CRLT(jidx).intR Then
                            sItteModosiTZN = 1
                            GoTo OutITTEMODOSI
                        End If
                        If Sentaku(csaveNo).CRLT(jidx).intL <> ItteS(ii).Sentaku.CRLT(jidx).intL Then
                            sItteModosiTZN = 1
                            GoTo OutITTEMODOSI
                        End If
                        If Sentaku(csaveNo).CRLT(jidx).intT <> ItteS(ii).Sentaku.CRLT(jidx).intT Then
                            sItteModosiTZN = 1
                            GoTo OutITTEMODOSI
                        End If
                    Next
                End If
                ii = ii - 1
            Loop
        End If

        ' Scans ItteJ from the top down when the JUGYO table is selected.
        If ItteJNUM > 0 And SJKubun = 1 Then
            ii = ItteJNUM
            ' Same day-and-hour lookup as for Sentaku, over JUGYO(JJ).
            If jnum = 0 Then
                For jidx = 1 To JUGYO(JJ).numMAX
                    If JUGYO(JJ).intDnum(jidx) = DD And JUGYO(JJ).intHnum(jidx) = HH Then
                        jnum = jidx
                        Exit For
                    End If
                Next
            End If

            ' The same ITV scan rules as for Sentaku apply to the JUGYO stack.
            Do While (TesuCNT = ItteJ(ii).TesuCNT And ii > 0 And ITV = 1) Or (TesuCNT >= ItteJ(ii).TesuCNT And ii > 0 And ITV = 2)
                ' JUGYO snapshots are compared on the day and hour at jnum, intNum, and the four
                ' fields of CRLT(0). The first difference sets 1 and leaves the loop, which goes
                ' straight to the return.
                If JJ = ItteJ(ii).iNum Then
                    If JUGYO(JJ).intDnum(jnum) <> ItteJ(ii).JUGYO.intDnum(jnum) Then
                        sItteModosiTZN = 1
                        Exit Do
                    End If
                    If JUGYO(JJ).intHnum(jnum) <> ItteJ(ii).JUGYO.intHnum(jnum) Then
                        sItteModosiTZN = 1
                        Exit Do
                    End If
                    If JUGYO(JJ).intNum <> ItteJ(ii).JUGYO.intNum Then
                        sItteModosiTZN = 1
                        Exit Do
                    End If
                    If JUGYO(JJ).CRLT(0).intC <> ItteJ(ii).JUGYO.CRLT(0).intC Then
                        sItteModosiTZN = 1
                        Exit Do
                    End If
                    If JUGYO(JJ).CRLT(0).intR <> ItteJ(ii).JUGYO.CRLT(0).intR Then
                        sItteModosiTZN = 1
                        Exit Do
                    End If
                    If JUGYO(JJ).CRLT(0).intL <> ItteJ(ii).JUGYO.CRLT(0).intL Then
                        sItteModosiTZN = 1
                        Exit Do
                    End If
                    If JUGYO(JJ).CRLT(0).intT <> ItteJ(ii).JUGYO.CRLT(0).intT Then
                        sItteModosiTZN = 1
                        Exit Do
                    End If
                End If
                ii = ii - 1
            Loop
        End If
OutITTEMODOSI:
        Return sItteModosiTZN
    End Function
End Module

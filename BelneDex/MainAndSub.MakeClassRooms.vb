' Builds the module-level class and room tables and assigns them colors and order numbers.
' subMakeClassRoom and subMakeClassRoomTK append records to Class_Renamed and, when replaceRoom is
' True, to Room. They grow InClass2020 and InRoom2020 in step and advance gintClass and gintRoom
' as the shared counts. Each name joins a year label, the joiner strH and a class label taken from
' gstrNumNM, gstrNumGN and gstrNumAB. subColCRset later colors both tables from the strZoku1 year
' attribute written here, falling back to a rotating palette, and sLessonSQSet numbers lesson
' slots in JUGYO and Sentaku.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module MainAndSub

    ''' <summary>
    ''' Colors index 1 onward of both tables in two passes: first from glngNENColor, for the gstrNEN
    ''' entry (indices 1 to 19) equal to the trimmed strZoku1, then from glngColorTBL for every
    ''' record still at 0.
    ''' </summary>
    Friend Sub subColCRset()
        Dim i As Integer '科目再設定
        Dim ii As Integer
        Dim wstrN As String

        ' A match whose glngNENColor entry is 0 leaves the record at 0, so the second pass treats
        ' it as unmatched.
        For i = 1 To gintClass
            Class_Renamed(i).lngColor = 0
            If Trim(Class_Renamed(i).strZoku1) <> "" Then
                For ii = 1 To 19
                    If Trim(Class_Renamed(i).strZoku1) = gstrNEN(ii) Then
                        Class_Renamed(i).lngColor = glngNENColor(ii)
                        Exit For
                    End If
                Next
            End If
        Next
        ' The palette index advances only when the first character of strName differs from the
        ' previous uncolored record's. For example, uncolored names "1-1", "1-2", "2-1" get
        ' indices 1, 1, 2, and a later name starting with "1" again gets index 3, not 1.
        wstrN = ""
        ii = 0
        For i = 1 To gintClass
            If Class_Renamed(i).lngColor = 0 Then
                If Left(Class_Renamed(i).strName, 1) <> wstrN Then
                    wstrN = Left(Class_Renamed(i).strName, 1)
                    ii = ii + 1
                    ' The index wraps after 32, so only glngColorTBL(1) to (32) are used.
                    If ii > 32 Then ii = 1
                End If
                Class_Renamed(i).lngColor = glngColorTBL(ii)
            End If
        Next

        ' Rooms are colored by the same two passes as classes.
        For i = 1 To gintRoom
            Room(i).lngColor = 0
            If Trim(Room(i).strZoku1) <> "" Then
                For ii = 1 To 19
                    If Trim(Room(i).strZoku1) = gstrNEN(ii) Then
                        Room(i).lngColor = glngNENColor(ii)
                        Exit For
                    End If
                Next
            End If
        Next
        ' The room pass has its own palette sequence that starts again from index 1.
        wstrN = ""
        ii = 0
        For i = 1 To gintRoom
            If Room(i).lngColor = 0 Then
                If Left(Room(i).strName, 1) <> wstrN Then
                    wstrN = Left(Room(i).strName, 1)
                    ii = ii + 1
                    If ii > 32 Then ii = 1
                End If
                Room(i).lngColor = glngColorTBL(ii)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Appends iNen × iCls records after the existing gintClass. istrN picks the year label: 1 uses
    ''' gstrNumNM, 2 uses gstrNumGN, 3 uses both, and any other value leaves it empty. istrC works
    ''' as bit flags: 1 for gstrNumNM, 2 for gstrNumGN, 4 for gstrNumAB, summed up to 7. Example:
    ''' istrN=1, istrC=4, strH="-", i=2, j=1 gives gstrNumNM(2) &amp; "-" &amp; gstrNumAB(1).
    ''' </summary>
    Public Sub subMakeClassRoom(ByVal iNen As Integer, ByVal iCls As Integer, ByVal strH As String, ByVal istrN As Integer, ByVal istrC As Integer, ByVal Narrowornot As Boolean, Optional replaceRoom As Boolean = True)
        '  組とクラスを合成した教室を作成する
        ' nen:年 cls:クラス数　strh：文字の結合 istrn:組の出力タイプ istrc クラスの出力タイプ
        'narrowornot 年組に半角を使用する場合true 数字のみを使用する場合fasle replace 教室を上書きする場合は指定しない
        Dim i As Integer
        Dim ii As Integer
        Dim wstrK, wstrF As String
        ' From here until the On Error GoTo 0 at the end, a statement that raises a runtime error
        ' is passed over and the next one runs, so a failing assignment leaves its field at the
        ' value set before it.
        On Error Resume Next
        ' When no classes exist yet, InClass2020 gets two fresh slots and slot 0's names are
        ' emptied before records are added from index 1.
        If gintClass = 0 Then
            ReDim InClass2020(1)
            Call InitTbINand2(InClass2020)
            Class_Renamed(0).strName = ""
            Class_Renamed(0).strName1 = ""
            Class_Renamed(0).strName2 = ""
        End If
        ' With replaceRoom False, neither the Room table nor gintRoom is touched anywhere in this
        ' method.
        If replaceRoom = True Then
            If gintRoom = 0 Then
                ReDim Room(1)
                Call InitTbClass(Room)
                ReDim InRoom2020(1)
                Call InitTbINand2(InRoom2020)
                Room(0).strName = ""
                Room(0).strName1 = ""
                Room(0).strName2 = ""
            End If
        End If
        ' Fits Class_Renamed to gintClass + 1 slots and runs InitTbClass over the whole table
        ' before any record is appended.
        ReDim Preserve Class_Renamed(gintClass)
        Call InitTbClass(Class_Renamed)
        Dim j As Integer
        For i = 1 To iNen
            wstrK = ""
            If istrN = 1 Or istrN = 3 Then
                wstrK = wstrK & gstrNumNM(i)
            End If
            If istrN = 2 Or istrN = 3 Then
                wstrK = wstrK & gstrNumGN(i)
            End If
            For j = 1 To iCls
                wstrF = ""
                If istrC = 1 Or istrC = 3 Or istrC = 5 Or istrC = 7 Then
                    wstrF = wstrF + gstrNumNM(j)
                End If
                If istrC = 2 Or istrC = 3 Or istrC = 6 Or istrC = 7 Then
                    wstrF = wstrF + gstrNumGN(j)
                End If
                If istrC = 4 Or istrC = 5 Or istrC = 6 Or istrC = 7 Then
                    wstrF = wstrF + gstrNumAB(j)
                End If
                ' The count is raised first, so the new record's index equals the new count, and
                ' intNum and intRoom store that same index.
                gintClass = gintClass + 1
                ReDim Preserve Class_Renamed(gintClass)              '教室数を再設定
                Class_Renamed(gintClass).Initialize()              '配列変数の初期化(教室ﾚｺｰﾄﾞ)
                ReDim Preserve InClass2020(gintClass)
                Call InClass2020(gintClass).Initialize()
                Class_Renamed(gintClass).intNum = gintClass      '通し番号をｾｯﾄ
                Class_Renamed(gintClass).strName = wstrK & strH & wstrF
                ' strName keeps the joined text as given unless Narrowornot asks for the narrow
                ' form. strName1 is always the narrow form, and strName2 is the narrow form
                ' without strH.
                If Narrowornot = True Then
                    Class_Renamed(gintClass).strName = StrConv(wstrK + strH + wstrF, VbStrConv.Narrow) '半角をセット
                End If
                Class_Renamed(gintClass).strName1 = StrConv(Class_Renamed(gintClass).strName, VbStrConv.Narrow) '半角をセット
                Class_Renamed(gintClass).strName2 = StrConv(wstrK + wstrF, VbStrConv.Narrow) '半角をセット
                Class_Renamed(gintClass).intRoom = gintClass  '通し番号をｾｯﾄ(科目)
                Class_Renamed(gintClass).intLEN = 1         '科目の位置をｾｯ
                ' Years beyond GintNEN_MAX all share gstrNEN(16). strZoku1 is the key subColCRset
                ' matches against, so it decides the color.
                If i <= GintNEN_MAX Then
                    Class_Renamed(gintClass).strZoku1 = gstrNEN(i)
                Else
                    Class_Renamed(gintClass).strZoku1 = gstrNEN(16)
                End If
                Class_Renamed(gintClass).strZoku2 = ""    '科目属性２
                Class_Renamed(gintClass).strZoku3 = ""    '科目属性３
                Class_Renamed(gintClass).strsCHOOL = gstrGakkoFLG '学校名初期設定          '科目名 学年　年通し番号
                ' Clone gives each record its own array, so later edits to one record's iNM do not
                ' reach gintKihon or other records.
                Class_Renamed(gintClass).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))     '科目情報のコピー
                ' The room record copies the class record's fields, but its index comes from
                ' gintRoom, which differs from gintClass whenever rooms already existed.
                If replaceRoom = True Then
                    gintRoom = gintRoom + 1
                    ReDim Preserve Room(gintRoom)              '教室数を再設定
                    Room(gintRoom).Initialize()              '配列変数の初期化(教室ﾚｺｰﾄﾞ)
                    ReDim Preserve InRoom2020(gintRoom)
                    Call InRoom2020(gintRoom).Initialize()
                    Room(gintRoom).intNum = gintRoom      '通し番号をｾｯﾄ
                    Room(gintRoom).strName = wstrK & strH & wstrF
                    If Narrowornot = True Then
                        Room(gintRoom).strName = StrConv(wstrK + strH + wstrF, VbStrConv.Narrow) '半角をセット
                    End If
                    Room(gintRoom).strName1 = StrConv(Room(gintRoom).strName, VbStrConv.Narrow) '半角をセット
                    Room(gintRoom).strName2 = StrConv(wstrK + wstrF, VbStrConv.Narrow) '半角をセット
                    Room(gintRoom).intRoom = gintRoom  '通し番号をｾｯﾄ(科目)
                    Room(gintRoom).intLEN = 1         '科目の位置をｾｯ
                    If i <= GintNEN_MAX Then
                        Room(gintRoom).strZoku1 = gstrNEN(i)
                    Else
                        Room(gintRoom).strZoku1 = gstrNEN(16)
                    End If
                    Room(gintRoom).strZoku2 = ""    '科目属性２
                    Room(gintRoom).strZoku3 = ""    '科目属性３
                    Room(gintRoom).strsCHOOL = gstrGakkoFLG '学校名初期設定          '科目名 学年　年通し番号
                    Room(gintRoom).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))     '科目情報のコピー
                End If
            Next j
        Next i
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Ignores iNen and always makes two fixed blocks of three years, each with iCls classes, so it
    ''' appends 6 × iCls records. The first block uses strZoku1 gstrNEN(7) to (9) and one strsCHOOL
    ''' literal. The second uses gstrNEN(10) to (12) and another literal. Class labels follow the
    ''' same istrC flags as subMakeClassRoom.
    ''' </summary>
    Public Sub subMakeClassRoomTK(ByVal iNen As Integer, ByVal iCls As Integer, ByVal strH As String, ByVal istrN As Integer, ByVal istrC As Integer, ByVal Narrowornot As Boolean, Optional replaceRoom As Boolean = True)
        '  組とクラスを合成した教室を作成する(特殊学年　高等学校版)
        ' nen:年 cls:クラス数　strh：文字の結合 istrn:組の出力タイプ istrc クラスの出力タイプ
        'narrowornot 年組に半角を使用する場合true 数字のみを使用する場合fasle replace 上書きするか否か

        Dim i As Integer
        Dim ii As Integer
        Dim wstrK, wstrF As String
        On Error Resume Next
        ' As in subMakeClassRoom, InClass2020 is reset only when no classes exist yet, but
        ' the slot 0 names are not cleared.
        If gintClass = 0 Then
            ReDim InClass2020(1)
            Call InitTbINand2(InClass2020)
        End If
        If replaceRoom = True Then
            If gintRoom = 0 Then
                ReDim Room(1)
                Call InitTbClass(Room)
                ReDim InRoom2020(1)
                Call InitTbINand2(InRoom2020)
            End If
        End If

        ReDim Preserve Class_Renamed(gintClass)
        Call InitTbClass(Class_Renamed)


        Dim j As Integer

        ' In the first block, istrN 1 and 2 prefix "M" to gstrNumNM or gstrNumGN, while 3 gives
        ' gstrNumNM alone. Example: istrN=2, i=1 gives "M" & gstrNumGN(1).
        For i = 1 To 3  '中学校
            wstrK = ""
            If istrN = 1 Then
                wstrK = "M" & gstrNumNM(i)
            End If
            If istrN = 2 Then
                wstrK = "M" & gstrNumGN(i)
            End If
            If istrN = 3 Then
                wstrK = gstrNumNM(i)

            End If
            For j = 1 To iCls
                wstrF = ""
                If istrC = 1 Or istrC = 3 Or istrC = 5 Or istrC = 7 Then
                    wstrF = wstrF + gstrNumNM(j)
                End If
                If istrC = 2 Or istrC = 3 Or istrC = 6 Or istrC = 7 Then
                    wstrF = wstrF + gstrNumGN(j)
                End If
                If istrC = 4 Or istrC = 5 Or istrC = 6 Or istrC = 7 Then
                    wstrF = wstrF + gstrNumAB(j)
                End If
                ' Records of both blocks are numbered on from the existing gintClass, so the
                ' second block follows the first without a gap.
                gintClass = gintClass + 1

                ReDim Preserve InClass2020(gintClass)
                Call InClass2020(gintClass).Initialize()

                ReDim Preserve InClass2020(gintClass)
                Call InClass2020(gintClass).Initialize()

                ReDim Preserve Class_Renamed(gintClass)
                Class_Renamed(gintClass).Initialize()              '配列変数の初期化(教室ﾚｺｰﾄﾞ)
                Class_Renamed(gintClass).intNum = gintClass      '通し番号をｾｯﾄ
                Class_Renamed(gintClass).strName = wstrK & strH & wstrF
                If Narrowornot = True Then
                    Class_Renamed(gintClass).strName = StrConv(wstrK + strH + wstrF, VbStrConv.Narrow) '半角をセット
                End If
                Class_Renamed(gintClass).strName1 = StrConv(Class_Renamed(gintClass).strName, VbStrConv.Narrow) '半角をセット
                Class_Renamed(gintClass).strName2 = StrConv(wstrK + wstrF, VbStrConv.Narrow) '半角をセット
                Class_Renamed(gintClass).intRoom = gintClass  '通し番号をｾｯﾄ(科目)
                Class_Renamed(gintClass).intLEN = 1         '科目の位置をｾｯ
                ' gstrNEN(6 + i) maps years 1 to 3 of this block to entries 7 to 9, which
                ' subColCRset then uses to pick colors.
                Class_Renamed(gintClass).strZoku1 = gstrNEN(6 + i)
                Class_Renamed(gintClass).strZoku2 = ""    '科目属性２
                Class_Renamed(gintClass).strZoku3 = ""    '科目属性３
                ' The two blocks differ here only by this literal and by strZoku1, so code telling
                ' them apart has these two fields to go on.
                Class_Renamed(gintClass).strsCHOOL = "　中　　　　" '学校名初期設定          '科目名 学年　年通し番号
                Class_Renamed(gintClass).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))     '科目情報のコピー

                If replaceRoom = True Then
                    gintRoom = gintRoom + 1

                    ReDim Preserve Room(gintRoom)              '教室数を再設定
                    Room(gintRoom).Initialize()              '配列変数の初期化(教室ﾚｺｰﾄﾞ)

                    ReDim Preserve InRoom2020(gintRoom)
                    Call InRoom2020(gintRoom).Initialize()


                    ReDim Preserve InRoom2020(gintRoom)
                    Call InRoom2020(gintRoom).Initialize()

                    Room(gintRoom).intNum = gintRoom      '通し番号をｾｯﾄ
                    Room(gintRoom).strName = wstrK & strH & wstrF
                    If Narrowornot = True Then
                        Room(gintRoom).strName = StrConv(wstrK + strH + wstrF, VbStrConv.Narrow) '半角をセット
                    End If
                    Room(gintRoom).strName1 = StrConv(Room(gintRoom).strName, VbStrConv.Narrow) '半角をセット
                    Room(gintRoom).strName2 = StrConv(wstrK + wstrF, VbStrConv.Narrow) '半角をセット
                    Room(gintRoom).intRoom = gintRoom  '通し番号をｾｯﾄ(科目)
                    Room(gintRoom).intLEN = 1         '科目の位置をｾｯ
                    Room(gintRoom).strZoku1 = gstrNEN(6 + i)
                    Room(gintRoom).strZoku2 = ""    '科目属性２
                    Room(gintRoom).strZoku3 = ""    '科目属性３
                    Room(gintRoom).strsCHOOL = "　中　　　　" '学校名初期設定          '科目名 学年　年通し番号
                    Room(gintRoom).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))     '科目情報のコピー

                End If
            Next j
        Next i

        ' In the second block, istrN 1 uses gstrNumNM and both 2 and 3 use gstrNumGN, with no
        ' prefix.
        For i = 1 To 3  '高校
            wstrK = ""
            If istrN = 1 Then
                wstrK = gstrNumNM(i)
            End If
            If istrN = 2 Or istrN = 3 Then
                wstrK = gstrNumGN(i)
            End If
            For j = 1 To iCls
                wstrF = ""
                If istrC = 1 Or istrC = 3 Or istrC = 5 Or istrC = 7 Then
                    wstrF = wstrF + gstrNumNM(j)
                End If
                If istrC = 2 Or istrC = 3 Or istrC = 6 Or istrC = 7 Then
                    wstrF = wstrF + gstrNumGN(j)
                End If
                If istrC = 4 Or istrC = 5 Or istrC = 6 Or istrC = 7 Then
                    wstrF = wstrF + gstrNumAB(j)
                End If
                gintClass = gintClass + 1

                ReDim Preserve InClass2020(gintClass)
                Call InClass2020(gintClass).Initialize()

                ReDim Preserve InClass2020(gintClass)
                Call InClass2020(gintClass).Initialize()
                ReDim Preserve Class_Renamed(gintClass)
                Class_Renamed(gintClass).Initialize()              '配列変数の初期化(教室ﾚｺｰﾄﾞ)
                Class_Renamed(gintClass).intNum = gintClass      '通し番号をｾｯﾄ
                Class_Renamed(gintClass).strName = wstrK & strH & wstrF
                If Narrowornot = True Then
                    Class_Renamed(gintClass).strName = StrConv(wstrK + strH + wstrF, VbStrConv.Narrow) '半角をセット
                End If
                Class_Renamed(gintClass).strName1 = StrConv(Class_Renamed(gintClass).strName, VbStrConv.Narrow) '半角をセット
                Class_Renamed(gintClass).strName2 = StrConv(wstrK + wstrF, VbStrConv.Narrow) '半角をセット
                Class_Renamed(gintClass).intRoom = gintClass  '通し番号をｾｯﾄ(科目)
                Class_Renamed(gintClass).intLEN = 1         '科目の位置をｾｯ
                ' gstrNEN(9 + i) maps years 1 to 3 of this block to entries 10 to 12.
                Class_Renamed(gintClass).strZoku1 = gstrNEN(9 + i)
                Class_Renamed(gintClass).strZoku2 = ""    '科目属性２
                Class_Renamed(gintClass).strZoku3 = ""    '科目属性３
                Class_Renamed(gintClass).strsCHOOL = "　　高　　　" '学校名初期設定          '科目名 学年　年通し番号
                Class_Renamed(gintClass).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))     '科目情報のコピー

                ' Rooms follow the same rule as in the first block: one room per class, only when
                ' replaceRoom is True.
                If replaceRoom = True Then
                    gintRoom = gintRoom + 1
                    ReDim Preserve Room(gintRoom)              '教室数を再設定
                    Room(gintRoom).Initialize()              '配列変数の初期化(教室ﾚｺｰﾄﾞ)


                    ReDim Preserve InRoom2020(gintRoom)
                    Call InRoom2020(gintRoom).Initialize()

                    ReDim Preserve InRoom2020(gintRoom)
                    Call InRoom2020(gintRoom).Initialize()


                    Room(gintRoom).intNum = gintRoom      '通し番号をｾｯﾄ
                    Room(gintRoom).strName = wstrK & strH & wstrF
                    If Narrowornot = True Then
                        Room(gintRoom).strName = StrConv(wstrK + strH + wstrF, VbStrConv.Narrow) '半角をセット
                    End If
                    Room(gintRoom).strName1 = StrConv(Room(gintRoom).strName, VbStrConv.Narrow) '半角をセット
                    Room(gintRoom).strName2 = StrConv(wstrK + wstrF, VbStrConv.Narrow) '半角をセット
                    Room(gintRoom).intRoom = gintRoom  '通し番号をｾｯﾄ(科目)
                    Room(gintRoom).intLEN = 1         '科目の位置をｾｯ
                    Room(gintRoom).strZoku1 = gstrNEN(9 + i)
                    Room(gintRoom).strZoku2 = ""    '科目属性２
                    Room(gintRoom).strZoku3 = ""    '科目属性３
                    Room(gintRoom).strsCHOOL = "　　高　　　" '学校名初期設定          '科目名 学年　年通し番号
                    Room(gintRoom).iOPT.iNM = CType(gintKihon.iNM.Clone, Integer(,))     '科目情報のコピー

                End If
            Next j
        Next i
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Selects the text only when there is some, and gives focus in every case, so an empty box
    ''' just receives the caret.
    ''' </summary>
    Public Sub Text_Sel(ByRef TextA As REMOVEcrlfTextBox)
        ' Select the whole text of the TextBox and give it the focus.
        If TextA.Text <> "" Then
            TextA.SelectionStart = 0
            TextA.SelectionLength = Len(TextA.Text)
        End If
        TextA.Focus()

    End Sub

    ''' <summary>
    ''' For each lesson number from 1 to gintLesson, gives the slots whose intL equals it
    ''' consecutive intSQ values from 1. JUGYO(0 to gintJyugyo).CRLT(0) is numbered first, then
    ''' Sentaku(0 to gintSJyugyo).CRLT(1 to intCRLTMAX). Slots with any other intL keep their intSQ.
    ''' </summary>
    Public Sub sLessonSQSet()
        Dim ii, i, iii As Integer
        Dim iSQMAX As Integer

        ' With no lessons there is nothing to number, and any existing intSQ values are left as
        ' they are.
        If gintLesson <= 0 Then Exit Sub

        For ii = 1 To gintLesson
            ' The counter restarts for each lesson. Example: lesson 2 found in JUGYO(3), JUGYO(5)
            ' and Sentaku(1).CRLT(2) gets 1, 2, 3.
            iSQMAX = 0
            For i = 0 To gintJyugyo
                If JUGYO(i).CRLT(0).intL = ii Then
                    iSQMAX = iSQMAX + 1
                    JUGYO(i).CRLT(0).intSQ = iSQMAX
                End If

            Next i
            ' The counter carries on from the JUGYO pass, so selection slots are numbered after
            ' the regular ones for the same lesson. Here CRLT starts at 1, while JUGYO reads only
            ' CRLT(0).
            For iii = 0 To gintSJyugyo
                For i = 1 To Sentaku(iii).intCRLTMAX
                    If Sentaku(iii).CRLT(i).intL = ii Then
                        iSQMAX = iSQMAX + 1
                        Sentaku(iii).CRLT(i).intSQ = iSQMAX
                    End If

                Next i
            Next iii

        Next ii

    End Sub
End Module

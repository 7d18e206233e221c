' Refills the lesson, teacher, class and room combo boxes from the global name arrays, each only
' when the caller's flag differs from the matching done value. Every list puts 未設定 at index 0 and
' array entry n at index n, so a selected index maps straight back to the array. A box is widened
' when its longest trimmed name passes eight characters, and is left hidden and enabled with the
' caller's flag set to done.
Option Strict Off
Option Explicit On

Imports System.io
Imports BelneDex.prin

Module modShell
    ' Pixels per twip (15 twips to the pixel), so the default width of 1500 twips is 100 pixels.
    Const twipsY As Single = 1 / 15
    ' Chosen, no value is recorded: 8 full-width characters fit the default width, and each one more adds 180 twips (12 pixels at 9 points).
    Const NAME82 As Integer = 8, LNAMESX As Integer = 180
#Region "数ボックス初期化"

    ''' <summary>
    ''' The flag is passed by reference, so later calls return at once until a caller changes it
    ''' again.
    ''' </summary>
    Sub LessonCHG(ByRef comboL As ComboBox, ByRef LCHGFlg0 As Integer)

        ' 講座更新の必要チェック
        If LCHGFlg0 = LCHGFlg3 Then Exit Sub

        ' Any failing statement, such as reading a missing array entry, is skipped and the routine
        ' carries on, so the flag is still set to done at the end.
        On Error Resume Next

        Dim index, maxlen As Integer

        maxlen = 0

        comboL.Enabled = False
        comboL.Items.Clear()

        comboL.Items.Insert(0, "未設定")
        For index = 1 To gintLesson
            comboL.Items.Insert(index, Trim(Lesson(index).strName))
            If maxlen < Len(Trim(Lesson(index).strName)) Then
                maxlen = Len(Trim(Lesson(index).strName))
            End If
        Next

        ' Width only grows: a 10-character longest name gives 1500 + 2 × 180 = 1860 twips, or 124
        ' pixels; shorter lists keep the current width, even one widened by an earlier call.
        If maxlen > NAME82 Then
            comboL.Width = twipsY * (1500 + ((maxlen - NAME82) * LNAMESX))
        End If

        ' Left hidden; showing it is up to the caller.
        comboL.Visible = False
        comboL.Enabled = True

        ' 講座更新完了
        LCHGFlg0 = LCHGFlg3

    End Sub
    ''' <summary>
    ''' Same steps as LessonCHG for the teacher list, using gintTeach, Teach and TCHGFlg3.
    ''' </summary>
    Sub TeachCHG(ByRef comboT As ComboBox, ByRef TCHGFlg0 As Integer)

        ' 講師更新の必要チェック
        If TCHGFlg0 = TCHGFlg3 Then Exit Sub

        On Error Resume Next

        Dim index, maxlen As Integer

        maxlen = 0

        comboT.Enabled = False
        comboT.Items.Clear()

        comboT.Items.Insert(0, "未設定")
        For index = 1 To gintTeach
            comboT.Items.Insert(index, Trim(Teach(index).strName))
            If maxlen < Len(Trim(Teach(index).strName)) Then
                maxlen = Len(Trim(Teach(index).strName))
            End If
        Next

        If maxlen > NAME82 Then
            comboT.Width = twipsY * (1500 + ((maxlen - NAME82) * LNAMESX))
        End If

        comboT.Visible = False
        comboT.Enabled = True

        ' 講師更新完了
        TCHGFlg0 = TCHGFlg3

    End Sub
    ''' <summary>
    ''' Same refill for classes, but it also keeps the drop-down item limit from rising above its
    ''' value before the refill.
    ''' </summary>
    Sub ClassCHG(ByRef comboC As ComboBox, ByRef CCHGFlg0 As Integer)

        ' 科目更新の必要チェック
        If CCHGFlg0 = CCHGFlg3 Then Exit Sub

        On Error Resume Next

        Dim index, maxlen, max1 As Integer

        maxlen = 0

        comboC.Enabled = False
        max1 = comboC.MaxDropDownItems
        comboC.Items.Clear()

        comboC.Items.Insert(0, "未設定")
        For index = 1 To gintClass
            comboC.Items.Insert(index, Trim(Class_Renamed(index).strName))
            If maxlen < Len(Trim(Class_Renamed(index).strName)) Then
                maxlen = Len(Trim(Class_Renamed(index).strName))
            End If
        Next

        ' If the limit is now larger than the saved one, it goes back to the saved value.
        If max1 < comboC.MaxDropDownItems Then
            comboC.MaxDropDownItems = max1
        End If

        If maxlen > NAME82 Then
            comboC.Width = twipsY * (1500 + ((maxlen - NAME82) * LNAMESX))
        End If

        comboC.Visible = False
        comboC.Enabled = True

        ' クラス更新完了
        CCHGFlg0 = CCHGFlg3

    End Sub
    ''' <summary>
    ''' Same steps as ClassCHG for rooms, using gintRoom, Room and RCHGFlg3.
    ''' </summary>
    Sub RoomCHG(ByRef comboR As ComboBox, ByRef RCHGFlg0 As Integer)

        ' 教室更新の必要チェック
        If RCHGFlg0 = RCHGFlg3 Then Exit Sub

        On Error Resume Next

        Dim index, maxlen, max1 As Integer

        maxlen = 0

        comboR.Enabled = False
        max1 = comboR.MaxDropDownItems
        comboR.Items.Clear()

        comboR.Items.Insert(0, "未設定")
        For index = 1 To gintRoom
            comboR.Items.Insert(index, Trim(Room(index).strName))
            If maxlen < Len(Trim(Room(index).strName)) Then
                maxlen = Len(Trim(Room(index).strName))
            End If
        Next

        If max1 < comboR.MaxDropDownItems Then
            comboR.MaxDropDownItems = max1
        End If

        If maxlen > NAME82 Then
            comboR.Width = twipsY * (1500 + ((maxlen - NAME82) * LNAMESX))
        End If

        comboR.Visible = False
        comboR.Enabled = True

        ' 教室更新完了
        RCHGFlg0 = RCHGFlg3


    End Sub


#End Region




End Module

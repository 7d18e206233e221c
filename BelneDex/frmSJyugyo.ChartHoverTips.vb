Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmSJyugyo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True only while one pass is computing and showing a tooltip; the handler exits at once while
    ''' it is set.
    ''' </summary>
    Private Picture1MouseMoveBusy As Boolean


    'ＭｏｕｓｅＭｏｖｅイベントでX，Y座標を取得する
    Private Sub Picture1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseMove
        Dim Button As Integer = eventArgs.Button \ &H100000 'マウスボタン状態取得
        Dim Shift As Integer = Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift)) 'Shift, Ctrl, Altキー状態取得
        Dim X As Single 'マウスポインタの位置
        Dim Y As Single 'マウスポインタの位置
        Dim I, j, k, COL, ROW, l As Integer
        Dim mStr As String = ""

        X = eventArgs.X
        Y = eventArgs.Y

        ' Picture1MouseMoveBusy is set at 59 and cleared at 226, so a MouseMove raised inside the DoEvents at 225
        ' exits here. A negative SNo means no student column is selected.
        If Picture1MouseMoveBusy Or SNo < 0 Then Exit Sub
        ' Moves reported outside the client area are ignored, so X and Y are never negative and
        ' the computed j and k are at least 1.
        If Picture1.ClientRectangle.Contains(eventArgs.Location) = False Then Exit Sub
        ' Any exception is caught and discarded, so a bad index into the timetable arrays just
        ' leaves the tooltip as it was.
        Try

            ' This default text stays when no condition below matches, including a cell whose own
            ' status code is 0.
            mStr = "クリックして確定授業を設定/解除"
            If grdSJyu.SelectedCells.Count = 0 Then Exit Sub

            ' ROWI must name a valid CRLT row, from 1 to intCRLTMAX.
            If ROWI > Sentaku(SNo).intCRLTMAX Or ROWI <= 0 Then Exit Sub
            ROW = ROWI

            ' Grid columns after the seventh map to a character position in each jFlg string, so
            ' COLI 9 gives COL 2. A column past numMAX, or any of the first seven columns, falls
            ' back to position 1.
            If COLI > 7 Then
                COL = COLI - 7
                If Sentaku(SNo).numMAX < COL Then COL = 1
            Else
                COL = 1
            End If

            ' A zero cell size would make the division below meaningless, so no tooltip is shown
            ' until both sizes are set.
            If pXX = 0 Or pYY = 0 Then Exit Sub

            ' Cell indices are 1-based: with pXX = 100, X = 250 gives Int(2.5) + 1 = 3, the third
            ' day.
            j = Int(X / pXX) + 1
            k = Int(Y / pYY) + 1
            ' Positions beyond gintDay columns or gintHour rows lie outside the timetable and
            ' produce no tooltip.
            If j <= gintDay And k <= gintHour Then
                If j > 0 And k > 0 Then

                    Picture1MouseMoveBusy = True

                    I = Sentaku(SNo).iOPT(j, k)
                    Select Case Sentaku(SNo).iOPT(j, k)
                        Case 0
                        Case 10
                            I = 2
                            mStr = "授業が配置されています"
                        Case 11, 12, 13
                            I = 58
                            mStr = "授業が配置されています"
                        Case 20
                            I = 6
                            mStr = "確定授業として配置されています"
                        Case 21, 22, 23
                            I = 62
                            mStr = "確定授業として配置されています"
                        Case 30, 31, 32, 33
                            I = 3
                            mStr = "選択授業が配置されています"
                        Case 40
                            I = 4
                            mStr = "確定選択授業として配置されています"
                        Case 41, 42, 43
                            I = 60
                            mStr = "確定選択授業として配置されています"
                        Case 90
                            I = 41
                            mStr = "科目の禁制時間です"
                        Case 91
                            I = 41
                            mStr = "科目の禁制時間です"
                        Case 99
                            I = 49
                            mStr = "先生の禁制時間です"
                    End Select

                    For ROW = 1 To Sentaku(SNo).intCRLTMAX
                        If Mid(CStr(Sentaku(SNo).CRLT(ROW).jFlg), COL, 1) = "○" Then

                            'クラスチェック
                            Select Case Class_Renamed(Sentaku(SNo).CRLT(ROW).intC).iOPT.iNM(j, k)
                                Case 0, 90, 99
                                    I = 100
                                    mStr = "ここには授業が配置できません"
                            End Select

                            With InClass2020(Sentaku(SNo).CRLT(ROW).intC).DDHH(j)(k)
                                If .intNum(0) > 0 Then
                                    For l = 1 To .intNum(0)
                                        Select Case .intHOPT(l)
                                            Case 20, 21, 22, 23
                                                If I = 1 Or I = 9 Then
                                                    I = 30 '確定

                                                    mStr = "クラスに確定授業が配置されています"

                                                End If
                                            Case 30, 31, 32, 33
                                                If I = 1 Or I = 9 Or I = 30 Then
                                                    I = 27

                                                    mStr = "クラスに選択授業が配置されています"

                                                End If
                                            Case 40, 41, 42, 43
                                                If I = 1 Or I = 9 Or I = 30 Then
                                                    I = 31
                                                    mStr = "クラスに確定の選択授業が配置されています"
                                                End If
                                        End Select
                                    Next
                                End If
                            End With
                        End If
                    Next

                    For ROW = 1 To Sentaku(SNo).intCRLTMAX
                        If Mid(CStr(Sentaku(SNo).CRLT(ROW).jFlg), COL, 1) = "○" Then
                            ' A blocked room combines with an earlier class block, so 100 becomes
                            ' 210; otherwise the room alone is reported as 200.
                            Select Case Room(Sentaku(SNo).CRLT(ROW).intR).iOPT.iNM(j, k)
                                Case 0, 90, 99
                                    If I = 100 Then
                                        I = 210
                                        mStr = "ここには授業が配置できません"
                                    Else
                                        I = 200
                                        mStr = "指定された教室が使用できません"
                                    End If
                            End Select
                        End If
                    Next

                    For ROW = 1 To Sentaku(SNo).intCRLTMAX
                        If Mid(CStr(Sentaku(SNo).CRLT(ROW).jFlg), COL, 1) = "○" Then
                            ' The lesson check extends the code again: 100 becomes 410, 210
                            ' becomes 430, 200 becomes 420, and anything else becomes 400. Each
                            ' row can overwrite I, so the result depends on the blocked rows met
                            ' in order.
                            Select Case Lesson(Sentaku(SNo).CRLT(ROW).intL).iOPT.iNM(j, k)
                                Case 0, 90, 99
                                    If I = 100 Then
                                        I = 410
                                        mStr = "ここには授業が配置できません"
                                    ElseIf I = 210 Then
                                        I = 430
                                        mStr = "ここには授業が配置できません"
                                    ElseIf I = 200 Then
                                        I = 420
                                        mStr = "指定された教室が使用できません"
                                    Else
                                        I = 400
                                        mStr = "科目の禁制時間です"
                                    End If
                            End Select
                        End If
                    Next

                    For ROW = 1 To Sentaku(SNo).intCRLTMAX
                        If Mid(CStr(Sentaku(SNo).CRLT(ROW).jFlg), COL, 1) = "○" Then
                            ' A teacher block adds 800 to the combined class, room and lesson
                            ' codes, so 210 becomes 1010. Otherwise 200 gives 820, 400 gives 840
                            ' with a joint teacher and lesson message, and any other code gives
                            ' 800.
                            Select Case Teach(Sentaku(SNo).CRLT(ROW).intT).iOPT.iNM(j, k)
                                Case 0, 90, 99
                                    If I = 100 Then
                                        I = 810
                                        mStr = "ここには授業が配置できません"
                                    ElseIf I = 210 Or I = 410 Or I = 430 Then
                                        I = I + 800
                                        mStr = "ここには授業が配置できません"
                                    ElseIf I = 200 Then
                                        I = 820
                                        mStr = "指定された教室が使用できません"
                                    ElseIf I = 400 Then
                                        I = 840
                                        mStr = "先生と科目の禁制時間です"
                                    Else
                                        I = 800
                                        mStr = "先生の禁制時間です"
                                    End If
                            End Select

                            With InTeach2020(Sentaku(SNo).CRLT(ROW).intT).DDHH(j)(k)

                                If .intNum(0) > 0 Then
                                    For l = 1 To .intNum(0)
                                        Select Case .intHOPT(l)
                                            Case 20, 21, 22, 23
                                                If I = 1 Or I = 9 Or I = 30 Or I = 33 Then
                                                    I = 26 '確定

                                                    mStr = "先生に確定授業が配置されています"
                                                End If
                                            Case 30, 31, 32, 33
                                                If I = 1 Or I = 9 Or I = 30 Or I = 33 Then
                                                    I = 27 '選択

                                                    mStr = "先生に選択授業が配置されています"
                                                End If
                                            Case 40, 41, 42, 43
                                                If I = 1 Or I = 9 Or I = 30 Or I = 33 Then
                                                    I = 28

                                                    mStr = "先生に選択の確定授業が配置されています"
                                                End If
                                        End Select
                                    Next
                                End If
                            End With
                        End If
                    Next

                    ToolTip1.SetToolTip(Picture1, mStr)
                    ' DoEvents lets the tooltip update now. It can also dispatch another
                    ' MouseMove, which the Picture1MouseMoveBusy guard rejects.
                    System.Windows.Forms.Application.DoEvents()
                    ' Clearing the flag lets the next mouse move compute a fresh tooltip.
                    Picture1MouseMoveBusy = False
                End If
            End If
        Catch ex As Exception
        End Try


    End Sub
End Class

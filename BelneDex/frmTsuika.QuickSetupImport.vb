' Fills the teacher, room, class and lesson name lists from a timetable file, a text file or
' generated values. The teacher and room buttons check the chosen source, set pintTeachSEL or
' pintRoomSEL, and call the matching sMakeKantan routine. They may then erase existing data, then
' refresh shared state, repaint and reload the grid. Each sMakeKantan routine picks its loader
' from its SEL value and from the file name's ending. The browse buttons and Leave handlers share
' control arrays indexed by each control's Tag. A failed file check is signalled by selecting the
' text box contents, which the buttons then test.
Partial Public Class frmTsuika
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Serves both the Replace and Add buttons. The checks run in order: option chosen, file named,
    ''' file exists. Any failure exits before data is touched.
    ''' </summary>
    Private Sub BtnTeachReplace_Click(sender As Object, e As EventArgs) Handles BtnTeachReplace.Click, BtnTeachAdd.Click
        Dim bolDefaultReplace As Boolean
        If Not _OptTeach_1.Checked AndAlso Not _OptTeach_2.Checked Then
            MsgBox("先生の名称の簡単設定に対する操作を選択してください。")
            Exit Sub
        End If
        If _OptTeach_1.Checked Then
            pintTeachSEL = 1
            If TextJikanFile(2).Text = "" Then
                MsgBox("読み込む時間割ファイルを指定してください。", , "ファイル名が未入力")
                _ComJikanFile_2.Focus()
                Exit Sub
            Else
                ' Reuses the Leave check. On a missing file it shows a message and selects the box
                ' text, so a nonzero SelectionLength afterwards is the only failure signal this
                ' handler receives.
                TextJikanFile_Leave(TextJikanFile(2), New System.EventArgs())
                If TextJikanFile(2).SelectionLength > 0 Then
                    _ComJikanFile_2.Focus()
                    Exit Sub
                End If
            End If
        End If
        If _OptTeach_2.Checked Then
            pintTeachSEL = 2
            If TextCSVFile(2).Text = "" Then
                MsgBox("読み込むテキストファイルを指定してください。", , "ファイル名が未入力")
                _ComCSVFile_2.Focus()
                Exit Sub
            Else
                TextCSVFile_Leave(TextCSVFile(2), New System.EventArgs())
                If TextCSVFile(2).SelectionLength > 0 Then
                    _ComCSVFile_2.Focus()
                    Exit Sub
                End If
            End If
        End If
        ' Replace versus Add is decided only by which button raised the event.
        bolDefaultReplace = (sender Is BtnTeachReplace)
        Call ItteIfNotSinki()

        ' Replace zeroes gintTeach before loading, while Add keeps its current value.
        If bolDefaultReplace Then gintTeach = 0
        sMakeKantanT()
        ' Existing data is erased only when Sinki is False and Replace was pressed; Add never
        ' erases.
        If Not Sinki AndAlso bolDefaultReplace Then
            Call ERASE_BY_CRLT(0, 0, 0, 1)
        End If

        ' After loading, refresh runs in this order: sJSSETALL, repaint of this form, then the
        ' teacher grid reload.
        Call sJSSETALL(True)
        Call sfrmPaintALLnMe(Me)

        Call DGVteachLoad()

    End Sub

    ''' <summary>
    ''' Same flow as the teacher handler, using the index 3 controls, pintRoomSEL, gintRoom,
    ''' sMakeKantanR and the room grid.
    ''' </summary>
    Private Sub BtnRoomReplace_Click(sender As Object, e As EventArgs) Handles BtnRoomReplace.Click, BtnRoomAdd.Click
        Dim bolDefaultReplace As Boolean
        If Not _OptRoom_1.Checked AndAlso Not _OptRoom_2.Checked Then
            MsgBox("教室の名称の簡単設定に対する操作を選択してください。")
            Exit Sub
        End If
        If _OptRoom_1.Checked Then
            pintRoomSEL = 1
            If TextJikanFile(3).Text = "" Then
                MsgBox("読み込む時間割ファイルを指定してください。", , "ファイル名が未入力")
                _ComJikanFile_3.Focus()
                Exit Sub
            Else
                TextJikanFile_Leave(TextJikanFile(3), New System.EventArgs())
                If TextJikanFile(3).SelectionLength > 0 Then
                    _ComJikanFile_3.Focus()
                    Exit Sub
                End If
            End If
        End If
        If _OptRoom_2.Checked Then
            pintRoomSEL = 2
            If TextCSVFile(3).Text = "" Then
                MsgBox("読み込むテキストファイルを指定してください。", , "ファイル名が未入力")
                _ComCSVFile_3.Focus()
                Exit Sub
            Else
                TextCSVFile_Leave(TextCSVFile(3), New System.EventArgs())
                If TextCSVFile(3).SelectionLength > 0 Then
                    _ComCSVFile_3.Focus()
                    Exit Sub
                End If
            End If
        End If
        bolDefaultReplace = (sender Is BtnRoomReplace)
        Call ItteIfNotSinki()
        If bolDefaultReplace Then gintRoom = 0

        sMakeKantanR()

        If Not Sinki AndAlso bolDefaultReplace Then
            Call ERASE_BY_CRLT(0, 0, 0, 1)
        End If

        Call sJSSETALL(True)
        Call sfrmPaintALLnMe(Me)
        Call DGVroomLoad()

    End Sub

    Private Sub TextCSVFile_Leave(eventSender As Object, eventArgs As EventArgs) Handles _TextCSVFile_0.Leave, _TextCSVFile_1.Leave, _TextCSVFile_2.Leave, _TextCSVFile_3.Leave
        ' Tag must hold the control-array index. eventSender is typed Object, so Tag is read
        ' late-bound and converted to Integer.
        Dim Index As Integer = eventSender.Tag
        If FileExists(TextCSVFile(Index).Text) = False Then
            MsgBox("指定されたテキストデータファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", , "ファイルのエラー")
            ' Selecting the text marks the failure for the button handlers. When the file exists,
            ' the selection is left as it was.
            Text_Sel(TextCSVFile(Index))
            Exit Sub
        End If
    End Sub

    Private Sub TextJikanFile_Leave(eventSender As Object, eventArgs As EventArgs) Handles _TextJikanFile_0.Leave, _TextJikanFile_1.Leave, _TextJikanFile_2.Leave
        Dim Index As Integer = eventSender.Tag
        If FileExists(TextJikanFile(Index).Text) = False Then
            MsgBox("指定された時間割データファイルは、存在しないか現在使用できません。参照ボタンを使って、別のファイルを指定してください。", , "ファイルのエラー")
            Text_Sel(TextJikanFile(Index))
            Exit Sub
        End If
    End Sub


    Private Sub sMakeKantanT()
        Select Case pintTeachSEL
            ' A value of 0 loads nothing for teachers.
            Case 0
            Case 1
                ' Example: "a.IDE" ends in "ide" and takes the first branch. "a.idex " is trimmed
                ' before its last four characters are taken, so trailing spaces still match
                ' "idex". Any other name is read by subGetiddFILE.
                If LCase(VB.Right(_TextJikanFile_2.Text, 3)) = "ide" OrElse LCase(VB.Right(Trim(_TextJikanFile_2.Text), 4)) = "idex" Then
                    ' Unlike the other two sources, this branch is not followed by subColTset.
                    Call funGetIdeFile2(_TextJikanFile_2.Text, "    T ")
                Else
                    Call subGetiddFILE(_TextJikanFile_2.Text, "   T  ")
                    Call subColTset()
                End If
            Case 2
                Call subTeachGet(_TextCSVFile_2.Text)
                Call subColTset()
        End Select
    End Sub


    Private Sub sMakeKantanC()
        Dim nll As Int32

        Select Case pintClassSEL
            Case 0
                ' Generated classes start from gintClass = 0, so this source always replaces
                ' rather than adds.
                gintClass = 0
                Call sMakeClassRoom()
                Call subColCset()
            Case 1
                If LCase(VB.Right(_TextJikanFile_0.Text, 3)) = "ide" OrElse LCase(VB.Right(Trim(_TextJikanFile_0.Text), 4)) = "idex" Then
                    Call funGetIdeFile2(_TextJikanFile_0.Text, " C    ")
                Else
                    nll = subGetiddFILE(_TextJikanFile_0.Text, " C    ")
                    Call subColCset()
                End If
            Case 2
                Call subClassGet(_TextCSVFile_0.Text, 1)
                Call subColCset()
        End Select
    End Sub

    Private Sub sMakeKantanR()
        Select Case pintRoomSEL
            Case 0
            Case 1
                If LCase(VB.Right(_TextJikanFile_3.Text, 3)) = "ide" OrElse LCase(VB.Right(Trim(_TextJikanFile_3.Text), 4)) = "idex" Then
                    Call funGetIdeFile2(_TextJikanFile_3.Text, "  R   ")
                Else
                    Call subGetiddFILE(_TextJikanFile_3.Text, "  R   ")
                    Call subColRset()
                End If
            Case 2
                Call subRoomGet(_TextCSVFile_3.Text)
                Call subColRset()
        End Select
    End Sub

    Private Sub sMakeKantanL()
        Dim nll As Int32

        Select Case pintLessonSEL
            Case 0
                ' The lesson count is reset before any file is read, so this source replaces the
                ' list.
                gintLesson = 0
                Dim ii As Int32
                ' Sixteen checkboxes, indices 0 to 15, are scanned. Each checked one loads a .dat
                ' file named after its caption, built by plain concatenation onto gstrAplPath.
                For ii = 0 To 15
                    If CheckKamoku(ii).CheckState = CheckState.Checked Then
                        Call subKamGet(gstrAplPath & CheckKamoku(ii).Text & ".dat")
                    End If
                Next ii
                Call subColLset()
            Case 1
                If LCase(VB.Right(_TextJikanFile_1.Text, 3)) = "ide" OrElse LCase(VB.Right(Trim(_TextJikanFile_1.Text), 4)) = "idex" Then
                    Call funGetIdeFile2(_TextJikanFile_1.Text, "   L  ")

                Else
                    nll = subGetiddFILE(_TextJikanFile_1.Text, "  L   ")
                    Call subColLset()
                End If
            Case 2
                Call subKamGet(_TextCSVFile_1.Text)
                Call subColLset()
        End Select
    End Sub

    Private Sub sMakeClassRoom()

        Dim jj As Int32
        Dim ii As Int32
        Dim wwstr As String
        Dim nnn As Int32
        Dim ccc As Int32
        ' Val returns 0 for text that does not start with a number, so an empty box gives 0.
        jj = Val(_Text1_0.Text)
        ii = Val(_Text1_1.Text)
        If _Checkh_0.CheckState = CheckState.Checked Then
            wwstr = "－"
        Else
            wwstr = ""
        End If
        ' nnn packs two checkboxes as bits 1 and 2, giving a range of 0 to 3.
        nnn = 0
        If _CheckNen_0.CheckState = CheckState.Checked Then
            nnn = 1
        End If
        If _CheckNen_1.CheckState = CheckState.Checked Then
            nnn += 2
        End If
        ' ccc packs three checkboxes as bits 1, 2 and 4. For example, _CheckCLS_0 and _CheckCLS_2
        ' checked give 5.
        ccc = 0
        If _CheckCLS_0.CheckState = CheckState.Checked Then
            ccc += 1
        End If
        If _CheckCLS_1.CheckState = CheckState.Checked Then
            ccc += 2
        End If
        If _CheckCLS_2.CheckState = CheckState.Checked Then
            ccc += 4
        End If

        ' The TK variant runs only when jj is 6 and both saved settings TYUU and KOUK under
        ' belneDexT/USER read as 1; a missing setting defaults to 0. And evaluates all three tests
        ' even when jj is not 6.
        If jj = 6 And GetSetting("belneDexT", "USER", "TYUU", 0) = 1 And GetSetting("belneDexT", "USER", "KOUK", 0) = 1 Then
            Call subMakeClassRoomTK(jj, ii, wwstr, nnn, ccc, _Checkh_1.Checked, bolRomRep)
        Else
            Call subMakeClassRoom(jj, ii, wwstr, nnn, ccc, _Checkh_1.Checked, bolRomRep)
        End If
        ' The special-room file is loaded only when both flags are true; bolRomDefLoad alone has
        ' no effect.
        If bolRomRep = True And bolRomDefLoad = True Then
            subRoomGet(gstrAplPath & "特別教室.dat")
        End If
        On Error GoTo 0
    End Sub



    Private Sub ChkClsRoomRep_CheckedChanged(sender As Object, e As EventArgs) Handles ChkClsRoomRep.CheckedChanged
        ' Disabling the default-room box does not clear its check. sMakeClassRoom also requires
        ' bolRomRep, so a leftover check is ignored.
        ChkLoadDefaultRoom.Enabled = ChkClsRoomRep.Checked
        bolRomRep = ChkClsRoomRep.Checked
    End Sub

    Private Sub ChkLoadDefaultRoom_CheckedChanged(sender As Object, e As EventArgs) Handles ChkLoadDefaultRoom.CheckedChanged
        bolRomDefLoad = ChkLoadDefaultRoom.Checked
    End Sub

    Private Sub ComCSVFile_Click(eventSender As Object, eventArgs As EventArgs) Handles _ComCSVFile_0.Click, _ComCSVFile_1.Click, _ComCSVFile_2.Click, _ComCSVFile_3.Click
        Dim Index As Int32 = eventSender.Tag
        Dim csvfilepath As String

        ' The current text is passed in. An empty result leaves the box unchanged, while any other
        ' result replaces its text.
        csvfilepath = fstrGetPathName(8, TextCSVFile(Index).Text)

        Select Case csvfilepath
            Case ""

            Case Else
                TextCSVFile(Index).Text = csvfilepath
        End Select

    End Sub


    Private Sub ComJikanFile_Click(eventSender As Object, eventArgs As EventArgs) Handles _ComJikanFile_0.Click, _ComJikanFile_1.Click, _ComJikanFile_2.Click, _ComJikanFile_3.Click
        Dim Index As Int32 = eventSender.Tag
        Dim unFilePath As String


        ' Works like the CSV browse. An empty result keeps the existing timetable path; otherwise
        ' the returned path is written into the matching box.
        unFilePath = fstrGetPathName(3, TextJikanFile(Index).Text)

        Select Case unFilePath
            Case ""
            Case Else
                TextJikanFile(Index).Text = unFilePath
        End Select

    End Sub

End Class

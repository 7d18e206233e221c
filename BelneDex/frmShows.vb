Option Strict Off
Option Explicit On
''' <summary>
''' Opens the detail window of one class, room, lesson or teacher, or brings forward the one that
''' already shows it. A window is found by its Name and the number in its hidden label, as the
''' tile lists do (frmRoomA.Picture1_DoubleClick). The number also goes into the global that a new
''' window reads when it loads.
''' </summary>
Module frmShows

    Public Sub ClsShow(ByVal no As String)
        gintCNO = Val(no)
        If Not ReShow("frmClassS", "lblClass", gintCNO) Then NewShow(New frmClassS)
    End Sub

    Public Sub RomShow(ByVal no As String)
        gintRNO = Val(no)
        If Not ReShow("frmRoomS", "lblRoom", gintRNO) Then NewShow(New frmRoomS)
    End Sub

    Public Sub LsnShow(ByVal no As String)
        gintLNO = Val(no)
        If Not ReShow("frmLessonS", "lblLesson", gintLNO) Then NewShow(New frmLessonS)
    End Sub

    Public Sub TeaShow(ByVal no As String)
        gintTNO = Val(no)
        If Not ReShow("frmTeachS", "LblTeach", gintTNO) Then NewShow(New frmTeachS)
    End Sub

    Public Sub ClsJsShow(ByVal no As String)
        gintCNO = Val(no)
        If Not ReShow("frmClassJS", "lblClass", gintCNO) Then NewShow(New frmClassJS)
    End Sub

    Public Sub RomJsShow(ByVal no As String)
        gintRNO = Val(no)
        If Not ReShow("frmRoomJS", "lblRoom", gintRNO) Then NewShow(New frmRoomJS)
    End Sub

    Public Sub LsnJsShow(ByVal no As String)
        gintLNO = Val(no)
        If Not ReShow("frmLessonJS", "lblLesson", gintLNO) Then NewShow(New frmLessonJS)
    End Sub

    Public Sub TeaJsShow(ByVal no As String)
        gintTNO = Val(no)
        If Not ReShow("frmTeachJS", "LblTeach", gintTNO) Then NewShow(New frmTeachJS)
    End Sub

    ''' <summary>
    ''' Returns True when an MDI child named frmName already shows number no in its label lblName;
    ''' that window is then shown, restored and brought to the front.
    ''' </summary>
    Private Function ReShow(ByVal frmName As String, ByVal lblName As String, ByVal no As Integer) As Boolean
        Dim f As Object
        For Each f In mdi2020.Instance.MdiChildren
            If frmName = f.Name AndAlso Val(CallByName(f, lblName, CallType.Get).Text) = no Then
                f.Show()
                f.WindowState = FormWindowState.Normal
                f.BringToFront()
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub NewShow(ByVal f As Form)
        f.Show()
        f.BringToFront()
    End Sub

End Module

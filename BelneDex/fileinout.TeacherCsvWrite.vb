' Writes one comma-separated line per selected teacher to the file path returned by
' fstrGetPathName, then restores the working directory saved beforehand. Element 0 of
' WKintPrnOptTeach holds the count, and elements 1 to that count hold indexes into Teach. An open
' failure and a write failure each show their own message and then share one exit that closes the
' file and restores the directory.
Option Strict Off
Option Explicit On


Partial Module fileinout
#Region "テキストファイル出力 teachz.csv 先生データ"
    Public Sub subTeachPut(ByVal sFilename As String)
        Dim Fno As Integer
        Dim pth As String
        Dim i As Integer
        Dim tno As Integer
        Dim pukolist() As String
        Dim pukostr As String

        pth = fstrGetPathName(-8, sFilename)
        If pth = vbNullString Then Exit Sub
        Dim MotoPath As String = CurDir()

        On Error GoTo ErrorHandler

        Fno = FreeFile()
        FileOpen(Fno, pth, OpenMode.Output)

        ' Once the file is open, errors go to the write-error handler instead of the open-error
        ' handler.
        On Error GoTo KokoMadeHandle

        ' Fields 0 to 11 make twelve columns, so every row has eleven commas.
        ReDim pukolist(11)
        'レコードモード '改行は要らぬ
        If WKintPrnOptTeach(0).iNum > 0 Then
            For i = 1 To WKintPrnOptTeach(0).iNum
                tno = WKintPrnOptTeach(i).iNum
                Array.Clear(pukolist, 0, pukolist.Length)
                pukolist(0) = Trim(Teach(tno).strName)
                pukolist(1) = Trim(Teach(tno).strName1)
                pukolist(2) = Trim(Teach(tno).strName2)
                pukolist(3) = Trim(Teach(tno).strZoku2)
                pukolist(4) = Trim(Teach(tno).strZoku1)
                pukolist(5) = Trim(Teach(tno).strZoku3)
                pukolist(6) = Trim(Teach(tno).strZoku4)
                pukolist(7) = Trim(Teach(tno).strZoku5)
                pukolist(11) = Trim(Teach(tno).strZoku6) 'v21.4.22
                If pukolist(7) = "常勤" Then pukolist(7) = ""
                pukolist(8) = Trim(Teach(tno).strZoku6)
                pukolist(9) = ""
                ' Flags are joined with no separator; for example, a part-time teacher who allows
                ' consecutive periods gets 非常勤連続可.
                If Teach(tno).strZoku5 = "非常勤" Then pukolist(9) &= "非常勤"
                If Teach(tno).optRENZOK = 1 Then pukolist(9) &= "連続可"
                If Teach(tno).opt1JKN = CheckState.Checked Then pukolist(9) &= "休憩不要" 'v20.12.31
                'v18.8.23
                pukolist(10) = Teach(tno).lngColor
                pukostr = Join(pukolist, ",")
                PrintLine(Fno, pukostr)
            Next
        End If


        FileClose(Fno)
        ChDir(MotoPath)
        ' The confirmation box appears only when prin.GBolTextFile is set.
        If prin.GBolTextFile Then
            MsgBox("先生名などのデータを書き出しました", MsgBoxStyle.OkOnly, "先生名出力")
        End If

        On Error GoTo 0
        Exit Sub

KokoMadeHandle:
        MsgBox("先生データファイルが書き込めません。", MsgBoxStyle.Critical, "先生データファイル書き込みエラー")
        Resume KokoMadeExit
ErrorHandler:
        MsgBox(pth & "ファイルが開けません。", MsgBoxStyle.Critical, "先生ファイルオープンエラー")
        Resume KokoMadeExit
KokoMadeExit:
        FileClose(Fno)
        ChDir(MotoPath)
        On Error GoTo 0

    End Sub
#End Region

End Module

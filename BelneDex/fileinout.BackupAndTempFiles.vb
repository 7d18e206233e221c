' Writes automatic backups of the open idea file, reads back the temporary file that CDLinsatu
' leaves behind, and checks a drive by opening its root in Explorer. Two private flags block
' re-entry: one guards the backup write and the other guards the temp-file read. Both flags are
' cleared again on every path that returns normally.
Option Strict Off
Option Explicit On
Imports System.IO
Partial Module fileinout
    ''' <summary>
    ''' Set only while subSaveAuto is writing, so a second call during the write returns at once
    ''' instead of writing the same backup file twice.
    ''' </summary>
    Private bolIdeWriting As Boolean    '現在アイデアファイル書き込み中？
    Private bolTempWriting As Boolean   '現在シートアイデアファイル書き込み中？
    '---------------------------------------------------------------------------------
    '   機能      :自動的にバックアップファイルに書く
    '   返り値    :なし
    '   機能説明  : ファイルメニューの自動バックアップで保存を行う
    '               次のルーチン処理中に割り込みが入らないように
    '   備考      :
    '---------------------------------------------------------------------------------
    Public Sub subSaveAuto()
        Dim strPath As String
        '体験版はバックアップ保存にしない
        If gintDAME > 0 Then Exit Sub
        ' GetSetting reads the path from the registry under belneDexT/OPTION/SAVEPATH and falls
        ' back to a file on the desktop.
        strPath = GetSetting("belneDexT", "OPTION", "SAVEPATH", System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\自動バックアップ.ide")
        If bolIdeWriting Then Exit Sub
        '現在開いているアイデアファイルの拡張子によって
        'バックアップファイルの拡張子を自動的に変える
        If System.IO.Path.GetExtension(gstrDataFileName) = ".idex" Then
            strPath = System.IO.Path.ChangeExtension(strPath, ".idex")
        Else
            strPath = System.IO.Path.ChangeExtension(strPath, ".ide")
        End If
        ' The flag is raised before the folder check, so the failure branch must lower it, or
        ' every later backup would be skipped.
        bolIdeWriting = True    '書き込み中を示すフラグを立てる
        If Not Directory.Exists(System.IO.Path.GetDirectoryName(strPath)) Then
            MsgBox("自動バックアップ先のフォルダを参照できません。" & "自動バックアップ先を指定しなおしてください。", MsgBoxStyle.OkOnly, "フォルダが見つかりません")
            bolIdeWriting = False
            Exit Sub
        End If
        mdi2020.Instance.menuFile.Text = "自動バックアップ中"
        funPutIdeFile(strPath)
        bolIdeWriting = False
        mdi2020.Instance.menuFile.Text = "ファイル(&F)"
    End Sub
    '----------------------------------------------------
    '機能     テンポラリーファイルの内容を取得して返す
    '返り値   内容の文字列
    '機能説明 テンポラリーファイルの内容を取得して返す
    '         ファイルロックを避けるため、閉じてから返す
    '機能制限 印刷完了まで返らない
    '備考
    '----------------------------------------------------
    Public Function FunTempWrite() As String
        ' A re-entrant call returns an empty string, the same as a failed read.
        If bolTempWriting Then Return ""
        bolTempWriting = True
        Try
            GBolTextFile = False
            gintPrinter = True
            CDLinsatu()
            GBolTextFile = True
            ' Read as Shift_JIS (FileOpen's ANSI code page on Japanese Windows, and the writers that
            ' name it) with byte-order-mark detection off. Mono's FileOpen writes UTF-8: there, bytes
            ' that are valid UTF-8 are read as UTF-8.
            Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
            ' On Mono only, the whole file is decoded once with a strict UTF-8 encoder. Any
            ' invalid byte throws DecoderFallbackException, and the read falls back to Shift_JIS.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                Try
                    enc = New System.Text.UTF8Encoding(False, True)
                    enc.GetCharCount(File.ReadAllBytes(TempFileN))
                Catch ex As System.Text.DecoderFallbackException
                    enc = System.Text.Encoding.GetEncoding("shift-jis")
                End Try
            End If
            ' The False argument turns off byte-order-mark detection, so the encoding chosen above
            ' alone decides how the file is decoded.
            GObjTextReader = New StreamReader(TempFileN, enc, False)
            Dim strTemp As String = GObjTextReader.ReadToEnd
            GObjTextReader.Close()
            bolTempWriting = False
            Return strTemp
        Catch Except As Exception
            If GObjTextReader IsNot Nothing Then GObjTextReader.Close()
            bolTempWriting = False
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Starts a hidden Explorer on the root of the file's path. True only means the start did not
    ''' throw, not that the drive answered.
    ''' </summary>
    Public Function TryNETDrive(ByVal Filename As String) As Boolean
        Try
            Dim pinfo As New System.Diagnostics.ProcessStartInfo
            pinfo.FileName = "EXPLORER.EXE"
            Dim st As System.Diagnostics.ProcessWindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden
            pinfo.WindowStyle = st
            pinfo.Arguments = Path.GetPathRoot(Filename)
            Dim proc As System.Diagnostics.Process
            proc = System.Diagnostics.Process.Start(pinfo)
            proc.Close()
            Return True
        Catch e As Exception
            MsgBox("ディスクにアクセスできませんでした。" & vbCrLf &
                "ディスクの接続を確認してください。", MsgBoxStyle.OkOnly, "ファイルアクセスエラー")
            Return False
        End Try
    End Function

End Module

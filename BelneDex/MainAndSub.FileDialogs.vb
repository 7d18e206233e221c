' Picks the file path that the rest of the program will read from or write to, either by showing
' one of two shared file dialogs owned by the main window or, when GBolTextFile is False, by
' reusing a scratch file whose path is kept in the registry. The caller passes a selector code and
' a suggested name, and each code sets the title, filter, default extension and checks on the
' dialogs before showing one of them. Whichever dialog is shown, its chosen name is copied into
' the other dialog, so CmnDialogOpen.FileName always holds the final name when it is read at the
' end. That name is then handed to SeparatePathAndFile together with gstrGetPath and gstrGetFile.
' The return value is the full path, or an empty string on Cancel, an unknown code or an
' exception.
Option Strict Off
Option Explicit On
Partial Module MainAndSub
    ''' <summary>
    ''' get path or filename
    ''' </summary>
    Public Function fstrGetPathName(intSEL As Integer, ByRef strFilename As String) As String

        ' When GBolTextFile is False, no dialog is shown and strFilename is ignored. The function
        ' returns a scratch file path remembered in the registry under
        ' belneDexT/OPTION/TEMPPATH. gstrGetPath and gstrGetFile are left untouched on this
        ' path. Exceptions here are raised before the Try and reach the caller.
        If GBolTextFile = False Then
            'Untitled の場合

            TempFileN = GetSetting("belneDexT", "OPTION", "TEMPPATH")
            ' A new scratch file is needed when nothing was stored yet or the stored file has
            ' since been deleted. Otherwise the stored path is reused as is. For example, if the
            ' first call stores a path and that file still exists on the second call, the second
            ' call returns the same path without creating anything.
            If (TempFileN = "") OrElse (System.IO.File.Exists(TempFileN) = False) Then
                ' GetTempFileName creates an empty file in the user's temp folder and returns its
                ' full path, so the file already exists when it is returned.
                TempFileN = System.IO.Path.GetTempFileName
                If (TempFileN = "") OrElse (TempFileN = "0") Then
                    ' In the fallback, a folder named Welsano is created under the temp path.
                    ' CreateDirectory does nothing if the folder already exists, so repeated
                    ' fallbacks share it.
                    TempFileN = System.IO.Path.GetTempPath & "Welsano\"
                    System.IO.Directory.CreateDirectory(TempFileN)
                    ' GetRandomFileName supplies only a random name with no folder, so it is
                    ' appended to the folder path built above.
                    TempFileN = TempFileN & System.IO.Path.GetRandomFileName
                    ' CreateText opens a writer on the new empty file. Closing it at once leaves
                    ' the file on disk without holding it open for the code that later uses this
                    ' path.
                    System.IO.File.CreateText(TempFileN).Close()
                End If
            End If
            ' The path is written back on every call, including when it was only reused, so the
            ' next call finds the same file in the registry.
            Call SaveSetting("belneDexT", "OPTION", "TEMPPATH", TempFileN)
            fstrGetPathName = TempFileN
            Exit Function
        End If

        ' Starting from an empty result means that any code not handled by the Select below, and
        ' any branch that never assigns a path, returns an empty string.
        fstrGetPathName = ""

        ' Both globals are cleared before the dialogs run, so they never keep a previous call's
        ' values. They are refilled either after the Select or in the Catch.
        gstrGetPath = ""
        gstrGetFile = ""
        Try
            ' Codes 0 to 4, 8, 9, 10, 13 and 14 show CmnDialogOpen, while 11 and every negative
            ' code show CmnDialogSave. Both dialogs are shared instances on mdi2020, so a property
            ' a case does not set keeps the value from an earlier call. Any other code, such as 5,
            ' shows no dialog but still reaches the SeparatePathAndFile call.
            Select Case intSEL
                Case 0
                    With mdi2020.Instance.CmnDialogOpen
                        ' Title, FileName, DefaultExt and Filter are set on both dialogs at once.
                        ' The dialog that is not shown therefore also matches this request.
                        .Title = "ファイルを指定"
                        mdi2020.Instance.CmnDialogSave.Title = "ファイルを指定"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        ' An empty DefaultExt means no extension is added to a name typed without
                        ' one.
                        .DefaultExt = "" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = "" ' デフォルトの拡張子を作成
                        ' A filter string is a list of display-text and pattern pairs separated by
                        ' the bar character, and FilterIndex counts those pairs from 1.
                        .Filter = "すべてのファイル (*.*)|*.*" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "すべてのファイル (*.*)|*.*" 'ファイルフィルター
                        ' With both checks on, the Open dialog accepts only a folder and file that
                        ' already exist. A non-Cancel result therefore names an existing file at
                        ' the time it was picked.
                        .CheckFileExists = True
                        .CheckPathExists = True
                        .ShowReadOnly = False
                        ' Only Cancel is tested, so every other dialog result counts as
                        ' acceptance. Passing mdi2020.Instance makes the dialog modal over the
                        ' main window.
                        If .ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            ' Copying the picked name into the Save dialog means a later save
                            ' request starts from the file that was just opened.
                            mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case 1
                    With mdi2020.Instance.CmnDialogOpen
                        ' Code 1 limits the choice to the older .idd timetable format. The filter
                        ' offers only that pattern, and the check still requires the file to
                        ' exist.
                        .Title = "古いバージョンの時間割データファイルを指定してください"
                        mdi2020.Instance.CmnDialogSave.Title = "古いバージョンの時間割データファイルを指定してください"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        .DefaultExt = ".idd" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".idd" ' デフォルトの拡張子を作成
                        .Filter = "以前の時間割データ (*.idd)|*.idd" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "以前の時間割データ (*.idd)|*.idd" 'ファイルフィルター
                        .CheckFileExists = True
                        .CheckPathExists = True
                        .ShowReadOnly = False
                        If .ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case 2
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "時間割データファイル名を指定（入力）"
                        mdi2020.Instance.CmnDialogSave.Title = "時間割データファイル名を指定（入力）"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        .DefaultExt = ".ide" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".ide" ' デフォルトの拡張子を作成
                        ' The first filter entry is *.idex, so the dialog opens with that pattern
                        ' selected. The DefaultExt of .ide applies only to a name typed without an
                        ' extension.
                        .Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide" 'ファイルフィルター
                        .CheckFileExists = True
                        .CheckPathExists = True
                        .ShowReadOnly = False
                        If .ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case 3
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "時間割データファイル名を指定（入力）"
                        mdi2020.Instance.CmnDialogSave.Title = "時間割データファイル名を指定（入力）"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        .DefaultExt = ".ide" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".ide" ' デフォルトの拡張子を作成
                        ' Code 3 differs from code 2 only in its filter: the first entry matches
                        ' both .idex and .ide, and the last entry adds the older .idd files, so
                        ' any timetable format can be picked.
                        .Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide|以前の時間割データ (*.idd)|*.idd" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide|以前の時間割データ (*.idd)|*.idd" 'ファイルフィルター
                        .CheckFileExists = True
                        .CheckPathExists = True
                        .ShowReadOnly = False
                        If .ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case 4
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "授業の簡単設定データファイル名を指定（入力）"
                        mdi2020.Instance.CmnDialogSave.Title = "授業の簡単設定データファイル名を指定（入力）"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        ' Code 4 lists its filter before its default extension. Order does not
                        ' matter here, because both are set before the dialog is shown.
                        .Filter = "授業簡単設定データ (*.idx)|*.idx|テキストデータ (*.txt)|*.txt|すべてのファイル (*.*)|*.*"
                        mdi2020.Instance.CmnDialogSave.Filter = "授業簡単設定データ (*.idx)|*.idx|テキストデータ (*.txt)|*.txt|すべてのファイル (*.*)|*.*"
                        .DefaultExt = ".idx" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".idx" ' デフォルトの拡張子を作成
                        .CheckFileExists = True
                        .CheckPathExists = True
                        .ShowReadOnly = False
                        If .ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case 8
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "テキスト（CSV形式）ファイル名を指定（入力）"
                        mdi2020.Instance.CmnDialogSave.Title = "テキスト（CSV形式）ファイル名を指定（入力）"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        .DefaultExt = ".txt" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".txt" ' デフォルトの拡張子を作成
                        ' FilterIndex is reset only on the Save dialog. The Open dialog shown here
                        ' keeps whatever index it had from an earlier call.
                        mdi2020.Instance.CmnDialogSave.FilterIndex = 1
                        .Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*" 'ファイルフィルター
                        ' For codes 8, 9 and 10, the Open dialog is shown with both existence
                        ' checks off. The user can then type a name that does not exist yet, and
                        ' that name is returned like any picked file.
                        .CheckFileExists = False
                        .CheckPathExists = False
                        .ShowReadOnly = False
                        mdi2020.Instance.CmnDialogSave.OverwritePrompt = True
                        If .ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case 9
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "教室テキストデータファイル名を指定（入力）"
                        mdi2020.Instance.CmnDialogSave.Title = "教室テキストデータファイル名を指定（入力）"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        .DefaultExt = ".dat" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".dat" ' デフォルトの拡張子を作成
                        ' In the Open filter, the first entry joins .dat and .txt with a
                        ' semicolon, so both kinds are listed together. The Save filter keeps them
                        ' as separate entries.
                        .Filter = "教室テキストデータ (*.dat;*.txt)|*.dat;*.txt|CSV形式データ (*.csv)|*.csv" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "教室テキストデータ (*.dat)|*.dat|テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*" 'ファイルフィルター
                        .CheckFileExists = False
                        .CheckPathExists = False
                        .ShowReadOnly = False
                        mdi2020.Instance.CmnDialogSave.OverwritePrompt = True
                        If .ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case 10
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "先生順テキストデータファイル名を指定（入力）"
                        mdi2020.Instance.CmnDialogSave.Title = "先生順テキストデータファイル名を指定（入力）"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        .DefaultExt = ".txt" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".txt" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.FilterIndex = 1
                        ' Code 10 uses the same four-entry filter on both dialogs. It includes the
                        ' .dat pattern, so room text files can also be chosen.
                        .Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|教室テキストデータ (*.dat)|*.dat|すべてのファイル (*.*)|*.*" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|教室テキストデータ (*.dat)|*.dat|すべてのファイル (*.*)|*.*" 'ファイルフィルター
                        .CheckFileExists = False
                        .CheckPathExists = False
                        .ShowReadOnly = False
                        mdi2020.Instance.CmnDialogSave.OverwritePrompt = True
                        If .ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case 11
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "保存する画像ファイル名を指定（入力）"
                        mdi2020.Instance.CmnDialogSave.Title = "保存する画像ファイル名を指定（入力）"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        ' Code 11 sets the extension and filter only on the Save dialog, because
                        ' that is the dialog shown. Only bitmap names are offered.
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".bmp" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.Filter = "Bitmap形式画像ファイル (*.bmp)|*.bmp" 'ファイルフィルター
                        .CheckFileExists = False
                        .CheckPathExists = False
                        .ShowReadOnly = False
                        mdi2020.Instance.CmnDialogSave.OverwritePrompt = True
                        ' Here the Save dialog is shown even though the With block names the Open
                        ' dialog. Its result is copied back into the Open dialog on acceptance.
                        If mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            ' The end of the function reads CmnDialogOpen.FileName, so a name
                            ' chosen in the Save dialog must be copied there first. Otherwise the
                            ' globals would be built from the wrong name.
                            mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case 13
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "結合する時間割データファイル名を指定（入力）"
                        mdi2020.Instance.CmnDialogSave.Title = "結合する時間割データファイル名を指定（入力）"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        .DefaultExt = ".ide" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".ide" ' デフォルトの拡張子を作成
                        .Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.ide)|*.ide" 'ファイルフィルター
                        .CheckFileExists = True
                        .CheckPathExists = True
                        .ShowReadOnly = False
                        ' No owner window is passed here, unlike the calls that pass
                        ' mdi2020.Instance.
                        If mdi2020.Instance.CmnDialogOpen.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case 14
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "連結する時間割データファイル名を指定（入力）"
                        mdi2020.Instance.CmnDialogSave.Title = "連結する時間割データファイル名を指定（入力）"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        ' Code 14 sets no DefaultExt on either dialog, so the extension from the
                        ' previous request still applies to a name typed without one.
                        .Filter = "時間割データ (*.idex;*.ide)|*.idex;*.ide|時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.ide)|*.ide" 'ファイルフィルター
                        .CheckFileExists = True
                        .CheckPathExists = True
                        .ShowReadOnly = False
                        If mdi2020.Instance.CmnDialogOpen.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogSave.FileName = mdi2020.Instance.CmnDialogOpen.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case -2
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "出力先のファイル名を指定"
                        mdi2020.Instance.CmnDialogSave.Title = "出力先のファイル名を指定"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        ' デフォルトの拡張子を作成
                        If (strFilename <> "") AndAlso System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(strFilename)) Then
                            mdi2020.Instance.CmnDialogSave.InitialDirectory = System.IO.Path.GetDirectoryName(strFilename)
                        End If
                        If (strFilename <> "") AndAlso System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(strFilename)) Then
                            mdi2020.Instance.CmnDialogOpen.InitialDirectory = System.IO.Path.GetDirectoryName(strFilename)
                        End If
                        mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide" 'ファイルフィルター

                        ' GetExtension keeps the original case, so the comparison is exact. For
                        ' example, C:\x\b.ide selects the second filter entry and the .ide
                        ' extension, while B.IDE or any other name falls to .idex and entry 1.
                        If (strFilename IsNot Nothing) AndAlso (strFilename <> "") AndAlso System.IO.Path.GetExtension(strFilename) = ".ide" Then
                            mdi2020.Instance.CmnDialogSave.DefaultExt = System.IO.Path.GetExtension(strFilename)
                            mdi2020.Instance.CmnDialogSave.FilterIndex = 2
                        Else
                            mdi2020.Instance.CmnDialogSave.DefaultExt = ".idex"
                            mdi2020.Instance.CmnDialogSave.FilterIndex = 1
                        End If

                        ' These existence checks apply to the Open dialog, which is not shown in
                        ' this case. The Save dialog instead requires an existing folder and asks
                        ' before overwriting a file.
                        .CheckFileExists = False
                        .CheckPathExists = False
                        .ShowReadOnly = False
                        mdi2020.Instance.CmnDialogSave.OverwritePrompt = True
                        mdi2020.Instance.CmnDialogSave.CheckPathExists = True
                        If mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case -20
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "出力先のファイル名を指定"
                        mdi2020.Instance.CmnDialogSave.Title = "出力先のファイル名を指定"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        ' デフォルトの拡張子を作成
                        If (strFilename <> "") AndAlso System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(strFilename)) Then
                            mdi2020.Instance.CmnDialogSave.InitialDirectory = System.IO.Path.GetDirectoryName(strFilename)
                        End If
                        If (strFilename <> "") AndAlso System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(strFilename)) Then
                            mdi2020.Instance.CmnDialogOpen.InitialDirectory = System.IO.Path.GetDirectoryName(strFilename)
                        End If
                        mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide" 'ファイルフィルター

                        ' Code -20 differs from -2 by replacing the filter with one entry. The
                        ' user then cannot switch between .ide and .idex, and the suggested name's
                        ' format is kept.
                        If (strFilename IsNot Nothing) AndAlso (strFilename <> "") AndAlso System.IO.Path.GetExtension(strFilename) = ".ide" Then
                            mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.ide)|*.ide"
                            mdi2020.Instance.CmnDialogSave.DefaultExt = ".ide"
                            mdi2020.Instance.CmnDialogSave.FilterIndex = 1
                        Else
                            mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex"
                            mdi2020.Instance.CmnDialogSave.DefaultExt = ".idex"
                            mdi2020.Instance.CmnDialogSave.FilterIndex = 1
                        End If

                        .CheckFileExists = False
                        .CheckPathExists = False
                        .ShowReadOnly = False
                        mdi2020.Instance.CmnDialogSave.OverwritePrompt = True
                        mdi2020.Instance.CmnDialogSave.CheckPathExists = True
                        If mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case -4
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "出力先のファイル名を指定"
                        mdi2020.Instance.CmnDialogSave.Title = "出力先のファイル名を指定"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        ' Code -4 shows the Save dialog with only the .idx pattern.
                        ' OverwritePrompt makes the dialog ask before an existing file is
                        ' replaced.
                        .Filter = "授業簡単設定データ (*.idx)|*.idx"
                        mdi2020.Instance.CmnDialogSave.Filter = "授業簡単設定データ (*.idx)|*.idx" 'ファイルフィルター
                        .DefaultExt = ".idx" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".idx" ' デフォルトの拡張子を作成
                        .CheckFileExists = True
                        .CheckPathExists = True
                        .ShowReadOnly = False
                        mdi2020.Instance.CmnDialogSave.OverwritePrompt = True
                        If mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case -8
                    With mdi2020.Instance.CmnDialogOpen
                        ' Codes -8 and -10 are the same apart from their titles. Each shows the
                        ' Save dialog with .txt as the default and the first filter entry
                        ' selected.
                        .Title = "出力先のテキストファイル名を指定"
                        mdi2020.Instance.CmnDialogSave.Title = "出力先のテキストファイル名を指定"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        .DefaultExt = ".txt" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".txt" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.FilterIndex = 1
                        .Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*" 'ファイルフィルター
                        .CheckFileExists = False
                        .CheckPathExists = False
                        .ShowReadOnly = False
                        mdi2020.Instance.CmnDialogSave.OverwritePrompt = True
                        If mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case -10
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "出力先の先生順テキストデータファイル名を指定"
                        mdi2020.Instance.CmnDialogSave.Title = "出力先の先生順テキストデータファイル名を指定"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        .DefaultExt = ".txt" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".txt" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.FilterIndex = 1
                        .Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "テキストデータ (*.txt)|*.txt|CSV形式データ (*.csv)|*.csv|すべてのファイル (*.*)|*.*" 'ファイルフィルター
                        .CheckFileExists = False
                        .CheckPathExists = False
                        .ShowReadOnly = False
                        mdi2020.Instance.CmnDialogSave.OverwritePrompt = True
                        If mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case -12
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "分割して出力する先のファイル名を指定"
                        mdi2020.Instance.CmnDialogSave.Title = "分割して出力する先のファイル名を指定"
                        ' Code -12 does not assign strFilename to either dialog, so the Save
                        ' dialog opens with the name left from the previous call. strFilename is
                        ' used here only to choose between .ide and .idex.
                        .Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "時間割データ (*.idex)|*.idex|時間割データ (*.ide)|*.ide" 'ファイルフィルター
                        If (strFilename IsNot Nothing) AndAlso (strFilename <> "") AndAlso System.IO.Path.GetExtension(strFilename) = ".ide" Then
                            mdi2020.Instance.CmnDialogSave.DefaultExt = System.IO.Path.GetExtension(strFilename)
                            mdi2020.Instance.CmnDialogSave.FilterIndex = 2
                        Else
                            ' デフォルトの拡張子を作成
                            mdi2020.Instance.CmnDialogSave.DefaultExt = ".idex"
                            mdi2020.Instance.CmnDialogSave.FilterIndex = 1
                        End If
                        mdi2020.Instance.CmnDialogOpen.ShowReadOnly = False
                        mdi2020.Instance.CmnDialogOpen.CheckFileExists = True
                        mdi2020.Instance.CmnDialogOpen.CheckPathExists = True
                        mdi2020.Instance.CmnDialogSave.OverwritePrompt = True
                        ' This case has no Else branch. On Cancel, the result stays as the empty
                        ' string set before the Select.
                        If mdi2020.Instance.CmnDialogSave.ShowDialog() <> System.Windows.Forms.DialogResult.Cancel Then
                            mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
                Case -16
                    With mdi2020.Instance.CmnDialogOpen
                        .Title = "出力先のHTMLファイル名を指定"
                        mdi2020.Instance.CmnDialogSave.Title = "出力先のHTMLファイル名を指定"
                        .FileName = strFilename
                        mdi2020.Instance.CmnDialogSave.FileName = strFilename
                        .DefaultExt = ".html" ' デフォルトの拡張子を作成
                        mdi2020.Instance.CmnDialogSave.DefaultExt = ".html" ' デフォルトの拡張子を作成
                        ' Code -16 offers both .html and .htm, and .html is appended when a name
                        ' has no extension.
                        .Filter = "HTML形式データ (*.html)|*.html|HTML形式データ (*.htm)|*.htm|すべてのファイル (*.*)|*.*" 'ファイルフィルター
                        mdi2020.Instance.CmnDialogSave.Filter = "HTML形式データ (*.html)|*.html|HTML形式データ (*.htm)|*.htm|すべてのファイル (*.*)|*.*" 'ファイルフィルター
                        .CheckFileExists = False
                        .CheckPathExists = False
                        .ShowReadOnly = False
                        mdi2020.Instance.CmnDialogSave.OverwritePrompt = True
                        If mdi2020.Instance.CmnDialogSave.ShowDialog(mdi2020.Instance) = System.Windows.Forms.DialogResult.Cancel Then
                            fstrGetPathName = ""
                        Else
                            mdi2020.Instance.CmnDialogOpen.FileName = mdi2020.Instance.CmnDialogSave.FileName
                            fstrGetPathName = mdi2020.Instance.CmnDialogOpen.FileName
                        End If
                    End With
            End Select

            ' This call is reached after every branch, including Cancel and unknown codes. It
            ' passes whatever CmnDialogOpen.FileName holds at that moment, which is why every Save
            ' branch copies its result into the Open dialog first.
            Call SeparatePathAndFile(mdi2020.Instance.CmnDialogOpen.FileName, gstrGetPath, gstrGetFile)
        Catch ex As Exception
            ' Any exception raised inside the Try, from the dialogs, the path functions or
            ' SeparatePathAndFile, ends here. The globals fall back to the current directory and
            ' the caller's suggested name, and the function returns an empty string.
            gstrGetPath = CurDir()
            gstrGetFile = strFilename
            fstrGetPathName = ""
        End Try
    End Function
End Module

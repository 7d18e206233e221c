' Keeps a most-recent-first list of file paths in the belneDexT Recent settings section, stored in
' slots numbered from 1 with the list length under the Num key, and keeps the File menu in step
' with it. subPutRecentFiles moves a path to the top of the list, and RegSort deletes one slot by
' its index and then rebuilds the menu entries from position 11. subCutRecentFiles removes a path
' after the user confirms. subPutRecentFiles and subCutRecentFiles also refresh giRecentNumber
' from the stored count.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module MainAndSub


    Sub subPutRecentFiles(ByVal sAddFile As String)
        Dim i As Short
        Dim sFileHold As String, sFileHold_sv As String

        giRecentNumber = GetSetting("belneDexT", "Recent", "Num", "0")     'get number of files in recent
        If sAddFile = "" Then Exit Sub

        SaveSetting("belneDexT", "USER", "LastFile", sAddFile)

        sFileHold_sv = sAddFile
        ' Each pass writes the carried path into slot i and carries the slot's old value on, so
        ' the entries shift down by one; the loop stops at an empty slot or at the old copy of
        ' sAddFile, which is then overwritten. E.g. A,B plus B gives B,A.
        For i = 1 To giRecentNumber
            sFileHold = GetSetting("belneDexT", "Recent", i, "")
            SaveSetting("belneDexT", "Recent", i, sFileHold_sv)
            If sFileHold = sAddFile Then Exit Sub
            If sFileHold = "" Then Exit Sub
            sFileHold_sv = sFileHold
        Next i
        ' This point is reached only when the loop ran to the end; with an empty list the path
        ' goes to slot 1 with Num 1, and the lines below write the same values again.
        If giRecentNumber = 0 Then
            SaveSetting("belneDexT", "Recent", 1, sFileHold_sv)
            SaveSetting("belneDexT", "Recent", "Num", "1")
        End If
        ' The last carried entry goes into a new slot at count+1. E.g. A,B plus C gives C,A, with
        ' B in slot 3 and Num 3.
        giRecentNumber = giRecentNumber + 1
        SaveSetting("belneDexT", "Recent", giRecentNumber, sFileHold_sv)
        SaveSetting("belneDexT", "Recent", "Num", giRecentNumber)
    End Sub

    Public Sub RegSort(ByVal Index As Short)
        Dim Number As Integer
        Dim S As String
        Dim I As Integer

        '最近使ったファイルの削除
        If Index = 0 Then
            ' The upper bound is read once, so Count-12 items are removed at index 11, which
            ' leaves the last two items in place.
            For I = 11 To mdi2020.Instance.menuFile.DropDownItems.Count - 2 '「すべて閉じる」「最近使った」を残す
                mdi2020.Instance.menuFile.DropDownItems.RemoveAt(11)
            Next I
            subGetRecentFiles()
            Exit Sub
        End If
        DeleteSetting("belneDexT", "Recent", Index) ' "削除したいキー"
        Number = GetSetting("belneDexT", "Recent", "Num", "")
        ' Later entries move up by one slot. E.g. Number 3, Index 1: slot 2 goes to 1 and slot 3
        ' to 2, then slot 3 is deleted and Num becomes 2.
        If Index < Number Then
            For I = Index + 1 To Number
                S = GetSetting("belneDexT", "Recent", I, "")
                SaveSetting("belneDexT", "Recent", I - 1, S)
            Next I
        End If
        ' When Index equals Number, the last key was already deleted above.
        If (Number <> 1) And (Index <> Number) Then
            DeleteSetting("belneDexT", "Recent", Number)
        End If
        SaveSetting("belneDexT", "Recent", "Num", CStr(Number - 1))
        ' Removes Number items at position 11, one for each entry before the deletion, so that
        ' subGetRecentFiles can rebuild the menu.
        For I = 1 To Number
            mdi2020.Instance.menuFile.DropDownItems.RemoveAt(11)
        Next I
        subGetRecentFiles()
    End Sub

    Sub subCutRecentFiles(ByRef sAddFile As String)
        Dim sFileHold, sFileHold_sv As String, I As Integer
        ' Any setting read or write that fails is skipped, and the next statement runs.
        On Error Resume Next

        giRecentNumber = GetSetting("belneDexT", "Recent", "Num", 0)   'get number of files in recent
        giRecentNumMAX = GetSetting("belneDexT", "Recent", "Max", 12)   'get max number of files in recent

        If sAddFile = "" Then Exit Sub

        If MsgBox(sAddFile & "を最近扱ったファイルリストから削除しますか", MsgBoxStyle.YesNo, "削除の確認") = MsgBoxResult.No Then Exit Sub

        If sAddFile = GetSetting("belneDexT", "USER", "LastFile", "") Then
            SaveSetting("belneDexT", "USER", "LastFile", "")
            gstrLastFile = ""
        End If

        ' A list with one entry or fewer is cleared outright, whatever that entry is.
        If (giRecentNumber = 1) Or (giRecentNumber <= 0) Then
            giRecentNumber = 0
            SaveSetting("belneDexT", "Recent", "Num", 0)
            SaveSetting("belneDexT", "Recent", 1, "")
        Else
            sFileHold = GetSetting("belneDexT", "Recent", giRecentNumber, "")
            SaveSetting("belneDexT", "Recent", "Num", giRecentNumber - 1)
            SaveSetting("belneDexT", "Recent", giRecentNumber, "")
            giRecentNumber = giRecentNumber - 1
            For I = giRecentNumber To 1 Step -1
                If sFileHold = sAddFile Then Exit For
                sFileHold_sv = GetSetting("belneDexT", "Recent", I, "")
                SaveSetting("belneDexT", "Recent", I, sFileHold)
                sFileHold = sFileHold_sv
            Next I
        End If
    End Sub

End Module

' Loads the application's saved options from the VB settings store under "belneDexT" into
' module-level globals, and fills the File menu with recent-file entries. fiRegCheck takes the
' licence check result and reads the USER and OPTION sections with hard-coded defaults. A selected
' numbered OPTION section can then override part of those values, and gintUsers decides whether
' two menu items are shown. subGetRecentFiles inserts one menu item per stored entry and wires it
' to the form's handlers. Both run under On Error Resume Next, so a failing read or conversion is
' skipped and its target keeps its prior value.
#Region "トルネード定義"

Imports System.Reflection
Imports System.IO
Imports System.Windows.Forms

Partial Module MainAndSub

    ''' <summary>
    ''' Returns the licence check result, remapping 6 to 0. Every setting read is a side effect on
    ''' globals, so code that uses those globals needs this function to have run first.
    ''' </summary>
    Public Function fiRegCheck() As Integer

        '登録チェック==================================================
        On Error Resume Next
        fiRegCheck = LicRegCheck()
        ' GetSetting returns a string, and assigning it to a numeric global depends on implicit
        ' conversion. A non-numeric stored value raises an error that Resume Next skips.
        gintItteFLG = GetSetting("belneDexT", "USER", "ITTE", 2)
        gintItteView = GetSetting("belneDexT", "OPTION", "ITTEVIEW", 0)
        gintSaveAuto = GetSetting("belneDexT", "OPTION", "SAVEAUTO", 3)
        gstrSavePath = GetSetting("belneDexT", "OPTION", "SAVEPATH", IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "自動バックアップ.idex"))
        GIntSortTypeOfNokori = GetSetting("belneDexT", "OPTION", "NOKORITYPE", 0)

        'ENVデータ取得================================================================

        gintSIKO = GetSetting("belneDexT", "OPTION", "SIKO", 4)
        gintABC = GetSetting("belneDexT", "OPTION", "ABC", 0)
        gintNoTndm = GetSetting("belneDexT", "OPTION", "NOTNDM", 0)
        gintONAJI = GetSetting("belneDexT", "OPTION", "ONAJI", 1)
        gintONAJIJS = GetSetting("belneDexT", "OPTION", "ONAJIJS", 0)
        gintONAJIJSEN = GetSetting("belneDexT", "OPTION", "ONAJIJSEN", 0)
        gintOPTMAX = GetSetting("belneDexT", "OPTION", "OPTMAX", -5)
        gintOPTREN = GetSetting("belneDexT", "OPTION", "OPTREN", -4)
        gintOPTRENBRK = GetSetting("belneDexT", "OPTION", "OPTRENBRK", 0)
        gintOPTDBLV = GetSetting("belneDexT", "OPTION", "OPTDBLV", 0)
        gintOPTGOZEN = GetSetting("belneDexT", "OPTION", "OPTGOZEN", 0)
        gintOPTYOKO = GetSetting("belneDexT", "OPTION", "OPTYOKO", 0)
        gintRENDO = GetSetting("belneDexT", "OPTION", "RENDO", 0)
        gintAIRENDO = GetSetting("belneDexT", "OPTION", "AIRENDO", 1)
        gintOBIFLG = GetSetting("belneDexT", "OPTION", "OBIFLG", -4)
        gintOSIDASI = GetSetting("belneDexT", "OPTION", "OSIDASI", 1)
        gintOSIDASIRoom = GetSetting("belneDexT", "OPTION", "OSIDASIR", 1)
        gintTEIAN = GetSetting("belneDexT", "OPTION", "TEIAN", 0)
        gintOPTCHO = GetSetting("belneDexT", "OPTION", "OPTCHOU", 0)
        gintTryLIMIT = GetSetting("belneDexT", "OPTION", "OPTTRYLIMIT", 5)
        gintTEIANV = GetSetting("belneDexT", "OPTION", "TEIANV", 1)
        gintSINTYOK = GetSetting("belneDexT", "OPTION", "SINTYOK", 1)
        gintOPT1JKN = GetSetting("belneDexT", "OPTION", "OPT1JKN", 0)
        gintOPT1JKI = GetSetting("belneDexT", "OPTION", "OPT1JKI", 1)
        gintJOHOV = GetSetting("belneDexT", "OPTION", "JOHOV", 1)
        gintNIDOBI = GetSetting("belneDexT", "OPTION", "NIDOBI", 1)
        gintTEIANColor = GetSetting("belneDexT", "OPTION", "OPTTEICOLOR", 0)
        gintLCNT = GetSetting("belneDexT", "OPTION", "OPTLCNT", 0)
        gintSSName = GetSetting("belneDexT", "OPTION", "SSName", -1)
        gintGuideMSG = GetSetting("belneDexT", "OPTION", "GUIDEMSG", 0)
        gintGuideMSGB = GetSetting("belneDexT", "OPTION", "GUIDEMSGB", 0)
        gintTCLSRen = GetSetting("belneDexT", "OPTION", "OPTTCLSREN", 0)

        ' Defaults to the current gstrUserID, so when OID is unsaved, whatever ID was set before
        ' this call is kept.
        gstrUsrID = GetSetting("belneDexT", "OPTION", "OID", gstrUserID)

        ' Only when gintUsers is 5 are these flags read and the two Kakikae items shown. Otherwise
        ' the flags are set to 0 and the items are hidden, whatever the store holds. gintSWide is
        ' read only in this branch, so in the other branch it keeps its prior value.
        If gintUsers = 5 Then
            gSPFlg = GetSetting("belneDexT", "OPTION", "GSPFLG", 0)
            gSPFlg2 = GetSetting("belneDexT", "OPTION", "GSPFLG2", 0)
            gSPFlgS = GetSetting("belneDexT", "OPTION", "GSPFLGS", 0)
            gSPFlgDG = GetSetting("belneDexT", "OPTION", "GSPFLGDG", 0)
            gintIdoSel = GetSetting("belneDexT", "OPTION", "IDOSEL", 0)
            gintSPv3 = GetSetting("belneDexT", "OPTION", "SPv3", 0)
            gintSWide = GetSetting("belneDexT", "OPTION", "SWIDE", 0)
            gintClassMASK = GetSetting("belneDexT", "OPTION", "OPTMASKC", 0)
            gintLessonMASK = GetSetting("belneDexT", "OPTION", "OPTMASKL", 0)
            mdi2020.Instance.pop1Kakikae.Visible = True
            mdi2020.Instance.pop2Kakikae.Visible = True
        Else
            gSPFlg = 0
            gSPFlg2 = 0
            gSPFlgS = 0
            gSPFlgDG = 0
            gintIdoSel = 0
            gintSPv3 = 0
            gintClassMASK = 0
            gintLessonMASK = 0
            mdi2020.Instance.pop1Kakikae.Visible = False
            mdi2020.Instance.pop2Kakikae.Visible = False
        End If

        TenaVFLGC = GetSetting("belneDexT", "OPTION", "TenaVFLGC", 1)
        TenaVFLGR = GetSetting("belneDexT", "OPTION", "TenaVFLGR", 0)
        TenaVFLGL = GetSetting("belneDexT", "OPTION", "TenaVFLGL", 0)
        TenaVFLGT = GetSetting("belneDexT", "OPTION", "TenaVFLGT", 1)

        gintMASK = fstriNMExpand(GetSetting("belneDexT", "OPTION", "OPTMASK", "0"))
        gintTeachMASK = GetSetting("belneDexT", "OPTION", "OPTMASKT", 0)
        gintSMASK = GetSetting("belneDexT", "OPTION", "SMASK", 0)
        gintSEIGEN = GetSetting("belneDexT", "OPTION", "SEIGEN", 300)

        gintHiruyasumi = GetSetting("belneDexT", "USER", "HIRUYASUMI", 4)
        ' Clamps against gintHour: with gintHour 6, a stored 6 or 7 becomes 0, while 4 is kept.
        If gintHiruyasumi >= gintHour Then gintHiruyasumi = 0
        ' Runs on every call: entries 1 to 6 become 1 and entry 0 becomes 5, so SAViewFLG needs at
        ' least seven elements.
        For intj As Integer = 1 To 6
            SAViewFLG(intj) = 1
        Next intj
        SAViewFLG(0) = 5

        gstrAplPath = GetSetting("belneDexT", "USER", "AplPath", CurDir())
        ' Ensures a trailing backslash so file names can be appended directly; "C:\work" becomes
        ' "C:\work\".
        If Right(gstrAplPath, 1) <> "\" Then gstrAplPath = gstrAplPath + "\"

        ' Runs after all reads, so callers get 0 for a raw licence result of 6; any other value
        ' passes through unchanged.
        If fiRegCheck = 6 Then fiRegCheck = 0

        '１年ログ
        ReDim WKPrnTable(1)
        '２年ログ
        ReDim WKPrnTableC(1)
        '３年ログ
        ReDim WKPrnTableT(1)

        ' "0" means no numbered section. A stored "4" is replaced by gstrPRVOptReg and written
        ' back, so the next start reads the replacement directly.
        gstrOptReg = GetSetting("belneDexT", "USER", "gstrOptReg", "0")
        If gstrOptReg = "4" Then
            gstrOptReg = GetSetting("belneDexT", "USER", "gstrPRVOptReg", "0")
            SaveSetting("belneDexT", "USER", "gstrOptReg", gstrOptReg)
        End If
        '教師並列
        If gstrOptReg <> "0" Then
            ' Each override uses the base value just loaded as its default, so a key missing from
            ' the selected section keeps its base OPTION value.
            gintSIKO = GetSetting("belneDexT", "OPTION" + gstrOptReg, "SIKO", gintSIKO)
            gintONAJI = GetSetting("belneDexT", "OPTION" + gstrOptReg, "ONAJI", gintONAJI)
            gintONAJIJS = GetSetting("belneDexT", "OPTION" + gstrOptReg, "ONAJIJS", gintONAJIJS)
            gintONAJIJSEN = GetSetting("belneDexT", "OPTION" + gstrOptReg, "ONAJIJSEN", gintONAJIJSEN)
            gintABC = GetSetting("belneDexT", "OPTION" + gstrOptReg, "ABC", gintABC)
            gintOPTMAX = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTMAX", gintOPTMAX)
            gintOPTREN = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTREN", gintOPTREN)
            gintOPTRENBRK = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTRENBRK", gintOPTRENBRK)
            gintOPT1JKN = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPT1JKN", gintOPT1JKN)
            gintOPT1JKI = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPT1JKI", gintOPT1JKI)
            gintOPTGOZEN = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTGOZEN", gintOPTGOZEN)
            gintTCLSRen = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTTCLSREN", gintTCLSRen)
            gintOPTYOKO = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTYOKO", gintOPTYOKO)

            ' Unlike its neighbours, this falls back to "0" instead of the base mask, so a section
            ' without OPTMASK sets gintMASK to fstriNMExpand("0").
            gintMASK = fstriNMExpand(GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTMASK", "0"))
            gintTeachMASK = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTMASKT", gintTeachMASK)
            gintSMASK = GetSetting("belneDexT", "OPTION" + gstrOptReg, "SMASK", gintSMASK)
            gintOBIFLG = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OBIFLG", gintOBIFLG)
            gintNIDOBI = GetSetting("belneDexT", "OPTION" + gstrOptReg, "NIDOBI", gintNIDOBI)
            gintOSIDASI = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OSIDASI", gintOSIDASI)
            gintOSIDASIRoom = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OSIDASIR", gintOSIDASIRoom)
            gintTEIAN = GetSetting("belneDexT", "OPTION" + gstrOptReg, "TEIAN", gintTEIAN)
            gintOPTCHO = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTCHOU", gintOPTCHO)
            gintTryLIMIT = GetSetting("belneDexT", "OPTION" + gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT)
        End If

        ' These values are read after the override block, so they always come from the base OPTION
        ' section and ignore gstrOptReg.
        gintOPTMAdd = GetSetting("belneDexT", "OPTION", "OPTMAdd", 1)         'まとめ×追加情報
        gintOPTMSAdd = GetSetting("belneDexT", "OPTION", "OPTMSAdd", 1)       'まとめ×追加情報の全選択あり
        gintOPTDbl = GetSetting("belneDexT", "OPTION", "OPTDbl", 1)           '同日競合あり
        gintOPTMdbl = GetSetting("belneDexT", "OPTION", "OPTMdbl", 1)         '全強制同日競合あり

        gintOPTMC = GetSetting("belneDexT", "OPTION", "OPTMC", 1)          ' 選択教師C（担任同日不可）
        gintOPTMR = GetSetting("belneDexT", "OPTION", "OPTMR", 1)          ' 選択教師R（前後同日出勤不可）
        gintOPTML = GetSetting("belneDexT", "OPTION", "OPTML", 1)          ' 選択教師L（前後同日連強化）
        gintOPTMT = GetSetting("belneDexT", "OPTION", "OPTMT", 1)          ' 選択教師T（必須）

        On Error GoTo 0
    End Function
    ''' <summary>
    ''' Reads the Recent section, where Num holds the count and the keys "1" upward hold the
    ''' entries.
    ''' </summary>
    Public Sub subGetRecentFiles()
        Dim stri As Short
        Dim Suri As String
        On Error Resume Next
        giRecentNumber = GetSetting("belneDexT", "Recent", "Num", 0)
        If giRecentNumber = 0 Then
            Exit Sub
        End If

        ' A count above 20 is capped and the capped count is saved, so entries above 20 stay
        ' stored but are no longer read.
        If giRecentNumber > 20 Then
            giRecentNumber = 20
            SaveSetting("belneDexT", "Recent", "Num", giRecentNumber.ToString)
        End If

        For stri = 1 To giRecentNumber
            Suri = GetSetting("belneDexT", "Recent", CStr(stri), "")
            ' Entry n is inserted at index n+10, so three entries land at 11, 12 and 13. The first
            ' insert needs at least 11 items already in the dropdown.
            mdi2020.Instance.menuFile.DropDownItems.Insert(stri + 10, New System.Windows.Forms.ToolStripMenuItem(Suri))
            mdi2020.Instance.menuFile.DropDownItems(stri + 10).MergeIndex = stri
            mdi2020.Instance.menuFile.DropDownItems(stri + 10).Name = "MRecent" + stri.ToString
            ' Removing the handler before adding it keeps exactly one Click subscription on that
            ' item, even if one was already attached.
            RemoveHandler mdi2020.Instance.menuFile.DropDownItems(stri + 10).Click, AddressOf mdi2020.Instance.MRecent_Click
            AddHandler mdi2020.Instance.menuFile.DropDownItems(stri + 10).Click, AddressOf mdi2020.Instance.MRecent_Click

            ' Hides MRecent once at least one entry has been inserted; the early exit for a count
            ' of 0 leaves it as it was.
            mdi2020.Instance.MRecent.Visible = False

        Next stri

        ' The same remove-then-add pattern attaches MRecent_Keydown to the dropdown's KeyUp only
        ' once, even when this sub runs repeatedly.
        RemoveHandler mdi2020.Instance.menuFile.DropDown.KeyUp, AddressOf mdi2020.Instance.MRecent_Keydown
        AddHandler mdi2020.Instance.menuFile.DropDown.KeyUp, AddressOf mdi2020.Instance.MRecent_Keydown
    End Sub

End Module
#End Region

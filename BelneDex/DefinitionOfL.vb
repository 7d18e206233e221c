''' <summary>
''' Enforces a one-month trial and then loads the program's option globals from the registry.
''' LicRegCheck is the entry point: it first calls FunTimeCheck, which loads the saved timestamp
''' history into DatesOfUZ and runs FunCheckTimeContradiction to look for the clock going backwards.
''' It then compares the registry install date with today and with the date GetupDate reads from a
''' system-folder file. Every failed check shows a message and ends the process with End. The check
''' methods share DatesOfUZ, GInt10MinutesCount and registry flags such as NeedPatch and NeedPatch2,
''' which one run writes and a later LicRegCheck reads.
''' </summary>
Module DefinitionOfL

    Public Const gconstProgramName As String = "イデアのＡＩ時間割 2021 Pro 体験版" & "　"
    Public Const gconstRegName As String = "belneDexT"
    Public Const gconstProcessName As String = "BelneDexT"

    ''' <summary>
    ''' Starts with a backslash so GetupDate can append it directly to a folder path that has no
    ''' trailing separator.
    ''' </summary>
    Private Const ConstDalFileName = "\ji03900.dal"

    ''' <summary>
    ''' Timestamp history file, placed under the user's local app-data folder unless the HKLM value
    ''' supplies another path. FunTimeCheck reads it and FunCheckTimeContradiction rewrites it when
    ''' WriteFile is True.
    ''' </summary>
    Private Const ConstTCDFile As String = "current2021T.tcd"

    Public InstalledDate As Date
    ''' <summary>
    ''' Timestamp history, one entry per check, expected to be in ascending order;
    ''' FunCheckTimeContradiction counts adjacent pairs that break that order.
    ''' </summary>
    Public DatesOfUZ() As DateTime
    ''' <summary>
    ''' Days from the install date to today, set in LicRegCheck; it must stay within 0..31 and is
    ''' shown in the closing message.
    ''' </summary>
    Public NokoriDate As Long
    Public SysDir As String
    ''' <summary>
    ''' Loaded from registry value TENMNTS; once it is strictly greater than Limitof10minutes, the
    ''' next FunCheckTimeContradiction call ends the program.
    ''' </summary>
    Public GInt10MinutesCount As Integer
    Private Const Limitof10minutes = 4464

    ''' <summary>
    ''' A negative DateDiff means the file is dated after today, e.g. file 2021/03/10 with today
    ''' 2021/03/09 gives -1. The install date and ID are then overwritten with trial values and the
    ''' process ends.
    ''' </summary>
    Friend Sub CheckFileDate(fpath As String)

        If DateDiff("d", FileDateTime(fpath), Today) < 0 Then
            SaveSetting(gconstRegName, "USER", "INDATE", "2020/1/1")
            SaveSetting(gconstRegName, "USER", "ID", "体験版")
            MsgBox("体験版の試用期限を超過しています。", , gconstProgramName)
            End
        End If

    End Sub

    ''' <summary>
    ''' Runs only for administrators. It imports five values from an ini file in the current
    ''' directory and writes them to the registry. inDate and LastDAY are ByVal, so the imported
    ''' dates reach the caller only through the registry, not through the arguments.
    ''' </summary>
    Public Sub getupDates(ByVal inDate As DateTime, ByVal LastDAY As DateTime)

        Dim fnum As Integer
        Dim appl_name As String = ""

        Dim strs() As String
        Dim wstr As String
        Dim IniFilename As String = "ai2021T.ini"

        On Error GoTo L1

        Dim securityCheck As Security.Principal.WindowsIdentity = Security.Principal.WindowsIdentity.GetCurrent()
        Dim securityRoles As Security.Principal.WindowsPrincipal = New Security.Principal.WindowsPrincipal(securityCheck)

        ' A non-administrator returns silently, leaving the registry untouched.
        If securityRoles.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator) Then
        Else
            Exit Sub
        End If

        ' The FileOpen serves as an existence check: a missing ini file raises an error and jumps
        ' straight to L1, so nothing is read or saved.
        fnum = FreeFile()
        FileOpen(fnum, IniFilename, OpenMode.Input)

        ' From here on, errors go to L0, which resumes at L1 and clears the error. A bad date
        ' string therefore abandons the remaining registry writes instead of crashing.
        On Error GoTo L0
        Dim objStreamReader As New System.IO.StreamReader(IniFilename, System.Text.Encoding.GetEncoding("shift_jis"))
        wstr = objStreamReader.ReadToEnd()
        objStreamReader.Close()
        If wstr <> "" Then
            ' Lines are split on CR after LF and double quotes are removed. For example
            ' "A"\r\nB\r\n becomes A\rB\r and then ["A","B",""], so a trailing newline adds an
            ' empty last element.
            strs = wstr.Replace(ControlChars.Lf, "").Replace(chr(34), "").Split(ControlChars.Cr)
        Else
            Exit Sub
        End If

        ' At least five entries are required: company name, user name, ID, install date, last day.
        ' With fewer, the current globals and the passed-in dates are still saved below.
        If strs.Length > 4 Then
            gstrUserCName = strs(0)
            gstrUserName = strs(1)
            gstrUserID = strs(2)
            inDate = strs(3)
            LastDAY = strs(4)
        End If

        SaveSetting(gconstRegName, "USER", "CNAME", gstrUserCName)
        SaveSetting(gconstRegName, "USER", "NAME", gstrUserName)
        SaveSetting(gconstRegName, "USER", "ID", gstrUserID)

        ' The yyyy/MM/dd format is the one LicRegCheck parses back with CDate.
        SaveSetting(gconstRegName, "USER", "INDATE", Format(inDate, "yyyy/MM/dd"))
        SaveSetting(gconstRegName, "USER", "LASTDAY", Format(LastDAY, "yyyy/MM/dd"))

        Exit Sub
L0:
        Resume L1
L1:
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Returns the date held on line index 5 of the dal file, or a fixed default. LicRegCheck
    ''' accepts the trial only if this date falls on the same day as the registry install date.
    ''' </summary>
    Public Function GetupDate(ByRef sysDir As String) As Date

        Dim iniFName As String = sysDir & ConstDalFileName
        If Not IO.File.Exists(iniFName) Then
            ' sysDir is ByRef, so the caller's SysDir also switches to the SystemX86 folder when
            ' the file is found only there.
            sysDir = Environment.GetFolderPath(Environment.SpecialFolder.SystemX86)
            iniFName = sysDir & ConstDalFileName
            If Not IO.File.Exists(iniFName) Then
                GetupDate = "2021/03/21"
                Exit Function
            End If
        End If

        Dim wstr As String
        Dim strs() As String
        Dim udate As String
        Dim fnum As Short

        On Error GoTo L0
        Dim objStreamReader As New System.IO.StreamReader(iniFName, System.Text.Encoding.GetEncoding("shift_jis"))
        wstr = objStreamReader.ReadToEnd()
        objStreamReader.Close()
        If wstr <> "" Then
            ' Same line splitting as in getupDates; strs(5) is the sixth line.
            strs = wstr.Replace(ControlChars.Lf, "").Replace(chr(34), "").Split(ControlChars.Cr)
        Else
            GetupDate = "2021/03/21"
            Exit Function
        End If

        If strs.Length > 5 Then
            udate = strs(5)
        Else
            udate = "2021/03/21"
        End If

        ' AplPath is expected to end with a separator because the file name is appended without
        ' one.
        iniFName = GetSetting(gconstRegName, "USER", "AplPath", CurDir()) & "学校期限.dat"

        fnum = FreeFile()

        ' When this file is absent, or fails to open under the handler below, the date read from
        ' the dal file is returned through L3.
        If Not IO.File.Exists(iniFName) Then GoTo L3

        On Error GoTo L3

        FileOpen(fnum, iniFName, OpenMode.Input)
        ' A successful open returns the default date, not udate.
        GetupDate = "2021/03/21"
        Exit Function
' Reached when reading the dal file fails; the function returns the default date.
L0:
        Err.Clear()
        Resume L1
L1:
        FileClose(fnum)
        GetupDate = "2021/03/21"
        Exit Function
L3:
        FileClose(fnum)

        GetupDate = udate

    End Function

    ''' <summary>
    ''' Loads the stored timestamp history, then runs the contradiction check, which appends the
    ''' current time because WriteFile is False. Every path through it returns False; serious
    ''' findings end the process inside the checks.
    ''' </summary>
    Public Function FunTimeCheck() As Boolean

        Dim IsNeedPatch As Boolean = False
        Dim path As String
        Dim elements() As String
        Dim HKLMSub As String = "\SOFTWARE\ISID\DFL"
        Dim HKEY_LOCAL_MACHINE As Microsoft.Win32.RegistryKey

        IsNeedPatch = CBool(GetSetting(gconstRegName, "USER", "NeedPatch2", 0))

        HKEY_LOCAL_MACHINE = Microsoft.Win32.Registry.LocalMachine

        path = CStr(HKEY_LOCAL_MACHINE.GetValue(HKLMSub, Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\AppData\Local\IDIS\" & ConstTCDFile))

        Dim info As New System.IO.DirectoryInfo(path)

        If System.IO.File.Exists(path) Then
            Dim streamReader As New System.IO.StreamReader(path)

            elements = streamReader.ReadToEnd().Replace(ControlChars.Lf, "").Split(ControlChars.Cr)
            streamReader.Close()

            ' A trailing newline leaves an empty last element, which is dropped. "d1\r\nd2\r\n"
            ' gives ["d1","d2",""] and then two elements; an empty file gives [""] and then a
            ' zero-length array, which the next test skips.
            If elements(elements.Length - 1) = "" Then
                ReDim Preserve elements(elements.Length - 2)
            End If

            If elements.Length <> 0 Then
                ' Each non-empty line is converted with the current culture's date parsing; an
                ' empty line reaches the lambda's end and yields the default Date value.
                DatesOfUZ = Array.ConvertAll(Of String, Date)(elements, Function(wstr As String) As Date
                                                                            If wstr <> "" Then Return wstr
                                                                        End Function)
            End If

        End If

        If FunCheckTimeContradiction() Then
            MsgBox("深刻なシステム不良を検出しました。")
            End
        End If

        Try
            ' Timer2 on the main form is enabled only when exactly one process with this name
            ' exists; lookup errors are swallowed.
            Dim ps As Process() = Process.GetProcessesByName(gconstProcessName)
            If Not ps Is Nothing Then
                If ps.Length = 1 Then
                    mdi2020.Timer2.Enabled = True
                End If

            End If
        Catch ex As Exception
        End Try

        If IsNeedPatch Then
            Dim securityCheck As Security.Principal.WindowsIdentity = Security.Principal.WindowsIdentity.GetCurrent()
            Dim securityRoles As Security.Principal.WindowsPrincipal = New Security.Principal.WindowsPrincipal(securityCheck)

            If securityRoles.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator) Then
            Else
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' The result is set to 0 at the start and becomes 1 only after every trial check has passed,
    ''' though a failed check ends the process rather than returning. FunTimeCheck runs first so
    ''' that a NeedPatch2 value it writes in this run is already visible when read below.
    ''' </summary>
    Public Function LicRegCheck() As Short

        FunTimeCheck()

        GInt10MinutesCount = CInt(GetSetting(gconstRegName, "USER", "TENMNTS", "0"))

        ' NeedPatch holds the count of equal timestamps saved by FunCheckTimeContradiction on an
        ' earlier run; any positive value ends a non-administrator session.
        Dim NeedPatch As Boolean = CInt(GetSetting(gconstRegName, "USER", "NeedPatch", 0)) > 0
        Dim IsNeedPatch As Boolean = CBool(GetSetting(gconstRegName, "USER", "NeedPatch2", 0))

        Dim securityCheck As Security.Principal.WindowsIdentity
        Dim securityRoles As Security.Principal.WindowsPrincipal

        ' NeedPatch2 only triggers a warning asking for a restart with administrator rights;
        ' execution continues.
        If IsNeedPatch Then
            securityCheck = Security.Principal.WindowsIdentity.GetCurrent()
            securityRoles = New Security.Principal.WindowsPrincipal(securityCheck)

            If securityRoles.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator) Then
            Else
                MsgBox("管理者権限で再起動してください。", , gconstProgramName)
            End If
        End If

        If NeedPatch Then
            securityCheck = Security.Principal.WindowsIdentity.GetCurrent()
            securityRoles = New Security.Principal.WindowsPrincipal(securityCheck)

            If securityRoles.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator) Then
            Else
                MsgBox("デバイスに不具合があります。アプリケーションを終了します。", , gconstProgramName)
                End
            End If

        End If

        LicRegCheck = 0

        ' From here, a failing registry read or conversion is skipped, leaving that global with
        ' its previous value.
        On Error Resume Next

        gstrUserName = GetSetting(gconstRegName, "USER", "NAME", "")
        gstrUserCName = GetSetting(gconstRegName, "USER", "CNAME", gstrUserName)
        gstrUserID = GetSetting(gconstRegName, "USER", "ID", "")
        gstrPrtReg = GetSetting(gconstRegName, "USER", "gstrPrtReg", "0")
        gstrCSVReg = GetSetting(gconstRegName, "USER", "gstrCSVReg", "0")

        Dim LastDAY As DateTime = CDate(GetSetting(gconstRegName, "USER", "LASTDAY", "2021/03/21"))
        Dim inDate As DateTime = CDate(GetSetting(gconstRegName, "USER", "INDATE", "2021/1/1"))

        InstalledDate = inDate

        ' With no ID stored, getupDates may import one. Only the globals change here, because the
        ' local dates were passed ByVal.
        If gstrUserID = "" Then
            getupDates(inDate, LastDAY)
        End If

        ' The trial marker here is the same ID that CheckFileDate writes when it detects a
        ' future-dated file.
        If gstrUserID = "" Or gstrUserID = "体験版" Then
            MsgBox("体験版の試用期限を超過しました。", , gconstProgramName)
            End
        End If

        ' For example, install 2021/03/01 and today 2021/03/20 give 19 and pass; 2021/04/05 gives
        ' 35 and fails; a future install date gives a negative value and also fails.
        NokoriDate = DateDiff(DateInterval.Day, inDate, Today)

        ' 2021/1/1 is both the default when INDATE is missing and the value written on expiry, so
        ' it is always rejected.
        If inDate = CDate("2021/1/1") Or NokoriDate > 31 Or NokoriDate < 0 Then
            MsgBox("体験版の試用期間を超過しました。", , gconstProgramName)
            SaveSetting(gconstRegName, "USER", "INDATE", "2021/1/1")
            End
        End If

        SysDir = GetSetting(gconstRegName, "USER", "sysdir", Environment.GetFolderPath(Environment.SpecialFolder.System))

        If SysDir = "" Then
            MsgBox("体験版の試用期間を超過したか、セットアップが正しく行われていません。", , gconstProgramName)
            End
        End If

        Dim udate As Date = GetupDate(SysDir)

        ' The date from the dal file must match the install date to the day; any difference of
        ' days ends the program.
        If udate = CDate("2021/1/1") Or DateDiff(DateInterval.Day, inDate, udate) <> 0 Then
            MsgBox("体験版の試用期間を超過しました。", , gconstProgramName)
            End
        End If

        LicRegCheck = 1
        gintUsers = 1

        ' GetSetting returns strings, which are implicitly converted into the numeric globals.
        gintItteFLG = GetSetting(gconstRegName, "USER", "ITTE", 2)
        gintItteView = GetSetting(gconstRegName, "OPTION", "ITTEVIEW", 0)
        gintSaveAuto = GetSetting(gconstRegName, "OPTION", "SAVEAUTO", 3)

        gstrSavePath = GetSetting(gconstRegName, "OPTION", "SAVEPATH", GetSetting(gconstRegName, "USER", "AplPath", ".\") & "自動バックアップ.ide")

        gintSIKO = GetSetting(gconstRegName, "OPTION", "SIKO", 4)
        gintABC = GetSetting(gconstRegName, "OPTION", "ABC", 0)
        gintNoTndm = GetSetting(gconstRegName, "OPTION", "NOTNDM", 0)
        gintONAJI = GetSetting(gconstRegName, "OPTION", "ONAJI", 1)
        gintONAJIJS = GetSetting(gconstRegName, "OPTION", "ONAJIJS", 0)                    '02/08/20
        gintONAJIJSEN = GetSetting(gconstRegName, "OPTION", "ONAJIJSEN", 0)                '02/08/20

        gintOPTMAX = GetSetting(gconstRegName, "OPTION", "OPTMAX", -5)
        gintOPTREN = GetSetting(gconstRegName, "OPTION", "OPTREN", -4)
        gintOPTRENBRK = GetSetting(gconstRegName, "OPTION", "OPTRENBRK", 0)                '01/1/23/6
        gintOPTDBLV = GetSetting(gconstRegName, "OPTION", "OPTDBLV", 0)
        gintOPTGOZEN = GetSetting(gconstRegName, "OPTION", "OPTGOZEN", 0)                  'ON/0522
        gintOPTYOKO = GetSetting(gconstRegName, "OPTION", "OPTYOKO", 0)
        gintRENDO = GetSetting(gconstRegName, "OPTION", "RENDO", 0)
        gintAIRENDO = GetSetting(gconstRegName, "OPTION", "AIRENDO", 1)
        gintOBIFLG = GetSetting(gconstRegName, "OPTION", "OBIFLG", -4)

        gintOSIDASI = GetSetting(gconstRegName, "OPTION", "OSIDASI", 1)
        gintOSIDASIRoom = GetSetting(gconstRegName, "OPTION", "OSIDASIR", 1)
        gintTEIAN = GetSetting(gconstRegName, "OPTION", "TEIAN", 0)
        gintOPTCHO = GetSetting(gconstRegName, "OPTION", "OPTCHOU", 0)
        gintTryLIMIT = GetSetting(gconstRegName, "OPTION", "OPTTRYLIMIT", 0)               '01/8/5
        gintTEIANV = GetSetting(gconstRegName, "OPTION", "TEIANV", 1)
        gintSINTYOK = GetSetting(gconstRegName, "OPTION", "SINTYOK", 1)
        gintOPT1JKN = GetSetting(gconstRegName, "OPTION", "OPT1JKN", 0)
        gintOPT1JKI = GetSetting(gconstRegName, "OPTION", "OPT1JKI", 1)
        gintJOHOV = GetSetting(gconstRegName, "OPTION", "JOHOV", 1)
        gintNIDOBI = GetSetting(gconstRegName, "OPTION", "NIDOBI", 1)                      '02/1/27
        gintTEIANColor = GetSetting(gconstRegName, "OPTION", "OPTTEICOLOR", 0)             '02/1/27

        gintLCNT = GetSetting(gconstRegName, "OPTION", "OPTLCNT", 0)                       'ON/07/18
        gintSSName = GetSetting(gconstRegName, "OPTION", "SSName", -1)                     'ON/07/1/7
        gintGuideMSG = GetSetting(gconstRegName, "OPTION", "GUIDEMSG", 0)
        gintGuideMSGB = GetSetting(gconstRegName, "OPTION", "GUIDEMSGB", 0)
        gintTCLSRen = GetSetting(gconstRegName, "OPTION", "OPTTCLSREN", 0)

        gstrUsrID = GetSetting(gconstRegName, "OPTION", "OID", gstrUserID)
        gSPFlg = 0
        gSPFlg2 = 0
        gSPFlgS = 0
        gSPFlgDG = 0
        gintIdoSel = 0
        gintSPv3 = 0                                                                       '02/0626
        gintClassMASK = 0
        gintLessonMASK = 0

        mdi2020.pop1Kakikae.Visible = False

        TenaVFLGC = GetSetting(gconstRegName, "OPTION", "TenaVFLGC", 1)
        TenaVFLGR = GetSetting(gconstRegName, "OPTION", "TenaVFLGR", 0)
        TenaVFLGL = GetSetting(gconstRegName, "OPTION", "TenaVFLGL", 0)
        TenaVFLGT = GetSetting(gconstRegName, "OPTION", "TenaVFLGT", 1)                    '02/07/20

        gintMASK = MainAndSub.fstriNMExpand(GetSetting(gconstRegName, "OPTION", "OPTMASK", "0"))

        gintTeachMASK = GetSetting(gconstRegName, "OPTION", "OPTMASKT", 0)
        gintSMASK = GetSetting(gconstRegName, "OPTION", "SMASK", 0)

        gintSEIGEN = GetSetting(gconstRegName, "OPTION", "SEIGEN", 300)                    '02/0414
        gintHiruyasumi = GetSetting(gconstRegName, "USER", "HIRUYASUMI", 4)                '02/0611

        ' A value that is not below gintHour is reset to 0.
        If gintHiruyasumi >= gintHour Then
            gintHiruyasumi = 0
        End If

        Dim wcount As Short

        ' Entries 1 to 6 are set to 1, and entry 0 is set separately to 5.
        For wcount = 1 To 6
            SAViewFLG(wcount) = 1
        Next

        SAViewFLG(0) = 5                                                                   '02/0626

        gstrAplPath = GetSetting(gconstRegName, "USER", "AplPath", CurDir())

        ' A trailing backslash is ensured so that file names can be appended directly.
        If Right(gstrAplPath, 1) <> "\" Then
            gstrAplPath = gstrAplPath & "\"
        End If

        If LicRegCheck = 6 Then
            LicRegCheck = 0
        End If

        ReDim WKPrnTable(1)
        ReDim WKPrnTableC(1)
        ReDim WKPrnTableT(1)

        gstrOptReg = GetSetting(gconstRegName, "USER", "gstrOptReg", "0")

        ' Profile "4" redirects to the profile saved in gstrPRVOptReg, and that choice is written
        ' back as the current profile.
        If gstrOptReg = "4" Then
            gstrOptReg = GetSetting(gconstRegName, "USER", "gstrPRVOptReg", "0")
            SaveSetting(gconstRegName, "USER", "gstrOptReg", gstrOptReg)
        End If

        ' A non-zero value selects the registry section "OPTION" plus the profile number. Each key
        ' falls back to the value just loaded from OPTION, except OPTMASK, which falls back to
        ' "0".
        If gstrOptReg <> "0" Then

            gintSIKO = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "SIKO", gintSIKO)
            gintONAJI = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "ONAJI", gintONAJI)
            gintONAJIJS = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "ONAJIJS", gintONAJIJS)        '02/08/20
            gintONAJIJSEN = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "ONAJIJSEN", gintONAJIJSEN)  '02/08/20
            gintABC = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "ABC", gintABC)
            gintOPTMAX = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OPTMAX", gintOPTMAX)
            gintOPTREN = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OPTREN", gintOPTREN)
            gintOPTRENBRK = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OPTRENBRK", gintOPTRENBRK)        '01/1/23/6
            gintOPT1JKN = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OPT1JKN", gintOPT1JKN)
            gintOPT1JKI = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OPT1JKI", gintOPT1JKI)
            gintOPTGOZEN = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OPTGOZEN", gintOPTGOZEN)  'ON/0522
            gintTCLSRen = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OPTTCLSREN", gintTCLSRen)    '02/0801
            gintOPTYOKO = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OPTYOKO", gintOPTYOKO)
            gintMASK = MainAndSub.fstriNMExpand(GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OPTMASK", "0"))
            gintTeachMASK = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OPTMASKT", gintTeachMASK)
            gintSMASK = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "SMASK", gintSMASK)
            gintOBIFLG = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OBIFLG", gintOBIFLG)        '01/07/23
            gintNIDOBI = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "NIDOBI", gintNIDOBI)        '02/1/27
            gintOSIDASI = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OSIDASI", gintOSIDASI)
            gintOSIDASIRoom = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OSIDASIR", gintOSIDASIRoom)
            gintTEIAN = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "TEIAN", gintTEIAN)
            gintOPTCHO = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OPTCHOU", gintOPTCHO)
            gintTryLIMIT = GetSetting(gconstRegName, "OPTION" & gstrOptReg, "OPTTRYLIMIT", gintTryLIMIT)

        End If

        MsgBox("体験版の試用期間は１カ月間です(" & Trim(Str(NokoriDate)) & "日経過)", , gconstProgramName)

        ' LASTDAY is updated to today on every start that reaches this point.
        SaveSetting(gconstRegName, "USER", "LASTDAY", Format(DateAndTime.Today, "yyyy/MM/dd"))

        Err.Clear()
        On Error GoTo 0

    End Function

    Sub CallUpdater()
        MsgBox("体験版ではこの機能はご利用になれません。", , gconstProgramName)
    End Sub

    ''' <summary>
    ''' Counts adjacent timestamps that are out of order or equal. It warns, or writes a report and
    ''' ends the process, depending on the counts. The Static flag makes a nested call return False
    ''' at once while an earlier call is still running.
    ''' </summary>
    Public Function FunCheckTimeContradiction(Optional WriteFile As Boolean = False) As Boolean

        Static isProcessing As Boolean = False
        Dim informedC As Integer = GetSetting(gconstRegName, "USER", "InformedC", 0)

        ' This limit is checked before the re-entry guard, so it applies on every call.
        If GInt10MinutesCount > Limitof10minutes Then
            MsgBox("体験版の試用期限を超過しました。", , gconstProgramName)
            End
        End If

        If isProcessing Then
            Return False
        End If

        isProcessing = True

        ' With no history, a single entry is created, and the length test below ends the check.
        ' Otherwise, unless WriteFile is set, the current time is appended.
        If DatesOfUZ Is Nothing Then
            ReDim DatesOfUZ(0)
            DatesOfUZ(0) = Date.Now
            System.Threading.Thread.Sleep(1000)
        ElseIf Not WriteFile Then
            ReDim Preserve DatesOfUZ(DatesOfUZ.Length)
            DatesOfUZ(DatesOfUZ.Length - 1) = Date.Now
        End If

        Dim danger As Integer = 0
        Dim equal As Integer = 0

        Dim path As String = CStr(Microsoft.Win32.Registry.LocalMachine.GetValue("\SOFTWARE\ISID\DFL", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\AppData\Local\IDIS\" & ConstTCDFile))

        Try
            ' Directory.Exists is given the file path, so the parent directory is created;
            ' CreateDirectory does nothing if it already exists.
            If Not System.IO.Directory.Exists(path) Then System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path))

            If Not System.IO.File.Exists(path) Then
                Dim stream As System.IO.Stream = System.IO.File.Create(path)
                stream.Close()
            End If

            If DatesOfUZ.Length < 2 Then
                isProcessing = False
                Return False
            End If

            Dim start As Integer
            ' Compares pairs (0,1) through (n-3,n-2). For example, [10:00, 09:00, 11:00, now]
            ' gives one backward pair, so danger = 1 and equal = 0.
            For start = 1 To DatesOfUZ.Length - 2
                If Date.Compare(DatesOfUZ(start - 1), DatesOfUZ(start)) > 0 Then
                    danger = danger + 1
                ElseIf Date.Compare(DatesOfUZ(start - 1), DatesOfUZ(start)) = 0 Then
                    danger = danger + 1
                    equal = equal + 1
                End If

            Next start

            ' The warning appears only while danger exceeds the number of warnings already shown.
            ' With the example above and InformedC 0, it warns and stores 1; the same history on
            ' the next run does not warn again.
            If informedC < danger AndAlso danger >= 1 AndAlso equal = 0 Then
                MsgBox("システムに不具合があります。マザーボードの電池の交換などが必要な場合があります。")
                informedC = informedC + 1
                SaveSetting(gconstRegName, "USER", "InformedC", CStr(informedC))

            ElseIf danger >= 2 OrElse equal > 0 Then
                ' Reached when danger is at least 2 but not above the warnings already shown, or
                ' when any pair is equal. Machine and user details go to a report file, the equal
                ' count goes to NeedPatch, and the process ends.
                path = CStr(Microsoft.Win32.Registry.LocalMachine.GetValue("\SOFTWARE\ISID\DFL", Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\AppData\Local\IDIS\reportL001.tcd"))

                If Not System.IO.Directory.Exists(path) Then System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(path))

                If Not System.IO.File.Exists(path) Then
                    Dim stream As System.IO.Stream = System.IO.File.Create(path)
                    stream.Close()
                End If

                Dim wr As New System.IO.StreamWriter(path, False, System.Text.Encoding.UTF8)
                wr.WriteLine(My.Computer.Name & ":" & My.User.Name)
                wr.WriteLine(My.Computer.Screen.DeviceName)
                wr.WriteLine(My.Computer.Info.AvailablePhysicalMemory)
                wr.WriteLine(My.Computer.Info.OSVersion)
                wr.WriteLine(My.Computer.Info.OSPlatform)
                wr.WriteLine(My.User.Name)
                wr.WriteLine(equal)
                wr.Close()
                SaveSetting(gconstRegName, "USER", "NeedPatch", CStr(equal))
                MsgBox("システムの欠陥を検出しました。" &
                        "アプリケーションを終了します。")

                isProcessing = False
                End
                Return True
            End If

            ' While DateTimeTrim reports True, SecondsOfPatch is set to 600000 for more than 10
            ' entries and to 60000 for 4 to 10 entries; it is left unchanged for shorter
            ' histories.
            If Not DateTimeTrim() Then
                SaveSetting(gconstRegName, "USER", "NeedPatch2", CStr(-1))
            Else
                If DatesOfUZ.Length > 3 Then
                    If DatesOfUZ.Length > 10 Then
                        SaveSetting(gconstRegName, "USER", "SecondsOfPatch", CStr(10 * 60000))
                    Else
                        SaveSetting(gconstRegName, "USER", "SecondsOfPatch", CStr(60000))
                    End If

                End If
            End If

            If WriteFile Then
                ' The Hidden attribute is cleared before writing because the StreamWriter
                ' overwrite fails on a hidden file. It is set again afterwards.
                System.IO.File.SetAttributes(path, System.IO.FileAttributes.Normal)

                Dim writer As New System.IO.StreamWriter(path, False, System.Text.Encoding.UTF8)
                ' One date per line in default string form, which FunTimeCheck parses back with
                ' CDate.
                Array.ForEach(DatesOfUZ, Sub(strs) writer.WriteLine(strs))
                writer.Close()
                System.IO.File.SetAttributes(path, System.IO.FileAttributes.Hidden)

            End If
        Catch ex As Exception
        End Try

        isProcessing = False
        Return False

    End Function

    ''' <summary>
    ''' Thins the history: when two adjacent entries ascend and fall on the same past day (not
    ''' today), the earlier one is removed from a copy, and the copy then replaces DatesOfUZ. For
    ''' example, [3/1 9:00, 3/1 10:00, 3/2 8:00, now] loses 3/1 9:00. It returns True, including
    ''' after an exception, in which case DatesOfUZ is left as it was.
    ''' </summary>
    Public Function DateTimeTrim() As Boolean

        Dim new_dates As New ArrayList(DatesOfUZ)

        Try

            If DatesOfUZ.Length < 1 Then Return True

            Dim start As Integer
            ' A backward or equal pair adds an extra 1 to start, so the next pair is skipped. A
            ' backward pair at start 1 makes the next examined index 3.
            For start = 1 To DatesOfUZ.Length - 2
                If Date.Compare(DatesOfUZ(start - 1), DatesOfUZ(start)) > 0 Then
                    ' 現在の日時が前の日時より過去ならOK

                    start = start + 1

                ElseIf Date.Compare(DatesOfUZ(start - 1), DatesOfUZ(start)) = 0 Then
                    ' 現在の日時が前の日時と等しければOK

                    start = start + 1
                Else
                    Dim wScrap As Integer = start

                    If Date.Compare(DatesOfUZ(wScrap - 1).Date, DatesOfUZ(wScrap).Date) = 0 Then

                        If Date.Compare(DatesOfUZ(wScrap - 1).Date, Date.Today) <> 0 Then
                            ' IndexOf finds the first equal value, so with duplicate timestamps
                            ' the earliest copy is removed.
                            new_dates.RemoveAt(new_dates.IndexOf(DatesOfUZ(wScrap - 1)))
                        End If

                    End If
                End If

            Next start

            DatesOfUZ = CType(new_dates.ToArray(GetType(System.DateTime)), DateTime())

            Return True
        Catch ex As Exception
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Saving is unavailable in this edition: the function shows a notice and returns 1 without
    ''' writing anything.
    ''' </summary>
    Public Function funPutIdeFile(str As String) As Short

        funPutIdeFile = 1

        MsgBox("体験版では保存機能をご利用いただけません。", , gconstProgramName)

    End Function
End Module

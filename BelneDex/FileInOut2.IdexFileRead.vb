' Loads a saved timetable into the program's global tables. The file is read whole as Shift-JIS
' text, stripped of double quotes and split on CRLF. One cursor then walks the line array front to
' back, so each record must have exactly the line count the reader expects. Marker lines (HEAD:,
' OPTION:, CLASS:, ROOM:, LESSON:, TEACH:, SJYUGYO:, JUGYO: and four J- grid markers) are checked
' in order, and counts read early bound and size every later section. A global busy flag blocks a
' second load while one runs, and a fixed series of follow-up calls runs once parsing ends.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Module FileInOut2
    ''' <summary>
    ''' Reads a whole timetable file into the global tables. It returns 1 if a load is already
    ''' running (GetIdexFileBusy True), 0 on success, 53 when the file is not found, and 55 when the user declines
    ''' a retry on a folder or IO error. Otherwise it returns the Err.Number of the read or parse failure.
    ''' </summary>
    Function funGetIdexFile(ByRef FileName As String) As Integer
        ' i is the single line cursor into KKK and is advanced before almost every read, and e is
        ' the value returned. o is set to 1 when a record's class, room, lesson or teacher
        ' reference had to be cleared, which later cancels that record's day and hour placements.
        ' bolGoujou is set when a selection record's entry count is cut to 50.
        Dim e, i, j, o, s, x, y, wkOPT As Integer
        Dim cb() As String
        Dim dt() As Object
        ' Strings are assigned straight to this Char array under Option Strict Off, and New
        ' String(kk) turns it back into text when names are rebuilt from it.
        Dim kk() As Char = New Char(48) {}
        Dim key As String = ""
        Dim d, strOptReg As String
        Dim KKK() As String
        Dim bolGoujou As Boolean
        ' LearningClear runs before the busy check, so it also runs on a call that returns 1 at
        ' once.
        Call LearningClear()
        ' e starts at 1 so that the early return below reports a load already in progress; it is
        ' reset to 0 once the flag is taken.
        e = 1                       'エラーナンバーを1にして、エラーを発生させる。
        bolGoujou = False
        key = ""
        ' The flag stays True for the whole parse and is cleared on every return path from here
        ' on, including both catch blocks.
        If GetIdexFileBusy = True Then
            Return e
        End If
        GetIdexFileBusy = True                   '処理中フラグをオン
        Call subSetOptReg()      '見える化(IDEAGENERAL)レジストリに登録
        ' The current gstrOptReg is kept here so it can be put back after the option section
        ' forces it to "0" for one more subSetOptReg call.
        strOptReg = gstrOptReg
        e = 0                       'エラーナンバーにゼロをセット
        ' The loop exists only to retry the read. Each pass either exits after a successful read,
        ' continues after the user chooses to retry, or returns an error code.
        Do While True 'TryNETDriveの可否を返すので、無限ループ
            Try
                ' Byte-order-mark detection is off, so the bytes are always decoded as Shift-JIS
                ' whatever they start with.
                Using sr As New StreamReader(FileName, System.Text.Encoding.GetEncoding("shift_jis"), False, 1)
                    ' The whole file is held in memory. Removing every double quote means a field
                    ' can never carry a quoted comma. Splitting on CRLF alone means each record
                    ' must end in CRLF to become its own array entry.
                    key = sr.ReadToEnd
                    sr.Close()
                    sr.Dispose()
                End Using
                'SJISの場合では、２文字目に \ のある漢字はないらしい。
                'SJIS以外では大問題になるため、保険として置いている
                key = Replace(key, """", "")
                'ファイルに保存された全てのデータを KKK() (配列)に登録（行単位の文字列）
                KKK = key.Split(New String() {vbCrLf}, System.StringSplitOptions.None)
                System.GC.Collect()
            Catch ex As System.Exception
                ' The busy flag is dropped first, and each retry branch sets it back to True
                ' before looping.
                GetIdexFileBusy = False 'システムagendaを解除
                ' FileNotFoundException and DirectoryNotFoundException both derive from
                ' IOException, so they must be tested before the IOException branch or they would
                ' be caught there. A missing file is not retried and returns 53.
                If TypeOf ex Is FileNotFoundException Then
                    gstrDESTPATH = gstrDataFileName
                    MsgBox("指定されたファイルが見つかりません。", MsgBoxStyle.Exclamation, "エラー")
                    Err.Clear()
                    Return 53
                ElseIf TypeOf ex Is DirectoryNotFoundException Then
                    ' Yes tries to restore the network drive and reads again; No resets
                    ' gstrDESTPATH and returns 55.
                    If MsgBox("フォルダが見つかりません。" & vbCrLf & "再試行しますか？", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                        'パスの問題は、ネットワークドライブ切断によると推定し、ネットからを試みてみる。
                        If fileinout.TryNETDrive(FileName) Then        '入力ファイル名をパスとフォルダに分解し、対応するドライブが切断されている場合、再接続を試みる。
                            GetIdexFileBusy = True
                            Err.Clear()
                            ' Both outcomes of TryNETDrive go back to the read, so only the user's
                            ' answer to the prompt ends the retries; each new failure shows the
                            ' prompt again.
                            Continue Do 'out your kidding?
                        Else
                            GetIdexFileBusy = True
                            Err.Clear()
                            Continue Do
                        End If
                    Else
                        gstrDESTPATH = gstrDataFileName
                        MsgBox("パスまたはフォルダが無効です。", MsgBoxStyle.Exclamation, "エラー")
                        e = 55
                        Err.Clear()
                        Return e
                    End If
                ElseIf TypeOf ex Is IOException Then
                    ' Any other IO failure shows the exception message; Yes rereads the file and
                    ' No returns 55.
                    If MsgBox(ex.Message.ToString & vbCrLf & "再試行しますか？", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, "ファイルアクセスエラー") = MsgBoxResult.Yes Then
                        GetIdexFileBusy = True
                        Err.Clear()
                        Continue Do 'do it again
                    Else
                        e = 55
                        Err.Clear()
                        Return e
                    End If
                ElseIf TypeOf ex Is UnauthorizedAccessException Then
                    ' This branch only shows a message, then falls through to return the current
                    ' Err.Number.
                    MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                    gstrDESTPATH = gstrDataFileName
                Else
                    ' Other exceptions are classified by Err.Number, which the VB runtime fills in
                    ' from the caught exception.
                    Select Case Err.Number
                        Case 61         'ERR_DISK_FULL
                            gstrDESTPATH = gstrDataFileName
                            MsgBox("ディスクの空き容量が不足しています。", MsgBoxStyle.Exclamation, "エラー")
                        Case 62         'ERR_FORM_OR_FILE_IO
                            gstrDESTPATH = gstrDataFileName
                            MsgBox("時間割データが壊れています。正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                        Case 70         'ディスクのドライブ
                            gstrDESTPATH = gstrDataFileName
                            If MsgBox("ディスクが準備されていません。", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                                e = 0
                                GetIdexFileBusy = True
                                Err.Clear()
                                Continue Do 'do it again
                            End If
                            Err.Clear()
                            Return e
                        ' Retry rereads the file; any other answer falls through to the common
                        ' return of Err.Number below.
                        Case 68, 71
                            gstrDESTPATH = gstrDataFileName
                            If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.RetryCancel, "エラー") = MsgBoxResult.Retry Then
                                e = 0
                                GetIdexFileBusy = True
                                Err.Clear()
                                Continue Do 'do it again
                            End If
                        Case Else       '予期しないエラー
                            MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                            gstrDESTPATH = gstrDataFileName
                    End Select
                End If
                ' Err.Number is captured before Err.Clear, because clearing would set it to 0.
                e = Err.Number
                Err.Clear()
                Return e
            End Try
            ' This is reached only after a successful read.
            Exit Do
        Loop
        ' Any exception during parsing goes to the catch at the end. Typical causes are a line
        ' with too few fields, the cursor running past the last line, or CInt or CDate getting
        ' text they cannot convert.
        Try
            ' The tables are reset before any section is parsed.
            Call subInitTBL()
            'ここからファイルの読み込み開始
            i = 0
            ' Integer.TryParse writes 0 on failure, so a non-numeric version field ends as 0 and
            ' passes the version test without a warning.
            j = 1
            ' The first line holds the saved version in field 0 and the file state in field 1.
            cb = Split(KKK(i), ",")                'タイトルバーの文字列
            If cb IsNot Nothing Then
                If cb(0) <> "" Then
                    Integer.TryParse(cb(0), j)             '保存時のバージョン
                    ' A newer version only warns and loading goes on: "2022" shows the message,
                    ' while "2019" or "2021" do not.
                    If 2021 < j Then
                        MsgBox("ファイルの保存されたバージョンが違う可能性があります。" & vbCrLf & "新しいバージョンの新機能の情報が失われる場合があります。", vbOKOnly, "イデアのＡＩ時間割 2021 Pro 体験版" & ChrW(12288))
                    End If
                    If cb.Length > 1 Then
                        ' GintFileState is checked again after all sections are loaded, where a
                        ' value of 2 triggers sJSswappFileOnly(True).
                        Integer.TryParse(cb(1), GintFileState)
                    End If
                End If
            End If
            'EEEE
            i = i + 1   'ファイルの保存されたバージョン情報について終了
            ' The second line is skipped and the third is read.
            i = i + 1   'タイトル行と教科・授業情報   操作説明をスキップ
            cb = Split(KKK(i), ",")           '0    ,確定学科,確定学年,確定月,確定日,確定曜日,確定時限,基本セット-1,基本セット-2,基本セット-3,基本セット-4,基本セット-5,データ名
            i = i + 1   'EEEE
            ' Under Option Strict Off the field is compared as a number. Anything other than 2000
            ' raises 1098, and text that cannot be converted throws and ends in the generic error
            ' message.
            If cb(0) <> 2000 Then                         'V700と確定ファイル
                Err.Raise(1098) '入力ファイルは、V700ファイルには心もとない。
            End If
            ' Fields 3 and 4 of the same line become the saved date and time; CDate throws on text
            ' it cannot parse.
            gSavedDate = CDate(cb(3))
            gSavedTime = CDate(cb(4))
            ' Only the label of the HEAD: line is checked; its count fields are not used.
            cb = Split(KKK(i), ",")           'HEAD:	,1 組数合計, 2 科目数合計, 3 先生数合計, 4授業数, 5 時間数, 6 曜日数
            i = i + 1   'EEEE
            If cb(0) <> "HEAD:" Then
                Err.Raise(1099) '入力ファイルは、IDEAのデータファイルには心もとない。
            End If
            ' Fields 0 to 5 go to gintGakko(1) to gintGakko(6) and field 6 is the school name, so
            ' the line needs at least seven fields. For example, "1,0,0,0,0,0,Name" gives
            ' gintGakko(1)=1, the rest 0, and gstrGName "Name".
            cb = Split(KKK(i), ",")           '0 組数合計, 1 科目数合計, 2 先生数合計, 3授業数, 4 時間数, 5 曜日数, 6 学校名
            i = i + 1   'EEEE
            gstrGName = cb(6)
            For j = 0 To 5                                    'gintGakko(0)なし,1小,2中,3高,4小中,5小中高
                gintGakko(j + 1) = CInt(cb(j))
            Next
            cb = Split(KKK(i), ",")           ', 休み時限, 1 休まない(1=休む、2=休まない), 2,3,4,5,6(複製1-4)
            i = i + 1   'EEEE
            gstrJName = cb(0)
            gintHiruyasumi = CInt(cb(1))
            ' The DAY line is a count followed by names. The array is only enlarged when the count
            ' exceeds 14, and the names are copied from field 1 into slot 1 onward, so day names
            ' are 1-based. For example, "5,a,b,c,d,e" gives gintDay 5 and gstrDay(1) to
            ' gstrDay(5).
            cb = Split(KKK(i), ",")                        'DAY: yyy
            i = i + 1   'EEEE
            gintDay = CInt(cb(0))
            If gintDay > 14 Then
                ReDim Preserve gstrDay(gintDay)
            End If
            Array.Copy(cb.Clone, 1, gstrDay, 1, cb.Length - 1)
            ' The HOUR line has the same layout, with growth above 16. Array.Copy throws if the
            ' line has more names than gstrHour has slots from index 1.
            cb = Split(KKK(i), ",")                        'HOUR: ,xxx
            i = i + 1   'EEEE
            gintHour = CInt(cb(0))
            If gintHour > 16 Then
                ReDim Preserve gstrHour(gintHour)
            End If
            Array.Copy(cb.Clone, 1, gstrHour, 1, cb.Length - 1)
            ' This whole line, not a single field, is expanded into gintKihon.
            gintKihon = MainAndSub.fstriNMExpand(KKK(i))
            i = i + 1   'EEEE
            'オプション　見出し
            cb = Split(KKK(i), ",")           '操作説明　≒ 見出し
            i = i + 1   'EEEE
            d = cb(0)
            cb = Split(KKK(i), ",")           '操作説明　≒ 見出し
            ' This line holds the LHR name and, in files with at least five fields, the day on/off
            ' flag plus three colon-separated lists. For example, "LHR,1,a:b,c,d" builds
            ' CLOPT_DAYS_ONOFF from {"a","b"}, {"c"} and {"d"}. A shorter line sets the flag to 0
            ' and builds a default object.
            If cb IsNot Nothing AndAlso cb.Length > 0 Then  'cb(0)は、"" であっても配列は生成される。
                GSTRLHRname = cb(0)
                If cb.Length > 4 Then  'V2020
                    Integer.TryParse(cb(1), Gint_OPT_DAYS_ONOFF)
                    CLOPT_DAYS_ONOFF = New CL_OPT_DAYS_ONOFF(cb(2).Split(":"c), cb(3).Split(":"c), cb(4).Split(":"c))
                Else
                    Gint_OPT_DAYS_ONOFF = 0
                    CLOPT_DAYS_ONOFF = New CL_OPT_DAYS_ONOFF
                End If
            End If
            ' Two lines are passed here: the one just read and a guide line.
            i = i + 1   'OPTION: 見出し
            i = i + 1   '組数	ガイド
            ' The label check comes after the fields above were already stored; on a mismatch the
            ' raised error abandons the load anyway.
            If d <> "OPTION:" Then
                Err.Raise(1099) '入力ファイルは、IDEAのデータファイルには心もとない。
            End If
            ' gintOPTKamMAX+1 rows follow, because the loop includes both 0 and the maximum, and
            ' each row needs four numeric fields. With a maximum of 2, three rows are read into
            ' gintOPTKam(0..3, 0..2).
            cb = Split(KKK(i), ",")           'gintOPTKamMAX
            i = i + 1   'EEEE
            gintOPTKamMAX = CInt(cb(0))
            For j = 0 To gintOPTKamMAX                        'gintOPTKam(4,MAX)
                dt = KKK(i).Split(",")
                For s = 0 To 3
                    gintOPTKam(s, j) = CInt(dt(s))
                Next
                i = i + 1   'EEEE
            Next
            ' Nine fields are required. Once more than nine exist, fields 9 and 10 are both read,
            ' so a workable line has either nine fields or at least eleven; field 11 is read only
            ' when present.
            dt = KKK(i).Split(",")           'SIKO,ABC,ONAJI,OPTMAX,OPTREN,OPTGOZEN,OPTYOKO,OPT1JKN,OPT1JKI
            gintSIKO = CInt(dt(0))
            gintABC = CInt(dt(1))
            gintONAJI = CInt(dt(2))
            gintOPTMAX = CInt(dt(3))
            gintOPTREN = CInt(dt(4))
            gintOPTGOZEN = CInt(dt(5))
            gintOPTYOKO = CInt(dt(6))
            gintOPT1JKN = CInt(dt(7))
            gintOPT1JKI = CInt(dt(8))
            If dt.Length > 9 Then
                gintONAJIJS = CInt(dt(9))
                gintONAJIJSEN = CInt(dt(10))
                If dt.Length > 11 Then
                    gintNoTndm = CInt(dt(11))
                End If
            End If
            i = i + 1   'EEEE
            ' Field 3 of this line is expanded separately into gintMASK below.
            cb = KKK(i).Split(",")           'wkOPT, gintOPTRENBRK, gintMASK
            wkOPT = CInt(cb(0))
            gintOPTRENBRK = CInt(cb(1))
            gintTeachMASK = CInt(cb(2))
            ' A gintOPTYOKO above 1 carries an extra flag: 101 sets gintTCLSRen to 1 and leaves
            ' gintOPTYOKO at 1, while 0 or 1 keep their value and set gintTCLSRen to 0.
            If gintOPTYOKO > 1 Then
                gintTCLSRen = 1
                gintOPTYOKO = gintOPTYOKO - 100
            Else
                gintTCLSRen = 0
            End If
            gintMASK = MainAndSub.fstriNMExpand(cb(3))
            i = i + 1   'EEEE
            cb = KKK(i).Split(",")           'gintAutoNUM,gintLCNT,gintTEIANColor,gintJColorFlg
            gintAutoNUM = CInt(cb(0))
            gintLCNT = CInt(cb(1))
            gintTEIANColor = CInt(cb(2))
            gintJColorFlg = CInt(cb(3))
            ' A wkOPT of 0 keeps the size of prin.gintOBIFLG but makes it negative (3 becomes -3,
            ' and -3 stays -3); any other value is copied in.
            If wkOPT = 0 Then prin.gintOBIFLG = -Math.Abs(prin.gintOBIFLG) Else prin.gintOBIFLG = wkOPT
            ' gstrOptReg is forced to "0" for this one subSetOptReg call, then the value saved at
            ' the start is restored and read back through subGetOptReg. This order keeps the
            ' earlier setting after the load.
            gstrOptReg = "0"
            Call subSetOptReg() '見える化(IDEAGENERAL)レジストリに登録
            gstrOptReg = strOptReg
            subGetOptReg()
            i = i + 1   'OPTION:終り
            ' The count in field 1 is converted before the label is checked, so a non-numeric
            ' count throws before error 1099 can be raised.
            cb = KKK(i).Split(",")       'CLASS: , gintClass
            d = cb(0)
            gintClass = CInt(cb(1))

            'CLASSオプションの開始
            If d <> "CLASS:" Then
                Err.Raise(1099) '入力ファイルは、IDEAのデータファイルには心もとない。
            End If
            ' The array is sized count+1 and records 0 through gintClass are read, so the file
            ' holds gintClass+1 class records. Entry 0 is loaded like the others and has its names
            ' blanked afterwards.
            ReDim Preserve Class_Renamed(gintClass + 1)
            Call FixClass(Class_Renamed)
            'クラス名を読み込む
            For j = 0 To gintClass
                i = i + 1   'CLASS I0-00ー0 ﾜｰﾜｰ
                dt = KKK(i).Split(",")           'intNum, strName, strName1, strName2, strsCHOOL
                Class_Renamed(j).intNum = CInt(dt(0))
                Class_Renamed(j).strName = CStr(dt(1))
                Class_Renamed(j).strName1 = CStr(dt(2))
                Class_Renamed(j).strName2 = CStr(dt(3))
                Class_Renamed(j).strsCHOOL = CStr(dt(4))
                i = i + 1   'EEEE
                dt = KKK(i).Split(",")           '0 intRoom, 1 intLEN, 2 strZoku1, 3 strZoku2, 4 strZoku3
                Class_Renamed(j).intRoom = CInt(dt(0))
                Class_Renamed(j).intLEN = CInt(dt(1))
                Class_Renamed(j).strZoku1 = CStr(dt(2))     '専用教科室
                Class_Renamed(j).strZoku2 = CStr(dt(3))
                Class_Renamed(j).strZoku3 = CStr(dt(4))     '学科
                i = i + 1   'EEEE
                dt = KKK(i).Split(",")                '0 intLOCK, 1 strZoku4 = ""
                Class_Renamed(j).iLock = CInt(dt(0))
                Class_Renamed(j).strZoku4 = ""              'オプションは一旦クリア
                ' strZoku4 is always cleared. The options come from field 1 through fstriNMExpand,
                ' and that result is handed to ilColorJunCONV together with lngColor and
                ' intPRTJun.
                Class_Renamed(j).iOPT = MainAndSub.fstriNMExpand(CStr(dt(1)))
                Call ilColorJunCONV(Class_Renamed(j).iOPT, Class_Renamed(j).lngColor, Class_Renamed(j).intPRTJun)
                '各クラス項目埋め込み終了
                'ここからクラスマスク初期化のためのデータ形成
                If Class_Renamed(j).iOPT.iNM(0, 7) = 2 Then         'clssオプションマスク
                    Class_Renamed(j).optMASK = 1
                Else
                    Class_Renamed(j).optMASK = 0
                End If
                i = i + 1   'EEEE
                i = i + 1   'OPEE
            Next j
            ' The color flag depends only on entry 0's lngColor. Entry 0 keeps its other fields
            ' but its three names are blanked.
            If Class_Renamed(0).lngColor > 0 Then gintCColorFlg = 1 Else gintCColorFlg = 0
            Class_Renamed(0).strName = ""
            Class_Renamed(0).strName1 = ""
            Class_Renamed(0).strName2 = ""
            i = i + 1   'EEEE
            ' ROOM: uses the same count-then-label order and the same five-line record layout as
            ' CLASS:.
            cb = KKK(i).Split(",")           'ROOM: ,  gintRoom
            gintRoom = CInt(cb(1))
            If cb(0) <> "ROOM:" Then
                Err.Raise(1099) '入力ファイルは、IDEAのデータファイルには心もとない。
            End If
            ReDim Preserve Room(gintRoom + 1)
            Call FixClass(Room)
            '教室名を読み込む
            For j = 0 To gintRoom
                i = i + 1   'EEEE
                dt = KKK(i).Split(",")           'intNum, strName, strName1, strName2, strsCHOOL
                Room(j).intNum = CInt(dt(0))
                Room(j).strName = CStr(dt(1))
                Room(j).strName1 = CStr(dt(2))
                Room(j).strName2 = CStr(dt(3))
                Room(j).strsCHOOL = CStr(dt(4))
                i = i + 1   'EEEE
                dt = KKK(i).Split(",")
                Room(j).intRoom = CInt(dt(0))
                Room(j).intLEN = CInt(dt(1))
                Room(j).strZoku1 = CStr(dt(2))
                Room(j).strZoku2 = CStr(dt(3))
                Room(j).strZoku3 = CStr(dt(4))
                i = i + 1   'EEEE
                dt = KKK(i).Split(",")
                Room(j).iLock = CInt(dt(0))
                Room(j).strZoku4 = ""               'オプションは一旦クリア
                Room(j).iOPT = MainAndSub.fstriNMExpand(CStr(dt(1)))
                Call ilColorJunCONV(Room(j).iOPT, Room(j).lngColor, Room(j).intPRTJun)
                i = i + 1   'change EEEE
                i = i + 1   'OPEE
            Next j
            If Room(0).lngColor > 0 Then gintRColorFlg = 1 Else gintRColorFlg = 0

            Room(0).strName = ""
            Room(0).strName1 = ""
            Room(0).strName2 = ""

            ' Entry 0's length depends on gSPFlg2: 20 when it is positive, otherwise 1.
            If gSPFlg2 > 0 Then Room(0).intLEN = 20 Else Room(0).intLEN = 1

            i = i + 1   'EEEE
            dt = KKK(i).Split(",")           'LESSON: ,gintLesson
            gintLesson = CInt(dt(1))
            If dt(0) <> "LESSON:" Then
                Err.Raise(1099) '入力ファイルは、IDEAのデータファイルには心もとない。
            End If
            ' Unlike the other tables, Lesson is resized without Preserve, so all earlier entries
            ' are discarded before FixLesson runs.
            ReDim Lesson(gintLesson + 1)
            Call FixLesson(Lesson)
            '教科名を読み込む
            For j = 0 To gintLesson
                i = i + 1   'EEEE
                dt = KKK(i).Split(",")           'intNum, strName, strName1, strName2, strsCHOOL
                Lesson(j).intNum = CInt(dt(0))
                Lesson(j).strName = CStr(dt(1))
                Lesson(j).strName1 = CStr(dt(2))
                Lesson(j).strName2 = CStr(dt(3))
                Lesson(j).strsCHOOL = CStr(dt(4))
                i = i + 1   'EEEE
                dt = KKK(i).Split(",")
                Lesson(j).intRoom = CInt(dt(0))
                Lesson(j).intLEN = CInt(dt(1))
                Lesson(j).strZoku1 = CStr(dt(2))
                Lesson(j).strZoku2 = CStr(dt(3))
                Lesson(j).strZoku3 = CStr(dt(4))
                i = i + 1   'EEEE
                dt = KKK(i).Split(",")
                Lesson(j).iLock = CInt(dt(0))
                ' Rooms are already loaded at this point, so a lesson room index above gintRoom is
                ' reset to 0.
                If Lesson(j).intRoom > gintRoom Then Lesson(j).intRoom = 0
                Lesson(j).iOPT = MainAndSub.fstriNMExpand(CStr(dt(1)))
                Call ilColorJunCONV(Lesson(j).iOPT, Lesson(j).lngColor, Lesson(j).intPRTJun)
                Lesson(j).intNOCount = Lesson(j).iOPT.iNM(0, 8)
                ' Option slots are stored one higher than the flags they become. A stored 2 gives
                ' 1, a stored 1 gives 0, and 0 or 3 fall outside 0..1 and are forced to 0. Slots
                ' 7, 6 and 4 follow this rule, slot 8 is copied as is, and slot 5 equal to 2 sets
                ' the mask.
                Lesson(j).int2PerDay = Lesson(j).iOPT.iNM(0, 7) - 1 '下式を追加
                If Lesson(j).int2PerDay < 0 Or Lesson(j).int2PerDay > 1 Then
                    Lesson(j).int2PerDay = 0 '連続表示する
                End If
                Lesson(j).int2DayRun = Lesson(j).iOPT.iNM(0, 6) - 1 '下式を追加
                If Lesson(j).int2DayRun < 0 Or Lesson(j).int2DayRun > 1 Then
                    Lesson(j).int2DayRun = 0 '連続表示しない
                End If
                If Lesson(j).iOPT.iNM(0, 5) = 2 Then         'Lessonオプションマスク
                    Lesson(j).optMASK = 1
                Else
                    Lesson(j).optMASK = 0
                End If
                Lesson(j).int2NoAFTN = Lesson(j).iOPT.iNM(0, 4) - 1 '下式を追加
                If Lesson(j).int2NoAFTN < 0 Or Lesson(j).int2NoAFTN > 1 Then
                    Lesson(j).int2NoAFTN = 0 '午後にも行う
                End If
                i = i + 1   'EEEE
                ' CInt throws on an empty field, so this line must start with a number. With three
                ' or more fields, intCareAFTN and int2PDEach are read. Otherwise intCareAFTN
                ' copies int2NoAFTN and any second field is ignored.
                dt = KKK(i).Split(",")
                If dt(0) IsNot Nothing Then
                    Lesson(j).int2DayWKEND = CInt(dt(0))       '改行追加のため、混乱阻止
                    If dt.Length > 2 Then
                        Lesson(j).intCareAFTN = CInt(dt(1))
                        Lesson(j).int2PDEach = CInt(dt(2))
                    Else
                        Lesson(j).intCareAFTN = Lesson(j).int2NoAFTN
                    End If
                End If
                i = i + 1   'OPEE
                '各L項目埋め込み終了いろいろ
            Next j
            If Lesson(0).lngColor > 0 Then gintLColorFlg = 1 Else gintLColorFlg = 0

            Lesson(0).strName = ""
            Lesson(0).strName1 = ""
            Lesson(0).strName2 = ""

            i = i + 1   'EEEE
            dt = KKK(i).Split(",")           'TEACH: ,gintTeach
            ' TEACH: uses the same count-then-label order, and each teacher record also takes five
            ' lines, the last of them passed over.
            gintTeach = CInt(dt(1))
            If dt(0) <> "TEACH:" Then
                Err.Raise(1099) '入力ファイルは、IDEAのデータファイルには心もとない。
            End If
            ReDim Preserve Teach(gintTeach + 1)
            Call FixTeach(Teach)
            '先生名を読み込む
            For j = 0 To gintTeach
                i = i + 1   'EEEE
                dt = KKK(i).Split(",")           'intNum, strName, strName1, strName2, strsCHOOL
                Teach(j).intNum = CInt(dt(0))
                Teach(j).strName = CStr(dt(1))
                Teach(j).strName1 = CStr(dt(2))
                Teach(j).strName2 = CStr(dt(3))
                Teach(j).strsCHOOL = CStr(dt(4))
                i = i + 1   'EEEE
                ' This attribute line needs eleven fields. Fields 7 to 10 are the older option
                ' columns read into opt1JKN, optONAJ, optNJKN and strZoku6.
                dt = KKK(i).Split(",")
                Teach(j).intRoom = CInt(dt(0))
                Teach(j).intLEN = CInt(dt(1))
                Teach(j).strZoku1 = CStr(dt(2))
                Teach(j).strZoku2 = CStr(dt(3))
                Teach(j).strZoku3 = CStr(dt(4))
                Teach(j).strZoku4 = CStr(dt(5))
                Teach(j).strZoku5 = CStr(dt(6))

                d = CStr(dt(7))             'オプション欄
                Teach(j).opt1JKN = 0
                Teach(j).strZoku6 = ""                  'オプションは一旦クリア
                Teach(j).opt1JKN = CInt(dt(7))              '前々版との整合対応
                Teach(j).optONAJ = CInt(dt(8))              'optONAJ追加対応
                Teach(j).optNJKN = CInt(dt(9))              'optNJKN追加対応
                Teach(j).strZoku6 = CStr(dt(10))

                i = i + 1   'EEEE
                ' Fields 0 to 3 are mask and limit settings, and field 4 is expanded into iOPT. A
                ' length of 0 is raised to 1.
                dt = KKK(i).Split(",")
                Teach(j).optRENZOK = CInt(dt(0))
                Teach(j).optMAX = CInt(dt(1))
                Teach(j).optMASK = CInt(dt(2))
                Teach(j).iLock = CInt(dt(3))
                Teach(j).iOPT = MainAndSub.fstriNMExpand(CStr(dt(4)))
                If Teach(j).intLEN = 0 Then
                    Teach(j).intLEN = 1
                End If
                ' A teacher's intRoom is kept only when it lies within 1..gintClass; otherwise it
                ' and strZoku3 are cleared.
                If Teach(j).intRoom > gintClass Or Teach(j).intRoom <= 0 Then
                    Teach(j).intRoom = 0
                    Teach(j).strZoku3 = ""
                End If
                Call ilColorJunCONV(Teach(j).iOPT, Teach(j).lngColor, Teach(j).intPRTJun)
                i = i + 1   'EEEE
                dt = KKK(i).Split(",")
                ' optGakunen is read only when the line has a sixth field, so older five-field
                ' lines still load.
                Teach(j).optRENs = CShort(dt(0))
                Teach(j).optRENBRK = CShort(dt(1))
                Teach(j).opt1JKin = CShort(dt(2))
                Teach(j).optGOZEN = CShort(dt(3))
                Teach(j).optTCLSRen = CShort(dt(4))
                If dt.Length > 5 Then
                    Teach(j).optGakunen = CShort(dt(5))
                End If
                i = i + 1   'OPEE
            Next j
            If Teach(0).lngColor > 0 Then gintTColorFlg = 1 Else gintTColorFlg = 0
            Teach(0).strName = ""
            Teach(0).strName1 = ""
            Teach(0).strName2 = ""

            ' Entry 0's length depends on gSPFlg: 20 when it is positive, otherwise 1.
            If gSPFlg > 0 Then Teach(0).intLEN = 20 Else Teach(0).intLEN = 1

            i = i + 1   'SJYUGYO:	0	/
            dt = KKK(i).Split(",")           'SJYUGYO: ,numMAX
            gintSJyugyo = CInt(dt(1))
            If dt(0) <> "SJYUGYO:" Then
                Err.Raise(1099) '入力ファイルは、IDEAのデータファイルには心もとない。
            End If
            ' Each selection record is laid out as names, lock and options, an entry count, three
            ' lines per entry, a START line, a FileState line, one passed-over line, and then
            ' numMAX placement lines.
            ReDim Preserve Sentaku(gintSJyugyo + 1)
            Call Define2.InitTbGOUDO(Sentaku)
            For j = 0 To gintSJyugyo

                o = 0
                i = i + 1   'SUZUKI	科目	A	A
                dt = KKK(i).Split(",")           'strName, strName1, strName2
                Sentaku(j).intNum = CInt(dt(0))
                Sentaku(j).strName = dt(1)
                Sentaku(j).strName1 = dt(2)
                Sentaku(j).strName2 = dt(3)
                ' An empty short name or second name falls back to the full name.
                If Trim(Sentaku(j).strName1) = "" Then Sentaku(j).strName1 = Sentaku(j).strName
                If Trim(Sentaku(j).strName2) = "" Then Sentaku(j).strName2 = Sentaku(j).strName

                i = i + 1   '	0	0	-1	/     'iLOCK, iOPT()
                dt = KKK(i).Split(",")
                Sentaku(j).iLock = CInt(dt(0))
                Sentaku(j).iOPT = MainAndSub.fstriNMExpand(CStr(dt(1))).iNM.Clone
                i = i + 1   'EEEE
                ' The count line is converted whole, so it must hold a single number. Entries 0
                ' through the count are read, so the file holds one more entry than the count.
                Sentaku(j).intCRLTMAX = CInt(KKK(i))
                For x = 0 To Sentaku(j).intCRLTMAX
                    ' Entries beyond 50 use up their three lines without being stored. For a count
                    ' of 52, entries 51 and 52 skip six lines, and the count is then cut to 50.
                    If x > 50 Then 'V600，V700整合のため
                        i = i + 3   'EEEE 7行目、8行目、9行目
                    Else
                        kk = "                 "
                        i = i + 1   'EEEE
                        dt = KKK(i).Split(",")
                        Sentaku(j).CRLT(x).intC = CInt(dt(0))
                        Sentaku(j).CRLT(x).intL = CInt(dt(1))
                        Sentaku(j).CRLT(x).intR = CInt(dt(2))
                        Sentaku(j).CRLT(x).intT = CInt(dt(3))
                        Sentaku(j).CRLT(x).intG = CInt(dt(4))
                        i = i + 1   'EEEE
                        dt = KKK(i).Split(",")
                        ' The flag field is padded to 33 characters and null characters become
                        ' spaces. A longer field is cut to 33 characters by the ReDim Preserve,
                        ' and "AB" becomes 'A', 'B' followed by 31 spaces.
                        Sentaku(j).CRLT(x).jFlg = CStr(dt(0)).PadRight(33).Replace(vbNullChar, Chr(32)).ToCharArray
                        If Sentaku(j).CRLT(x).jFlg Is Nothing Then
                            ReDim Sentaku(j).CRLT(x).jFlg(32)
                        ElseIf Sentaku(j).CRLT(x).jFlg.Length <> 33 Then
                            ReDim Preserve Sentaku(j).CRLT(x).jFlg(32)
                        End If
                        i = i + 1   'ABC	ABC	
                        dt = KKK(i).Split(",")
                        ' Only entries after 0 have their references checked against the loaded
                        ' counts. A class, lesson, room or teacher outside 1..count is reset to 0
                        ' and sets o. The room and teacher resets do not set o when gSPFlg2 or
                        ' gSPFlg is positive.
                        If x > 0 Then
                            If Sentaku(j).CRLT(x).intC > gintClass Or Sentaku(j).CRLT(x).intC <= 0 Then
                                Sentaku(j).CRLT(x).intC = 0
                                o = 1
                            End If
                            If Sentaku(j).CRLT(x).intR > gintRoom Or Sentaku(j).CRLT(x).intR <= 0 Then
                                Sentaku(j).CRLT(x).intR = 0
                                If gSPFlg2 <= 0 Then
                                    o = 1
                                End If
                            End If
                            If Sentaku(j).CRLT(x).intL > gintLesson Or Sentaku(j).CRLT(x).intL <= 0 Then
                                Sentaku(j).CRLT(x).intL = 0
                                o = 1
                            End If
                            If Sentaku(j).CRLT(x).intT > gintTeach Or Sentaku(j).CRLT(x).intT <= 0 Then
                                Sentaku(j).CRLT(x).intT = 0
                                If gSPFlg <= 0 Then o = 1
                            End If
                            ' A three-field line gives the three names, with empty second and
                            ' third names falling back to the first. Any other field count uses
                            ' the whole raw line, trimmed and passed through fstrCRcut, for all
                            ' three names.
                            If dt IsNot Nothing AndAlso dt.Length = 3 Then
                                Sentaku(j).JName(x) = CStr(dt(0))
                                Sentaku(j).JName1(x) = CStr(dt(1))
                                If Trim(Sentaku(j).JName1(x)) = "" Then Sentaku(j).JName1(x) = Sentaku(j).JName(x)
                                Sentaku(j).JName2(x) = CStr(dt(2))
                                If Trim(Sentaku(j).JName2(x)) = "" Then Sentaku(j).JName2(x) = Sentaku(j).JName(x)
                            Else
                                kk = KKK(i)
                                Sentaku(j).JName(x) = fstrCRcut(Trim(New String(kk)), 0)
                                Sentaku(j).JName1(x) = fstrCRcut(Trim(New String(kk)), 0)
                                Sentaku(j).JName2(x) = fstrCRcut(Trim(New String(kk)), 0)
                            End If
                        ElseIf x = 0 Then
                            If dt IsNot Nothing AndAlso dt.Length = 3 Then
                                kk = dt(0)
                                Sentaku(j).JName(x) = fstrCRcut(Trim(New String(kk)), 0)
                                kk = dt(1)
                                Sentaku(j).JName1(x) = fstrCRcut(Trim(New String(kk)), 0)
                                kk = dt(2)
                                Sentaku(j).JName2(x) = fstrCRcut(Trim(New String(kk)), 0)
                            End If
                        End If
                    End If
                Next
                If Sentaku(j).intCRLTMAX > 50 Then
                    Sentaku(j).intCRLTMAX = 50
                    bolGoujou = True
                End If
                ' When entry 0 has no name, one is chosen from the record name. The leading spaces
                ' let names shorter than two characters be tested safely. The tests run in order:
                ' meeting-type endings first, then the 実習 ending, then the 総合 prefix, and anything
                ' else gets 同時展開, so a name that starts with 総合 and ends with 実習 gets 実習.
                If Trim(Sentaku(j).JName(0)) = "" Then
                    If Right("  " & Trim(Sentaku(j).strName), 2) = "会議" Or
                           Right("  " & Trim(Sentaku(j).strName), 2) = "科会" Or
                               Right("  " & Trim(Sentaku(j).strName), 2) = "年会" Or
                                Right("  " & Trim(Sentaku(j).strName), 2) = "部会" Or
                            Right("  　" & Trim(Sentaku(j).strName), 3) = "委員会" Then
                        Sentaku(j).JName(0) = "会議"     '以前の展開科目が特殊科目の場合の特殊処理
                        Sentaku(j).JName1(0) = "会議"    '以前の展開科目が特殊科目の場合の特殊処理
                        Sentaku(j).JName2(0) = "会議"    '以前の展開科目が特殊科目の場合の特殊処理
                    ElseIf Right("  " & Trim(Sentaku(j).strName), 2) = "実習" Then
                        Sentaku(j).JName(0) = "実習"     '以前の展開科目が特殊科目の場合の特殊処理
                        Sentaku(j).JName1(0) = "実習"    '以前の展開科目が特殊科目の場合の特殊処理
                        Sentaku(j).JName2(0) = "実習"    '以前の展開科目が特殊科目の場合の特殊処理
                    ElseIf Left(Trim(Sentaku(j).strName) & "  ", 2) = "総合" Then
                        Sentaku(j).JName(0) = "総合"     '以前の展開科目が特殊科目の場合の特殊処理
                        Sentaku(j).JName1(0) = "総合"    '以前の展開科目が特殊科目の場合の特殊処理
                        Sentaku(j).JName2(0) = "総合"    '以前の展開科目が特殊科目の場合の特殊処理
                    Else
                        Sentaku(j).JName(0) = "同時展開"     '以前の展開科目が特殊科目の場合の特殊処理
                        Sentaku(j).JName1(0) = "同時展開"    '以前の展開科目が特殊科目の場合の特殊処理
                        Sentaku(j).JName2(0) = "同時展開"    '以前の展開科目が特殊科目の場合の特殊処理
                    End If
                End If
                i = i + 1   'START:
                ' The START line needs three numeric fields; the group setting is enabled only
                ' when field 2 is greater than 0.
                cb = KKK(i).Split(",")           'numMAX, intGroupMax, bolGroupEnabled
                Sentaku(j).numMAX = CInt(cb(0))
                Sentaku(j).intGroupMax = CInt(cb(1))
                Sentaku(j).bolGroupEnabled = (CInt(cb(2)) > 0)
                i = i + 1   'SIDEN1
                ' An empty FileState line is allowed; a non-numeric field leaves FileState at 0
                ' through TryParse.
                If KKK(i) <> "" Then
                    cb = KKK(i).Split(",")           'FileState 
                    If cb.Length > 0 Then
                        Integer.TryParse(cb(0), Sentaku(j).FileState)
                    End If
                End If
                i = i + 1   'SIDEN332
                ' Placements 1 through numMAX each use one line, but only the first 32 are stored,
                ' and numMAX is then capped at 32.
                For y = 1 To Sentaku(j).numMAX
                    If y > 32 Then 'ソースデータを無視する。
                        i = i + 1   'EEEE
                    Else
                        i = i + 1   'EEEE
                        dt = KKK(i).Split(",")
                        Sentaku(j).intDnum(y) = CShort(dt(0))
                        Sentaku(j).intHnum(y) = CShort(dt(1))
                        Sentaku(j).intHOPT(y) = CShort(dt(2))
                        Sentaku(j).intJnum(y) = CShort(dt(3))
                        Sentaku(j).intKnum(y) = CShort(dt(4))
                        ' A cleared reference, or a negative day or hour, zeroes both day and hour
                        ' for that placement and keeps its other fields.
                        If o > 0 OrElse (Sentaku(j).intDnum(y) < 0 OrElse Sentaku(j).intHnum(y) < 0) Then
                            Sentaku(j).intDnum(y) = 0
                            Sentaku(j).intHnum(y) = 0
                        End If
                        ' A start index larger than the placement number is pulled back to y and
                        ' intJnum is moved by the same amount. For example, y=3, intKnum=5 and
                        ' intJnum=6 give intJnum=4 and intKnum=3. If the shifted value is not
                        ' positive (intJnum=1 gives -1), both become y.
                        If Sentaku(j).intKnum(y) > y Then
                            Sentaku(j).intJnum(y) = CShort(y + Sentaku(j).intJnum(y) - Sentaku(j).intKnum(y))
                            Sentaku(j).intKnum(y) = CShort(y)
                            If Sentaku(j).intJnum(y) <= 0 Or Sentaku(j).intKnum(y) <= 0 Then
                                Sentaku(j).intJnum(y) = CShort(y)
                                Sentaku(j).intKnum(y) = CShort(y)
                            End If
                        End If

                    End If
                Next y
                If Sentaku(j).numMAX > 32 Then Sentaku(j).numMAX = 32
                ' Selection records go through ilColorJunCONV2 instead of ilColorJunCONV.
                Call ilColorJunCONV2(Sentaku(j).iOPT, Sentaku(j).lngColor, Sentaku(j).intPRTJun)
            Next j
            If Sentaku(0).lngColor > 0 Then gintSColorFlg = 1 Else gintSColorFlg = 0
            Sentaku(0).strName = ""
            Sentaku(0).strName1 = ""
            Sentaku(0).strName2 = ""

            i = i + 1   'JUGYO:	0
            dt = KKK(i).Split(",")           'JUGYO: ,gintJyugyo
            gintJyugyo = CInt(dt(1))
            If dt(0) <> "JUGYO:" Then
                Err.Raise(1099) '入力ファイルは、IDEAのデータファイルには心もとない。
            End If
            ReDim Preserve JUGYO(gintJyugyo + 1)
            Call InitTbJYUGYO(JUGYO)
            ' Each lesson-placement record takes six lines plus numMAX placement lines: names,
            ' lock and options, references and flags, a START count, FileState, and one
            ' passed-over line.
            For j = 0 To gintJyugyo
                o = 0
                i = i + 1   'SUZUKI	科目	A	A
                dt = KKK(i).Split(",")           'strName, strName1, strName2
                JUGYO(j).intNum = CInt(dt(0))
                JUGYO(j).strName = dt(1)
                JUGYO(j).strName1 = dt(2)
                JUGYO(j).strName2 = dt(3)
                i = i + 1   '	0	0	-1	/     'iLOCK
                dt = KKK(i).Split(",")           'iLOCK, iOPT()
                JUGYO(j).iLock = CInt(dt(0))
                JUGYO(j).iOPT = MainAndSub.fstriNMExpand(CStr(dt(1))).iNM.Clone
                i = i + 1   'EEEE
                dt = KKK(i).Split(",")
                JUGYO(j).CRLT(0).intC = CInt(dt(0))
                JUGYO(j).CRLT(0).intL = CInt(dt(1))
                JUGYO(j).CRLT(0).intR = CInt(dt(2))
                JUGYO(j).CRLT(0).intT = CInt(dt(3))
                ' The flag string is field 4 of the reference line and gets the same 33-character
                ' padding as selection entries.
                JUGYO(j).CRLT(0).jFlg = CStr(dt(4)).PadRight(33).Replace(vbNullChar, Chr(32)).ToCharArray
                If JUGYO(j).CRLT(0).jFlg.Length <> 33 Then
                    ReDim Preserve JUGYO(j).CRLT(0).jFlg(32)  '対応して補う必要があり
                End If

                JUGYO(j).strName = fstrCRcut(JUGYO(j).strName, 0)
                JUGYO(j).strName1 = fstrCRcut(JUGYO(j).strName1, 0)
                JUGYO(j).strName2 = fstrCRcut(JUGYO(j).strName2, 0)

                ' The same reference checks as for selection entries are applied to the single
                ' CRLT(0) entry, with the same exceptions for gSPFlg2 and gSPFlg.
                If JUGYO(j).CRLT(0).intC > gintClass Or JUGYO(j).CRLT(0).intC <= 0 Then
                    JUGYO(j).CRLT(0).intC = 0
                    o = 1
                End If
                If JUGYO(j).CRLT(0).intR > gintRoom Or JUGYO(j).CRLT(0).intR <= 0 Then
                    JUGYO(j).CRLT(0).intR = 0
                    If gSPFlg2 <= 0 Then
                        o = 1
                    End If
                End If
                If JUGYO(j).CRLT(0).intL > gintLesson Or JUGYO(j).CRLT(0).intL <= 0 Then
                    JUGYO(j).CRLT(0).intL = 0
                    o = 1
                End If
                If JUGYO(j).CRLT(0).intT > gintTeach Or JUGYO(j).CRLT(0).intT <= 0 Then
                    JUGYO(j).CRLT(0).intT = 0
                    If gSPFlg <= 0 Then o = 1
                End If
                i = i + 1   'START:	1
                JUGYO(j).numMAX = CInt(KKK(i))
                i = i + 1   'SIDEN1
                If KKK(i) <> "" Then
                    cb = KKK(i).Split(",")           'FileState 
                    If cb.Length > 0 Then
                        Integer.TryParse(cb(0), JUGYO(j).FileState)
                    End If
                End If
                i = i + 1   'SIDEN332
                For y = 1 To JUGYO(j).numMAX
                    If y > 32 Then
                        i = i + 1   'EEEE
                    Else
                        i = i + 1   'EEEE
                        dt = KKK(i).Split(",")
                        JUGYO(j).intDnum(y) = CShort(dt(0))
                        JUGYO(j).intHnum(y) = CShort(dt(1))
                        JUGYO(j).intHOPT(y) = CShort(dt(2))
                        JUGYO(j).intJnum(y) = CShort(dt(3))
                        JUGYO(j).intKnum(y) = CShort(dt(4))
                        ' Here a negative day or hour is zeroed on its own, so day -1 with hour 4
                        ' keeps hour 4, whereas a selection entry would lose both. Only o clears
                        ' both together.
                        If JUGYO(j).intDnum(y) < 0 Then JUGYO(j).intDnum(y) = 0
                        If JUGYO(j).intHnum(y) < 0 Then JUGYO(j).intHnum(y) = 0
                        If o > 0 Then
                            JUGYO(j).intDnum(y) = 0  '有り得ない授業（教科 ｏｒ　先生の設定なし）はキャンセル
                            JUGYO(j).intHnum(y) = 0  '有り得ない授業（教科 ｏｒ　先生の設定なし）はキャンセル
                        End If
                        If JUGYO(j).intKnum(y) > y Then
                            JUGYO(j).intJnum(y) = CShort(y + JUGYO(j).intJnum(y) - JUGYO(j).intKnum(y))
                            JUGYO(j).intKnum(y) = CShort(y)
                            If JUGYO(j).intJnum(y) <= 0 Or JUGYO(j).intKnum(y) <= 0 Then
                                JUGYO(j).intJnum(y) = CShort(y)
                                JUGYO(j).intKnum(y) = CShort(y)
                            End If
                        End If
                    End If
                Next y
            Next j
            ' Entry 0's names and references are blanked after loading, whatever the file held.
            JUGYO(0).strName = ""
            JUGYO(0).strName1 = ""
            JUGYO(0).strName2 = ""
            JUGYO(0).CRLT(0).intC = 0
            JUGYO(0).CRLT(0).intR = 0
            JUGYO(0).CRLT(0).intL = 0
            JUGYO(0).CRLT(0).intT = 0
            '最後のメインのデータの読み込み終了

            i = i + 1   '続きのメインのデータの読み込み
            dt = KKK(i).Split(",")           'J-CLASS:
            ' Grid sections follow. For every class, day 0..gintDay and hour 0..gintHour there is
            ' a count line n, then n+1 four-field entry lines, then one six-field line. Each cell
            ' therefore takes n+3 lines, and with 5 days and 6 hours each class has 42 cells.
            If dt(0) <> "J-CLASS:" Then     '入力ファイルは、IDEAのデータファイルには無い。
                Err.Raise(1099) '入力ファイルは、IDEAのデータファイルには心もとない。
            End If
            ReDim Preserve InClass2020(gintClass + 1)
            Call Define2.InitTbINand2(InClass2020)
            ReDim Preserve HnClass2020(gintClass + 1)
            Call Define2.InitTbINand2(HnClass2020)

            intHnClass = gintClass
            For j = 0 To gintClass   'for j と for i を逆にして表示
                For s = 0 To gintDay
                    For x = 0 To gintHour
                        i = i + 1
                        InClass2020(j).DDHH(s)(x).intNum(0) = CShort(KKK(i))
                        ' The loop bound is fixed when the For starts, so the y=0 line that
                        ' overwrites intNum(0) does not change how many lines are read.
                        For y = 0 To InClass2020(j).DDHH(s)(x).intNum(0)
                            i = i + 1   'EEE
                            dt = KKK(i).Split(",")
                            InClass2020(j).DDHH(s)(x).intNum(y) = CShort(dt(0))
                            InClass2020(j).DDHH(s)(x).intKnum(y) = CShort(dt(1))
                            InClass2020(j).DDHH(s)(x).intJnum(y) = CShort(dt(2))
                            InClass2020(j).DDHH(s)(x).intHOPT(y) = CShort(dt(3))
                        Next
                        i = i + 1   'KKKKEBADCn,m,b,Per,Next
                        dt = KKK(i).Split(",")           'DayHourにおけるBadCount, FLG1, FLG2, FLG3, FLG4
                        ' CByte throws for values outside 0..255, which ends the load in the error
                        ' handler.
                        InClass2020(j).DDHH(s)(x).iBADCount = CByte(dt(0))
                        InClass2020(j).DDHH(s)(x).iBadFLG1 = CByte(dt(1))
                        InClass2020(j).DDHH(s)(x).iBadFLG2 = CByte(dt(2))
                        InClass2020(j).DDHH(s)(x).iBadFLG3 = CByte(dt(3))
                        InClass2020(j).DDHH(s)(x).iBadFLG4 = CByte(dt(4))
                        InClass2020(j).DDHH(s)(x).iBadFLG5 = CByte(dt(5))
                    Next
                Next
                ' After each class's grid is complete, a copy is placed in HnClass2020, and
                ' intHnClass records how many classes the copies cover.
                HnClass2020(j) = tINClones(InClass2020(j)) 'InClass2020(j) からHnClass2020()にコピー
            Next
            i = i + 1   'メインのデータの読み込み続き
            dt = KKK(i).Split(",")           'J-Room:
            ' The room grid has the same cell layout and is also copied into HnRoom2020 after each
            ' room.
            If dt(0) <> "J-Room:" Then     '入力ファイルは、IDEAのデータ
                Err.Raise(1099) '入力ファイルは、IDEAのデータを含んでいない。
            End If
            ReDim Preserve InRoom2020(gintRoom + 1)
            ReDim Preserve HnRoom2020(gintRoom + 1)
            Call InitTbINand2(InRoom2020)
            Call InitTbINand2(HnRoom2020)
            intHnRoom = gintRoom
            For j = 0 To gintRoom
                For s = 0 To gintDay
                    For x = 0 To gintHour
                        i = i + 1
                        InRoom2020(j).DDHH(s)(x).intNum(0) = CInt(KKK(i))
                        For y = 0 To InRoom2020(j).DDHH(s)(x).intNum(0)
                            i = i + 1   'EEE
                            dt = KKK(i).Split(",")
                            InRoom2020(j).DDHH(s)(x).intNum(y) = CShort(dt(0))
                            InRoom2020(j).DDHH(s)(x).intKnum(y) = CShort(dt(1))
                            InRoom2020(j).DDHH(s)(x).intJnum(y) = CShort(dt(2))
                            InRoom2020(j).DDHH(s)(x).intHOPT(y) = CShort(dt(3))
                        Next
                        i = i + 1   'KKKKEBADCn,m,b,Per,Next
                        dt = KKK(i).Split(",")           'DayHourにおけるBadCount, FLG1, FLG2, FLG3, FLG4
                        InRoom2020(j).DDHH(s)(x).iBADCount = CByte(dt(0))
                        InRoom2020(j).DDHH(s)(x).iBadFLG1 = CByte(dt(1))
                        InRoom2020(j).DDHH(s)(x).iBadFLG2 = CByte(dt(2))
                        InRoom2020(j).DDHH(s)(x).iBadFLG3 = CByte(dt(3))
                        InRoom2020(j).DDHH(s)(x).iBadFLG4 = CByte(dt(4))
                        InRoom2020(j).DDHH(s)(x).iBadFLG5 = CByte(dt(5))
                    Next
                Next
                HnRoom2020(j) = tINClones(InRoom2020(j)) 'InRoom2020(j) からHnRoom2020()にコピー
            Next

            i = i + 1   'メインのデータの読み込み続き
            dt = KKK(i).Split(",")           'J-Lesson:
            ' The lesson grid has the same cell layout but gets no copy table.
            If dt(0) <> "J-Lesson:" Then     '入力ファイルは、IDEAのデータファイルには心もとない。
                Err.Raise(1099) '入力ファイルは、IDEAのデータを含んでいない。
            End If
            ReDim Preserve InLesson2020(gintLesson + 1)
            Call InitTbINand2(InLesson2020)
            For j = 0 To gintLesson   'for j と for i を逆にして表示
                For s = 0 To gintDay
                    For x = 0 To gintHour
                        i = i + 1
                        InLesson2020(j).DDHH(s)(x).intNum(0) = CInt(KKK(i))
                        For y = 0 To InLesson2020(j).DDHH(s)(x).intNum(0)
                            i = i + 1
                            dt = KKK(i).Split(",")
                            InLesson2020(j).DDHH(s)(x).intNum(y) = CShort(dt(0))
                            InLesson2020(j).DDHH(s)(x).intKnum(y) = CShort(dt(1))
                            InLesson2020(j).DDHH(s)(x).intJnum(y) = CShort(dt(2))
                            InLesson2020(j).DDHH(s)(x).intHOPT(y) = CShort(dt(3))
                        Next
                        i = i + 1   'KKKKEBADCn,m,b,Per,Next
                        dt = KKK(i).Split(",")           'DayHourにおけるBadCount, FLG1, FLG2, FLG3, FLG4
                        InLesson2020(j).DDHH(s)(x).iBADCount = CByte(dt(0))
                        InLesson2020(j).DDHH(s)(x).iBadFLG1 = CByte(dt(1))
                        InLesson2020(j).DDHH(s)(x).iBadFLG2 = CByte(dt(2))
                        InLesson2020(j).DDHH(s)(x).iBadFLG3 = CByte(dt(3))
                        InLesson2020(j).DDHH(s)(x).iBadFLG4 = CByte(dt(4))
                        InLesson2020(j).DDHH(s)(x).iBadFLG5 = CByte(dt(5))
                    Next
                Next
            Next

            i = i + 1   'メインのデータの読み込み続き
            dt = KKK(i).Split(",")           'J-Teach:
            ' The teacher grid has the same cell layout and is copied into HnTeach2020 after each
            ' teacher.
            If dt(0) <> "J-Teach:" Then     '入力ファイルは、IDEAのデータファイルには心もとない。
                Err.Raise(1099) '入力ファイルは、IDEAのデータを含んでいない。
            End If
            ReDim Preserve InTeach2020(gintTeach + 1)
            ReDim Preserve HnTeach2020(gintTeach + 1)
            Call InitTbINand2(InTeach2020)
            Call InitTbINand2(HnTeach2020)
            intHnTeach = gintTeach
            For j = 0 To gintTeach   'for j と for i を逆にして表示
                For s = 0 To gintDay
                    For x = 0 To gintHour
                        i = i + 1
                        InTeach2020(j).DDHH(s)(x).intNum(0) = CInt(KKK(i))
                        For y = 0 To InTeach2020(j).DDHH(s)(x).intNum(0)
                            i = i + 1
                            dt = KKK(i).Split(",")
                            InTeach2020(j).DDHH(s)(x).intNum(y) = CShort(dt(0))
                            InTeach2020(j).DDHH(s)(x).intKnum(y) = CShort(dt(1))
                            InTeach2020(j).DDHH(s)(x).intJnum(y) = CShort(dt(2))
                            InTeach2020(j).DDHH(s)(x).intHOPT(y) = CShort(dt(3))
                        Next
                        i = i + 1   'KKKKEBADCn,m,b,Per,Next
                        dt = KKK(i).Split(",")           'DayHourにおけるBadCount, FLG1, FLG2, FLG3, FLG4
                        InTeach2020(j).DDHH(s)(x).iBADCount = CByte(dt(0))
                        InTeach2020(j).DDHH(s)(x).iBadFLG1 = CByte(dt(1))
                        InTeach2020(j).DDHH(s)(x).iBadFLG2 = CByte(dt(2))
                        InTeach2020(j).DDHH(s)(x).iBadFLG3 = CByte(dt(3))
                        InTeach2020(j).DDHH(s)(x).iBadFLG4 = CByte(dt(4))
                        InTeach2020(j).DDHH(s)(x).iBadFLG5 = CByte(dt(5))
                    Next
                Next

                HnTeach2020(j) = tINClones(InTeach2020(j)) 'InTeach2020(j) からHnTeach2020()にコピー
            Next
            ' SentakuPrepareAI runs only after all four grids are loaded.
            Call SentakuPrepareAI()

            ' The selection arrays are resized to the new counts plus one, keeping their existing
            ' values.
            ReDim Preserve prin.gintSELClass(gintClass + 1)
            ReDim Preserve prin.gintSELRoom(gintRoom + 1)
            ReDim Preserve prin.gintSELLesson(gintLesson + 1)
            ReDim Preserve prin.gintSELTeach(gintTeach + 1)

            If GintFileState = 2 Then
                sJSswappFileOnly(True)
            End If
            Call InitDayAndHour()
            ' sTanninSet runs for classes 1 through gintClass, and only when at least one class
            ' and one teacher exist; InitDayAndHour always runs first.
            If gintClass > 0 And gintTeach > 0 Then
                For y = 1 To gintClass
                    Call sTanninSet(y)
                Next y
            End If

            ' The file name is compared as text with the backup path stored in the registry. When
            ' that setting is missing, the default is the application path (or ".\") followed by
            ' the fixed backup file name, and a match only adds a warning.
            If FileName = GetSetting("belneDexT", "OPTION", "SAVEPATH", GetSetting("belneDexT", "USER", "AplPath", ".\") & "自動バックアップ.ide") Then
                MsgBox("バックアップファイルからデータを読み込みました。この後、すぐに「名前を変えて保存」を行って下さい。", vbExclamation, "注意")
            End If
            ' GetIdexFileBusy is cleared before sJSSETALL, and its errors are swallowed, so the load still
            ' returns 0.
            GetIdexFileBusy = False
            Try
                Call sJSSETALL(True)
            Catch ex As Exception
            End Try
            System.GC.Collect()
        Catch ex As System.Exception
            GetIdexFileBusy = False
            e = Err.Number
            Select Case Err.Number
                Case 9 '入力ファイルは、V700ファイルには心もとない。
                    MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                Case 1098 '入力ファイルは、V700ファイルには心もとない。　
                    MsgBox("指定されたファイルは、データが壊れているか、文字コードが異なるため、読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                Case 1099 '入力ファイルは、V700ファイルには心もとない。
                    MsgBox("指定されたファイルは、データが壊れているか、イデアのＡＩ時間割 のファイルではありません。読み込むことができません。", MsgBoxStyle.Exclamation, "エラー")
                Case Else       '予期しないエラー
                    MsgBox("読み込み中にエラーが起きました。データを正しく読み込めませんでした。", MsgBoxStyle.Exclamation, "エラー")
                    gstrDESTPATH = gstrDataFileName
            End Select
            GetIdexFileBusy = False        'システムagendaを解除
        End Try
        ' e is 0 after a full parse, because the errors of the final sJSSETALL call are swallowed.
        Return e
    End Function
End Module

' Fills the module's shared global tables when the program starts. These include lookup tables for
' weekday names, grade labels, colours and numeral strings, and the working arrays for
' Class_Renamed, Lesson, Room, Teach, JUGYO, Sentaku and the Itte buffers. It also loads user
' preferences stored with GetSetting under the application name belneDexT. The procedure takes no
' inputs and writes only to module-level variables, so other code sees its results only after it
' has run. Missing settings fall back to the defaults passed to GetSetting, and a few settings
' stored as zero are replaced by a related value and written back. Option Strict Off lets the
' string results of GetSetting be compared with, and assigned to, numeric variables through
' implicit conversion.
Option Strict Off
Option Explicit On

Partial Module MainAndSub

    ''' <summary>
    ''' Resets every table in a fixed order. The day-by-hour numbering near the end reads gintKihon,
    ''' gintDay and gintHour, so it depends on what those hold when this runs.
    ''' </summary>
    Sub subInitTBL()

        ' If any statement raises a runtime error, only that statement is skipped and its target
        ' keeps its old value. For example, a stored setting that cannot convert to its numeric
        ' variable is dropped, and the procedure carries on without reporting the error.
        On Error Resume Next

        Dim I As Integer
        Dim IX As Integer
        Dim IX2 As Integer

        '初期化
        gintKihon.Initialize()
        gintMASK.Initialize()
        TenaWK1.Initialize()
        Tenawk2.Initialize()
        TenaARI.Initialize()

        ' The pen is built from the shared black brush, so it draws black at the Pen constructor's
        ' default width of 1.
        PBrush = Brushes.Black
        PPen = New Pen(PBrush)

        ' The week is stored twice plus one more Sunday, so index i and index i+7 give the same
        ' name for i from 0 to 7. A weekday index plus an offset of up to 7 can then be looked up
        ' without wrapping.
        gstrYOUBI(0) = "日曜日"
        gstrYOUBI(1) = "月曜日"
        gstrYOUBI(2) = "火曜日"
        gstrYOUBI(3) = "水曜日"
        gstrYOUBI(4) = "木曜日"
        gstrYOUBI(5) = "金曜日"
        gstrYOUBI(6) = "土曜日"
        gstrYOUBI(7) = "日曜日"
        gstrYOUBI(8) = "月曜日"
        gstrYOUBI(9) = "火曜日"
        gstrYOUBI(10) = "水曜日"
        gstrYOUBI(11) = "木曜日"
        gstrYOUBI(12) = "金曜日"
        gstrYOUBI(13) = "土曜日"
        gstrYOUBI(14) = "日曜日"

        ' Index 0 is empty for no grade. Indices 1–6 are year labels, 7–15 are the 中, 高 and 短
        ' years, 16 is ほか, and 17–19 continue the plain years 7 to 9.
        gstrNEN(0) = ""
        gstrNEN(1) = "１年"
        gstrNEN(2) = "２年"
        gstrNEN(3) = "３年"
        gstrNEN(4) = "４年"
        gstrNEN(5) = "５年"
        gstrNEN(6) = "６年"
        gstrNEN(7) = "中１年"
        gstrNEN(8) = "中２年"
        gstrNEN(9) = "中３年"
        gstrNEN(10) = "高１年"
        gstrNEN(11) = "高２年"
        gstrNEN(12) = "高３年"
        gstrNEN(13) = "高４年"
        gstrNEN(14) = "短１年"
        gstrNEN(15) = "短２年"
        gstrNEN(16) = "ほか"
        gstrNEN(17) = "７年"
        gstrNEN(18) = "８年"
        gstrNEN(19) = "９年"

        ' Each entry uses the same index as gstrNEN. RGB packs the value as red + green×256 +
        ' blue×65536, so RGB(0,128,255) gives 128×256 + 255×65536 = 16744448. Index 0 is 0, which
        ' is black.
        glngNENColor(0) = 0
        glngNENColor(1) = RGB(0, 128, 255)
        glngNENColor(2) = RGB(255, 0, 128)
        glngNENColor(3) = RGB(0, 128, 0)
        glngNENColor(4) = RGB(128, 0, 255)
        glngNENColor(5) = RGB(255, 0, 0)
        glngNENColor(6) = RGB(0, 144, 16)

        glngNENColor(7) = RGB(0, 0, 255)
        glngNENColor(8) = RGB(192, 0, 192)
        glngNENColor(9) = RGB(0, 192, 192)
        glngNENColor(10) = RGB(128, 128, 0)
        glngNENColor(11) = RGB(0, 64, 0)
        glngNENColor(12) = RGB(192, 0, 64)
        glngNENColor(13) = RGB(0, 96, 16)
        glngNENColor(14) = RGB(255, 128, 0)
        glngNENColor(15) = RGB(0, 128, 0)
        glngNENColor(16) = RGB(128, 0, 0)

        glngNENColor(17) = RGB(0, 0, 255)
        glngNENColor(18) = RGB(192, 0, 192)
        glngNENColor(19) = RGB(0, 192, 192)

        ' This is a 33-entry palette. Entries 0–16 match glngNENColor except entries 6 and 12,
        ' which use different green or blue values. Entries 17–32 extend the palette.
        glngColorTBL(0) = 0
        glngColorTBL(1) = RGB(0, 128, 255)
        glngColorTBL(2) = RGB(255, 0, 128)
        glngColorTBL(3) = RGB(0, 128, 0)
        glngColorTBL(4) = RGB(128, 0, 255)
        glngColorTBL(5) = RGB(255, 0, 0)
        glngColorTBL(6) = RGB(0, 64, 16)
        glngColorTBL(7) = RGB(0, 0, 255)
        glngColorTBL(8) = RGB(192, 0, 192)
        glngColorTBL(9) = RGB(0, 192, 192)
        glngColorTBL(10) = RGB(128, 128, 0)
        glngColorTBL(11) = RGB(0, 64, 0)
        glngColorTBL(12) = RGB(192, 0, 48)
        glngColorTBL(13) = RGB(0, 96, 16)
        glngColorTBL(14) = RGB(255, 128, 0)
        glngColorTBL(15) = RGB(0, 128, 0)
        glngColorTBL(16) = RGB(128, 0, 0)

        glngColorTBL(17) = RGB(0, 64, 255)
        glngColorTBL(18) = RGB(255, 0, 64)
        glngColorTBL(19) = RGB(32, 64, 0)
        glngColorTBL(20) = RGB(64, 0, 255)
        glngColorTBL(21) = RGB(64, 0, 0)
        glngColorTBL(22) = RGB(0, 128, 32)
        glngColorTBL(23) = RGB(0, 0, 64)
        glngColorTBL(24) = RGB(64, 0, 64)
        glngColorTBL(25) = RGB(0, 64, 64)
        glngColorTBL(26) = RGB(64, 64, 0)
        glngColorTBL(27) = RGB(0, 32, 0)
        glngColorTBL(28) = RGB(192, 0, 32)
        glngColorTBL(29) = RGB(0, 16, 32)
        glngColorTBL(30) = RGB(255, 64, 0)
        glngColorTBL(31) = RGB(0, 32, 0)
        glngColorTBL(32) = RGB(32, 0, 0)


        gstrGakkoFLG = "　　　　　　"
        ' Each school-type flag of 1 writes its mark into its own position of a six-wide
        ' full-width-space string. Other positions stay blank. 高専 takes positions 4 and 5, where
        ' frmLessonS reads it. The Mid$ statement never changes the length, so the string stays
        ' six long.
        If GetSetting("belneDexT", "USER", "SYOU", CStr(0)) = 1 Then
            Mid$(gstrGakkoFLG, 1, 1) = "小"
        End If
        ' GetSetting returns a string, and under Option Strict Off the comparison with 1 is
        ' numeric. A stored "1" therefore sets the mark, while a missing key returns the default
        ' "0" and leaves the position blank.
        If GetSetting("belneDexT", "USER", "TYUU", CStr(0)) = 1 Then
            Mid$(gstrGakkoFLG, 2, 1) = "中"
        End If
        If GetSetting("belneDexT", "USER", "KOUK", CStr(0)) = 1 Then
            Mid$(gstrGakkoFLG, 3, 1) = "高"
        End If
        If GetSetting("belneDexT", "USER", "TANK", CStr(0)) = 1 Then
            Mid$(gstrGakkoFLG, 4, 2) = "高専"
        End If
        If GetSetting("belneDexT", "USER", "DAIG", CStr(0)) = 1 Then
            Mid$(gstrGakkoFLG, 5, 1) = "大"
        End If


        'ツール

        gintClass = 0   '開始位置初期化
        ' Each table block follows the same pattern: reset the start index and the flag,
        ' redimension to two elements (0 and 1), fill with the type's InitTb routine, then clear
        ' the three names of element 0.
        pC1416FLG = 0   '前画面参照済フラグ
        ' ReDim without Preserve discards whatever the array held before, so each call rebuilds
        ' the table from scratch.
        ReDim Class_Renamed(1)
        Call InitTbClass(Class_Renamed)
        Class_Renamed(0).strName = ""
        Class_Renamed(0).strName1 = ""
        Class_Renamed(0).strName2 = ""

        gintLesson = 0   '開始位置初期化
        pL1416FLG = 0   'lesson前画面参照済フラグ
        ReDim Lesson(1)
        Call InitTbLesson(Lesson)       '講座初期化
        Lesson(0).strName = ""
        Lesson(0).strName1 = ""
        Lesson(0).strName2 = ""

        gintRoom = 0    '開始位置初期化
        pR1416FLG = 0   'Room前画面参照済フラグ
        ReDim Room(1)
        ' Room uses InitTbClass, the same routine as Class_Renamed, so the two arrays are filled
        ' the same way.
        Call InitTbClass(Room)
        Room(0).strName = ""
        Room(0).strName1 = ""
        Room(0).strName2 = ""
        ' Element 0's intLEN depends on gSPFlg2: 20 when the flag is positive, otherwise 1. Teach
        ' below uses gSPFlg with 10 and 1.
        If gSPFlg2 > 0 Then
            Room(0).intLEN = 20
        Else
            Room(0).intLEN = 1
        End If

        gintTeach = 0   '開始位置初期化
        pT1416FLG = 0   'Teach前画面参照済フラグ
        ReDim Teach(1)
        Call InitTbTeach(Teach)
        Teach(0).strName = ""
        Teach(0).strName1 = ""
        Teach(0).strName2 = ""
        If gSPFlg > 0 Then
            Teach(0).intLEN = 10
        Else
            Teach(0).intLEN = 1
        End If

        gintJyugyo = 0   '開始位置初期化
        ReDim JUGYO(1)
        Call InitTbJYUGYO(JUGYO)        '授業初期化
        JUGYO(0).strName = ""
        JUGYO(0).strName1 = ""
        JUGYO(0).strName2 = ""

        gintSJyugyo = 0
        ReDim Sentaku(1)
        ' Sentaku is filled by InitTbGOUDO, not by a routine named after Sentaku.
        Call InitTbGOUDO(Sentaku)
        Sentaku(0).strName = ""
        Sentaku(0).strName1 = ""
        Sentaku(0).strName2 = ""

        ' NOKORI is only redimensioned. No Initialize or InitTb call follows, so its two elements
        ' keep the defaults that ReDim gives them.
        ReDim NOKORI(1)     '残り名称初期化


        ' These arrays have upper bound 1, which matches the 0-to-1 loop below that calls
        ' Initialize on each element.
        ReDim InClass2020(1)
        ReDim InRoom2020(1)
        ReDim InLesson2020(1)
        ReDim InTeach2020(1)
        ReDim InClass2020(1)
        ReDim InRoom2020(1)
        ReDim InLesson2020(1)
        ReDim InTeach2020(1)

        '入力情報を初期化する
        For I = 0 To 1
            InClass2020(I).Initialize()
            InRoom2020(I).Initialize()
            InLesson2020(I).Initialize()
            InTeach2020(I).Initialize()
            InClass2020(I).Initialize()
            InRoom2020(I).Initialize()
            InLesson2020(I).Initialize()
            InTeach2020(I).Initialize()
        Next I



        ' Each Itte buffer gets upper bound 10 (11 elements), and the loop that follows
        ' initializes indices 0 to 10 to match.
        ReDim ItteK(10)        '基本Jyugyo初期化
        ReDim ItteO(10)        '同時Jyugyo初期化
        ReDim ItteC(10)        'Class初期化
        ReDim ItteC1(10)       'Class初期化
        ReDim ItteC1(10)       'Class初期化
        ReDim ItteR(10)        'Room初期化
        ReDim ItteR1(10)       'Room初期化
        ReDim ItteR1(10)       'Room初期化

        ReDim ItteL(10)        'Lesson初期化
        ReDim ItteL1(10)       'Lesson初期化
        ReDim ItteL1(10)       'Lesson初期化
        ReDim ItteT(10)        'Teach初期化
        ReDim ItteT1(10)       'Teach初期化
        ReDim ItteT1(10)       'Teach初期化
        ReDim ItteJ(10)        '授業初期化
        ReDim ItteS(10)        'えらび初期化

        For I = 0 To 10
            ItteK(I).Initialize()
            ItteO(I).Initialize()
            ItteC(I).Initialize()
            ItteC1(I).Initialize()
            ItteR(I).Initialize()
            ItteR1(I).Initialize()
            ItteL(I).Initialize()
            ItteL1(I).Initialize()
            ItteT(I).Initialize()
            ItteT1(I).Initialize()
            ItteT1(I).Initialize()
            ItteJ(I).Initialize()
            ItteS(I).Initialize()
        Next

        ' The second ReDim replaces ItteJ's 11 elements with 51. The loop that follows initializes
        ' all of them again, because none of the earlier contents survive.
        ReDim ItteJ(50)        '授業初期化
        For I = 0 To 50
            ItteJ(I).Initialize()
        Next

        ' TenatblV gets three elements (0 to 2) and no per-element Initialize call.
        ReDim TenatblV(2)
        ' These maximum counts are fixed constants set separately from the array bounds above.
        ' Changing one does not resize any array here.
        ItteKMAX = 50       '基本授業設定数
        ItteOMAX = 50       '同時観察教科数
        ItteCMAX = 400      'Class観察クラス数
        ItteRMAX = 400      'Room観察Room数
        ItteLMAX = 400      'Lesson観察Lesson数
        ItteTMAX = 600      'Teach観察Teach数
        ItteSMAX = 500      '授業え程度ラ教
        ItteJMAX = 2500     '授業え程度ラ教

        ' gstrNumNM, gstrNumGN and gstrNumAB share indices 0 to 26, so a single number can be
        ' shown as a full-width digit string, a Roman numeral or a letter.
        gstrNumNM(0) = "０"
        gstrNumNM(1) = "１"
        gstrNumNM(2) = "２"
        gstrNumNM(3) = "３"
        gstrNumNM(4) = "４"
        gstrNumNM(5) = "５"
        gstrNumNM(6) = "６"
        gstrNumNM(7) = "７"
        gstrNumNM(8) = "８"
        gstrNumNM(9) = "９"
        gstrNumNM(10) = "1０"
        gstrNumNM(11) = "1１"
        gstrNumNM(12) = "1２"
        gstrNumNM(13) = "1３"
        gstrNumNM(14) = "1４"
        gstrNumNM(15) = "1５"
        gstrNumNM(16) = "1６"
        gstrNumNM(17) = "1７"
        gstrNumNM(18) = "1８"
        gstrNumNM(19) = "1９"
        gstrNumNM(20) = "２０"
        gstrNumNM(21) = "２１"
        gstrNumNM(22) = "２２"
        gstrNumNM(23) = "２３"
        gstrNumNM(24) = "２４"
        gstrNumNM(25) = "２５"
        gstrNumNM(26) = "２６"

        gstrNumGN(0) = "０"
        gstrNumGN(1) = "Ⅰ"
        gstrNumGN(2) = "Ⅱ"
        gstrNumGN(3) = "Ⅲ"
        gstrNumGN(4) = "Ⅳ"
        gstrNumGN(5) = "Ⅴ"
        gstrNumGN(6) = "Ⅵ"
        gstrNumGN(7) = "Ⅶ"
        gstrNumGN(8) = "Ⅷ"
        gstrNumGN(9) = "Ⅸ"
        gstrNumGN(10) = "Ⅹ"
        gstrNumGN(11) = "ⅩⅠ"
        gstrNumGN(12) = "ⅩⅡ"
        gstrNumGN(13) = "ⅩⅢ"
        gstrNumGN(14) = "ⅩⅣ"
        gstrNumGN(15) = "ⅩⅤ"
        gstrNumGN(16) = "ⅩⅥ"
        gstrNumGN(17) = "ⅩⅦ"
        gstrNumGN(18) = "ⅩⅧ"
        gstrNumGN(19) = "ⅩⅨ"
        gstrNumGN(20) = "ⅩⅩ"
        gstrNumGN(21) = "ⅩⅩⅠ"
        gstrNumGN(22) = "ⅩⅩⅡ"
        gstrNumGN(23) = "ⅩⅩⅢ"
        gstrNumGN(24) = "ⅩⅩⅣ"
        gstrNumGN(25) = "ⅩⅩⅤ"
        gstrNumGN(26) = "ⅩⅩⅥ"

        ' Index 0 is a full-width space, so index n gives the nth letter of the alphabet: 1 gives
        ' Ａ and 26 gives Ｚ.
        gstrNumAB(0) = "　"
        gstrNumAB(1) = "Ａ"
        gstrNumAB(2) = "Ｂ"
        gstrNumAB(3) = "Ｃ"
        gstrNumAB(4) = "Ｄ"
        gstrNumAB(5) = "Ｅ"
        gstrNumAB(6) = "Ｆ"
        gstrNumAB(7) = "Ｇ"
        gstrNumAB(8) = "Ｈ"
        gstrNumAB(9) = "Ｉ"
        gstrNumAB(10) = "Ｊ"
        gstrNumAB(11) = "Ｋ"
        gstrNumAB(12) = "Ｌ"
        gstrNumAB(13) = "Ｍ"
        gstrNumAB(14) = "Ｎ"
        gstrNumAB(15) = "Ｏ"
        gstrNumAB(16) = "Ｐ"
        gstrNumAB(17) = "Ｑ"
        gstrNumAB(18) = "Ｒ"
        gstrNumAB(19) = "Ｓ"
        gstrNumAB(20) = "Ｔ"
        gstrNumAB(21) = "Ｕ"
        gstrNumAB(22) = "Ｖ"
        gstrNumAB(23) = "Ｗ"
        gstrNumAB(24) = "Ｘ"
        gstrNumAB(25) = "Ｙ"
        gstrNumAB(26) = "Ｚ"

        ' These state flags start cleared, except TenaFLG, which starts at 1.
        gflgDO = 0    '状態初期化
        gintCHUDAN = 0
        gintUpdateFlg = 0
        TenaFLG = 1

        ' The view position and size values come from the SIZE section, with "0" as the default.
        ' Each string is converted to the numeric type of its variable on assignment.
        ViewXpC = GetSetting("belneDexT", "SIZE", "ViewXpC", "0")   '表示開始座標
        ViewXFC = GetSetting("belneDexT", "SIZE", "ViewXFC", "0")   '表示相似値幅
        ViewXpC2 = GetSetting("belneDexT", "SIZE", "ViewXpC2", "0") '表示開始座標
        ViewXFC2 = GetSetting("belneDexT", "SIZE", "ViewXFC2", "0") '表示相似値幅
        ViewXpR = GetSetting("belneDexT", "SIZE", "ViewXpR", "0")   '表示開始座標
        ViewXFR = GetSetting("belneDexT", "SIZE", "ViewXFR", "0")   '表示相似値幅
        ViewXpL = GetSetting("belneDexT", "SIZE", "ViewXpL", "0")   '表示開始座標.
        ViewXFL = GetSetting("belneDexT", "SIZE", "ViewXFL", "0")   '表示相似値幅
        ViewXpT = GetSetting("belneDexT", "SIZE", "ViewXpT", "0")   '表示開始座標
        ViewXFT = GetSetting("belneDexT", "SIZE", "ViewXFT", "0")   '表示相似値幅
        ViewXpT2 = GetSetting("belneDexT", "SIZE", "ViewXpT2", "0") '表示開始座標
        ViewXFT2 = GetSetting("belneDexT", "SIZE", "ViewXFT2", "0") '表示相似値幅

        ' The default for ViewXFT3 is ViewXFT, read just above. If ViewXFT3 is missing, it
        ' inherits ViewXFT. If the stored value is 0, it is replaced by ViewXFT and that value is
        ' saved. For example, with ViewXFT = 120 and "0" stored, ViewXFT3 becomes 120 and 120 is
        ' written back.
        ViewXFT3 = GetSetting("belneDexT", "SIZE", "ViewXFT3", ViewXFT)  '表示相似値幅

        If ViewXFT3 = 0 Then
            ViewXFT3 = ViewXFT
            SaveSetting("belneDexT", "SIZE", "ViewXFT3", ViewXFT)   '表示相似値幅
        End If

        ViewXpTK = GetSetting("belneDexT", "SIZE", "ViewXpTK", "0")  'Kihon表示開始座標
        ViewXFTK = GetSetting("belneDexT", "SIZE", "ViewXFTK", "0")  'Kihon表示相似値幅

        ViewXpTV = GetSetting("belneDexT", "SIZE", "ViewXpTV3", ViewXpTV)  '表示開始座標
        ViewXFTV = GetSetting("belneDexT", "SIZE", "ViewXFTV3", ViewXFTV)  '表示相似値幅
        ' ViewXpT3V is read from the key ViewXpTV, with the default gintDay × 200 passed as a
        ' string.
        ViewXpT3V = GetSetting("belneDexT", "SIZE", "ViewXpTV", CStr(gintDay * 200))  '表示開始座標

        If ViewXpTV = 0 Then
            ViewXpTV = ViewXpTV
            SaveSetting("belneDexT", "SIZE", "ViewXpTV3", ViewXpTV)
        End If
        If ViewXFTV = 0 Then
            ViewXFTV = ViewXFTV
            SaveSetting("belneDexT", "SIZE", "ViewXFTV3", ViewXFTV)
        End If
        ' If the stored value is zero, the value is recomputed and persisted. For example, gintDay
        ' = 5 gives 1000, which is written back under ViewXpTV.
        If ViewXpT3V = 0 Then
            ViewXpT3V = gintDay * 200
            SaveSetting("belneDexT", "SIZE", "ViewXpTV", gintDay * 200)
        End If

        ViewXFT3V = GetSetting("belneDexT", "SIZE", "ViewXFTV", "0")
        ViewXpV = GetSetting("belneDexT", "SIZE", "ViewXpV", "0")   's表示開始座標
        ViewXFV = GetSetting("belneDexT", "SIZE", "ViewXFV", "0")   's表示相似値幅
        ViewXpVT = GetSetting("belneDexT", "SIZE", "ViewXpVT", "0") 'vt表示開始座標
        ViewXFVT = GetSetting("belneDexT", "SIZE", "ViewXFVT", "0") 'vt表示相似値幅
        ViewXpS = GetSetting("belneDexT", "SIZE", "ViewXpS", "0")   's表示開始座標
        ViewXFS = GetSetting("belneDexT", "SIZE", "ViewXFS", "0")   's表示相似値幅
        ViewYpC = GetSetting("belneDexT", "SIZE", "ViewYpC", "0")   '表示開始座標
        ViewYFC = GetSetting("belneDexT", "SIZE", "ViewYFC", "0")   '表示相似値幅
        ViewYpC2 = GetSetting("belneDexT", "SIZE", "ViewYpC2", "0") '表示開始座標
        ViewYFC2 = GetSetting("belneDexT", "SIZE", "ViewYFC2", "0") '表示相似値幅
        ViewYpR = GetSetting("belneDexT", "SIZE", "ViewYpR", "0")   '表示開始座標
        ViewYFR = GetSetting("belneDexT", "SIZE", "ViewYFR", "0")   '表示相似値幅
        ViewYpL = GetSetting("belneDexT", "SIZE", "ViewYpL", "0")   'L表示開始座標
        ViewYFL = GetSetting("belneDexT", "SIZE", "ViewYFL", "0")   'L表示相似値幅
        ViewYpT = GetSetting("belneDexT", "SIZE", "ViewYpT", "0")   'T表示開始座標
        ViewYFT = GetSetting("belneDexT", "SIZE", "ViewYFT", "0")   'T表示相似値幅
        ViewYpT2 = GetSetting("belneDexT", "SIZE", "ViewYpT2", "0") '表示開始座標
        ViewYFT2 = GetSetting("belneDexT", "SIZE", "ViewYFT2", "0") '表示相似値幅

        ' The Y values use the same fallback pattern as ViewXFT3: a missing or zero T3 value takes
        ' the matching T value, and a zero is saved back.
        ViewYpT3 = GetSetting("belneDexT", "SIZE", "ViewYpT3", ViewYpT)  '表示開始座標
        ViewYFT3 = GetSetting("belneDexT", "SIZE", "ViewYFT3", ViewYFT)  '表示相似値幅

        If ViewYpT3 = 0 Then
            ViewYpT3 = ViewYpT
            SaveSetting("belneDexT", "SIZE", "ViewYpT3", ViewYpT)
        End If
        If ViewYFT3 = 0 Then
            ViewYFT3 = ViewYFT
            SaveSetting("belneDexT", "SIZE", "ViewYFT3", ViewYFT)
        End If

        ViewYpTK = GetSetting("belneDexT", "SIZE", "ViewYpTK", "0")  '表示開始座標
        ViewYFTK = GetSetting("belneDexT", "SIZE", "ViewYFTK", "0")  '表示相似値幅
        ViewYpTV = GetSetting("belneDexT", "SIZE", "ViewYpTV", "0")  '表示開始座標
        ViewYFTV = GetSetting("belneDexT", "SIZE", "ViewYFTV", "0")  '表示相似値幅

        ' The T3V Y values fall back to ViewYpTV and ViewYFTV, which are read just above, so those
        ' two lines must stay before this one.
        ViewYpT3V = GetSetting("belneDexT", "SIZE", "ViewYpT3V", ViewYpTV)  '表示開始座標
        ViewYFT3V = GetSetting("belneDexT", "SIZE", "ViewYFT3V", ViewYFTV)  '表示相似値幅

        If ViewYpT3V = 0 Then
            ViewYpT3V = ViewYpTV
            SaveSetting("belneDexT", "SIZE", "ViewYpT3V", ViewYpTV)
        End If
        If ViewYFT3V = 0 Then
            ViewYFT3V = ViewYFTV
            SaveSetting("belneDexT", "SIZE", "ViewYFT3V", ViewYFTV)
        End If

        ViewYpV = GetSetting("belneDexT", "SIZE", "ViewYpV", "0")   '表示開始座標
        ViewYFV = GetSetting("belneDexT", "SIZE", "ViewYFV", "0")   '表示相似値幅
        ViewYpVT = GetSetting("belneDexT", "SIZE", "ViewYpVT", "0") '表示開始座標
        ViewYFVT = GetSetting("belneDexT", "SIZE", "ViewYFVT", "0") '表示相似値幅
        ViewYpS = GetSetting("belneDexT", "SIZE", "ViewYpS", "0")   'L表示開始座標
        ViewYFS = GetSetting("belneDexT", "SIZE", "ViewYFS", "0")   'L表示相似値幅

        ' Unlike the other SIZE entries, the print picture size has non-zero defaults.
        ViewSXPic = GetSetting("belneDexT", "SIZE", "ViewSXPic", "3980")   '印刷表示長
        ViewSYPic = GetSetting("belneDexT", "SIZE", "ViewSYPic", "2720")   '印刷表示高さ

        ViewNFont = GetSetting("belneDexT", "SIZE", "ViewNFont", "6")

        ' This flag comes from the OPTION section, not from SIZE.
        SViewFLG = GetSetting("belneDexT", "OPTION", "SVIEWFLG", "0")

        gintFontRatio = GetSetting("belneDexT", "SIZE", "FontRatio", "10")
        gintFontRatiov2 = GetSetting("belneDexT", "SIZE", "FontRatiov2", "10")

        ' The four toolbar text flags are reset to 0 on every start. The Ryak flags below are
        ' restored from the stored settings instead.
        MojFLGC = 0         'ツールバー文字表示フラグ
        MojFLGR = 0         'ツールバー文字表示フラグ
        MojFLGL = 0         'ツールバー文字表示フラグ
        MojFLGT = 0         'ツールバー文字表示フラグ

        RyakFLGC = GetSetting("belneDexT", "SIZE", "RyakFLGC", "0")
        RyakFLGR = GetSetting("belneDexT", "SIZE", "RyakFLGR", "0")
        RyakFLGL = GetSetting("belneDexT", "SIZE", "RyakFLGL", "0")
        RyakFLGT = GetSetting("belneDexT", "SIZE", "RyakFLGT", "0")


        GstrNameOfHelpP = GetSetting("belneDexT", "USER", "NameOfHelp", "")

        ' The popup indexes and the cut flags below are all cleared, so no earlier selection
        ' carries into the new session.
        popCINDEX = 0
        popRINDEX = 0
        popLINDEX = 0
        popTINDEX = 0
        popJINDEX = 0
        popSINDEX = 0
        popSAINDEX = 0
        popSENNO = 0

        cutCFLG = 0
        cutRFLG = 0
        cutLFLG = 0
        cutTFLG = 0
        cutJFLG = 0
        cutSFLG = 0
        cutSAFLG = 0

        ' This starts at -1 rather than 0.
        gintNOKORISJ = -1

        '印刷内容のタイトル
        '0125NEW
        printErr = "印刷の際にプリンタでエラーが発生しました。エラーを解除してから再試行してください"
        printEnd = "ファイルへの出力が終了しました"
        printErr2 = "ファイルの処理でエラーが発生しました。出力を中止します"

        '指定学事
        gintGakujiOpt(0).iNum = 0
        ' Slots 1 to 18 are read from a section whose name ends with gstrCSVReg. A positive stored
        ' value marks the slot as used (FLG = 1) and adds to the count kept in slot 0. A zero,
        ' negative or missing value clears both iJUN and FLG.
        For I = 1 To 18
            gintGakujiOpt(I).iJUN = GetSetting("belneDexT", "GAKUJI" & gstrCSVReg, CStr(I), "0")
            If gintGakujiOpt(I).iJUN > 0 Then
                gintGakujiOpt(I).FLG = 1
                gintGakujiOpt(0).iNum = gintGakujiOpt(0).iNum + 1
            Else
                gintGakujiOpt(I).FLG = 0
                gintGakujiOpt(I).iJUN = 0
            End If
        Next
        ' If no slot was selected, seven defaults are used: slots 1, 3, 4, 5, 6, 7 and 8 get
        ' orders 1 to 7. Slot 2 is left unselected.
        If gintGakujiOpt(0).iNum = 0 Then
            gintGakujiOpt(0).iNum = 7

            gintGakujiOpt(1).iJUN = 1
            gintGakujiOpt(1).FLG = 1
            gintGakujiOpt(3).iJUN = 2
            gintGakujiOpt(3).FLG = 1
            gintGakujiOpt(4).iJUN = 3
            gintGakujiOpt(4).FLG = 1
            gintGakujiOpt(5).iJUN = 4
            gintGakujiOpt(5).FLG = 1
            gintGakujiOpt(6).iJUN = 5
            gintGakujiOpt(6).FLG = 1
            gintGakujiOpt(7).iJUN = 6
            gintGakujiOpt(7).FLG = 1
            gintGakujiOpt(8).iJUN = 7
            gintGakujiOpt(8).FLG = 1

        End If

        ' Slot 0 is a header: iNum holds the selected count, and FLG holds the RENZOKU setting
        ' rather than a selection flag.
        gintGakujiOpt(0).FLG = GetSetting("belneDexT", "GAKUJI" & gstrCSVReg, "RENZOKU", "0")

        '印刷のデフォルト設定
        gintFRAME = GetSetting("belneDexT", "Print" & gstrPrtReg, "FRAME", "0")
        ' The print defaults come from a section whose name ends with gstrPrtReg, so each value of
        ' that suffix keeps its own set.
        gintSenflg = GetSetting("belneDexT", "Print" & gstrPrtReg, "Senflg", "0")
        gintSenClsflg = GetSetting("belneDexT", "Print" & gstrPrtReg, "SenClsflg", "0")

        ' The defaults are a start of 1, 5 days and 6 hours.
        gintObiStart = GetSetting("belneDexT", "OBI", "Start", "1")
        gintObiDay = GetSetting("belneDexT", "OBI", "Day", "5")
        gintObiHour = GetSetting("belneDexT", "OBI", "Hour", "6")

        ' This numbers the day-by-hour cells whose gintKihon.iNM value is positive, going day by
        ' day and then hour by hour. For example, with 2 days and 2 hours and iNM(1,1)=1, (1,2)=0,
        ' (2,1)=3, (2,2)=1, gintobiNum gets (1,1)=1, (2,1)=2 and (2,2)=3, and gintObiMax ends at
        ' 3. Cells with zero are not reset and keep their earlier gintobiNum.
        gintObiMax = 0

        For IX = 1 To gintDay
            For IX2 = 1 To gintHour
                If gintKihon.iNM(IX, IX2) > 0 Then
                    gintObiMax = gintObiMax + 1
                    gintobiNum(IX, IX2) = gintObiMax
                End If
            Next
        Next IX

        '====================================================
        'ver.19.04.02
        '印刷のデフォルト設定
        gintObiFD(1) = GetSetting("belneDexT", "OBI", "FD1", "0")
        ' Six F entries are read, each with a day, an hour and a text value. The text is stored in
        ' gstrObiFL under the key FJn.
        gintObiFH(1) = GetSetting("belneDexT", "OBI", "FH1", "0")
        gstrObiFL(1) = GetSetting("belneDexT", "OBI", "FJ1", "")
        gintObiFD(2) = GetSetting("belneDexT", "OBI", "FD2", "0")
        gintObiFH(2) = GetSetting("belneDexT", "OBI", "FH2", "0")
        gstrObiFL(2) = GetSetting("belneDexT", "OBI", "FJ2", "")
        gintObiFD(3) = GetSetting("belneDexT", "OBI", "FD3", "0")
        gintObiFH(3) = GetSetting("belneDexT", "OBI", "FH3", "0")
        gstrObiFL(3) = GetSetting("belneDexT", "OBI", "FJ3", "")
        gintObiFD(4) = GetSetting("belneDexT", "OBI", "FD4", "0")
        gintObiFH(4) = GetSetting("belneDexT", "OBI", "FH4", "0")
        gstrObiFL(4) = GetSetting("belneDexT", "OBI", "FJ4", "")
        gintObiFD(5) = GetSetting("belneDexT", "OBI", "FD5", "0")
        gintObiFH(5) = GetSetting("belneDexT", "OBI", "FH5", "0")
        gstrObiFL(5) = GetSetting("belneDexT", "OBI", "FJ5", "")
        gintObiFD(6) = GetSetting("belneDexT", "OBI", "FD6", "0")
        gintObiFH(6) = GetSetting("belneDexT", "OBI", "FH6", "0")
        gstrObiFL(6) = GetSetting("belneDexT", "OBI", "FJ6", "")

        ' Six G entries are read, each with a day and a text value. The text is stored in
        ' gstrObiGL under the key GJn.
        gintObiGD(1) = GetSetting("belneDexT", "OBI", "GD1", "0")
        gstrObiGL(1) = GetSetting("belneDexT", "OBI", "GJ1", "")
        gintObiGD(2) = GetSetting("belneDexT", "OBI", "GD2", "0")
        gstrObiGL(2) = GetSetting("belneDexT", "OBI", "GJ2", "")
        gintObiGD(3) = GetSetting("belneDexT", "OBI", "GD3", "0")
        gstrObiGL(3) = GetSetting("belneDexT", "OBI", "GJ3", "")
        gintObiGD(4) = GetSetting("belneDexT", "OBI", "GD4", "0")
        gstrObiGL(4) = GetSetting("belneDexT", "OBI", "GJ4", "")
        gintObiGD(5) = GetSetting("belneDexT", "OBI", "GD5", "0")
        gstrObiGL(5) = GetSetting("belneDexT", "OBI", "GJ5", "")
        gintObiGD(6) = GetSetting("belneDexT", "OBI", "GD6", "0")
        gstrObiGL(6) = GetSetting("belneDexT", "OBI", "GJ6", "")

        'カーソルを定義する
        'マウスカーソル

        Dim bmp As System.Drawing.Bitmap
        ' The embedded icon is scaled onto a bitmap the size of the default cursor, and a Cursor
        ' is created from that bitmap's icon handle.
        CURico = My.Resources._2004point3
        bmp = New Bitmap(Cursors.Default.Size.Width, Cursors.Default.Size.Height)
        Dim gCur As Graphics = Graphics.FromImage(bmp)
        Dim bmpSrc As Bitmap = CURico.ToBitmap
        gCur.DrawImage(bmpSrc, 0, 0, Cursors.Default.Size.Width, Cursors.Default.Size.Height)
        gCur.Dispose()
        bmpSrc.Dispose()
        ' GetHicon creates a separate icon handle, so the bitmap can be disposed after the cursor
        ' is built. The Graphics object and the source bitmap are disposed before this step
        ' because they are no longer needed.
        CurBring = New Cursor(bmp.GetHicon())
        bmp.Dispose()

    End Sub

End Module

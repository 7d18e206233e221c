''' <summary>
''' Holds the state the whole program shares: file-dialog filters, cursors and bitmaps, option and
''' display flags, file paths, the timetable size (gintDay, gintHour) and the master and work tables
''' of classes, rooms, lessons and teachers. The option grids (tbl1416) get their size from gintDay
''' and gintHour. Those globals must therefore be set before grids are built or re-initialized.
''' Grids grow to fit and never shrink below 13 by 17. Many structures pair a Boolean constructor
''' that allocates their arrays, an Initialize that repairs missing arrays after loading, and a
''' Clones that deep-copies arrays so a copy can be edited apart from its source. The InitTb and Fix
''' helpers walk whole tables, and ReDimIN resizes and clears the four timetable grids in parallel.
''' </summary>
Module Define
    'build at 2018/11/26
    'add constant is GName,JName ver22.9.7
    Public Const GConstIntProgramVersion As Integer = 2021

    Public Const GConstUpdaterName As String = "belneDexup"
    Public Const GConstGetupDateFile As String = "ai2021pro.ini"
    Public Const vbBlack As Integer = &H0, vbRed As Integer = &HFF ' the VB6 colour constants (OLE colours)

    ''' <summary>
    ''' Each filter is a description and a wildcard pattern joined by a vertical bar, the form the
    ''' .NET file dialogs' Filter property takes; several filters can be chained with further bars
    ''' to offer a choice in one dialog.
    ''' </summary>
    Public Const gconstFileoutFilter0 As String = "すべてのファイル (*.*)|*.*"

    Public Const gconstFileoutFilter1 As String = "以前の時間割データ (*.idd)|*.idd"
    Public Const gconstFileoutFilter2 As String = "時間割データ (*.ide)|*.ide"
    Public Const gconstFileoutFilter20 As String = "時間割データ (*.idex)|*.idex"
    ''' <summary>
    ''' Two patterns separated by a semicolon in one entry make the dialog list both file kinds
    ''' under a single choice.
    ''' </summary>
    Public Const gconstFileoutFilter200 As String = "時間割データ (*.idex;*.ide)|*.idex;*.ide"

    Public Const gconstFileoutFilter3 As String = "授業簡単設定データ (*.idx)|*.idx"
    Public Const gconstFileoutFilter4 As String = "テキストデータ (*.txt)|*.txt"
    Public Const gconstFileoutFilter8 As String = "CSV形式データ (*.csv)|*.csv"
    Public Const gconstFileoutFilter9 As String = "教室テキストデータ (*.dat)|*.dat"
    Public Const gconstFileoutFilter15 As String = "HTML形式データ (*.htm)|*.htm"
    Public Const gconstFileoutFilter16 As String = "HTML形式データ (*.html)|*.html"
    Public Const gconstFileoutFilter17 As String = "Bitmap形式画像ファイル (*.bmp)|*.bmp"

    Public gstrHTMLSize As String
    Public gstrHTMLHome As String

    ''' <summary>
    ''' Sixty-four bitmap slots, indices 0 to 63.
    ''' </summary>
    Public ClsO(63) As Bitmap

    Public PictIcnMou As Cursor
    Public PictIcnDrg As Cursor
    Public PictIcnDrg2 As Cursor
    Public DRGflg As Boolean = False

    ''' <summary>
    ''' SinG and SinK each hold eight bitmaps, indices 0 to 7.
    ''' </summary>
    Public SinG(7) As Bitmap
    Public SinK(7) As Bitmap

    Public GBolLearning As Boolean = False

    Public PRCHelp As Process
    Public PINFHelp As ProcessStartInfo
    Public GstrNameOfHelpP As String

    Public GintThrMax As Integer
    Public GintThrCur As Integer

    Public GintFileState As Integer = 1     '0:生成直後 1:保存済・取込済
    Public GintFileSuccess As Integer       ' written by FunGetIdeFileJ (002 fileinout.vb), read nowhere

    Public GBolAppClosing As Boolean = False

    Public MESfrmLessonOPTSel As Integer
    Public MESfrmTeachOPTSel As Integer
    Public MESfrmTeachOPTSet As Integer
    Public MESfrmLessonOPTSet As Integer
    Public MESfmdcPrnFrm1 As Integer
    Public MESfmdcPrnFrm12 As Integer
    Public MESfmdcPrnFrm2 As Integer
    Public MESfmdcPrnFrm3 As Integer
    Public MESfmdcPrnFrm5 As Integer
    Public MESfmdcPrnFrm6 As Integer
    Public MESfmdcPrinSettei As Integer
    Public MESfmdcPrinSettei1 As Integer
    Public MESfmdcPrinSettei2 As Integer
    Public MESfmdcPrinSettei3 As Integer
    Public MESfmdcPrinSetteiT As Integer
    Public MESfrmClassA As Integer
    Public MESfrmRoomA As Integer
    Public MESfrmLessonA As Integer
    Public MESfrmTeachA As Integer
    Public MESfrmTeachKA As Integer
    Public MESfrmClassS As Integer
    Public MESfrmRoomS As Integer
    Public MESfrmLessonS As Integer
    Public MESfrmTeachS As Integer
    Public MESfrmClassJSA As Integer
    Public MESfrmClassJA As Integer
    Public MESfrmRoomJA As Integer
    Public MESfrmLessonJA As Integer
    Public MESfrmTeachJA As Integer
    Public MESfrmClassJS As Integer
    Public MESfrmRoomJS As Integer
    Public MESfrmLessonJS As Integer
    Public MESfrmTeachJS As Integer
    Public MESfrmTenall As Integer
    Public MESfrmTenav2 As Integer
    Public MESfrmTenav3 As Integer
    Public MESfrmSetteiWZ As Integer
    Public MESfrmSetteiWZ1a As Integer
    Public MESfrmSetteiWZ1b As Integer
    Public MESfrmSetteiWZ2 As Integer
    Public MESfrmsinki As Integer
    Public MESfrmJyugyo As Integer
    Public MESfrmSJyugyo As Integer
    Public MESfrmOption As Integer
    Public MESfrmOptionSP As Integer
    Public MESfrmOptionV As Integer
    Public MESfrmPreView As Integer
    Public MESfrmJID As Integer
    Public MESfrmTEIAN As Integer
    Public MESfrmKMKakikae As Integer
    Public GIntSortTypeOfNokori As Short
    Public MESfrmColor As Integer
    Public MESfrmSetteiWZ3 As Integer
    Public GYOJIFLG As Integer
    Public sjCRLT As tblCRLT

    '教室・先生・教科
    Public ViewXFC, ViewYFC As Integer
    Public ViewXFC2, ViewYFC2 As Integer
    Public ViewXFR, ViewYFR As Integer
    Public ViewXFR2, ViewYFR2 As Integer
    Public ViewXFL, ViewYFL As Integer
    Public ViewXFL2, ViewYFL2 As Integer
    Public ViewXFT, ViewYFT As Integer
    Public ViewXFT2, ViewYFT2 As Integer
    Public ViewXFTK, ViewYFTK As Integer
    Public ViewXFTV, ViewYFTV As Integer
    Public ViewXFV, ViewYFV As Integer
    Public ViewXFVT, ViewYFVT As Integer
    Public ViewXFS, ViewYFS As Integer
    Public ViewXFT3, ViewYFT3 As Integer    '空き先生見つける用
    Public ViewXFT3V, ViewYFT3V As Integer
    Public ViewXpC, ViewYpC As Integer
    Public ViewXpC2, ViewYpC2 As Integer
    Public ViewXpR, ViewYpR As Integer
    Public ViewXpR2, ViewYpR2 As Integer
    Public ViewXpL, ViewYpL As Integer
    Public ViewXpL2, ViewYpL2 As Integer
    Public ViewXpT, ViewYpT As Integer
    Public ViewXpT2, ViewYpT2 As Integer
    Public ViewXpTK, ViewYpTK As Integer
    Public ViewXpTV, ViewYpTV As Integer
    Public ViewXpV, ViewYpV As Integer
    Public ViewXpVT, ViewYpVT As Integer
    Public ViewXpS, ViewYpS As Integer
    Public ViewYpT3 As Integer  '空き先生見つける用
    Public ViewXpT3V, ViewYpT3V As Integer
    Public ViewSXPic As Integer  '各クラスのViewFLG保持用配列   03
    Public ViewSYPic As Integer  '各クラスのViewFLG保持用配列   03
    Public ViewNFont As Integer  '各クラスのViewFLG保持用配列   03
    Public SViewFLG As Integer   '各クラスのViewFLG保持用配列   03
    Public SelSentaku As Integer  'セーブ時のクラス選択時の保持用    01.2.21
    Public MojFLGC As Integer '教室選択画面での文字表示　０表示をしない １表示をする   01.4.6
    Public MojFLGR As Integer '教室選択画面での文字表示　０表示をしない １表示をする   01.4.6
    Public MojFLGL As Integer '教室選択画面での文字表示　０表示をしない １表示をする   01.4.6
    Public MojFLGT As Integer '教室選択画面での文字表示　０表示をしない １表示をする   01.4.6
    Public RyakFLGC As Integer '時間割基本設定での表示　０フル      １省略     01.4.9
    Public RyakFLGR As Integer '時間割基本設定での表示　０フル      １省略     01.4.9
    Public RyakFLGL As Integer '時間割基本設定での表示　０フル      １省略     01.4.9
    Public RyakFLGT As Integer '時間割基本設定での表示　０フル      １省略     02.08.17
    Public BackFLG As Integer '前の画面へ戻るときのフラグ
    Public sinkiMODE As Integer '新規作成モードか否かのフラグ      0:編集  1：新規
    Public gintShikenCC As Integer '-2008/11/15-60カウント　+以降
    Public fCNTitle As String '名称変更時のテンポラリストア
    Public fCNOldName As String '名称変更時のテンポラリストア
    Public fCNNewName As String '名称変更時のテンポラリストア
    Public fCNWidth As Integer
    Public sintNum As Integer
    Public giSChoiceFLG As Integer

    '画面レイアウト関連-ver22.12.21
    Public frmAutoReportFLG As Boolean

    'TRIALバージョン・制約処理
    Public giRecentNumber As Integer
    Public giRecentNumMAX As Integer
    '---入力開始

    Public gintModeFLG As Integer '入力モード　1:個別入力　　2:一括入力　　3:個別と一括
    Public gintModeBAK As Integer '入力モード　1:個別入力　　2:一括入力　　3:個別と一括
    Public gintUpdateFlg As Integer
    '↓時間割・新規作成から
    Public gintCHUDAN As Integer

    Public GintOptLearns As Short = 0 '-2017'先生授業自動入力W回数 ver.30.3.15
    Public wkOptLearns As Short = 0
    '-先生_履修状況0:制限0:なこともなし 1:学校で安全 2:危険な状態-3:敵,4:４コマ目NG　　　-2014.11.10
    Public GintOptLearnStand As Short = 0
    Public wkOptLearnStand As Short = 0
    '0:通常　1:デジタルドメイン
    Public GintOptLearnType As Short = 0

    Public iCHUDAN As Integer
    Public gflgDO As Integer

    Public gstrDataFileName As String
    Public gstrDataPathName As String
    Public gstrGetFile As String
    Public gstrGetPath As String
    Public gstrDESTPATH As String
    Public gstrGName As String
    Public gintHiruyasumi As Integer
    Public gstrJName As String
    Public gintDAME As Integer
    ''' <summary>
    ''' gintDay and gintHour size every option grid: tbl1416 takes them as the upper bounds of its
    ''' day and hour dimensions whenever they exceed 12 and 16, and ReDimIN extends the timetables
    ''' to them.
    ''' </summary>
    Public gintDay As Integer
    Public gintHour As Integer
    Public gintMAX As Integer
    Public gintSaveAuto As Integer
    Public gstrSavePath As String
    Public GDaySaveAutoSuccessful As Date
    Public GDaySaveAutoFailed As Date

    Public gstrGuideMES(11) As String
    Public gstrDay(14) As String
    Public gstrHour(16) As String
    ''' <summary>
    ''' GintNEN_MAX is 19, while gstrNEN and glngNENColor have 21 slots (0 to 20), the same count as
    ''' the tNen table below.
    ''' </summary>
    Public GintNEN_MAX As Integer = 19
    Public gstrNEN(20) As String
    Public glngNENColor(20) As Integer
    ''' <summary>
    ''' glngColorTBL and gstrColor both have 33 slots, indices 0 to 32, so the two run parallel in
    ''' size.
    ''' </summary>
    Public glngColorTBL(32) As Integer
    Public gstrColor(32) As String

    ''' <summary>
    ''' Each element is a structure stored in the array, so calling Initialize on tbl(i) resizes
    ''' that element's grid in place; working on a copied element instead would change the copy and
    ''' lose the result.
    ''' </summary>
    Public Sub InitTb1416(ByRef tbl() As tbl1416)
        Dim i As Integer
        For i = 0 To tbl.Length - 1 Step 1
            tbl(i).Initialize()
        Next i
    End Sub

    ''' <summary>
    ''' Option grid of integers indexed by day and hour. Its bounds are at least (12,16), that is 13
    ''' days by 17 hours, and are raised to gintDay and gintHour when those are larger; Initialize
    ''' grows an existing grid to fit but never shrinks it.
    ''' </summary>
    Public Structure tbl1416
        Public iNM(,) As Integer

        ''' <summary>
        ''' The Boolean only selects this overload; its value is ignored. Each bound is the larger
        ''' of the default and the global: with gintDay 5 and gintHour 20 the grid is (12,20), 13 by
        ''' 21 cells, all zero.
        ''' </summary>
        Public Sub New(ByVal reNew As Boolean)
            If gintDay <= 12 Then
                If gintHour <= 16 Then
                    Me.iNM = New Integer(12, 16) {}
                Else
                    Me.iNM = New Integer(12, gintHour) {}
                End If
            Else
                If gintHour <= 16 Then
                    Me.iNM = New Integer(gintDay, 16) {}
                Else
                    Me.iNM = New Integer(gintDay, gintHour) {}
                End If
            End If
        End Sub
        ''' <summary>
        ''' Same growth as the parameterless Initialize, but the target bounds come from initDay and
        ''' initHour; the fallback to a 13 by 17 grid still tests the globals gintDay and gintHour,
        ''' not the arguments.
        ''' </summary>
        Public Sub Initialize(ByVal initDay As Integer, ByVal initHour As Integer)
            Dim TempDay, TempHour As Integer
            ' A missing grid, or globals still at zero, gets the default 13 by 17 shape; ReDim
            ' Preserve on a Nothing array simply allocates a zeroed one.
            If Me.iNM Is Nothing OrElse gintDay = 0 OrElse gintHour = 0 Then
                ReDim Preserve Me.iNM(12, 16)
                Exit Sub
            End If
            TempDay = Me.iNM.GetUpperBound(0)
            TempHour = Me.iNM.GetUpperBound(1)
            ' A bound that is already large enough is left alone, so asking for fewer days or
            ' hours never shrinks the grid.
            If TempDay >= initDay Then
                ' Only the hour bound must grow here; ReDim Preserve may change just the last
                ' dimension of a two-dimensional array, which is this case, so every existing cell
                ' stays in place.
                If TempHour >= initHour Then
                    'nothing to do 
                Else
                    'extend hour
                    ReDim Preserve Me.iNM(TempDay, initHour)
                End If
            Else
                ' Growing the day bound is beyond ReDim Preserve, which may only change the last
                ' dimension, so a new grid is built and filled cell by cell.
                Dim temptbl(initDay, TempHour) As Integer
                If TempHour >= initHour Then

                Else
                    ' When hours must grow too, the still-empty new grid gets its hour bound
                    ' raised before the copy.
                    ReDim Preserve temptbl(initDay, initHour)
                End If
                ' Each cell is copied by its day and hour, so it keeps its place. Example: a
                ' (12,16) grid copied into (14,16) moves 221 cells into days 0 to 12, and days 13
                ' and 14 stay zero.
                For d As Integer = 0 To TempDay
                    For h As Integer = 0 To TempHour
                        temptbl(d, h) = Me.iNM(d, h)
                    Next h
                Next d
                ' Assigning replaces the grid reference in this structure only; another structure
                ' value that shared the old array keeps the old size and contents.
                Me.iNM = DirectCast(temptbl.Clone, Integer(,))
            End If
        End Sub
        ''' <summary>
        ''' Brings the grid up to the current gintDay and gintHour using the same branches as the
        ''' two-argument overload.
        ''' </summary>
        Public Sub Initialize()
            Dim TempDay As Integer
            Dim TempHour As Integer
            ' Without a grid, or before gintDay and gintHour are set, the result is the 13 by 17
            ' default whatever the globals say.
            If Me.iNM Is Nothing OrElse gintDay = 0 OrElse gintHour = 0 Then
                ReDim Preserve Me.iNM(12, 16)
                Exit Sub
            End If
            TempDay = Me.iNM.GetUpperBound(0)
            TempHour = Me.iNM.GetUpperBound(1)
            ' A grid within the default size that already covers both globals is kept as it is;
            ' larger globals go through the branches below.
            If TempDay <= 12 AndAlso TempHour <= 16 AndAlso gintDay <= TempDay AndAlso gintHour <= TempHour Then
                'nothing to do 
            ElseIf TempDay >= gintDay Then
                ' Days fit but hours do not: a (12,16) grid with gintHour 18 becomes (12,18),
                ' keeping every day's cells and adding zero-filled hours 17 and 18.
                If TempHour >= gintHour Then
                    'nothing to do 
                Else
                    'extend hour
                    ReDim Preserve Me.iNM(TempDay, gintHour)
                End If
            Else
                ' Example: a (12,16) grid with gintDay 14 and gintHour 20 gets a (14,16)
                ' temporary, raised to (14,20), and the old 13 by 17 cells are copied to the same
                ' day and hour; every other cell is zero.
                Dim temptbl(gintDay, TempHour) As Integer
                If TempHour >= gintHour Then

                Else
                    ReDim Preserve temptbl(Define.gintDay, gintHour)
                End If
                For d As Integer = 0 To TempDay
                    For h As Integer = 0 To TempHour
                        temptbl(d, h) = Me.iNM(d, h)
                    Next h
                Next d
                Me.iNM = DirectCast(temptbl.Clone, Integer(,))
            End If
        End Sub
    End Structure
    ''' <summary>
    ''' Both module grids are built when the module is first used, before gintDay and gintHour hold
    ''' real sizes, so they start at 13 by 17; Initialize grows them once the sizes are set.
    ''' </summary>
    Public gintKihon As New tbl1416(True)
    Public GIntSaveAutoSuccessful As Integer = -1
    Public gintMASK As New tbl1416(True)
    ''' <summary>
    ''' gintOPTKam is 4 by 101 (bounds 3 and 100).
    ''' </summary>
    Public gintOPTKam(3, 100) As Integer
    Public gintOPTKamMAX As Integer

    Public Const Limit_of_TANISU As Integer = 32

    Public gstrYOUBI(14) As String
    Public gstrNumNM(26) As String
    Public gstrNumGN(26) As String
    Public gstrNumAB(26) As String

    Public gstrItiranSettei(4) As String
    Public gstrItiranSetteiv2(4) As String
    Public gstrAtoB(41, 2) As String

    Public gintSIKO As Integer  '数が多い順に並べる
    Public gintABC As Integer   '順番順に並べる
    Public gintONAJI As Integer '同じ少なさで並びは変えない
    Public gintONAJIJS As Integer '同じ少なさで並びは変えない講座選択
    Public gintNoTndm As Integer    'ランダム選択をしない
    Public gintONAJIJSEN As Integer '講座選択で少ない順

    Public gintOPTMAX As Integer
    Public gintOPTREN As Integer
    Public gintOPTRENBRK As Integer
    Public gintOPTDBLV As Integer
    Public gintOPTGOZEN As Integer
    Public gintOPTYOKO As Integer
    Public gintRENDO As Integer
    Public gintAIRENDO As Integer
    Public gintTEIAN As Integer
    Public gintTEIANColor As Integer
    Public gintLCNT As Integer
    Public gintOPTCHO As Integer
    Public gintTryLIMIT As Integer
    Public gintTEIANV As Integer
    Public gintOSIDASI As Integer
    Public gintOSIDASIRoom As Integer
    Public gintSINTYOK As Integer

    Public gintOPT1JKN As Integer
    Public gintOPT1JKI As Integer
    Public gintJOHOV As Integer
    Public gintAutoNUM As Integer

    Public gintSSName As Integer
    Public gintTeachMASK As Integer
    Public gintClassMASK As Integer
    Public gintLessonMASK As Integer
    Public gintSMASK As Integer
    Public gintGuideNum As Integer
    Public gintGuideFLG As Integer
    Public gintTeaOptsel As Integer
    Public gintLesOptsel As Integer
    Public gintGuideMSG As Integer
    Public gintGuideMSGB As Integer

    Public gintTCLSRen As Integer
    Public gintClass As Integer
    Public gintLesson As Integer
    Public gintRoom As Integer
    Public gintTeach As Integer
    Public gintSJyugyo As Integer
    Public gintJyugyo As Integer
    Public gintJyugyoLockALL As Integer
    Public gintKOMA As Integer
    Public gintNOKORI As Integer
    Public gintNOKORISJ As Integer
    Public gintNOKORISentaku As Integer
    Public gintNOKORIJugyo As Integer
    Public gintMatteFLG As Integer
    ' The zero date means never saved, as the info window and the printouts read it.
    Public gSavedDate As Date = Date.FromOADate(0)
    Public gSavedTime As Date

    ''' <summary>
    ''' Each entity kind has a master table and two work copies with the wk and wk2 prefixes, and
    ''' rooms reuse the class structure. Because the elements are structures holding arrays, copying
    ''' a table element by element shares the option grids unless Clones is used.
    ''' </summary>
    Public Class_Renamed() As tblClass
    Public wkClass() As tblClass
    Public wkClass2() As tblClass
    Public Room() As tblClass
    Public wkRoom() As tblClass
    Public wkRoom2() As tblClass
    Public Lesson() As tblLesson
    Public wkLesson() As tblLesson
    Public wkLesson2() As tblLesson
    Public Teach() As tblTeach
    Public wkTeach() As tblTeach
    Public wkTeach2() As tblTeach
    Public Sentaku() As TblAllJYUGYO
    Public HnSENTAKU() As TblAllJYUGYO
    Public PwkSENTAKU() As TblAllJYUGYO
    Public WKSentak2() As TblAllJYUGYO
    Public JUGYO() As TblAllJYUGYO
    Public HnJUGYO() As TblAllJYUGYO
    Public intHnClass As Integer
    Public intHnRoom As Integer
    Public intHnTeach As Integer
    Public Tjikan(,) As Integer
    Public TenaVFLGT As Integer
    Public TenaVFLGC As Integer
    Public TenaVFLGR As Integer
    Public TenaVFLGL As Integer
    Public JisyuCC As Integer
    Public JisyuRR As Integer
    Public JisyuLL As Integer
    Public JisyuTT As Integer
    Public JisyuTTH As Integer
    Public JisyuHH As Integer
    Public JisyuDD As Integer
    Public JisyuFLG As Integer
    Public JisyuSJ As Integer
    Public JisyuJNO As Integer
    Public JisyuJJ As Integer
    Public JisyuJnum As Integer
    Public JisyuKnum As Integer
    Public JisyuHOPT As Integer
    Public TeianYSize As Integer
    Public JyugyoYSize As Integer
    Public SentakYSize As Object
    Public gstrUsrID As String
    Public gintAtoBMAX As Integer
    Public gintIdoSel As Integer
    Public gintSPv3 As Integer
    Public gintSWide As Integer
    Public gstrOptReg As String
    Public gstrOptionSettei As String

    'クラス情報の宣言
    Public Structure tblClass
        ''' <summary>
        ''' Record layout shared by classes and rooms; iOPT is the record's own day-by-hour option
        ''' grid.
        ''' </summary>
        Public lngColor As Integer      '色
        Public intPRTJun As Integer     '印刷順序キー
        Public intNum As Integer        '数字
        Public strName As String        '名前
        Public strName1 As String       '省略名前
        Public strName2 As String       '超略名前
        Public strsCHOOL As String
        Public intRoom As Integer       '教室情報内のINDEX
        Public intLEN As Integer        '長さ
        Public iLock As Integer         'アイテムロック
        Public iOPT As tbl1416          'オプション
        Public optMASK As Integer       'オプション部分表示マスク
        Public strZoku1 As String       '所属
        Public strZoku2 As String       '所属
        Public strZoku3 As String       '所属
        Public strZoku4 As String       '所属

        ''' <summary>
        ''' Copies the template grid NewOpt.iNM into a fresh 13 by 17 grid. Array.Copy walks both
        ''' grids as flat row-major runs, so a cell keeps its day and hour only when both grids have
        ''' the same hour bound, and NewOpt may hold at most 221 cells. Fields not set here, such as
        ''' strZoku2 to strZoku4, stay Nothing.
        ''' </summary>
        Public Sub New(ByVal NewOpt As tbl1416)
            Me.iOPT.Initialize()
            Array.Copy(NewOpt.iNM, Me.iOPT.iNM, NewOpt.iNM.Length)
            Me.strName = "新規"
            Me.strName1 = "新規"
            Me.strName2 = "新規"
            Me.intLEN = 1
            Me.intRoom = 0
            Me.strZoku1 = ""
            Me.strsCHOOL = gstrGakkoFLG
        End Sub

        ''' <summary>
        ''' The Boolean only selects this overload. The grid is the 13 by 17 default, because iOPT
        ''' starts empty in a new structure and Initialize falls back to that shape when its grid is
        ''' missing.
        ''' </summary>
        Public Sub New(ByVal reNew As Boolean)
            Me.strName = ""
            Me.strName1 = ""
            Me.strName2 = ""
            Me.strZoku1 = ""
            Me.intLEN = 1
            Me.intRoom = 0
            Me.strsCHOOL = gstrGakkoFLG
            Me.iOPT.Initialize()
        End Sub

        ''' <summary>
        ''' Repairs a record after loading. Nothing names become empty strings, and because a VB
        ''' comparison with Nothing also matches an empty string, empty names are simply rewritten
        ''' as empty. intLEN, intRoom and strsCHOOL are overwritten on every call, so InitTbClass
        ''' calls this only for records whose grid is missing, letting loaded lengths and room
        ''' indices survive.
        ''' </summary>
        Public Sub Initialize()
            If Me.strZoku1 = Nothing Then Me.strZoku1 = ""    ''Ver1.6.9
            If Me.strName = Nothing Then Me.strName = ""      ''Ver1.6.9
            If Me.strName1 = Nothing Then Me.strName1 = ""      ''Ver1.6.9
            If Me.strName2 = Nothing Then Me.strName2 = ""      ''ver1.7.6
            Me.intLEN = 1
            Me.intRoom = 0
            Me.strsCHOOL = gstrGakkoFLG
            Me.iOPT.Initialize()
        End Sub
        '***********************************************
        '*            ＣＬＡＳＳクラスのクローン        *
        '***********************************************
        Public Function Clones() As tblClass
            ' MemberwiseClone copies every field including the grid reference, so the grid is
            ' cloned separately to keep the copy's edits off the source; a record without a grid
            ' gets a fresh default grid in the copy instead.
            Dim cloned As tblClass
            cloned = DirectCast(Me.MemberwiseClone(), tblClass)
            If Me.iOPT.iNM IsNot Nothing Then
                cloned.iOPT.iNM = DirectCast(Me.iOPT.iNM.Clone, Integer(,))
            Else
                cloned.iOPT.Initialize()
            End If
            Return cloned
        End Function
    End Structure

    ''' <summary>
    ''' Only records without a grid are repaired; the rest keep all their fields, including a grid
    ''' smaller than the current gintDay and gintHour.
    ''' </summary>
    Public Sub InitTbClass(ByRef tbl() As tblClass)
        Dim i As Integer
        For i = 0 To tbl.Length - 1 Step 1
            If tbl(i).iOPT.iNM Is Nothing Then tbl(i).Initialize()
        Next i
    End Sub

    ''' <summary>
    ''' Lighter than InitTbClass: a missing grid is allocated at 13 by 17 and nothing else changes,
    ''' neither names nor the grid size of other records.
    ''' </summary>
    Public Sub FixClass(ByRef tbl() As tblClass)
        Dim i As Integer
        For i = 0 To tbl.Length - 1 Step 1
            If tbl(i).iOPT.iNM Is Nothing Then ReDim Preserve tbl(i).iOPT.iNM(12, 16)
        Next i
    End Sub

    ''' <summary>
    ''' The argument is already a copy of the structure, but its grid array is still shared with the
    ''' caller's record until Clones replaces it.
    ''' </summary>
    Public Function tClaClones(ByVal target As tblClass) As tblClass
        Return target.Clones
    End Function

    'レッスン情報の宣言
    Public Structure tblLesson
        ''' <summary>
        ''' Lesson record. InitTbLesson runs Initialize on every record, which leaves stored counts
        ''' and flags untouched because Initialize only fills missing names, grows the grid and
        ''' resets strsCHOOL.
        ''' </summary>
        Public lngColor As Integer      '色
        Public intPRTJun As Integer     '印刷順序キー
        Public intNOCount As Integer    'その日のレッスン数

        Public int2PerDay As Integer      '共通選択においてのレッスン選択時同日への選択可制御  0:選択可
        Public int2PDEach As Integer      '共通選択においてのレッスン選択時同日への選択可制御  0:選択可
        Public int2DayRun As Integer      '共通選択においてのレッスン選択時2日間連続への選択可制御  0:選択可
        Public int2DayWKEND As Integer      '共通選択においてのレッスン選択時週末土日にまたがる2日連続への選択可制御  0:選択可

        Public int2NoAFTN As Integer      '共通選択においてのレッスン選択時午後への割り振り禁止可制御  0:選択可
        Public intCareAFTN As Integer      '共通選択においてのレッスン選択時午後への割り振り注意可制御  0:選択可

        Public intNum As Integer        '数字
        Public strName As String        '名前
        Public strName1 As String        '名前
        Public strName2 As String        '名前
        Public strsCHOOL As String      '学校種別
        Public intRoom As Integer       '教室情報内のINDEX
        Public intLEN As Integer        '長さ
        Public iLock As Integer         'アイテムロック
        Public optMASK As Integer       'オプション部分表示マスク
        Public iOPT As tbl1416          'オプション
        Public strZoku1 As String       '所属
        Public strZoku2 As String       '所属
        Public strZoku3 As String       '所属

        ''' <summary>
        ''' Same template copy as the class constructor: NewOpt.iNM may hold at most 221 cells and
        ''' is copied in flat order into a 13 by 17 grid. Unlike the class record, strsCHOOL and
        ''' intLEN are left at Nothing and 0.
        ''' </summary>
        Public Sub New(ByVal NewOpt As tbl1416)
            Me.iOPT.Initialize()
            Array.Copy(NewOpt.iNM, Me.iOPT.iNM, NewOpt.iNM.Length)
            Me.strName = "新規"
            Me.strName1 = "新規"
            Me.strName2 = "新規"
        End Sub

        ''' <summary>
        ''' The Boolean only selects this overload; the grid is the 13 by 17 default and the three
        ''' names are empty.
        ''' </summary>
        Public Sub New(ByVal reNew As Boolean)
            Me.iOPT.Initialize()
            Me.strName = ""
            Me.strName1 = ""
            Me.strName2 = ""
        End Sub

        ''' <summary>
        ''' Grows the grid to the globals, fills missing names with empty strings and always sets
        ''' strsCHOOL to the current gstrGakkoFLG.
        ''' </summary>
        Public Sub Initialize()
            Me.iOPT.Initialize()
            If Me.strName = Nothing Then Me.strName = ""    ''Ver1.6.9
            If Me.strName1 = Nothing Then Me.strName1 = ""    ''Ver1.6.9
            If Me.strName2 = Nothing Then Me.strName2 = ""    ''Ver1.6.9
            Me.strsCHOOL = gstrGakkoFLG
        End Sub
        '***********************************************
        '*            ＬＥＳＳＯＮクラスのクローン        *
        '***********************************************
        Public Function Clones() As tblLesson
            ' Unlike the class Clones there is no check for a missing grid, so the record must
            ' already have one; InitTbLesson or FixLesson provide it.
            Dim cloned As tblLesson
            cloned = DirectCast(Me.MemberwiseClone(), tblLesson)
            cloned.iOPT.iNM = DirectCast(Me.iOPT.iNM.Clone, Integer(,))
            Return cloned
        End Function

    End Structure

    ''' <summary>
    ''' Every record passes through Initialize, so afterwards each has a grid at least as large as
    ''' gintDay and gintHour and its school field matches gstrGakkoFLG.
    ''' </summary>
    Public Sub InitTbLesson(ByRef tbl() As tblLesson)
        Dim i As Integer
        For i = 0 To tbl.Length - 1 Step 1
            tbl(i).Initialize()
        Next i
    End Sub

    ''' <summary>
    ''' Allocates a 13 by 17 grid only where one is missing; other fields stay as they are.
    ''' </summary>
    Public Sub FixLesson(ByRef tbl() As tblLesson)
        Dim i As Integer
        For i = 0 To tbl.Length - 1 Step 1
            If tbl(i).iOPT.iNM Is Nothing Then ReDim Preserve tbl(i).iOPT.iNM(12, 16)
        Next i
    End Sub

    ''' <summary>
    ''' Deep copy through the record's Clones; the grid of target must not be Nothing.
    ''' </summary>
    Public Function tLesClones(ByVal target As tblLesson) As tblLesson
        Return target.Clones
    End Function

    '先生情報の宣言
    Public Structure tblTeach
        ''' <summary>
        ''' Teacher record with its own option grid and per-teacher limit fields.
        ''' </summary>
        Public lngColor As Integer      '色
        Public intPRTJun As Integer     '印刷順序キー
        Public intNum As Integer        '数字
        Public strName As String        '名前
        Public strName1 As String        '名前
        Public strName2 As String        '名前
        Public strsCHOOL As String      '学校種別
        Public intRoom As Integer       '教室
        Public intLEN As Integer        '長さ
        Public iLock As Integer         'アイテムロック
        Public iOPT As tbl1416          'オプション
        Public optRENZOK As Integer     'OBSOLETE
        Public optRENs As Short      '最大可能連数
        Public optRENBRK As Short     'その連数の後のお休み
        Public opt1JKin As Short     '１日あたりの最大可能コマ数
        Public optGOZEN As Short     '授業は午前だけかを示す
        Public optTCLSRen As Short
        Public optGakunen As Short
        Public optMAX As Integer        '１日あたり最大可能コマ数
        Public optMASK As Integer       'オプション部分表示マスク
        Public opt1JKN As Integer       '1授業の時間　未使用項目のため確認のこと
        Public optNJKN As Integer       '1授業の時間　未使用項目のため確認のこと
        Public optONAJ As Integer       'おなじクラス
        Public strZoku1 As String       '所属
        Public strZoku2 As String       '所属
        Public strZoku3 As String       '所属
        Public strZoku4 As String       '所属
        Public strZoku5 As String       '所属
        Public strZoku6 As String       '所属

        ''' <summary>
        ''' Fields start empty in a structure constructor, so each check here is true and the names
        ''' become runs of spaces: 17 for strName and strName1, 9 for strName2. The grid is the 13
        ''' by 17 default.
        ''' </summary>
        Public Sub New(ByVal reNew As Boolean)
            If Me.strName Is Nothing Then Me.strName = New String(" "c, 16 + 1)
            If Me.strName1 Is Nothing Then Me.strName1 = New String(" "c, 16 + 1)
            If Me.strName2 Is Nothing Then Me.strName2 = New String(" "c, 8 + 1)
            Me.iOPT.Initialize()
        End Sub

        ''' <summary>
        ''' Unlike the class and lesson constructors, the template grid is cloned, so the new record
        ''' keeps NewOpt's exact shape at any size and shares no array with it.
        ''' </summary>
        Public Sub New(ByVal NewOpt As tbl1416)
            Me.iOPT.iNM = DirectCast(NewOpt.iNM.Clone, Integer(,))
            Me.strName = "新規"
            Me.strName1 = "新規"
            Me.strName2 = "新規"
            Me.strsCHOOL = gstrGakkoFLG
            Me.intLEN = 1
        End Sub

        ''' <summary>
        ''' Pads only missing names: a stored empty name stays empty, since Is Nothing is a
        ''' reference test. It also grows the grid and touches no other field.
        ''' </summary>
        Public Sub Initialize()
            If Me.strName Is Nothing Then Me.strName = New String(" "c, 16 + 1)
            If Me.strName1 Is Nothing Then Me.strName1 = New String(" "c, 16 + 1)
            If Me.strName2 Is Nothing Then Me.strName2 = New String(" "c, 8 + 1)
            Me.iOPT.Initialize()
        End Sub

        ''' <summary>
        ''' As with lessons, the grid must exist before cloning.
        ''' </summary>
        Public Function Clones() As tblTeach
            Dim cloned As tblTeach
            cloned = DirectCast(Me.MemberwiseClone(), tblTeach)
            cloned.iOPT.iNM = DirectCast(Me.iOPT.iNM.Clone, Integer(,))
            Return cloned
        End Function
    End Structure

    ''' <summary>
    ''' Only teachers without a grid are initialized; the others keep their data.
    ''' </summary>
    Public Sub InitTbTeach(ByRef tbl() As tblTeach)
        Dim i As Integer
        For i = 0 To tbl.Length - 1 Step 1
            If tbl(i).iOPT.iNM Is Nothing Then tbl(i).Initialize()
        Next i
    End Sub

    Public Sub FixTeach(ByRef tbl() As tblTeach)
        Dim i As Integer
        For i = 0 To tbl.Length - 1 Step 1
            If tbl(i).iOPT.iNM Is Nothing Then ReDim Preserve tbl(i).iOPT.iNM(12, 16)
        Next i
    End Sub

    'クラス・レッスン・高級教室・先生　授業順の情報
    Public Structure tblJYU
        ''' <summary>
        ''' Five parallel Short arrays of 33 slots each (indices 0 to 32); numMAX is read as a slot
        ''' count, since ConvertToJyugyo fills slots 1 to numMAX of each converted entry.
        ''' </summary>
        Public numMAX As Integer
        Public intJnum() As Short     '①
        Public intDnum() As Short     '組合せのある自分以外の授業セットNO
        Public intHnum() As Short     '23-0420W　算定上の配置先にあらかじめ１として存在している時間のある学級セットNO //先生のみ 中級教室
        Public intHOPT() As Short     '中間ポイント  //先生のみ
        Public intKnum() As Short     'BCD  中級教室のみ
        ''' <summary>
        ''' The Boolean only selects this overload; every array gets 33 zeroed slots.
        ''' </summary>
        Public Sub New(ByVal reNew As Boolean)
            ReDim intJnum(32)
            ReDim intDnum(32)
            ReDim intHnum(32)
            ReDim intHOPT(32)
            ReDim intKnum(32)
        End Sub
        ''' <summary>
        ''' Ensures all five arrays exist with 33 slots, keeping existing values; ReDim Preserve
        ''' also trims an array longer than 33 slots.
        ''' </summary>
        Public Sub Initialize()
            ReDim Preserve intJnum(32)
            ReDim Preserve intDnum(32)
            ReDim Preserve intHnum(32)
            ReDim Preserve intHOPT(32)
            ReDim Preserve intKnum(32)
        End Sub
        ''' <summary>
        ''' Overwrites this instance's arrays in place, so they must already exist and be at least
        ''' as long as target's; numMAX is copied too. Values are copied rather than shared, so
        ''' later edits on either side stay separate.
        ''' </summary>
        Public Sub COPY(ByVal target As tblJYU)
            Me.numMAX = target.numMAX
            System.Array.Copy(target.intJnum, 0, Me.intJnum, 0, target.intJnum.Length)
            System.Array.Copy(target.intDnum, 0, Me.intDnum, 0, target.intDnum.Length)
            System.Array.Copy(target.intHnum, 0, Me.intHnum, 0, target.intHnum.Length)
            System.Array.Copy(target.intHOPT, 0, Me.intHOPT, 0, target.intHOPT.Length)
            System.Array.Copy(target.intKnum, 0, Me.intKnum, 0, target.intKnum.Length)
        End Sub
    End Structure

    ''' <summary>
    ''' Allocates, pads or trims each entry's arrays to 33 slots, keeping their values.
    ''' </summary>
    Public Sub InitTbJYU(ByRef tbl() As tblJYU)
        Dim i As Integer
        For i = 0 To tbl.Length - 1 Step 1
            tbl(i).Initialize()
        Next i
    End Sub

    ''' <summary>
    ''' Builds a fresh 33-slot instance and copies target into it, so target's arrays may not be
    ''' longer than 33 slots; the result shares no arrays with target.
    ''' </summary>
    Public Function tJYUClones(ByVal target As tblJYU) As tblJYU
        Dim wkJnum As tblJYU = New Define.tblJYU(True)
        wkJnum.numMAX = target.numMAX
        Array.Copy(target.intJnum, 0, wkJnum.intJnum, 0, target.intJnum.Length)
        Array.Copy(target.intDnum, 0, wkJnum.intDnum, 0, target.intDnum.Length)
        Array.Copy(target.intHnum, 0, wkJnum.intHnum, 0, target.intHnum.Length)
        Array.Copy(target.intHOPT, 0, wkJnum.intHOPT, 0, target.intHOPT.Length)
        Array.Copy(target.intKnum, 0, wkJnum.intKnum, 0, target.intKnum.Length)
        Return wkJnum
    End Function
    ''' <summary>
    ''' Closes a gap of Count lessons at index by moving later entries down, each as its own clone.
    ''' The array keeps its length, and the last Count positions still hold their former entries.
    ''' Example: with 10 entries, index 2 and Count 3 copy entries 5 to 9 into 2 to 6 and leave 7 to
    ''' 9 unchanged. Any exception returns False, possibly with the shift half done.
    ''' </summary>
    Public Function RemoveJYUGYO(ByVal index As Integer, ByVal Count As Integer) As Boolean
        Try
            Dim i, iiii As Integer


            iiii = 0
            For i = index + Count To JUGYO.Length - 1 Step 1
                JUGYO(index + iiii) = JUGYO(i).Clones
                iiii += 1
            Next i

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
    '授業情報の宣言
    Public Sub InitTbJYUGYO(ByRef tbl() As TblAllJYUGYO)
        InitTbGOUDO(tbl)
    End Sub

    Public Function tJYUGYOClones(ByVal target As TblAllJYUGYO) As TblAllJYUGYO
        Return target.Clones

    End Function

    ''' <summary>
    ''' Up to 50 rows of CRLT with three name columns, intCRLTMAX being the highest row in use; the
    ''' conversions start at row 1. Every row operation keeps all four arrays at 51 entries, so one
    ''' row index addresses the same row in each.
    ''' </summary>
    Public Structure tblGOUDO
        Public lngColor As Integer      '色
        Public intPRTJun As Integer     '印刷順序キー
        Public intNum As Integer        '数字
        Public strName As String        '名前
        Public strName1 As String       '名前
        Public strName2 As String       '名前
        Public iLock As Integer         'アイテムロック
        Public iOPT As tbl1416          'オプション
        Public intCRLTMAX As Integer
        Public CRLT() As tblCRLT
        Public JName() As String
        Public JName1() As String
        Public JName2() As String
        Public JYU As tblJYU

        ''' <summary>
        ''' Builds 51 fresh CRLT rows and 51 names of 16 spaces in each column; the name columns
        ''' share the same string instances, which does no harm because strings cannot change.
        ''' </summary>
        Public Sub New(ByVal reNew As Boolean)
            Me.iOPT = New tbl1416(True)
            Me.CRLT = New tblCRLT() {New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True),
                                     New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True),
                                     New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True),
                                     New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True),
                                     New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True), New tblCRLT(True),
                                     New tblCRLT(True)}
            ReDim Me.JName(50)
            ReDim Me.JName1(50)
            ReDim Me.JName2(50)
            Me.JName = Array.ConvertAll(Of String, String)(Me.JName, Function(str As String) New String(" "c, 16))
            Array.Copy(Me.JName, Me.JName1, Me.JName.Length)
            Array.Copy(Me.JName, Me.JName2, Me.JName.Length)
            Me.JYU = New tblJYU(True)
        End Sub

        Public Function InsertRange(ByVal FromIndex As Short, ByVal JArray() As TblAllJYUGYO) As Boolean
            Try
                ' The limit counts the rows already in use plus the new ones, so at most 50 rows
                ' fit; past that a message box explains and nothing changes.
                If Me.intCRLTMAX + JArray.Length > 50 Then
                    MsgBox("選択授業は50行までしか登録できません。選択授業の変更を中止します。", MsgBoxStyle.OkOnly, "ミライのＡＩ時間割 2021 Pro 体験版　")
                    Return False
                End If
                ' The structure's arrays are replaced only at the end, from these list copies.
                Dim alCRLT As New ArrayList(Me.CRLT)
                Dim alJName As New ArrayList(Me.JName)
                Dim alJName1 As New ArrayList(Me.JName1)
                Dim alJName2 As New ArrayList(Me.JName2)
                Dim iCount As Short = CShort(JArray.Length)
                Dim insCRLT As New ArrayList(New tblCRLT() {})
                Dim insJName As New ArrayList(New String() {})
                Dim insJName1 As New ArrayList(New String() {})
                Dim insJName2 As New ArrayList(New String() {})
                ' Each inserted row takes a clone of the source entry's first CRLT element, plus
                ' that entry's three names.
                Array.ForEach(Of TblAllJYUGYO)(JArray, Sub(tbj As TblAllJYUGYO)
                                                           insJName.Add(tbj.strName)
                                                           insJName1.Add(tbj.strName1)
                                                           insJName2.Add(tbj.strName2)
                                                           insCRLT.Add(tbj.CRLT(0).Clones())
                                                       End Sub)
                Me.intCRLTMAX += JArray.Length
                ' Inserting, then cutting the same count from the end, keeps each array at its old
                ' length. Example: 51 slots with 2 new rows at index 3 grow to 53, old rows 3 to
                ' 50 move to 5 to 52, and the last two, old rows 49 and 50, are dropped; the
                ' 50-row limit keeps those beyond the rows in use.
                alCRLT.InsertRange(FromIndex, insCRLT)
                alJName.InsertRange(FromIndex, insJName)
                alJName1.InsertRange(FromIndex, insJName1)
                alJName2.InsertRange(FromIndex, insJName2)
                alCRLT.RemoveRange(alCRLT.Count - insCRLT.Count, insCRLT.Count)
                alJName.RemoveRange(alJName.Count - insJName.Count, insJName.Count)
                alJName1.RemoveRange(alJName1.Count - insJName1.Count, insJName1.Count)
                alJName2.RemoveRange(alJName2.Count - insJName2.Count, insJName2.Count)
                Me.CRLT = DirectCast(alCRLT.ToArray(GetType(tblCRLT)), tblCRLT())
                Me.JName = DirectCast(alJName.ToArray(GetType(String)), String())
                Me.JName1 = DirectCast(alJName1.ToArray(GetType(String)), String())
                Me.JName2 = DirectCast(alJName2.ToArray(GetType(String)), String())
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Removes rows FromIndex to ToIndex inclusive and appends as many blank rows, so 51
        ''' entries remain. Example: FromIndex 2 and ToIndex 4 remove 3 rows, later rows move up
        ''' three places, 3 blanks are added at the end and intCRLTMAX drops by 3.
        ''' </summary>
        Public Function RemoveRange(ByVal FromIndex As Short, ByRef ToIndex As Short) As Boolean
            Try
                Dim alCRLT As New ArrayList(Me.CRLT)
                Dim alJName As New ArrayList(Me.JName)
                Dim alJName1 As New ArrayList(Me.JName1)
                Dim alJName2 As New ArrayList(Me.JName2)
                ' ToIndex is clamped to the last used row, and the clamped value goes back to the
                ' caller through ByRef.
                If ToIndex > Me.intCRLTMAX Then ToIndex = CShort(Me.intCRLTMAX)
                Dim iCount As Short = CShort(ToIndex - FromIndex + 1)
                alCRLT.RemoveRange(FromIndex, iCount)
                alJName.RemoveRange(FromIndex, iCount)
                alJName1.RemoveRange(FromIndex, iCount)
                alJName2.RemoveRange(FromIndex, iCount)
                ' The ConvertAll source is an empty array of the right length; its items are
                ' ignored and each becomes a new blank value.
                alCRLT.AddRange(Array.ConvertAll(Of tblCRLT, tblCRLT)(New tblCRLT(iCount - 1) {}, Function() New tblCRLT(True)))
                alJName.AddRange(Array.ConvertAll(Of String, String)(New String(iCount - 1) {}, Function() New String(" "c, 16)))
                alJName1.AddRange(Array.ConvertAll(Of String, String)(New String(iCount - 1) {}, Function() New String(" "c, 16)))
                alJName2.AddRange(Array.ConvertAll(Of String, String)(New String(iCount - 1) {}, Function() New String(" "c, 16)))
                Me.CRLT = DirectCast(alCRLT.ToArray(GetType(tblCRLT)), tblCRLT())
                Me.JName = DirectCast(alJName.ToArray(GetType(String)), String())
                Me.JName1 = DirectCast(alJName1.ToArray(GetType(String)), String())
                Me.JName2 = DirectCast(alJName2.ToArray(GetType(String)), String())
                Me.intCRLTMAX -= iCount
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Multiplies each row's intC, intR, intL and intT by the matching field of tbCRLT, so a 0
        ''' in the mask clears that field in every row and a 1 keeps it; a mask with intT 0 clears
        ''' intT in all rows. The lambda changes a copy of each row, which is why ConvertAll's
        ''' result is assigned back. A missing array goes to Initialize instead. Returns -1 on
        ''' success, 0 on an exception.
        ''' </summary>
        Public Function DeadOrAliveCRLT(ByVal tbCRLT As tblCRLT) As SByte
            Try
                If Me.CRLT IsNot Nothing Then
                    Me.CRLT = Array.ConvertAll(Of tblCRLT, tblCRLT)(Me.CRLT, Function(tcrlt As tblCRLT) As tblCRLT
                                                                             tcrlt.intC *= tbCRLT.intC
                                                                             tcrlt.intR *= tbCRLT.intR
                                                                             tcrlt.intL *= tbCRLT.intL
                                                                             tcrlt.intT *= tbCRLT.intT
                                                                             Return tcrlt
                                                                         End Function)
                Else
                    Me.Initialize()
                End If
                Return -1
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Repairs the structure after loading: the CRLT and name arrays are set to 51 entries,
        ''' missing names (and empty ones, which the Nothing comparison also matches) become 16
        ''' spaces, the grid grows to the globals, and the JYU arrays and each row's jFlg array are
        ''' sized.
        ''' </summary>
        Public Sub Initialize()
            Me.iOPT.Initialize()
            ReDim Preserve Me.CRLT(50)
            ReDim Preserve Me.JName(50)
            Dim j As Byte
            ReDim Preserve Me.JName1(50)
            ReDim Preserve Me.JName2(50)
            Me.JName = Array.ConvertAll(Of String, String)(Me.JName, Function(strs As String) As String
                                                                         If strs = Nothing Then strs = "                "
                                                                         Return strs
                                                                     End Function)
            Me.JName1 = Array.ConvertAll(Of String, String)(Me.JName1, Function(strs As String) As String
                                                                           If strs = Nothing Then strs = "                "
                                                                           Return strs
                                                                       End Function)
            Me.JName2 = Array.ConvertAll(Of String, String)(Me.JName2, Function(strs As String) As String
                                                                           If strs = Nothing Then strs = "                "
                                                                           Return strs
                                                                       End Function)
            Me.JYU.Initialize()
            ' Runs over all 51 rows whether or not they are in use, giving each jFlg 33 slots;
            ' ReDim Preserve keeps each row's existing flags.
            For j = 0 To 50
                ReDim Preserve Me.CRLT(j).jFlg(32)
            Next j
        End Sub

        ''' <summary>
        ''' Returns rows FromIndex to ToIndex as new entries, or Nothing when ToIndex is below
        ''' FromIndex. A FromIndex of 0 is raised to 1 and passed back to the caller. Example:
        ''' FromIndex 0 and ToIndex 3 become rows 1 to 3 in a three-entry array.
        ''' </summary>
        Public Function ConvertToJyugyo(ByRef FromIndex As Short, ByVal ToIndex As Short) As TblAllJYUGYO()
            Dim JArray() As TblAllJYUGYO
            Dim iIndex As Short
            If ToIndex - FromIndex < 0 Then
                Return Nothing
            Else
                If FromIndex = 0 Then FromIndex = 1
                ' The size uses the raised FromIndex, so the array holds exactly one entry per
                ' converted row.
                JArray = New TblAllJYUGYO(ToIndex - FromIndex) {}
                JArray = Array.ConvertAll(Of TblAllJYUGYO, TblAllJYUGYO)(JArray, Function() New TblAllJYUGYO(True))
                For y As Short = FromIndex To ToIndex
                    JArray(iIndex).CRLT(0) = Me.CRLT(y).Clones()
                    JArray(iIndex).numMAX = Me.JYU.numMAX
                    ' Slots 1 to numMAX of each entry get HOPT 10, and Jnum and Knum equal to the
                    ' slot number; slot 0 keeps whatever the new entry holds.
                    For k As Short = 1 To CShort(Me.JYU.numMAX)
                        JArray(iIndex).intHOPT(k) = 10
                        JArray(iIndex).intJnum(k) = k
                        JArray(iIndex).intKnum(k) = k
                    Next k
                    JArray(iIndex).strName = Me.JName(y)
                    JArray(iIndex).strName1 = Me.JName1(y)
                    JArray(iIndex).strName2 = Me.JName2(y)
                    iIndex += 1S
                Next y
                Return JArray
            End If
        End Function

        ''' <summary>
        ''' Writes the entries back as rows from FromIndex, raised to 1 when it is 0 or negative.
        ''' Each row is a clone of the entry's first CRLT, passed through ConvertMax with this
        ''' structure's numMAX. intCRLTMAX is raised to the last written row but never lowered.
        ''' Example: FromIndex 5 with three entries fills rows 5 to 7 and makes intCRLTMAX at least
        ''' 7. FromIndex plus the entry count must stay within 51 rows.
        ''' </summary>
        Public Sub ConvertFromJyugyo(ByRef JArray() As TblAllJYUGYO, ByVal FromIndex As Integer)
            If FromIndex > 0 Then
            Else
                FromIndex = 1
            End If
            Dim iIndex As Short = CShort(FromIndex)
            For Each tbj As TblAllJYUGYO In JArray
                Me.JName(iIndex) = tbj.strName
                Me.JName1(iIndex) = tbj.strName1
                Me.JName2(iIndex) = tbj.strName2
                Me.CRLT(iIndex) = tbj.CRLT(0).Clones()
                Me.CRLT(iIndex).ConvertMax(Me.JYU.numMAX)
                iIndex += 1S
            Next
            If Me.intCRLTMAX < FromIndex + JArray.Length - 1 Then Me.intCRLTMAX = FromIndex + JArray.Length - 1
        End Sub
    End Structure

    'クラス・レッスン・高級教室・先生時間割の宣言  
    Public Structure tblINDH
        ''' <summary>
        ''' Eleven slots each, indices 0 to 10. INumFind and INumARFind read slot 0 of intNum as the
        ''' number of used slots and treat only indices from 1 up as entries; a 0 value marks an
        ''' empty slot.
        ''' </summary>
        Public intNum() As Short
        Public intKnum() As Short

        ''' <summary>
        ''' Position kept by the failing path of INumFind; Clones does not carry it over.
        ''' </summary>
        Public IntNumS As Byte  '選択された場所を記憶させていく


        ''' <summary>
        ''' Both arrays must exist with at least 11 slots.
        ''' </summary>
        Public Sub ClearAll()
            Array.Clear(intNum, 0, 10 + 1)
            Array.Clear(intKnum, 0, 10 + 1)
        End Sub

        ''' <summary>
        ''' Searches intNum for num. A match at index 1 or above returns True with i set to it and
        ''' leaves IntNumS alone. Otherwise i becomes a fallback position that moves one step per
        ''' failed call and is stored in IntNumS.
        ''' </summary>
        Public Function INumFind(ByVal num As Integer, ByRef i As Integer) As Boolean
            '存在している枠は、0ならば完全な空き
            i = Array.FindLastIndex(intNum, Function(ii As Integer) As Boolean
                                                Return If(ii = num, True, False)
                                            End Function)
            If i > 0 Then Return True

            '存在している枠は、0ならば完全な空き
            i = Array.FindLastIndex(intNum, Function(ii As Integer) ii <> 0)
            ' Example: intNum 3,7,9,4,0,... with IntNumS 0 gives last non-zero index 3, which
            ' drops to 2. The next failure, with IntNumS 2, finds 3 above 2 and gives 1. With
            ' IntNumS 1, index 3 is used unchanged. If nothing past slot 1 is filled, i is 1.
            If i > 1 Then
                '失敗の場所を最後の場所にする
                If Me.IntNumS > 1 AndAlso i > Me.IntNumS Then
                    i = Me.IntNumS - 1
                ElseIf Me.IntNumS = 1 Then

                Else
                    i = i - 1
                End If
            Else
                i = 1
            End If
            Me.IntNumS = CByte(i)

            Return False
        End Function

        ''' <summary>
        ''' Quick test: False for a non-positive num or an empty count slot, otherwise True only
        ''' when num sits at index 1 or above.
        ''' </summary>
        Public Function INumFind(ByVal num As Short) As Boolean
            If num <= 0 Then Return False
            If intNum(0) <= 0 Then Return False
            '存在している枠は、0ならば完全な空き
            Dim i As Integer = Array.FindLastIndex(intNum, Function(ii As Integer) ii = num)
            If i > 0 Then Return True

            Return False
        End Function

        ''' <summary>
        ''' True when any value in slots 1 to intNum(0) also appears in slots 1 to ARnum(0) of
        ''' ARnum; zeros in intNum are skipped. Example: intNum 2,5,8 and ARnum 3,1,8,4 share 8, so
        ''' the result is True. A lambda inside a structure cannot read Me, so the scan runs on a
        ''' local copy of intNum.
        ''' </summary>
        Public Function INumARFind(ByVal ARnum() As Short) As Boolean

            Dim IdotNum() As Short = CType(Me.intNum.Clone, Short())
            Dim ARnumMRO As Boolean = False
            Dim iMATCH As Short = 0
            Dim i As Short = 0
            Array.ForEach(Of Short)(IdotNum, Sub(EEE)  '講座時間割を１つずつ示す
                                                 ' iMATCH and i track the current position in each
                                                 ' array, so slot 0, read as the count, is never
                                                 ' compared as a value.
                                                 If iMATCH > 0 AndAlso Not ARnumMRO = True AndAlso iMATCH <= IdotNum(0) AndAlso EEE > 0 Then
                                                     i = 0
                                                     Array.ForEach(Of Short)(ARnum, Sub(EEE2)  'クラス時間割人数だけ展開
                                                                                  If i > 0 AndAlso Not ARnumMRO = True AndAlso Not i > ARnum(0) Then
                                                                                      If EEE = EEE2 Then
                                                                                          ARnumMRO = True
                                                                                      End If
                                                                                  End If
                                                                                  i += 1S
                                                                              End Sub)
                                                 End If
                                                 iMATCH += 1S
                                             End Sub)

            Return ARnumMRO
        End Function

        ''' <summary>
        ''' Same rule as INumFind, applied to intKnum: only a match at index 1 or above counts, and
        ''' i is -1 when num is absent.
        ''' </summary>
        Public Function IKnumFind(ByVal num As Integer, Optional ByRef i As Integer = 0) As Boolean
            '存在している枠は、0ならば完全な空き
            i = Array.FindLastIndex(intKnum, Function(ii As Integer) ii = num)

            If i <> 0 AndAlso i > 0 Then Return True
            Return False
        End Function

        ''' <summary>
        ''' The Boolean only selects this overload; both arrays get 11 zeroed slots.
        ''' </summary>
        Public Sub New(ByVal reNew As Boolean)
            ReDim intNum(10)
            ReDim intKnum(10)
        End Sub
        ''' <summary>
        ''' Keeps existing values, allocating missing arrays and padding or trimming them to 11
        ''' slots.
        ''' </summary>
        Public Sub Initialize()
            ReDim Preserve intNum(10)
            ReDim Preserve intKnum(10)
        End Sub

        ''' <summary>
        ''' インスタンスのコピを作成する
        ''' </summary>
        ''' <returns>インスタンスのコピなので上書可</returns>
        ''' <remarks>
        ''' ＣＬＥＳＳクラスの時間割データ、レッスンの時間割
        ''' 先生の時間割、教室の時間割のコピーなので上書に使用する
        ''' </remarks>
        Public Function Clones() As tblINDH
            ' Copies into fresh 11-slot arrays, so the source arrays may be at most 11 slots long;
            ' IntNumS starts at 0 in the copy.
            Dim cloned As tblINDH
            cloned = New Define.tblINDH(True)
            Array.Copy(Me.intNum, cloned.intNum, Me.intNum.Length)
            Array.Copy(Me.intKnum, cloned.intKnum, Me.intKnum.Length)
            Return cloned
        End Function

    End Structure

    Public Sub InitTbINDH(ByRef tbl() As tblINDH)
        Dim i As Integer
        For i = 0 To tbl.Length - 1 Step 1
            tbl(i).Initialize()
        Next i
    End Sub

    Public Function tinDHClones(ByVal target As tblINDH) As tblINDH
        Return target.Clones
    End Function

    ''' <summary>
    ''' Per-cell record with two 11-slot arrays, a count and five flags held as Bytes; its Find
    ''' methods share tblINDH's rule that only a match at index 1 or above counts.
    ''' </summary>
    Public Structure tblINDH2
        Public intJnum() As Short
        Public intHOPT() As Short
        Public iBADCount As Byte
        Public iBadFLG1 As Byte
        Public iBadFLG2 As Byte
        Public iBadFLG3 As Byte
        Public iBadFLG4 As Byte
        Public iBadFLG5 As Byte

        ''' <summary>
        ''' The arrays must exist with at least 11 slots; the count and all five flags return to 0.
        ''' </summary>
        Public Sub ClearAll()
            Array.Clear(intJnum, 0, 10 + 1)
            Array.Clear(intHOPT, 0, 10 + 1)
            Me.iBADCount = 0
            Me.iBadFLG1 = 0
            Me.iBadFLG2 = 0
            Me.iBadFLG3 = 0
            Me.iBadFLG4 = 0
            Me.iBadFLG5 = 0
        End Sub

        Public Sub New(ByVal reNew As Boolean)
            ReDim intJnum(10)
            ReDim intHOPT(10)
        End Sub
        ''' <summary>
        ''' Finds the last slot whose value appears anywhere in num. Example: intJnum 0,4,6 and num
        ''' 6,9 give i 2 and True.
        ''' </summary>
        Public Function JnumFind(ByVal num() As Short, Optional ByRef i As Integer = 0) As Boolean

            '存在している枠は、0ならば完全な空き
            i = Array.FindLastIndex(intJnum, Function(ii As Integer) As Boolean
                                                 Return Array.Exists(num, Function(iii As Short) ii = iii)
                                             End Function)

            If i <> 0 AndAlso i > 0 Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Single-value form; i is -1 when num is absent.
        ''' </summary>
        Public Function JnumFind(ByVal num As Integer, Optional ByRef i As Integer = 0) As Boolean

            '存在している枠は、0ならば完全な空き
            i = Array.FindLastIndex(intJnum, Function(ii As Integer) ii = num)

            If i <> 0 AndAlso i > 0 Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Same search on intHOPT; i reports the slot found.
        ''' </summary>
        Public Function HOPTFind(ByVal num As Integer, Optional ByRef i As Integer = 0) As Boolean

            '存在している枠は、0ならば完全な空き
            i = Array.FindLastIndex(intHOPT, Function(ii As Integer) ii = num)

            If i <> 0 AndAlso i > 0 Then Return True
            Return False
        End Function

        ''' <summary>
        ''' i is taken by value here, so unlike HOPTFind the caller learns only whether num is
        ''' present.
        ''' </summary>
        Public Function HOPTPredict(ByVal num As Integer, Optional ByVal i As Integer = 0) As Boolean

            '存在している枠は、0ならば完全な空き
            i = Array.FindLastIndex(intHOPT, Function(ii As Integer) ii = num)

            If i <> 0 AndAlso i > 0 Then Return True
            Return False
        End Function

        ''' <summary>
        ''' True unless some slot, slot 0 included, holds one of the eight values 20 to 23 or 40 to
        ''' 43; every other value passes. Example: 0,10,21 fails because of 21.
        ''' </summary>
        Public Function HOPTsafe() As Boolean

            '存在している枠は、0ならば完全な空き
            Dim predicate As Predicate(Of Short)
            predicate = Function(hpt As Short) As Boolean
                            Select Case hpt
                                Case 0, 10, 11, 12, 13, 30, 31, 32, 33 : Return True
                                Case 20, 21, 22, 23, 40, 41, 42, 43 : Return False
                                Case Else : Return True
                            End Select
                        End Function

            Return Array.TrueForAll(Of Short)(Me.intHOPT, predicate)
        End Function
        ''' <summary>
        ''' Same test, but also reports in LIndex the last non-zero slot, or -1 when every slot is
        ''' 0.
        ''' </summary>
        Public Function HOPTsafe(ByRef LIndex As Integer) As Boolean

            '存在している枠は、0ならば完全な空き
            Dim predicate As Predicate(Of Short)
            LIndex = Array.FindLastIndex(Of Short)(intHOPT, Function(hpt) hpt <> 0)

            predicate = Function(hpt As Short) As Boolean
                            Select Case hpt
                                Case 0, 10, 11, 12, 13, 30, 31, 32, 33 : Return True
                                Case 20, 21, 22, 23, 40, 41, 42, 43 : Return False
                                Case Else : Return True
                            End Select
                        End Function

            Return Array.TrueForAll(Of Short)(Me.intHOPT, predicate)
        End Function
        ''' <summary>
        ''' Allocates missing arrays and pads or trims both to 11 slots, keeping values.
        ''' </summary>
        Public Sub Initialize()
            ReDim Preserve intJnum(10)
            ReDim Preserve intHOPT(10)
        End Sub
        ''' <summary>
        ''' MemberwiseClone carries the count and flags across, and the two arrays are cloned so the
        ''' copy can be edited apart from the source.
        ''' </summary>
        Public Function Clones() As tblINDH2
            Dim cloned As tblINDH2
            cloned = DirectCast(Me.MemberwiseClone(), tblINDH2)
            cloned.intJnum = CType(Me.intJnum.Clone, Short())
            cloned.intHOPT = CType(Me.intHOPT.Clone, Short())
            Return cloned
        End Function

    End Structure

    ''' <summary>
    ''' Fixed 13 by 17 grid of tblINDH cells, one per day and hour, each with its own 11-slot
    ''' arrays.
    ''' </summary>
    Public Structure tblIN
        Public DDHH(,) As tblINDH

        ''' <summary>
        ''' Every cell is built with New(True), so no two cells share arrays; a cell made any other
        ''' way would start with Nothing arrays.
        ''' </summary>
        Public Sub New(ByVal reNew As Boolean)
            DDHH = New tblINDH(,) {
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)},
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)},
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)},
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)},
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)},
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)},
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)},
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)},
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)},
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)},
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)},
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)},
                {New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True), New tblINDH(True)}
            }
        End Sub

        ''' <summary>
        ''' A missing grid is created by ReDim Preserve with cells whose arrays are Nothing, and the
        ''' loop then gives each cell its 11 slots; updating DDHH(i, j) in place works because array
        ''' elements are variables, not copies.
        ''' </summary>
        Public Sub Initialize()
            ReDim Preserve DDHH(12, 16)
            Dim i, j As Integer
            For i = 0 To 12 Step 1
                For j = 0 To 16 Step 1
                    DDHH(i, j).Initialize()
                Next j
            Next i
        End Sub
    End Structure

    ''' <summary>
    ''' Same 13 by 17 layout as tblIN, with tblINDH2 cells.
    ''' </summary>
    Public Structure tblIN2
        Public DDHH(,) As tblINDH2

        Public Sub New(ByVal reNew As Boolean)
            DDHH = New tblINDH2(,) {
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)},
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)},
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)},
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)},
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)},
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)},
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)},
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)},
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)},
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)},
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)},
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)},
                {New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True), New tblINDH2(True)}
            }
        End Sub

        Public Sub Initialize()
            ReDim Preserve DDHH(12, 16)
            Dim i, j As Byte
            For i = 0 To 12 Step 1
                For j = 0 To 16 Step 1
                    DDHH(i, j).Initialize()
                Next j
            Next i
        End Sub
        ''' <summary>
        ''' Starts from a fresh grid and replaces each cell with a deep copy of the source cell, so
        ''' only days 0 to 12 and hours 0 to 16 are copied.
        ''' </summary>
        Public Function Clones() As tblIN2
            Dim cloned As New tblIN2(True)
            Dim i, j As Byte
            For i = 0 To 12 Step 1
                For j = 0 To 16 Step 1
                    cloned.DDHH(i, j) = Me.DDHH(i, j).Clones()
                Next j
            Next i
            Return cloned
        End Function

    End Structure

    Public sjEditFlg As tblSSJJ '選択された授業時限を記録する//-編集フラグ　0;新規　１：データロード後編集
    Public giJIDJS As Integer '仮入力で強制的に空き先生に中断された授業の記録用 20110806 1;小中共通　２：小２限目　3:小３～中１　4:中２～　5:中３～ 6：授業変更情報
    Public giJIDJJ As Integer '仮入力で強制的に空き中級教室に中断された授業の記録用 20110806 1;小中共通　２：小２限目　3:小３～中１　4:中２～　5:中３～ 6：授業変更情報
    Public giJIDSS As Integer '仮入力で強制的に空き講座に中断された授業の記録用 20110806 1;小中共通　２：小２限目　3:小３～中１　4:中２～　5:中３～ 6：授業変更情報

    Public gSPFlg As Integer    'グレード　小１～小６　0　　中学　１　　－２０１４・１１・０６必要なし－20110824仮入力で空き高級教室を制約SPの通常・推奨に含めない　　
    Public gSPFlg2 As Integer    'グレード　小１～小６　0　　中学　１　　－２０１４・１１・０６必要なし－20110824仮入力で空き高級教室を制約SPの通常・推奨に含めない　　
    Public gSPFlgS As Integer    'グレード　小１～小６　0　　中学　１　　－２０１４・１１・０６必要なし－20110824仮入力で空き高級教室を制約SPの通常・推奨に含めない　　
    Public gSPFlgDG As Integer    'データ管理モード

    Public gintFRAME As Integer '表示するフレームを変える
    Public gintEnableFLG As Integer '操作をすることの制御
    Public gintShiteFLG As Integer '指定時限数

    Public gintKaigiCNT As Integer 'On Timer 1を戦略判断の間だけ使えばいいように制御

    Public intTjunMaxMAX As Integer
    Public gintCNO As Integer
    Public gintRNO As Integer
    Public gintLNO As Integer
    Public gintTNO As Integer

    Public gintCores As Integer

    ''' <summary>
    ''' Builds grids only for entries that have none; existing grids are kept as they are.
    ''' </summary>
    Public Sub InitTbIN(ByRef tbl() As tblIN)
        Dim i As Integer
        For i = 0 To tbl.Length - 1 Step 1
            If tbl(i).DDHH Is Nothing Then tbl(i).Initialize()
        Next i
    End Sub

    ''' <summary>
    ''' Brings the class, room, lesson and teacher timetables up to gintDay and gintHour and clears
    ''' them. Each parallel iteration writes its own set of globals. An entry without a grid gets a
    ''' new one; otherwise missing days and hours are appended as new cells, days past gintDay are
    ''' kept, and each cell in range has its four arrays zeroed. The Hn copies, where present, are
    ''' extended but not cleared, and errors while extending them are ignored.
    ''' </summary>
    Public Sub ReDimIN()
        Parallel.For(0, 4, Sub(i As Integer)
            Select Case i
                Case 0
                    InClass2020 = Array.ConvertAll(Of tblIN2020, tblIN2020)(InClass2020,
                        Function(tib As tblIN2020) As tblIN2020
                            If tib.DDHH Is Nothing Then
                                Return New tblIN2020(True)
                            Else
                                For j As Integer = 0 To gintDay
                                    ' Example: with gintDay 5 and a four-day grid (days 0 to 3),
                                    ' days 4 and 5 are appended, each with gintHour + 1 new cells,
                                    ' so the hour check below finds them long enough.
                                    If tib.DDHH.Length <= j Then
                                        Array.Resize(Of tblINDH2020())(tib.DDHH, j + 1)
                                        tib.DDHH(j) = New tblINDH2020(gintHour) {}
                                        tib.DDHH(j) = Array.ConvertAll(Of tblINDH2020, tblINDH2020)(tib.DDHH(j), Function(tibdh) New tblINDH2020(True))
                                    End If

                                    For k As Integer = 0 To gintHour
                                        ' An existing day shorter than gintHour + 1 gets its
                                        ' missing hours appended one at a time.
                                        If tib.DDHH(j).Length <= k Then
                                            Array.Resize(Of tblINDH2020)(tib.DDHH(j), k + 1)
                                            tib.DDHH(j)(k) = New tblINDH2020(True)
                                        End If
                                        ' Clearing in place keeps the cell arrays and their
                                        ' lengths; only cells within days 0 to gintDay and hours 0
                                        ' to gintHour are cleared.
                                        Array.Clear(tib.DDHH(j)(k).intNum, 0, tib.DDHH(j)(k).intNum.Length)
                                        Array.Clear(tib.DDHH(j)(k).intJnum, 0, tib.DDHH(j)(k).intJnum.Length)
                                        Array.Clear(tib.DDHH(j)(k).intKnum, 0, tib.DDHH(j)(k).intKnum.Length)
                                        Array.Clear(tib.DDHH(j)(k).intHOPT, 0, tib.DDHH(j)(k).intHOPT.Length)
                                    Next k
                                Next j
                                Return tib
                            End If
                        End Function)

                    Try
                        ' A Hn copy that is not set is skipped; otherwise it is grown like the
                        ' main grid but keeps its values.
                        If Not HnClass2020 Is Nothing Then
                            HnClass2020 = Array.ConvertAll(Of tblIN2020, tblIN2020)(HnClass2020,
                                Function(tib As tblIN2020) As tblIN2020
                                    If tib.DDHH Is Nothing Then
                                        Return New tblIN2020(True)
                                    Else
                                        For j As Integer = 0 To gintDay
                                            If tib.DDHH.Length <= j Then
                                                Array.Resize(Of tblINDH2020())(tib.DDHH, j + 1)
                                                tib.DDHH(j) = New tblINDH2020(gintHour) {}
                                                tib.DDHH(j) = Array.ConvertAll(Of tblINDH2020, tblINDH2020)(tib.DDHH(j), Function(tibdh) New tblINDH2020(True))
                                            End If

                                            For k As Integer = 0 To gintHour
                                                If tib.DDHH(j).Length <= k Then
                                                    Array.Resize(Of tblINDH2020)(tib.DDHH(j), k + 1)
                                                    tib.DDHH(j)(k) = New tblINDH2020(True)
                                                End If
                                            Next k
                                        Next j
                                        Return tib
                                    End If
                                End Function)
                        End If
                    Catch ex As Exception
                    End Try

                Case 1
                    ' Room grids get the same growth and clearing as the class grids.
                    InRoom2020 = Array.ConvertAll(Of tblIN2020, tblIN2020)(InRoom2020,
                        Function(tib As tblIN2020) As tblIN2020
                            If tib.DDHH Is Nothing Then
                                Return New tblIN2020(True)
                            Else
                                For j As Integer = 0 To gintDay
                                    If tib.DDHH.Length <= j Then
                                        Array.Resize(Of tblINDH2020())(tib.DDHH, j + 1)
                                        tib.DDHH(j) = New tblINDH2020(gintHour) {}
                                        tib.DDHH(j) = Array.ConvertAll(Of tblINDH2020, tblINDH2020)(tib.DDHH(j), Function(tibdh) New tblINDH2020(True))
                                    End If

                                    For k As Integer = 0 To gintHour
                                        If tib.DDHH(j).Length <= k Then
                                            Array.Resize(Of tblINDH2020)(tib.DDHH(j), k + 1)
                                            tib.DDHH(j)(k) = New tblINDH2020(True)
                                        End If
                                        Array.Clear(tib.DDHH(j)(k).intNum, 0, tib.DDHH(j)(k).intNum.Length)
                                        Array.Clear(tib.DDHH(j)(k).intJnum, 0, tib.DDHH(j)(k).intJnum.Length)
                                        Array.Clear(tib.DDHH(j)(k).intKnum, 0, tib.DDHH(j)(k).intKnum.Length)
                                        Array.Clear(tib.DDHH(j)(k).intHOPT, 0, tib.DDHH(j)(k).intHOPT.Length)
                                    Next k
                                Next j
                                Return tib
                            End If
                        End Function)

                    Try
                        If Not Define2.HnRoom2020 Is Nothing Then
                            HnRoom2020 = Array.ConvertAll(Of tblIN2020, tblIN2020)(HnRoom2020,
                                Function(tib As tblIN2020) As tblIN2020
                                    If tib.DDHH Is Nothing Then
                                        Return New tblIN2020(True)
                                    Else
                                        For j As Integer = 0 To gintDay
                                            If tib.DDHH.Length <= j Then
                                                Array.Resize(Of tblINDH2020())(tib.DDHH, j + 1)
                                                tib.DDHH(j) = New tblINDH2020(gintHour) {}
                                                tib.DDHH(j) = Array.ConvertAll(Of tblINDH2020, tblINDH2020)(tib.DDHH(j), Function(tibdh) New tblINDH2020(True))
                                            End If

                                            For k As Integer = 0 To gintHour
                                                If tib.DDHH(j).Length <= k Then
                                                    Array.Resize(Of tblINDH2020)(tib.DDHH(j), k + 1)
                                                    tib.DDHH(j)(k) = New tblINDH2020(True)
                                                End If
                                            Next k
                                        Next j
                                        Return tib
                                    End If
                                End Function)
                        End If
                    Catch ex As Exception
                    End Try

                Case 2
                    ' Lesson grids get the same growth and clearing; they have no Hn copy to
                    ' extend.
                    InLesson2020 = Array.ConvertAll(Of tblIN2020, tblIN2020)(InLesson2020,
                        Function(tib As tblIN2020) As tblIN2020
                            If tib.DDHH Is Nothing Then
                                Return New tblIN2020(True)
                            Else
                                For j As Integer = 0 To gintDay
                                    If tib.DDHH.Length <= j Then
                                        Array.Resize(Of tblINDH2020())(tib.DDHH, j + 1)
                                        tib.DDHH(j) = New tblINDH2020(gintHour) {}
                                        tib.DDHH(j) = Array.ConvertAll(Of tblINDH2020, tblINDH2020)(tib.DDHH(j), Function(tibdh) New tblINDH2020(True))
                                    End If

                                    For k As Integer = 0 To gintHour
                                        If tib.DDHH(j).Length <= k Then
                                            Array.Resize(Of tblINDH2020)(tib.DDHH(j), k + 1)
                                            tib.DDHH(j)(k) = New tblINDH2020(True)
                                        End If
                                        Array.Clear(tib.DDHH(j)(k).intNum, 0, tib.DDHH(j)(k).intNum.Length)
                                        Array.Clear(tib.DDHH(j)(k).intJnum, 0, tib.DDHH(j)(k).intJnum.Length)
                                        Array.Clear(tib.DDHH(j)(k).intKnum, 0, tib.DDHH(j)(k).intKnum.Length)
                                        Array.Clear(tib.DDHH(j)(k).intHOPT, 0, tib.DDHH(j)(k).intHOPT.Length)
                                    Next k
                                Next j
                                Return tib
                            End If
                        End Function)

                Case 3
                    ' Teacher grids get the same growth and clearing, followed by the same growth
                    ' for their Hn copy.
                    InTeach2020 = Array.ConvertAll(Of tblIN2020, tblIN2020)(InTeach2020,
                        Function(tib As tblIN2020) As tblIN2020
                            If tib.DDHH Is Nothing Then
                                Return New tblIN2020(True)
                            Else
                                For j As Integer = 0 To gintDay
                                    If tib.DDHH.Length <= j Then
                                        Array.Resize(Of tblINDH2020())(tib.DDHH, j + 1)
                                        tib.DDHH(j) = New tblINDH2020(gintHour) {}
                                        tib.DDHH(j) = Array.ConvertAll(Of tblINDH2020, tblINDH2020)(tib.DDHH(j), Function(tibdh) New tblINDH2020(True))
                                    End If

                                    For k As Integer = 0 To gintHour
                                        If tib.DDHH(j).Length <= k Then
                                            Array.Resize(Of tblINDH2020)(tib.DDHH(j), k + 1)
                                            tib.DDHH(j)(k) = New tblINDH2020(True)
                                        End If
                                        Array.Clear(tib.DDHH(j)(k).intNum, 0, tib.DDHH(j)(k).intNum.Length)
                                        Array.Clear(tib.DDHH(j)(k).intJnum, 0, tib.DDHH(j)(k).intJnum.Length)
                                        Array.Clear(tib.DDHH(j)(k).intKnum, 0, tib.DDHH(j)(k).intKnum.Length)
                                        Array.Clear(tib.DDHH(j)(k).intHOPT, 0, tib.DDHH(j)(k).intHOPT.Length)
                                    Next k
                                Next j
                                Return tib
                            End If
                        End Function)

                    Try
                        If Not Define2.HnTeach2020 Is Nothing Then
                            HnTeach2020 = Array.ConvertAll(Of tblIN2020, tblIN2020)(HnTeach2020,
                                Function(tib As tblIN2020) As tblIN2020
                                    If tib.DDHH Is Nothing Then
                                        Return New tblIN2020(True)
                                    Else
                                        For j As Integer = 0 To gintDay
                                            If tib.DDHH.Length <= j Then
                                                Array.Resize(Of tblINDH2020())(tib.DDHH, j + 1)
                                                tib.DDHH(j) = New tblINDH2020(gintHour) {}
                                                tib.DDHH(j) = Array.ConvertAll(Of tblINDH2020, tblINDH2020)(tib.DDHH(j), Function(tibdh) New tblINDH2020(True))
                                            End If

                                            For k As Integer = 0 To gintHour
                                                If tib.DDHH(j).Length <= k Then
                                                    Array.Resize(Of tblINDH2020)(tib.DDHH(j), k + 1)
                                                    tib.DDHH(j)(k) = New tblINDH2020(True)
                                                End If
                                            Next k
                                        Next j
                                        Return tib
                                    End If
                                End Function)

                        End If
                    Catch ex As Exception
                    End Try

            End Select
        End Sub)
    End Sub

    ''' <summary>
    ''' This and tIN2Clones both take a tblIN2020 and return its own Clones result.
    ''' </summary>
    Public Function tINClones(ByVal Target As tblIN2020) As tblIN2020
        Return Target.Clones
    End Function

    Public Function tIN2Clones(ByVal Target As tblIN2020) As tblIN2020
        Return Target.Clones
    End Function


    ''' <summary>
    ''' Twenty-one entries (indices 0 to 20), the same count as gstrNEN and glngNENColor, each built
    ''' with its arrays already allocated.
    ''' </summary>
    Public tNen() As tblTest = {New tblTest(True), New tblTest(True), New tblTest(True), New tblTest(True), New tblTest(True),
                                New tblTest(True), New tblTest(True), New tblTest(True), New tblTest(True), New tblTest(True),
                                New tblTest(True), New tblTest(True), New tblTest(True), New tblTest(True), New tblTest(True),
                                New tblTest(True), New tblTest(True), New tblTest(True), New tblTest(True), New tblTest(True),
                                New tblTest(True)}
    ''' <summary>
    ''' Fixed-size record: the VBFixedArray and MarshalAs attributes describe LDDHH as 13 by 17 =
    ''' 221 integers and each list as 121 integers, and these must match the sizes that Initialize
    ''' and the constructor allocate.
    ''' </summary>
    Public Structure tblTest
        Public iNen As Integer
        Public sNEN As String
        <VBFixedArray(12, 16)> <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=221)>
        Public LDDHH(,) As Integer
        <VBFixedArray(120)> <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=121)>
        Public iCC() As Integer
        <VBFixedArray(120)> <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=121)>
        Public iLL() As Integer
        <VBFixedArray(120)> <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=121)>
        Public iTT() As Integer
        Public CC As Integer                '-2008/07/22  C#ExcelInOut() からの移植
        Public RR As Integer

        ''' <summary>
        ''' Allocates missing arrays at the fixed sizes and pads or trims existing ones to those
        ''' sizes, keeping values.
        ''' </summary>
        Public Sub Initialize()
            ReDim Preserve LDDHH(12, 16)
            ReDim Preserve iCC(120)
            ReDim Preserve iLL(120)
            ReDim Preserve iTT(120)
        End Sub
        Public Sub New(ByVal reNew As Boolean)
            ReDim LDDHH(12, 16)
            ReDim iCC(120)
            ReDim iLL(120)
            ReDim iTT(120)
        End Sub

        ''' <summary>
        ''' All four arrays are cloned; iNen, sNEN, CC and RR come across through MemberwiseClone.
        ''' </summary>
        Public Function Clones() As tblTest
            Dim cloned As tblTest
            cloned = DirectCast(Me.MemberwiseClone(), tblTest)
            cloned.LDDHH = CType(Me.LDDHH.Clone, Integer(,))
            cloned.iCC = CType(Me.iCC.Clone, Integer())
            cloned.iLL = CType(Me.iLL.Clone, Integer())
            cloned.iTT = CType(Me.iTT.Clone, Integer())
            Return cloned
        End Function

    End Structure
    ''' <summary>
    ''' Only entries without LDDHH are initialized; an entry that has LDDHH but lacks a list is left
    ''' as it is.
    ''' </summary>
    Public Sub InitTbTest(ByRef tbl() As tblTest)
        Dim i As Integer
        For i = 0 To tbl.Length - 1 Step 1
            If tbl(i).LDDHH Is Nothing Then tbl(i).Initialize()
        Next i

    End Sub

    Public Function tTestClones(ByVal target As tblTest) As tblTest
        Dim cloned As tblTest = target.Clones

        Return cloned

    End Function

    Public Structure tblSSJJ
        Public iSJFlg As Integer
        Public iSS As Integer
        Public iJJ As Integer
        Public iRFlg As Integer 'F0-20150411改行
    End Structure

    Public SAViewFLG(6) As Integer  '各クラスのViewFLG保持用配列   01.1.20（例、SAViewFLG(0,0,だいみっくなFlgCount)）

    Public gintGakko(6) As Integer  '学校種（例、SAViewFLG(0,0,だいみっくなFlgCount)）
    Public gstrGakkoFLG As String   '登録学校　省略名

    Public gintFontRatio As Integer     'フォントの大きさをグレードにあわせて自動変更のためのRatio
    Public gintFontRatiov2 As Integer     'フォントの大きさをグレードにあわせて自動変更のためのRatio


    Public gintFontRatioS As Integer
    Public gintFontRatioJ As Integer
    Public gintFontRatioT As Integer
    Public gintFontRatioL As Integer
    Public gintFontRatioC As Integer
    Public gintFontRatioR As Integer

    Public GSngSysFntHRatio As Single
    Public gintResolution As Integer
    Public gstrAplPath As String


    Public GintLoopCounts As Integer    '状処理回数記録用-2015/12/07

    ' 各種カラーフラグ
    Public gTeachAFLG As Integer
    Public gClassAFLG As Integer
    Public gLessonAFLG As Integer
    Public gRoomAFLG As Integer

    Public gintCColorFlg As Integer
    Public gintRColorFlg As Integer
    Public gintLColorFlg As Integer
    Public gintTColorFlg As Integer
    Public gintSColorFlg As Integer
    Public gintJColorFlg As Integer

    Public TCHGFlg3 As Integer
    Public CCHGFlg3 As Integer
    Public LCHGFlg3 As Integer
    Public RCHGFlg3 As Integer

End Module

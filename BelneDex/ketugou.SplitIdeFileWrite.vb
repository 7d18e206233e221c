' Saves the whole in-memory timetable state to a Shift_JIS text file of comma-separated lines, or
' hands files ending in .idex to funBunIdexFile. The sections are written in a fixed order:
' header, options, then the class, room, lesson, teacher, SJYUGYO and JUGYO master records, then
' the per-slot J- grids. Each section opens with a quoted marker followed by a number, so a reader
' must take them in the same order. Several records' option blocks and flag arrays are changed in
' place before they are written, so saving also changes the module's shared state. Any runtime
' error goes to one handler, which shows a message and can let the user pick another folder and
' Resume.
Option Strict Off
Option Explicit On
Imports System.IO
Imports VB = Microsoft.VisualBasic
Partial Module ketugou
	
	''' <summary>
	''' Returns a Short status that starts at 1, becomes 0 once the output file is open, and takes
	''' the VB error number for errors other than access denial. The counts such as MintClass and
	''' MintDay are upper indexes, so each loop over them writes count+1 entries.
	''' </summary>
	Public Function funBunIdeFile(ByVal FileName As String) As Short
        Dim cls, Ro, les As Short
        Dim ddd, hhh, kkk As Short
        Dim inc As Short
        ' p1 holds the one-character same-time flag built for each teacher record.
        Dim p1 As String

        ' Files with the .idex extension are written by funBunIdexFile instead; its result is cast
        ' to Short and nothing below runs.
        If System.IO.Path.GetExtension(FileName) = ".idex" Then
            Return CShort(funBunIdexFile(FileName, False))
        End If

        '0=正常、1=中止
        funBunIdeFile = 1
        ' While je is True the call returns 1 without touching the file; the exits further down
        ' set je back to False.
        If je Then Return funBunIdeFile


        ' GetDirectoryName gives an empty string for a bare file name, which Directory.Exists
        ' reports as missing, so such a name is refused here with status 1.
        If Not System.IO.Directory.Exists(Path.GetDirectoryName(FileName)) Then
            MsgBox("保存先のフォルダを参照できません。指定しなおしてください。")
            Exit Function
        End If

        ' From here any runtime error jumps to ErrHandler, including one raised by the
        ' StreamWriter constructor or by any WriteLine.
        On Error GoTo ErrHandler

        ' False overwrites any existing file rather than appending, and the text is encoded as
        ' Shift_JIS.
        Dim stw As New System.IO.StreamWriter(FileName, False, System.Text.Encoding.GetEncoding("shift_jis"))
        ' Lines end in CR LF whatever the system's own line end: the readers split on it.
        stw.NewLine = vbCrLf
        '出力モード、カンマ、ダブルコーテーションで上書き
        funBunIdeFile = 0
        ' The first line holds fixed numeric fields written as they stand, then today's date and
        ' the current time as quoted strings; the / in the date pattern is the culture's date
        ' separator.
        stw.WriteLine("2000,0,0,""" & Format(Today, "yyyy/MM/dd") & _
                     """,""" & Format(TimeOfDay, "HH:mm:ss") & """,0")

        ' Each section starts with a quoted marker followed by a number: a literal 0 for HEAD and
        ' OPTION, and the section's upper index for the later sections.
        stw.WriteLine("""HEAD:"",0")
        ' Only gintGakko(1) through gintGakko(6) are written, so index 0 is not stored; gstrGName
        ' ends the line as a quoted field.
        stw.WriteLine("" & gintGakko(1) & "," & gintGakko(2) & "," & gintGakko(3) & "," & gintGakko(4) & _
                      "," & gintGakko(5) & "," & gintGakko(6) & ",""" & gstrGName & """")
        stw.WriteLine("""" & gstrJName & """," & gintHiruyasumi)

        '日数項目
        stw.WriteLine("" & MintDay & ",""" & MstrDay(1) & """,""" & MstrDay(2) & """,""" & MstrDay(3) & _
                      """,""" & MstrDay(4) & """,""" & MstrDay(5) & """,""" & MstrDay(6) & """,""" & MstrDay(7) & _
                      """,""" & MstrDay(8) & """,""" & MstrDay(9) & """,""" & MstrDay(10) & _
                      """,""" & MstrDay(11) & """,""" & MstrDay(12) & """,""" & MstrDay(13) & """,""" & MstrDay(14) & """")
        '時限項目
        stw.WriteLine("" & MintHour & ",""" & MstrHour(1) & """,""" & MstrHour(2) & """,""" & MstrHour(3) & _
                      """,""" & MstrHour(4) & """,""" & MstrHour(5) & """,""" & MstrHour(6) & """,""" & MstrHour(7) & _
                      """,""" & MstrHour(8) & """,""" & MstrHour(9) & """,""" & MstrHour(10) & _
                      """,""" & MstrHour(11) & """,""" & MstrHour(12) & """,""" & MstrHour(13) & """,""" & MstrHour(14) & """,""" & MstrHour(15) & """,""" & MstrHour(16) & """")

        '基本名称項目
        stw.WriteLine("""" & fstrMiNMComp(MintKihon) & """")

        'KAM以降
        stw.WriteLine("""OPTION:"",0")
        ' The upper index comes first, then rows 0 to gintOPTKamMAX. A value of 3 gives four rows,
        ' each with four fields for first-dimension indexes 0 to 3.
        stw.WriteLine("" & gintOPTKamMAX)
        For kkk = 0 To gintOPTKamMAX
            stw.WriteLine("" & gintOPTKam(0, kkk) & "," & gintOPTKam(1, kkk) & "," & gintOPTKam(2, kkk) & "," & gintOPTKam(3, kkk))
        Next kkk

        ' Seven scalar option settings share one line in this fixed order.
        stw.WriteLine("" & gintSIKO & "," & gintABC & "," & gintONAJI & "," & gintOPTMAX & "," & gintOPTREN & "," & gintOPTGOZEN & "," & gintOPTYOKO)

        ' gintOBIFLG is followed by two zeros and three "dummy" strings that keep the line's fixed
        ' shape.
        stw.WriteLine("" & gintOBIFLG & ",0,0,""dummy"",""dummy"",""dummy""")

        'CLASS
        stw.WriteLine("""CLASS:""," & MintClass)
        ' Entry 0 carries the section-wide colour flag in lngColor. The loop starts at 0, so that
        ' entry is written like any other. ROOM, LESSON, TEACH and SJYUGYO do the same with their
        ' own flags.
        MClass(0).lngColor = gintCColorFlg
        For cls = 0 To MintClass
            '基本時間ＯＰＴで、丸で囲んだ数字で表示する場合の処理
            If MClass(cls).optMASK = 1 Then
                MClass(cls).iOPT.iNM(0, 7) = 2
            Else
                MClass(cls).iOPT.iNM(0, 7) = 0
            End If
            ' olColorJunCONV gets the option block, colour and print order before the record's
            ' lines are written, so whatever it puts into iOPT goes into them.
            Call olColorJunCONV(MClass(cls).iOPT, MClass(cls).lngColor, MClass(cls).intPRTJun)
            ' Each class record spans three lines: number and names; room, length and three
            ' attribute strings; then lock and the packed option string. Names pass through
            ' fstrCRcut, the school field with an extra argument of 6, while attribute strings are
            ' quoted as they stand.
            stw.WriteLine("" & MClass(cls).intNum & ",""" & fstrCRcut(MClass(cls).strName) & """,""" & fstrCRcut(MClass(cls).strName1) & """,""" & fstrCRcut(MClass(cls).strName2) & """,""" & fstrCRcut(MClass(cls).strsCHOOL, 6) & """")
            stw.WriteLine("" & MClass(cls).intRoom & "," & MClass(cls).intLEN & ",""" & MClass(cls).strZoku1 & """,""" & MClass(cls).strZoku2 & """,""" & MClass(cls).strZoku3 & """")
            stw.WriteLine("" & MClass(cls).iLock & ",""" & fstrMiNMComp(MClass(cls).iOPT) & """")

        Next cls

        'ROOM
        stw.WriteLine("""ROOM:""," & MintRoom)
        MRoom(0).lngColor = gintRColorFlg
        ' Room records use the same three-line layout as class records, without the optMASK step.
        For Ro = 0 To MintRoom
            Call olColorJunCONV(MRoom(Ro).iOPT, MRoom(Ro).lngColor, MRoom(Ro).intPRTJun)
            stw.WriteLine("" & MRoom(Ro).intNum & ",""" & fstrCRcut(MRoom(Ro).strName) & """,""" & fstrCRcut(MRoom(Ro).strName1) & """,""" & fstrCRcut(MRoom(Ro).strName2) & """,""" & fstrCRcut(MRoom(Ro).strsCHOOL, 6) & """")
            stw.WriteLine("" & MRoom(Ro).intRoom & "," & MRoom(Ro).intLEN & ",""" & MRoom(Ro).strZoku1 & """,""" & MRoom(Ro).strZoku2 & """,""" & MRoom(Ro).strZoku3 & """")
            stw.WriteLine("" & MRoom(Ro).iLock & ",""" & fstrMiNMComp(MRoom(Ro).iOPT) & """")

        Next Ro

        'LESSON
        stw.WriteLine("""LESSON:""," & MintLesson)
        MLesson(0).lngColor = gintLColorFlg
        ' Before each lesson record is written, five settings are copied into row 0 of iNM so they
        ' travel inside the packed option string. Three of them get +1, so 0 is stored as 1, and
        ' optMASK is doubled, so 1 is stored as 2.
        For les = 0 To MintLesson
            Call olColorJunCONV(MLesson(les).iOPT, MLesson(les).lngColor, MLesson(les).intPRTJun)
            'レッスン追加オプション関連
            MLesson(les).iOPT.iNM(0, 8) = MLesson(les).intNOCount
            MLesson(les).iOPT.iNM(0, 7) = MLesson(les).int2PerDay + 1
            MLesson(les).iOPT.iNM(0, 6) = MLesson(les).int2DayRun + 1
            MLesson(les).iOPT.iNM(0, 5) = MLesson(les).optMASK + MLesson(les).optMASK
            MLesson(les).iOPT.iNM(0, 4) = MLesson(les).int2NoAFTN + 1
            stw.WriteLine("" & MLesson(les).intNum & ",""" & fstrCRcut(MLesson(les).strName) & """,""" & fstrCRcut(MLesson(les).strName1) & """,""" & fstrCRcut(MLesson(les).strName2) & """,""" & fstrCRcut(MLesson(les).strsCHOOL, 6) & """")
            stw.WriteLine("" & MLesson(les).intRoom & "," & MLesson(les).intLEN & ",""" & MLesson(les).strZoku1 & """,""" & MLesson(les).strZoku2 & """,""" & MLesson(les).strZoku3 & """")
            stw.WriteLine("" & MLesson(les).iLock & ",""" & fstrMiNMComp(MLesson(les).iOPT) & """")

        Next les

        'TEACH
        stw.WriteLine("""TEACH:""," & MintTeach)
        MTeach(0).lngColor = gintTColorFlg
        ' TEACH reuses les as its index. A teacher's second line has six attribute fields, and its
        ' third line begins with three option values before the lock.
        For les = 0 To MintTeach
            Call olColorJunCONV(MTeach(les).iOPT, MTeach(les).lngColor, MTeach(les).intPRTJun)
            stw.WriteLine("" & MTeach(les).intNum & ",""" & fstrCRcut(MTeach(les).strName) & """,""" & fstrCRcut(MTeach(les).strName1) & """,""" & fstrCRcut(MTeach(les).strName2) & """,""" & fstrCRcut(MTeach(les).strsCHOOL, 6) & """")

            '同時授業許可にデータなし対応

            p1 = "0"
            ' p1 is "1" only when optONAJ is exactly 1; any other value writes "0".
            If MTeach(les).optONAJ = 1 Then p1 = "1"

            ' The last quoted field joins opt1JKN, a three-character code and strZoku6. The code
            ' is p1 plus optNJKN as two digits. With opt1JKN 1, optONAJ 1 and optNJKN 5 the prefix
            ' is "1105"; with optNJKN 123 only "23" is kept, giving "1123".
            stw.WriteLine("" & MTeach(les).intRoom & "," & MTeach(les).intLEN & ",""" & MTeach(les).strZoku1 & """,""" & _
                          MTeach(les).strZoku2 & """,""" & _
                          MTeach(les).strZoku3 & """,""" & _
                          MTeach(les).strZoku4 & """,""" & _
                          MTeach(les).strZoku5 & """,""" & _
                          Trim(CStr(MTeach(les).opt1JKN) & Right(p1 & Right("0" & Format(MTeach(les).optNJKN, "0"), 2), 3)) & _
                          MTeach(les).strZoku6 & """")
            ' optRENZOK, optMAX and optMASK are written as plain numbers ahead of the lock and the
            ' packed option string.
            stw.WriteLine("" & MTeach(les).optRENZOK & "," & MTeach(les).optMAX & "," & MTeach(les).optMASK & "," & MTeach(les).iLock & ",""" & fstrMiNMComp(MTeach(les).iOPT) & """")

        Next les

        'EISEN選択処理
        stw.WriteLine("""SJYUGYO:""," & MintSJyugyo)
        MSentaku(0).lngColor = gintSColorFlg
        ' Each SJYUGYO record is a names line, a lock and option line, the CRLT upper index with
        ' intCRLTMAX+1 rows, and then numMAX with numMAX rows.
        For les = 0 To MintSJyugyo
            Call olColorJunCONV(MSentaku(les).iOPT, MSentaku(les).lngColor, MSentaku(les).intPRTJun)
            stw.WriteLine("" & MSentaku(les).intNum & ",""" & fstrCRcut(MSentaku(les).strName) & _
                          """,""" & fstrCRcut(MSentaku(les).strName1) & _
                          """,""" & fstrCRcut(MSentaku(les).strName2) & """")
            stw.WriteLine("" & MSentaku(les).iLock & ",""" & fstrMiNMComp(MSentaku(les).iOPT) & """")
            stw.WriteLine("" & MSentaku(les).intCRLTMAX)

            ' Rows run from 0 to intCRLTMAX inclusive, so a value of 0 still writes one row.
            For inc = 0 To MSentaku(les).intCRLTMAX
                ' jFlg is padded with spaces to at least 33 characters and stored back, so the
                ' in-memory array keeps the padded length and the written flag field is never
                ' shorter; longer arrays stay as they are.
                MSentaku(les).CRLT(inc).jFlg = (New String(MSentaku(les).CRLT(inc).jFlg)).PadRight(33).ToCharArray()

                ' The three J names are each padded to 16 characters and joined into one quoted
                ' field, so names of up to 16 characters start at offsets 0, 16 and 32. "AB"
                ' becomes AB plus 14 spaces, and a longer name shifts the ones after it.
                stw.WriteLine("" & MSentaku(les).CRLT(inc).intC & _
                              "," & MSentaku(les).CRLT(inc).intL & _
                              "," & MSentaku(les).CRLT(inc).intR & _
                              "," & MSentaku(les).CRLT(inc).intT & _
                              ",""" & New String(MSentaku(les).CRLT(inc).jFlg) & _
                              """,""" & MSentaku(les).JName(inc).PadRight(16) & _
                              MSentaku(les).JName1(inc).PadRight(16) & _
                              MSentaku(les).JName2(inc).PadRight(16) & """")

            Next inc

            ' This list is 1-based: numMAX 0 writes only the count, and numMAX 3 writes rows 1 to
            ' 3.
            stw.WriteLine("" & MSentaku(les).numMAX)
            For inc = 1 To MSentaku(les).numMAX
                stw.WriteLine("" & MSentaku(les).intDnum(inc) & _
                              "," & MSentaku(les).intHnum(inc) & _
                              "," & MSentaku(les).intHOPT(inc) & _
                              "," & MSentaku(les).intJnum(inc) & _
                              "," & MSentaku(les).intKnum(inc))
            Next inc
        Next les

        'JUGYO
        stw.WriteLine("""JUGYO:""," & MintJyugyo)
        ' JUGYO records have no colour step, and only the first CRLT entry is written, without the
        ' J names.
        For les = 0 To MintJyugyo
            stw.WriteLine("" & MJUGYO(les).intNum & ",""" & fstrCRcut(MJUGYO(les).strName) & """,""" & fstrCRcut(MJUGYO(les).strName1) & """,""" & fstrCRcut(MJUGYO(les).strName2) & """")
            stw.WriteLine("" & MJUGYO(les).iLock & ",""" & fstrMiNMComp(MJUGYO(les).iOPT) & """")

            ' Unlike SJYUGYO, this sets jFlg to exactly 33 elements. Longer arrays are cut, and
            ' shorter ones are extended with Chr(0) rather than spaces.
            ReDim Preserve MJUGYO(les).CRLT(0).jFlg(32)
            '* ↑Redimの挙動が.NET 2.x以降変わったため、既存のファイル読み込み単独処理を追加 *


            stw.WriteLine("" & MJUGYO(les).CRLT(0).intC & _
                          "," & MJUGYO(les).CRLT(0).intL & _
                          "," & MJUGYO(les).CRLT(0).intR & _
                          "," & MJUGYO(les).CRLT(0).intT & _
                          ",""" & New String(MJUGYO(les).CRLT(0).jFlg) & """")

            ' numMAX rows, 1-based, as in SJYUGYO.
            stw.WriteLine("" & MJUGYO(les).numMAX)
            For inc = 1 To MJUGYO(les).numMAX
                stw.WriteLine("" & MJUGYO(les).intDnum(inc) & _
                              "," & MJUGYO(les).intHnum(inc) & _
                              "," & MJUGYO(les).intHOPT(inc) & _
                              "," & MJUGYO(les).intJnum(inc) & _
                              "," & MJUGYO(les).intKnum(inc))
            Next inc
        Next les

        '***********　フルシステム部分

        '1.2.17d   2007/02/24
        '*ＩＮ情報をファイルに書き込む処理 、ini
        stw.WriteLine("""J-CLASS:""," & MintClass)
        ' The grid covers every class, day and hour, index 0 of each included, so MintClass 1,
        ' MintDay 4 and MintHour 5 give 2×5×6 = 60 cells. Each cell has a count line, rows 0 to
        ' that count, and one line with iBADCount and the five iBadFLG values.
        For cls = 0 To MintClass
            For ddd = 0 To MintDay
                For hhh = 0 To MintHour
                    ' intNum(0) holds the entry count and the loop writes rows 0 through it. A
                    ' count of 2 gives three rows, and row 0 repeats the count in its first field.
                    stw.WriteLine(MInClass2020(cls).DDHH(ddd)(hhh).intNum(0))
                    For inc = 0 To MInClass2020(cls).DDHH(ddd)(hhh).intNum(0)
                        stw.WriteLine("" & MInClass2020(cls).DDHH(ddd)(hhh).intNum(inc) & _
                                    "," & MInClass2020(cls).DDHH(ddd)(hhh).intKnum(inc) & _
                                    "," & MInClass2020(cls).DDHH(ddd)(hhh).intJnum(inc) & _
                                    "," & MInClass2020(cls).DDHH(ddd)(hhh).intHOPT(inc))
                    Next inc
                    stw.WriteLine("" & MInClass2020(cls).DDHH(ddd)(hhh).iBADCount & _
                                  "," & MInClass2020(cls).DDHH(ddd)(hhh).iBadFLG1 & _
                                  "," & MInClass2020(cls).DDHH(ddd)(hhh).iBadFLG2 & _
                                  "," & MInClass2020(cls).DDHH(ddd)(hhh).iBadFLG3 & _
                                  "," & MInClass2020(cls).DDHH(ddd)(hhh).iBadFLG4 & _
                                  "," & MInClass2020(cls).DDHH(ddd)(hhh).iBadFLG5)

                Next hhh
            Next
        Next cls
        ' J-Room, J-Lesson and J-Teach repeat the J-CLASS layout over their own upper index with
        ' the same day and hour ranges; the markers' capitalisation is written as it stands.
        stw.WriteLine("""J-Room:""," & MintRoom)
        For cls = 0 To MintRoom
            For ddd = 0 To MintDay
                For hhh = 0 To MintHour
                    stw.WriteLine(MInRoom2020(cls).DDHH(ddd)(hhh).intNum(0))
                    For inc = 0 To MInRoom2020(cls).DDHH(ddd)(hhh).intNum(0)
                        stw.WriteLine("" & MInRoom2020(cls).DDHH(ddd)(hhh).intNum(inc) & _
                                    "," & MInRoom2020(cls).DDHH(ddd)(hhh).intKnum(inc) & _
                                    "," & MInRoom2020(cls).DDHH(ddd)(hhh).intJnum(inc) & _
                                    "," & MInRoom2020(cls).DDHH(ddd)(hhh).intHOPT(inc))
                    Next inc
                    stw.WriteLine("" & MInRoom2020(cls).DDHH(ddd)(hhh).iBADCount & _
                                  "," & MInRoom2020(cls).DDHH(ddd)(hhh).iBadFLG1 & _
                                  "," & MInRoom2020(cls).DDHH(ddd)(hhh).iBadFLG2 & _
                                  "," & MInRoom2020(cls).DDHH(ddd)(hhh).iBadFLG3 & _
                                  "," & MInRoom2020(cls).DDHH(ddd)(hhh).iBadFLG4 & _
                                  "," & MInRoom2020(cls).DDHH(ddd)(hhh).iBadFLG5)

                Next hhh
            Next
        Next cls
        stw.WriteLine("""J-Lesson:""," & MintLesson)
        For cls = 0 To MintLesson
            For ddd = 0 To MintDay
                For hhh = 0 To MintHour
                    stw.WriteLine(MInLesson2020(cls).DDHH(ddd)(hhh).intNum(0))
                    For inc = 0 To MInLesson2020(cls).DDHH(ddd)(hhh).intNum(0)
                        stw.WriteLine("" & MInLesson2020(cls).DDHH(ddd)(hhh).intNum(inc) & _
                                    "," & MInLesson2020(cls).DDHH(ddd)(hhh).intKnum(inc) & _
                                    "," & MInLesson2020(cls).DDHH(ddd)(hhh).intJnum(inc) & _
                                    "," & MInLesson2020(cls).DDHH(ddd)(hhh).intHOPT(inc))
                    Next inc
                    stw.WriteLine("" & MInLesson2020(cls).DDHH(ddd)(hhh).iBADCount & _
                                  "," & MInLesson2020(cls).DDHH(ddd)(hhh).iBadFLG1 & _
                                  "," & MInLesson2020(cls).DDHH(ddd)(hhh).iBadFLG2 & _
                                  "," & MInLesson2020(cls).DDHH(ddd)(hhh).iBadFLG3 & _
                                  "," & MInLesson2020(cls).DDHH(ddd)(hhh).iBadFLG4 & _
                                  "," & MInLesson2020(cls).DDHH(ddd)(hhh).iBadFLG5)

                Next hhh
            Next
        Next cls
        stw.WriteLine("""J-Teach:""," & MintTeach)
        For cls = 0 To MintTeach
            For ddd = 0 To MintDay
                For hhh = 0 To MintHour
                    stw.WriteLine(MInTeach2020(cls).DDHH(ddd)(hhh).intNum(0))
                    For inc = 0 To MInTeach2020(cls).DDHH(ddd)(hhh).intNum(0)
                        stw.WriteLine("" & MInTeach2020(cls).DDHH(ddd)(hhh).intNum(inc) & _
                                    "," & MInTeach2020(cls).DDHH(ddd)(hhh).intKnum(inc) & _
                                    "," & MInTeach2020(cls).DDHH(ddd)(hhh).intJnum(inc) & _
                                    "," & MInTeach2020(cls).DDHH(ddd)(hhh).intHOPT(inc))
                    Next inc
                    stw.WriteLine("" & MInTeach2020(cls).DDHH(ddd)(hhh).iBADCount & _
                                  "," & MInTeach2020(cls).DDHH(ddd)(hhh).iBadFLG1 & _
                                  "," & MInTeach2020(cls).DDHH(ddd)(hhh).iBadFLG2 & _
                                  "," & MInTeach2020(cls).DDHH(ddd)(hhh).iBadFLG3 & _
                                  "," & MInTeach2020(cls).DDHH(ddd)(hhh).iBadFLG4 & _
                                  "," & MInTeach2020(cls).DDHH(ddd)(hhh).iBadFLG5)

                Next hhh
            Next
        Next cls


        ' Only the success path reaches this Close, which flushes the last buffered lines to the
        ' file.
        stw.Close()
        stw.Dispose()
        '日付け記録
        gSavedDate = Today
        ' The saved date and time are recorded only after a complete write.
        gSavedTime = TimeOfDay
        GC.Collect()

        ' je is cleared, and the status returned here is 0.
        je = False
        Return funBunIdeFile

ErrHandler:
        ' Access denial is checked before the error-number switch. After OK, Resume repeats the
        ' statement that failed. When that statement was the open at the start, the whole content
        ' goes to the file chosen in the dialog.
        If TypeOf Err.GetException Is System.UnauthorizedAccessException Then
            If MsgBox("このフォルダにアクセス権限がありません。" & vbCrLf & "保存先を変更しますか？", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                ' The dialog is offered the same file name in the user's desktop folder. These
                ' globals are set before the dialog, so they keep the desktop path even if the
                ' user cancels.
                gstrDataFileName = System.IO.Path.GetFileName(FileName)
                gstrDataPathName = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\"
                FileName = fstrGetPathName(-2, Path.Combine(gstrDataPathName, gstrDataFileName))
                ' An empty result from fstrGetPathName counts as a cancel: the function ends with
                ' its status unchanged.
                If FileName = "" Then
                    MsgBox("保存がキャンセルされました。")
                    je = False
                    Exit Function
                End If
                ' The chosen path is split into the two globals and rebuilt from them, so the name
                ' Resume uses matches what is stored.
                gstrDataFileName = Path.GetFileName(FileName)
                gstrDataPathName = Path.GetDirectoryName(FileName)
                FileName = Path.Combine(gstrDataPathName, gstrDataFileName)

                ' A chosen file that is denied too comes back here.
                Resume
            End If
            ' Declining the change ends the save with the error cleared and the status left at
            ' whatever it was when the error struck.
            MsgBox("保存がキャンセルされました。")
            Err.Clear()
            je = False
            Exit Function
        End If


        ' Other errors make the VB error number the return value, for example 61 for a full disk;
        ' the later Err.Clear calls do not change it.
        funBunIdeFile = Err.Number
        ' The mouse pointer is reset to its default before any message box appears.
        Call SetMousePtr(gintMOUSE_DEFAULT)
        funBunIdeFile = Err.Number

        ' Every case points gstrDESTPATH back at gstrMDataFileName, shows a message and clears the
        ' error. DoEvents lets pending window messages run after the box closes.
        Select Case Err.Number
            Case 53                ' ファイルが存在しない。
                '問合せ
                gstrDESTPATH = gstrMDataFileName
                MsgBox("指定されたファイルが見つかりません。保存をやり直してください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
                System.Windows.Forms.Application.DoEvents()
                Err.Clear()
            Case 55                ' ファイルが既に開かれている。
                '問合せ
                gstrDESTPATH = gstrMDataFileName
                MsgBox("指定されたファイルが使用中か、指定したフォルダが見つかりません。保存をやり直してください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
                System.Windows.Forms.Application.DoEvents()
                Err.Clear()
            Case 57
                '問合せ
                gstrDESTPATH = gstrMDataFileName
                MsgBox("デバイス I/O エラーが起きました。他のディスクを指定して、保存をやり直してください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
                System.Windows.Forms.Application.DoEvents()
                Err.Clear()
            Case 61
                '問合せ
                gstrDESTPATH = gstrMDataFileName
                MsgBox("ディスクの空き容量が不足しています。保存をやり直してください。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "エラー")
                System.Windows.Forms.Application.DoEvents()
                Err.Clear()

            Case 70                  ' 書込み禁止である。
                ' 書込み可能に変更した後、処理を続行します。
                '問合せ
                gstrDESTPATH = gstrMDataFileName
                If MsgBox("ディスクに書き込みできません。", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.OkCancel, "エラー") _
                = MsgBoxResult.Retry Then
                    funBunIdeFile = 0          ' 既にエラー条件をクリアしているので
                    Err.Clear()          ' Clear オブジェクトを呼び出します。
                    Resume                 ' エラーを生じたステートメントに制御を戻します。
                End If
                System.Windows.Forms.Application.DoEvents()
                Err.Clear()

            Case 68, 71              ' 指定したドライブにディスクがセットされていない。
                ' ディスクをセットした後、処理を続行します。
                '問合せ
                gstrDESTPATH = gstrMDataFileName
                If MsgBox("ディスクの準備ができていません。", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.OkCancel, "エラー") _
                = MsgBoxResult.Retry Then
                    funBunIdeFile = 0          ' 既にエラー条件をクリアしているので
                    Err.Clear()          ' Clear オブジェクトを呼び出します。
                    Resume                 ' エラーを生じたステートメントに制御を戻します。
                End If
                System.Windows.Forms.Application.DoEvents()
                Err.Clear()
            Case 75, 76                 ' パス･ファイルにアクセスできない。
                ' 既存のパス名を使って再びアクセスを試みてください。
                '問合せ
                gstrDESTPATH = gstrMDataFileName
                MsgBox("パスまたはフォルダが無効です。ディスクに書き込みできません。保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー")
                System.Windows.Forms.Application.DoEvents()
                Err.Clear()
            Case Else
                MsgBox("保存の作業中にエラーが起きました。エラー原因を取り除いて、保存をやり直してください。", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "エラー") '1.17.01g
                gstrDESTPATH = gstrMDataFileName    '1.17.00b
                System.Windows.Forms.Application.DoEvents()
                Err.Clear()
        End Select
        ' stw is Nothing when the StreamWriter constructor itself failed, so the check avoids
        ' calling Close on a writer that was never created.
        If stw IsNot Nothing Then stw.Close()
        je = False
    End Function
	
End Module

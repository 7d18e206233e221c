Option Strict Off
Option Explicit On
Imports System.Threading
Partial Module MainAndSub
    ''' <summary>
    ''' Read by Main after subGetReg(0): the value 1 hides the feature menus and opens frmKidou, and
    ''' any other value shows those menus and opens frmKidouSP.
    ''' </summary>
    Public gintUsers As Integer

    Public VokFlg As Boolean = True '起動時ボコレーション表示用フラグ

    Public gstrUserID As String	 '合法ユーザー
    Public GStrUSERLicence As String	'ユーザー権限プレミアム・一般
    Public gstrUserName As String
    Public gstrUserCName As String
    Public TranTBL() As Integer '行列変換頭出しテーブル
    Public Lslist() As Integer
    Public gstrCSVReg As String	 'レジストリのパス（グループ送信）
    Public gstrPrtReg As String	 'レジストリのパス（印刷）
    Public gstrLastFile As String	'最後に使用したファイル

    '先生名
    Public gintSTANI As Integer	' 単位 1:表示単位  2:生徒単位  3:グループ単位  4:科目単位
    Public gstrSNAME As String	  '先生の姓名　表示桁数をもとに対処
    Public gstrSNAME1 As String
    Public gstrSNAME2 As String
    Public gintSansyo As Integer	'参照時に生徒参照名を使用する場合　１
    Public gintSNameSS As Integer
    Public gintSNameSFlg As Integer	  '単位に先生姓のみ表示する場合
    Public gintSNameNFlg As Integer	  '単位に先生名のみ表示する場合

    '授業名
    Public gintJTANI As Integer	' 単位 1:表示単位  2:生徒単位  3:グループ単位  4:科目単位
    Public gstrSJNAME As String	  '授業名 標準は１文字の場合表示
    Public gintJNameJJ As Integer

    Public gintJNameSFlg As Integer	 ' 単位に先生姓のみ表示する場合
    Public gintJNameNFlg As Integer	 '単位に先生名のみ表示する場合
    '科目名
    Public gintKTANI() As Integer	' 単位 1:表示単位  2:生徒単位  3:グループ単位  4:科目単位
    Public gstrKJNAME As String	  '科目名 標準は１文字の場合表示
    Public gintKNameJJ As Integer	  '科目名のハイライト位置
    Public gintKNameSFlg As Integer	  '単位に先生姓のみ表示する場合

    Public gintKNameNFlg As Integer	 '単位に先生名のみ表示する場合

    Public gintDisp2 As Integer

    ''' <summary>
    ''' Shows the guide messages one dialog at a time. gintGuideFLG holds the index of the last
    ''' message and gintGuideNum the one last shown; zero in gintGuideFLG means guides are off or
    ''' already finished.
    ''' </summary>
    Sub subGuideMES()
        Dim strbuf As String
        If gintGuideFLG = 0 Then Exit Sub
        strbuf = "ガイドメッセージ"
        ' Wraps the counter back to 1 after the last message, so a fresh run starts at the first
        ' entry; e.g. FLG=3 and Num=3 give Num=1.
        If gintGuideFLG = gintGuideNum Then
            gintGuideNum = 1
        Else
            gintGuideNum = gintGuideNum + 1
        End If
        ' An empty entry stops the walk without clearing gintGuideFLG, so the next call resumes
        ' from the following index.
        If gstrGuideMES(gintGuideNum) = "" Then
            strbuf = "ガイドメッセージ"
            MsgBox("情報表示を確認して下さい", MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, strbuf)
            Exit Sub
        End If

        ' While messages remain after the current one, the title marks a continuation and the
        ' method calls itself. OkOnly dialogs only return Ok, so each call advances by one. With
        ' FLG=3 starting from Num=3, messages 1 and 2 show as continued and message 3 ends the
        ' chain.
        If gintGuideFLG > gintGuideNum And gstrGuideMES(gintGuideNum) <> "" Then
            strbuf = "ガイドメッセージ(続きあり)"
            If (MsgBox(gstrGuideMES(gintGuideNum) & vbCr & vbCr & "ガイドメッセージが不要な場合は、[設定と表示]-[オプション]-[表示＆その他オプション］で、「初心者用ガイドメッセージを表示する」のチェックを外します", MsgBoxStyle.OkOnly, strbuf) = MsgBoxResult.Ok) Then
                subGuideMES()
            End If
        Else
            strbuf = "ガイドメッセージ"

            MsgBox(gstrGuideMES(gintGuideNum) & vbCr & vbCr & "ガイドメッセージが不要な場合は、[設定と表示]-[オプション]-[表示＆その他オプション］で、「初心者用ガイドメッセージを表示する」のチェックを外します", MsgBoxStyle.OkOnly, strbuf)
            ' Clearing the flag makes later calls exit at once until something sets it again.
            gintGuideFLG = 0      '全てを表示した
        End If
    End Sub

    '先生占有時間の計算
    Public Sub CountTjikan()
        ' Builds a per-teacher table. Column 1 counts slots where prin.fintLjikanT returns 1,
        ' column 2 counts slots where it returns 2 (only while gintLCNT is 0), and column 0 is the
        ' sum of both.
        Dim tcnt1 As Integer
        Dim TeachNo As Integer
        Dim kcnt As Integer
        Dim i As Integer

        Try
            ' ReDim runs before the guard, so every call leaves a zero-filled table with
            ' gintTeach+2 rows, even when there are no teachers, days or periods and the loops are
            ' skipped.
            ReDim Tjikan(gintTeach + 1, 2)

            'Preview,Class,Info毎初期化用
            If gintTeach <= 0 Or gintDay <= 0 Or gintHour <= 0 Then Exit Sub

            For TeachNo = 1 To gintTeach '先生名順

                For tcnt1 = 1 To gintDay '日時

                    For kcnt = 1 To gintHour '時限

                        ' Each teacher's DDHH is indexed by day, then period, both counted from 1.
                        i = prin.fintLjikanT(InTeach2020(TeachNo).DDHH(tcnt1)(kcnt), TeachNo)
                        If i = 1 Then
                            Tjikan(TeachNo, 1) = Tjikan(TeachNo, 1) + 1
                            Tjikan(TeachNo, 0) = Tjikan(TeachNo, 0) + 1
                        ElseIf i = 2 Then
                            If gintLCNT = 0 Then
                                Tjikan(TeachNo, 2) = Tjikan(TeachNo, 2) + 1
                                Tjikan(TeachNo, 0) = Tjikan(TeachNo, 0) + 1
                            End If
                        End If
                    Next kcnt

                Next tcnt1

            Next TeachNo

        Catch ex As Exception 'わたされた情報がバグっている
            ' On failure the table is zeroed rather than left half-counted, so callers see
            ' all-zero counts.
            If Tjikan IsNot Nothing Then Array.Clear(Tjikan, 0, Tjikan.Length)
            MsgBox("先生占有時間の計算中にエラーが発生しました。" & vbCr & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "エラーメッセージ")
        End Try

    End Sub

    ''' <summary>
    ''' Repaints the open teacher windows. Iterating as Object relies on late binding under Option
    ''' Strict Off, so frmTeachJS_Paint is called on the child itself, while frmTeachJA is painted
    ''' through its shared instance with the child passed in.
    ''' </summary>
    Public Sub UpdateTJAJS()
        For Each chiMDI As Object In mdi2020.Instance.MdiChildren
            If chiMDI.Name = "frmTeachJA" Then
                frmTeachJA.Instance.frmTeachJA_Paint(chiMDI)
            ElseIf chiMDI.Name = "frmTeachJS" Then
                chiMDI.frmTeachJS_Paint(chiMDI)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Uses the same pattern for class windows: frmClassJA through its shared instance and
    ''' frmClassJS through late binding on the child.
    ''' </summary>
    Public Sub updateCJAJS()
        For Each chiMDI As Object In mdi2020.Instance.MdiChildren
            If chiMDI.Name = "frmClassJA" Then
                frmClassJA.Instance.frmClassJA_Paint(chiMDI)
            ElseIf chiMDI.Name = "frmClassJS" Then
                chiMDI.frmClassJS_Paint(chiMDI)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs startup in this order: registration check, background table setup, resource loading,
    ''' optional opening of a data file named on the command line, registry settings,
    ''' edition-dependent menus, then the main window, plus a start-up form when no argument was
    ''' given.
    ''' </summary>
    Public Sub Main()
        Dim i As Integer

        gstrAplPath = "Z:ﾁﾆ\" '仮

        gintCores = System.Environment.ProcessorCount

        ' Scales by the default UI font; e.g. a 15-pixel font height gives 12/15 = 0.8.
        GSngSysFntHRatio = 12.0 / System.Drawing.SystemFonts.DefaultFont.Height

        gintResolution = Screen.PrimaryScreen.Bounds.Width '解像度格納

        '起動時のユーザー登録のチェック
        If fiRegCheck() = 0 Then
            ' End terminates the process immediately, so nothing after this runs when registration
            ' fails.
            MsgBox("ユーザー登録が正しく行われていません。再度ｾｯﾄｱｯﾌﾟを行ってください。", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "エラーメッセージ")
            End
        End If

        '--------------------------------------------------------------------
        '　システムのTBLを初期化する（関数にバックグラウンドでThread化）
        '--------------------------------------------------------------------
        Dim Th As New Thread(AddressOf subInitTBL) '初期化Thread
        ' subInitTBL runs concurrently with the rest of Main. A new Thread is foreground by
        ' default, so it also keeps the process alive until it finishes.
        Th.Start()

        '改名小マークに対応
        For i = 0 To 63
            ' Loads resources New_Mark_0 through New_Mark_63 into ClsO at the matching index.
            ClsO(i) = My.Resources.ResourceManager.GetObject("New_Mark_" & i.ToString)
        Next i

        '小員数に対応
        For i = 0 To 7
            ' Index i holds resource suffix i+1, so SinG(0) is i2000m1 and SinK(7) is i2000n8.
            SinG(i) = My.Resources.ResourceManager.GetObject("i2000m" & (i + 1).ToString)
            SinK(i) = My.Resources.ResourceManager.GetObject("i2000n" & (i + 1).ToString)
        Next i

        PictIcnDrg = New Cursor(My.Resources._2003point2.Handle) '移動時カーソル(ドラッグカーソル)
        PictIcnMou = Cursors.Default '通常カーソル

        Try
            TENAOSI.TenaAflg = 0
            ' GetSetting returns the default 0 when the key is missing.
            gintGuideMSG = GetSetting(gconstRegName, "OPTION", "GUIDEMSG", 0)
            gintGuideMSGB = GetSetting(gconstRegName, "OPTION", "GUIDEMSGB", 0)

            Try
                ' Changing the working directory is optional: a missing path is skipped and any
                ' error is swallowed.
                If IO.Directory.Exists(gstrAplPath) Then '使われているかわからない
                    ChDrive(gstrAplPath)
                    ChDir(gstrAplPath)
                End If
            Catch ex As Exception 'わたされた情報がバグっている
            End Try


            gintPrinter = True	   '印刷中を表すフラグをリセット

            TeianYSize = 0
            JyugyoYSize = 0
            SentakYSize = 0

            Dim strCmnds As String()
            Dim sbuf As String
            'コマンドラインで必要な情報をゲット
            '                    (1)  (2)
            'Application.Execut Path"DESTPATH  [ｘｘｘｘｘｘｘｘｘ.Ｉｄｅ]　　(3)　
            strCmnds = Environment.GetCommandLineArgs()
            ' Element 0 is the executable path, so element 1 is the first user argument, taken as
            ' the data file path.
            If strCmnds IsNot Nothing AndAlso strCmnds.Length > 1 AndAlso strCmnds(1) IsNot Nothing AndAlso strCmnds(1) <> "" Then
                '２番目の引数(データパス)
                sbuf = Trim(strCmnds(1).Replace("""", "").Trim)
                ' Replace has already removed quotes, so these checks are a second pass; a leading
                ' quote becomes a space that the following Trim drops.
                If Left(sbuf, 1) = Chr(34) Then Mid(sbuf, 1, 1) = " "
                If Right(sbuf, 1) = Chr(34) Then sbuf = Left(sbuf, Len(sbuf) - 1)
                sbuf = Trim(sbuf)
                If basCommon.FileExists(sbuf) Then
                    Call SeparatePathAndFile(Trim(sbuf), gstrDataPathName, gstrDataFileName)
                    gstrDESTPATH = Trim(sbuf)
                    ' Both checks are needed because "idex" does not end in "ide". Both extensions
                    ' go through funGetIdeFile, where a result of 0 means the load succeeded.
                    If LCase(Right(Trim(gstrDataFileName), 3)) = "ide" Or LCase(Right(Trim(gstrDataFileName), 4)) = "idex" Then
                        If fileinout.funGetIdeFile(gstrDESTPATH) = 0 Then
                            mdi2020.Instance.Text = "ミライのＡＩ時間割 2021 Pro 体験版" & "　" & gstrDataFileName
                            subPutRecentFiles(gstrDataPathName & gstrDataFileName)
                        Else
                            '不良ファイルの場合
                            mdi2020.Instance.Text = "ミライのＡＩ時間割 2021 Pro 体験版" & "　" & gstrDataFileName & "（エラー）"
                            ' Clearing the path here also clears gstrDataFileName further down,
                            ' although the title keeps the name with the error mark.
                            gstrDESTPATH = ""
                            gintModeFLG = 0 '通常メニュー
                            subMenuSET()
                            ' Processing continues so that subGetReg, the edition menus and the
                            ' main window below are still set up.
                            '不良ファイルオープン・データ作成なし
                        End If
                    Else
                        '従来の形式のファイルのとき
                        If fileinout.subGetiddFILE(gstrDESTPATH, "HCLTSJ") = 0 Then
                            ' Replaces the last character of the name with "e"; e.g. "plan.idd"
                            ' becomes "plan.ide", so a later save writes the new format.
                            Mid(gstrDataFileName, Len(gstrDataFileName), 1) = "e"
                            mdi2020.Instance.Text = "ミライのＡＩ時間割 2021 Pro 体験版" & "　" & gstrDataFileName
                            MsgBox("このデータを新たに保存する際には、新しいファイル形式で保存されます。", MsgBoxStyle.OkOnly, "確認")
                        Else
                            gstrDESTPATH = ""
                        End If
                        ' Set for every legacy-format file, whether or not it loaded.
                        gintUpdateFlg = 1
                    End If
                    ' Only a file that loaded goes on to SetREPandTena; a failed one leaves no
                    ' current file name.
                    If gstrDESTPATH = "" Then
                        gstrDataFileName = ""
                    Else
                        SetREPandTena()
                    End If
                End If
            End If
            ' InStr returns a position, and any nonzero position counts as True.
            If InStr(gstrDataFileName, "自動バックアップ.ide") Then
                MsgBox("自動バックアップファイルを開きました。名前を変えて保存して下さい", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "保存して下さい")
                mdi2020.Instance.menuSaveAs_Click(mdi2020.Instance, New System.EventArgs())

            End If


            subGetReg(0)

            ' Both branches set the same menu items, so each start leaves them matching gintUsers
            ' as it stands after subGetReg(0), whatever their earlier state.
            If gintUsers = 1 Then '一般版のときは制限する
                mdi2020.Instance.menuOptionSP.Visible = False
                mdi2020.Instance.menuSjyugyoA.Visible = False
                mdi2020.Instance.menuHAZUSHIDH.Visible = False


                mdi2020.Instance.pop1Kakikae.Visible = False     '先生科目名の一括変更
                mdi2020.Instance.pop2Kakikae.Visible = False

                mdi2020.Instance.menuKantanG.Visible = False
                mdi2020.Instance.pop2komaDel.Visible = False
                mdi2020.Instance.Pop1komaDel.Visible = False

                mdi2020.Instance.Pop1komaAdd.Visible = False     '授業の計
                mdi2020.Instance.Pop2komaAdd.Visible = False


                mdi2020.Instance.menuJSJs.Visible = False
                mdi2020.Instance.ToolsTohgoh.Visible = False

            Else '満を持してスタンダード版が登場したので、こいつから　gintUsers=2
                mdi2020.Instance.menuOptionSP.Visible = True
                mdi2020.Instance.menuSjyugyoA.Visible = True
                mdi2020.Instance.menuHAZUSHIDH.Visible = True


                mdi2020.Instance.pop1Kakikae.Visible = True     '先生科目名の一括変更
                mdi2020.Instance.pop2Kakikae.Visible = True

                mdi2020.Instance.menuKantanG.Visible = True
                mdi2020.Instance.pop2komaDel.Visible = True
                mdi2020.Instance.Pop1komaDel.Visible = True

                mdi2020.Instance.Pop1komaAdd.Visible = True     '授業の計
                mdi2020.Instance.Pop2komaAdd.Visible = True


                mdi2020.Instance.menuJSJs.Visible = True
                mdi2020.Instance.ToolsTohgoh.Visible = True

            End If


            mdi2020.Instance.Visible = True

            ' The start-up form appears only when the command line is empty or, once quotes are
            ' removed, is just the executable path, meaning no file argument was passed.
            If Trim(Environment.CommandLine) = "" OrElse Environment.CommandLine.Replace("""", "").Trim = Application.ExecutablePath Then
                If gintUsers = 1 Then
                    frmKidou.Instance.Show()
                Else
                    frmKidouSP.Instance.Show()
                End If
            End If
        Catch ex As Exception 'わたされた情報がバグっている
            MsgBox("起動処理中にエラーが発生しました。" & vbCr & ex.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, "エラーメッセージ")
        End Try
    End Sub


    ''' <summary>
    ''' Switches to mode 2 with its menus and titles the main window with the current file. It then
    ''' opens the AI report view when GintFileState is 1, or the older-format view otherwise.
    ''' </summary>
    Public Sub SetREPandTena()
        gintModeFLG = 2
        subMenuSET()
        mdi2020.Instance.Text = "ミライのＡＩ時間割 2021 Pro 体験版" & "　" & gstrDataFileName
        If GintFileState = 1 Then 'AIファイルのデータオープン
            frmAutoReport.Instance.Enabled = True
            frmAutoReport.Instance.Show()
            frmAutoReport.Instance.frmAutoReport_Paint(frmAutoReport.Instance) 'スプレッドバグ対応
            ' CInt(True) is -1, with all bits set, so the And yields gintAIRENDO when the two
            ' lesson counts sum above zero and 0 otherwise. For example, a sum of 0 gives 0, and
            ' frmTenall2 is not shown.
            If CInt(gintJyugyo + gintSJyugyo > 0) And gintAIRENDO Then
                frmTenall2.Instance.Show() 'Speed up
                frmTenall2.Instance.WindowState = FormWindowState.Normal
                frmTenall2.Instance.Enabled = True

            End If
        Else 'この作者の前版ファイルのデータオープン

            ' Set_tNen runs before frmTestV is shown, so the view opens after that step.
            JKantan.Set_tNen()
            frmTestV.Instance.Show()

        End If
    End Sub

End Module

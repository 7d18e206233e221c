' Dialog for replacing the teacher, lesson, class and room of the piece held in TENAOSI.TeDDS,
' with the change applied when the form closes. Load fills four combo boxes and two label columns
' from TeDDS. The two buttons only set iMODE and close the form; FormClosing does all the work,
' and asks for confirmation if iMODE is still 0. Applying copies TeDDS into the Jisyu globals and
' zeroes several mask and option globals. It then edits JUGYO or Sentaku according to JisyuSJ,
' rebuilds and repaints everything, and restores the saved globals. TeDDS must hold valid indexes
' before the form loads.
Option Strict Off
Option Explicit On
Friend Class frmKMKakikae
	Inherits System.Windows.Forms.Form
	Public Command1() As System.Windows.Forms.Button
	Public Label() As System.Windows.Forms.Label
	Public Label1() As System.Windows.Forms.Label
	Public Label2() As System.Windows.Forms.Label
	
	''' <summary>
	''' FormClosing reads this to decide the outcome; it stays 0 when the window is closed without
	''' either button.
	''' </summary>
	Private iMODE As Integer '0:未実行 1:キャンセル 2:移動実行
	''' <summary>
	''' These four start at -1 in Load and are passed with their combo box to the matching *CHG
	''' routine.
	''' </summary>
	Private TCHGFlg0 As Integer
	Private RCHGFlg0 As Integer
	Private CCHGFlg0 As Integer
	Private LCHGFlg0 As Integer
	Private MouseFlg As Integer
	
    Private Shared _instance As frmKMKakikae
    ''' <summary>
    ''' Returns the cached form, and builds a new one only when none exists or the cached one has
    ''' been disposed.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As frmKMKakikae
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmKMKakikae()
            End If
            Return _instance
        End Get
    End Property
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Command1_1.Click, _Command1_0.Click
		
		' The button index comes from Tag, so each button's Tag must hold a number: 0 cancels, 1
		' executes.
		Dim Index As Integer = CInt(eventSender.Tag)
		
		System.Windows.Forms.Application.DoEvents()
		
		Select Case Index
			Case 0
				
				' Close raises FormClosing, which reads iMODE; setting it first skips the
				' confirmation prompt.
				iMODE = 1
                Me.Close()
			Case 1
				
                iMODE = 2
                Me.Close()
                
		End Select
	End Sub
	
	Private Sub frmKMKakikae_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' Label1 and Label2 are used from index 1, so slot 0 is left Nothing.
		ReDim Command1(1)
		ReDim Label(8)
		ReDim Label1(4)
		ReDim Label2(4)
		
		Command1(0) = Me._Command1_0
		Command1(1) = Me._Command1_1
		
		Label(0) = Me._Label_0
		Label(1) = Me._Label_1
		Label(2) = Me._Label_2
		Label(3) = Me._Label_3
		Label(4) = Me._Label_4
		Label(5) = Me._Label_5
		Label(6) = Me._Label_6
		Label(7) = Me._Label_7
		Label(8) = Me._Label_8
		
        Label1(0) = Nothing
		Label1(1) = Me._Label1_1
		Label1(2) = Me._Label1_2
		Label1(3) = Me._Label1_3
		Label1(4) = Me._Label1_4
		
		Label2(0) = Nothing
		Label2(1) = Me._Label2_1
		Label2(2) = Me._Label2_2
		Label2(3) = Me._Label2_3
		Label2(4) = Me._Label2_4
		
		' Size is given in twips and divided by 15 and the font ratio; with a ratio of 1, 2900/15
		' gives a height of 193 and 7800/15 gives a width of 520.
		Me.Height = CInt(2900 / 15 / GSngSysFntHRatio)
		Me.Width = CInt(7800 / 15 / GSngSysFntHRatio)
		
		'UPGRADE_WARNING: DoEvents はプロセスに制御を譲るために使用されます。 DoEvents を参照
		System.Windows.Forms.Application.DoEvents()
		CCHGFlg0 = - 1
		RCHGFlg0 = - 1
		LCHGFlg0 = - 1
		TCHGFlg0 = - 1
		MouseFlg = 0
		
		' The combo boxes are filled before SelectedIndex is set below, so the indexes taken from
		' TeDDS must lie inside each filled list.
		ClassCHG(comboC, CCHGFlg0)
		RoomCHG(comboR, RCHGFlg0)
		LessonCHG(comboL, LCHGFlg0)
		TeachCHG(comboT, TCHGFlg0)
		comboC.Width = 100
		comboR.Width = 100
		comboL.Width = 100
		comboT.Width = 100
		
		' Rows 1 to 4 of both label columns show teacher, lesson, class and room from TeDDS, in
		' that order.
		Label1(1).Text = Trim(Teach(TENAOSI.TeDDS.sTT).strName)
		Label1(2).Text = Trim(Lesson(TENAOSI.TeDDS.sLL).strName)
		Label1(3).Text = Trim(Class_Renamed(TENAOSI.TeDDS.sCC).strName)
		Label1(4).Text = Trim(Room(TENAOSI.TeDDS.sRR).strName)
		
		Label2(1).Text = Trim(Teach(TENAOSI.TeDDS.sTT).strName)
		Label2(2).Text = Trim(Lesson(TENAOSI.TeDDS.sLL).strName)
		Label2(3).Text = Trim(Class_Renamed(TENAOSI.TeDDS.sCC).strName)
		Label2(4).Text = Trim(Room(TENAOSI.TeDDS.sRR).strName)
		
		comboT.SelectedIndex = TENAOSI.TeDDS.sTT
		' Each combo box sits on its Label2 row, in the column of the Label with the same index.
		comboT.Top = Label2(1).Top
		comboT.Left = Label(1).Left
		comboT.Visible = True
		
		comboL.SelectedIndex = TENAOSI.TeDDS.sLL
		comboL.Top = Label2(2).Top
		comboL.Left = Label(2).Left
		comboL.Visible = True
		
		comboC.SelectedIndex = TENAOSI.TeDDS.sCC
		comboC.Top = Label2(3).Top
		comboC.Left = Label(3).Left
		comboC.Visible = True
		
		comboR.SelectedIndex = TENAOSI.TeDDS.sRR
		comboR.Top = Label2(4).Top
		comboR.Left = Label(4).Left
		comboR.Visible = True
		
		Command1(1).Enabled = True
		
        Me.CenterToParent()
		' The guide message appears only while MESfrmKMKakikae is 0 and guide messages are turned
		' on; setting the flag to 1 stops it showing again.
		If MESfrmKMKakikae = 0 And gintGuideMSGB <> 0 Then
            ''ＭＳＧ
            MsgBox("変更する内容をコンボボックスから選んで「駒書き換えを実行」ボタンをクリックして書き換えます。" & vbCr & vbCr & "キャンセルボタンでキャンセルできます。" & vbCr & vbCr & "書き換えは１コマ単位で行われ、一手戻しでもとに戻せます" & vbCr & vbCr & "書き換えた駒はオプションを無視して配置されます。" & vbCr & vbCr & "必要があれば駒書き換え後に手直しを行ってください" & vbCr & vbCr & "ガイドメッセージが不要な場合は、[設定と表示]-[オプション]-[表示＆その他オプション］で、「初心者用ガイドメッセージを表示する」のチェックを外します", MsgBoxStyle.OkOnly, "初心者用ガイドメッセージ")
			
			MESfrmKMKakikae = 1
		End If
	End Sub
    Private Sub frmKMKakikae_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        Dim Rslt As Integer
        Dim jj As Integer

        ' モードの決定
        Select Case iMODE
            Case 0
                ' Reached when the window is closed without a button: Yes applies the change, No
                ' discards it, and Cancel keeps the form open.
                Rslt = MsgBox("駒書き換えを実行しますか", MsgBoxStyle.YesNoCancel + MsgBoxStyle.DefaultButton1, "駒書き換え")

                Select Case Rslt
                    Case MsgBoxResult.Cancel
                        eventArgs.Cancel = True
                        iMODE = 0
                        Exit Sub

                    Case MsgBoxResult.Yes
                        iMODE = 2

                    Case MsgBoxResult.No
                        iMODE = 1

                End Select

            Case 2

            Case 1

        End Select

        ' 駒書き換えを実行する
        If iMODE = 2 Then

            ' The mask and option globals are saved here so they can be restored after the
            ' rewrite, and also on the early exit when the split limit is reached.
            Dim Tto, Lto, Rto, Cto As Integer
            Dim oldTIMEC As Integer = gintMASK.iNM(0, 0)
            Dim oldgintTeachMASK As Integer = gintTeachMASK
            Dim oldgintABC As Integer = gintABC
            Dim oldgintONAJI As Integer = gintONAJI
            Dim oldgintOPTMAX As Integer = gintOPTMAX
            Dim oldgintOPTREN As Integer = gintOPTREN
            Dim oldgintOPT1JKN As Integer = gintOPT1JKN

            Tto = comboT.SelectedIndex
            Lto = comboL.SelectedIndex
            Rto = comboR.SelectedIndex
            Cto = comboC.SelectedIndex

            ' 未設定項目の存在するとき
            If Tto = 0 Or Cto = 0 Or Lto = 0 Or Rto = 0 Then
                Rslt = MsgBox("未設定の項目があります。駒書き換えが行えません", MsgBoxStyle.Critical, "駒書き換え")
                eventArgs.Cancel = True
                iMODE = 0
                Exit Sub
            End If

            ' 変更なしの場合
            If Tto = TENAOSI.TeDDS.sTT And Cto = TENAOSI.TeDDS.sCC And Lto = TENAOSI.TeDDS.sLL And Rto = TENAOSI.TeDDS.sRR Then
                Rslt = MsgBox("変更がありません、駒の分割を実行しますか", MsgBoxStyle.YesNo, "駒書き換え")
                Select Case Rslt
                    Case MsgBoxResult.Cancel
                        eventArgs.Cancel = True
                        iMODE = 0
                        Exit Sub

                    Case MsgBoxResult.Yes
                        iMODE = 2

                    Case MsgBoxResult.No
                        eventArgs.Cancel = True
                        iMODE = 0
                        Exit Sub
                End Select
            End If

            Dim oldgintUpdateFlg As Integer = gintUpdateFlg
            ' Both step counters are increased before any edit; only the split-limit exit below
            ' takes them back.
            TesuCNT = TesuCNT + 1   '手数カウント
            ItteCount = ItteCount + 1   '手数カウント
            gintUpdateFlg = 1

            ' The Jisyu globals keep the source piece's position and fields, and the branches
            ' below read them.
            JisyuTT = TENAOSI.TeDDS.sTT
            JisyuCC = TENAOSI.TeDDS.sCC
            JisyuLL = TENAOSI.TeDDS.sLL
            JisyuRR = TENAOSI.TeDDS.sRR
            JisyuSJ = TENAOSI.TeDDS.sSJ
            JisyuJNO = TENAOSI.TeDDS.JNO
            JisyuJJ = TENAOSI.TeDDS.sJJ
            JisyuJnum = TENAOSI.TeDDS.sjNUM
            JisyuKnum = TENAOSI.TeDDS.sKnum
            JisyuHOPT = TENAOSI.TeDDS.sOPT
            JisyuHH = TENAOSI.TeDDS.sHH
            JisyuDD = TENAOSI.TeDDS.sDD

            ' These globals are zeroed while the rewrite runs and restored after repaint, so the
            ' rewritten piece is placed without its options, as the guide message states.
            gintMASK.iNM(0, 0) = 0
            gintTeachMASK = 0
            gintABC = 0
            gintONAJI = 0
            gintOPTMAX = 0
            gintOPTREN = 0
            gintOPT1JKN = 0

            ' 即決選択肢の場合
            If JisyuSJ = 0 Then
                ' A new JUGYO entry is appended for the chosen values; ReDim keeps one spare slot,
                ' so gintJyugyo 10 becomes 11 and the upper bound becomes 12.
                sItteJ(0)
                gintJyugyo = gintJyugyo + 1
                ReDim Preserve JUGYO(gintJyugyo + 1)

                JUGYO(gintJyugyo).numMAX = 1
                JUGYO(gintJyugyo).intDnum(1) = JisyuDD
                JUGYO(gintJyugyo).intHnum(1) = JisyuHH

                ' The new entry has a single slot on day JisyuDD and period JisyuHH, with option
                ' value 10 and its fields taken from the combo boxes.
                JUGYO(gintJyugyo).intJnum(1) = 1
                JUGYO(gintJyugyo).intKnum(1) = 1
                JUGYO(gintJyugyo).intHOPT(1) = 10

                JUGYO(gintJyugyo).CRLT(0).intC = Cto
                JUGYO(gintJyugyo).CRLT(0).intR = Rto
                JUGYO(gintJyugyo).CRLT(0).intL = Lto
                JUGYO(gintJyugyo).CRLT(0).intT = Tto

                JUGYO(gintJyugyo).strName = Trim("変更:" & JUGYO(JisyuJJ).strName)

            ElseIf JisyuSJ = 1 Then
                sItteJ(0)
                Dim eJJ As Integer
                eJJ = JisyuJJ

                ' For an entry with more than one slot, fJSplit splits off slot JisyuJnum, and the
                ' result is taken to be the last entry, gintJyugyo. Edits then go to that entry
                ' and not to the original.
                If JUGYO(JisyuJJ).numMAX > 1 Then
                    Dim FwkJ As Integer
                    FwkJ = JisyuJJ
                    Call fJSplit(FwkJ, JisyuJnum)
                    eJJ = gintJyugyo
                End If

                ' Field codes passed to sJchange are 4 teacher, 3 lesson, 2 room, 1 class; a field
                ' is changed only when it differs from the selection.
                If JUGYO(eJJ).CRLT(0).intT <> Tto Then
                    Call TENAOSI.sJchange(eJJ, 4, JisyuTT, Tto)
                End If

                If JUGYO(eJJ).CRLT(0).intL <> Lto Then
                    Call TENAOSI.sJchange(eJJ, 3, JisyuLL, Lto)
                End If

                If JUGYO(eJJ).CRLT(0).intR <> Rto Then
                    Call TENAOSI.sJchange(eJJ, 2, JisyuRR, Rto)
                End If

                If JUGYO(eJJ).CRLT(0).intC <> Cto Then
                    Call TENAOSI.sJchange(eJJ, 1, JisyuCC, Cto)
                End If

                JUGYO(eJJ).strName = Trim("変更:" & JUGYO(JisyuJJ).strName)

            Else    ' そのほかの場合
                ' 分割の場合

                If Sentaku(JisyuJJ).intCRLTMAX >= 50 Then
                    MsgBox("これ以上分割できません。処理を中断します", MsgBoxStyle.Exclamation, "分割可能数を超過しました")
                    Sentaku(JisyuJJ).intCRLTMAX = 50
                    '初期化
                    JisyuTT = 0
                    JisyuCC = 0
                    JisyuLL = 0
                    JisyuRR = 0
                    JisyuSJ = 0
                    JisyuJNO = 0
                    JisyuJJ = 0
                    JisyuJnum = 0
                    JisyuKnum = 0
                    JisyuHOPT = 0
                    JisyuHH = 0
                    JisyuDD = 0

                    gintMASK.iNM(0, 0) = oldTIMEC
                    gintTeachMASK = oldgintTeachMASK
                    gintABC = oldgintABC
                    gintONAJI = oldgintONAJI
                    gintOPTMAX = oldgintOPTMAX
                    gintOPTREN = oldgintOPTREN
                    gintOPT1JKN = oldgintOPT1JKN

                    TesuCNT = TesuCNT - 1
                    ItteCount = ItteCount - 1
                    gintUpdateFlg = oldgintUpdateFlg

                    Exit Sub
                End If

                sItteS(JisyuJJ)

                ' The source alternative JisyuJNO is cloned into a new last slot, which then takes
                ' the edits.
                Sentaku(JisyuJJ).intCRLTMAX = Sentaku(JisyuJJ).intCRLTMAX + 1   '5自体数を増やす
                Sentaku(JisyuJJ).CRLT(Sentaku(JisyuJJ).intCRLTMAX) = Sentaku(JisyuJJ).CRLT(JisyuJNO).Clones
                Sentaku(JisyuJJ).JName(Sentaku(JisyuJJ).intCRLTMAX) = Trim("変更:" & Sentaku(JisyuJJ).JName(JisyuJNO))

                ' The new alternative's flags are first blanked for every position up to numMAX,
                ' and then position JisyuJnum moves from the source to the new one. For example,
                ' with numMAX 3 and JisyuJnum 2, the new flags read blank, ○, blank.
                For jj = 1 To Sentaku(JisyuJJ).numMAX
                    Mid(Sentaku(JisyuJJ).CRLT(Sentaku(JisyuJJ).intCRLTMAX).jFlg, jj, 1) = "　"
                Next jj

                Mid(Sentaku(JisyuJJ).CRLT(JisyuJNO).jFlg, JisyuJnum, 1) = "　"
                Mid(Sentaku(JisyuJJ).CRLT(Sentaku(JisyuJJ).intCRLTMAX).jFlg, JisyuJnum, 1) = "○"

                ' The sSchange field codes match sJchange, with the new alternative's index passed
                ' last.
                If Sentaku(JisyuJJ).CRLT(Sentaku(JisyuJJ).intCRLTMAX).intT <> Tto Then
                    Call TENAOSI.sSchange(JisyuJJ, 4, JisyuTT, Tto, Sentaku(JisyuJJ).intCRLTMAX)
                End If

                If Sentaku(JisyuJJ).CRLT(Sentaku(JisyuJJ).intCRLTMAX).intL <> Lto Then
                    Call TENAOSI.sSchange(JisyuJJ, 3, JisyuLL, Lto, Sentaku(JisyuJJ).intCRLTMAX)
                End If

                If Sentaku(JisyuJJ).CRLT(Sentaku(JisyuJJ).intCRLTMAX).intR <> Rto Then
                    Call TENAOSI.sSchange(JisyuJJ, 2, JisyuRR, Rto, Sentaku(JisyuJJ).intCRLTMAX)
                End If

                If Sentaku(JisyuJJ).CRLT(Sentaku(JisyuJJ).intCRLTMAX).intC <> Cto Then
                    Call TENAOSI.sSchange(JisyuJJ, 1, JisyuCC, Cto, Sentaku(JisyuJJ).intCRLTMAX)
                End If

                Sentaku(JisyuJJ).JName(Sentaku(JisyuJJ).intCRLTMAX) = Trim("変更:" & Sentaku(JisyuJJ).JName(JisyuJNO))

            End If

            ' Both branches end here, so schedules are rebuilt and every view is repainted before
            ' the saved globals are restored.
            sJSSETALL(False)                        '授業再編成
            sfrmPaintALL()                      '再描画


            gintMASK.iNM(0, 0) = oldTIMEC                  '変更後の指定
            gintTeachMASK = oldgintTeachMASK
            gintABC = oldgintABC
            gintONAJI = oldgintONAJI
            gintOPTMAX = oldgintOPTMAX
            gintOPTREN = oldgintOPTREN
            gintOPT1JKN = oldgintOPT1JKN

            System.Windows.Forms.Application.DoEvents()

        ElseIf iMODE = 1 Then

        End If

    End Sub

End Class

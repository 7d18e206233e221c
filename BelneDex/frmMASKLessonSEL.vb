' Shows one check box per lesson so the user can set or clear each lesson's mask flag
' (Lesson(i).optMASK) and writes the box states back to Lesson when the form closes. Load builds
' the check-box array, fills the two selection combos, restores the saved font ratio and lays the
' boxes out through DialogDesign, which is handed frmMASKLessonchkbox. Boxes can be ticked one at
' a time, in bulk, or by matching a lesson attribute chosen in a combo. The avoidpaintall flag
' suppresses the per-box sfrmPaintALL call during bulk changes, so the repaint runs once at the
' end.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Partial Public Class frmMASKLessonSEL
	Inherits System.Windows.Forms.Form
	'
	'**********************************************************************************
	'   科目マスク設定の処理
	'
	'       Project Name    : NORRONIX
	'       Module Name     : 科目マスク設定
	'
	'       Date            : 1999/05/19
	'***********************************************************************************
	
	'
	' 項目・細目追加
	Dim avoidpaintall As Boolean = False
	'
	
	'UPGRADE_NOTE: frmMASKLessonSEL はスレッドセーフではないフォームテンプレートの既定のインスタンスを作成します。 詳しくは、 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="79B05DD4-0899-48FC-B535-ACB2C91FAD44"' をクリックしてください。
	Public Shared ReadOnly Property Instance() As frmMASKLessonSEL
		Get
			' A disposed instance is replaced, so reopening after Close gets a fresh form instead
			' of throwing.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmMASKLessonSEL()
			End If
			Return _instance
		End Get
	End Property
	Private Shared _instance As frmMASKLessonSEL
	
	'
	Private closetype As Integer = 2
	
	Private WidthMax As Integer
	Public chkSenPrn3() As System.Windows.Forms.CheckBox
	Private PagePer As Integer
	Private PageMax As Integer
	Private PageLow As Integer
	Private PageNow As Integer
	Private LowPer As Integer
	Private teaRes As Integer '16/10/03
	Private intTjunMax As Integer
	
	''' <summary>
	''' Not wired with Handles; frmMASKLessonchkbox attaches it to each box with AddHandler.
	''' </summary>
	Private Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        'UPGRADE_WARNING: オブジェクト eventSender.Tag の既定のプロパティを解決できませんでした。 詳しくは、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
        Dim Index As Integer = eventSender.Tag
		' Element 0 is the designer check box used only as a size and font template, so it has no
		' lesson behind it.
		If Index = 0 Then
			Exit Sub
		End If
		
		' 科目マスクオプション ( 0=off 1=on)
		If chkSenPrn3(Index).CheckState = 1 Then
			' CheckState 1 is Checked; an indeterminate box (2) falls through and is stored as 0.
			Lesson(Index).optMASK = 1
		Else
			Lesson(Index).optMASK = 0
		End If
		' 項目・細目追加
		If avoidpaintall = False Then
			sfrmPaintALL()
		End If
	End Sub
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
		
		' 科目データ読み込み
		
		If Combo1.Enabled = False Then
			' Load disables the combo while filling and selecting it, so this exit keeps that
			' setup from prompting the user.
			Exit Sub
		End If
		
		' Index 1 is the caption row inserted in Load; only entries after it are real choices.
		If Combo1.SelectedIndex > 1 And Combo1.Enabled = True Then
			Select Case MsgBox(CMBGetItemString(Combo1, Combo1.SelectedIndex) & "の科目を追加します", vbOKCancel, "科(ｺﾒﾝﾄ)指定")
				Case vbOK
					' 項目・細目追加
					avoidpaintall = True
					
					Dim i As Integer
					For i = 1 To gintLesson
						''ｽﾍﾟｰｽの除去を追加
						If Trim(Lesson(i).strZoku2) = Trim(CMBGetItemString(Combo1, Combo1.SelectedIndex)) Then
							' Matching only ticks boxes and never clears any, so repeated picks
							' accumulate.
							chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
						End If
					Next i
					
					' 項目・細目追加
					avoidpaintall = False
					
					sfrmPaintALL()
					
				Case vbCancel
					Exit Sub
			End Select
		End If
		
	End Sub
	'UPGRADE_WARNING: イベント Combo2.SelectedIndexChanged は Combo2.TextChanged の後に発生します。 詳しくは、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
	Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
		
		' 科目データ読み込み
		
		If Combo2.Enabled = False Then
			Exit Sub
		End If
		
		Dim I As Integer
		'Q860 2015/8/28
		Dim tmp As Integer
		
		' tmp records the outcome: 2 means no confirmed search, 0 means confirmed but nothing
		' matched, and 1 means at least one box was ticked. For example, OK with no lesson whose
		' strZoku1 equals the chosen grade leaves 0 and raises the warning below.
		tmp = 2
		
		If Combo2.SelectedIndex > 1 And Combo2.Enabled = True Then
			Select Case MsgBox(CMBGetItemString(Combo2, Combo2.SelectedIndex) & "の科目を追加します", vbOKCancel, "学年指定")
				Case vbOK
					tmp = 0
					' 項目・細目追加
					avoidpaintall = True
					
					For I = 1 To gintLesson
						''ｽﾍﾟｰｽの除去を追加
						If Trim(Lesson(I).strZoku1) = Trim(CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
							chkSenPrn3(I).CheckState = System.Windows.Forms.CheckState.Checked
							tmp = 1
						End If
					Next I
					
					' 項目・細目追加
					avoidpaintall = False
					
					sfrmPaintALL()
					
				Case vbCancel
					Exit Sub
			End Select
		End If
		''最後までチェックの一致を検索したが見つからなかった場合は警告を発する
		If tmp = 0 Then
			MsgBox("指定された学年の属性を持つ科目が見つかりませんでした。科目の詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
		End If
		
	End Sub
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		subHELPOpen("html/05076nu8.htm")
	End Sub
	
	''' <summary>
	''' The button's Tag selects the action: 0 and 1 close with different closetype values, 2 ticks
	''' every box, 3 clears every box, and 4 steps to the next page.
	''' </summary>
	Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_0.Click, _comSenPrn1_2.Click, _comSenPrn1_3.Click, _comSenPrn1_4.Click, _comSenPrn1_5.Click
		Dim Index As Integer = CInt(eventSender.Tag)
        Dim i As Integer
		Select Case Index
			
			Case 0
				
				closetype = 1
				Me.Close()
				
			Case 1
				
				closetype = 2
				Me.Close()
				
			Case 2
				
				' 項目・細目追加
				avoidpaintall = True
				
				For i = 1 To gintLesson
					chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked
				Next i
				
				' 項目・細目追加
				avoidpaintall = False
				
				sfrmPaintALL()
				
			Case 3
				
				' 項目・細目追加
				avoidpaintall = True
				
				For i = 1 To gintLesson
					chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Unchecked
				Next i
				
				' 項目・細目追加
				avoidpaintall = False
				
				sfrmPaintALL()
				
				
			Case 4
				' Hides the current page's range, e.g. PageNow 2 with PagePer 40 covers boxes 41
				' to 80, capped at gintLesson.
				For i = (PageNow - 1) * PagePer + 1 To (PageNow * PagePer)
					If i > gintLesson Then
						Exit For
					End If
					chkSenPrn3(i).Visible = False
				Next i
				
				PageNow = PageNow + 1
				
				' Stepping past the last page wraps back to page 1.
				If PageMax < PageNow Then
					PageNow = 1
				End If
				
				For i = (PageNow - 1) * PagePer + 1 To (PageNow * PagePer)
					If i > gintLesson Then
						Exit For
					End If
					chkSenPrn3(i).Visible = True
				Next i
				
				System.Windows.Forms.Application.DoEvents()
		End Select
		
		System.Windows.Forms.Application.DoEvents()
		
	End Sub

    Private Sub frmMASKLessonSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        '## 2005/10/18 推移校対応 +++
        intTjunMax = 0
        ' Layout is suspended while the boxes are created and positioned, then resumed once they
        ' are added.
        Me.SuspendLayout()

        Call CntMake.CheckBoxARM(chkSenPrn3, gintLesson)  '新

        _comSenPrn1_5.Visible = False

        ' The template box goes into slot 0 so frmMASKLessonchkbox can copy its font, height and
        ' width.
        chkSenPrn3(0) = _chkSenPrn1_0

        Combo2.Enabled = False
        Call sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True

        Combo1.Enabled = False
        Call sComb1LSNSet(Combo1, "")
        Combo1.Items.Insert(1, "科(ｺﾒﾝﾄ)指定")
        Combo1.SelectedIndex = 1
        Combo1.Enabled = True

        ' The stored ratio defaults to 10. Only 7, 10 and 13 select an option; if setting Checked
        ' changes the option, Option4_CheckedChanged runs at once and saves the value and lays out
        ' again.
        gintFontRatioL = CShort(GetSetting("belneDexT", "SIZE", "FontRatioL", "10"))
        Select Case gintFontRatioL
            Case 7
                _Option4_7.Checked = True
            Case 10
                _Option4_10.Checked = True
            Case 13
                _Option4_13.Checked = True
        End Select

        ' Rows per column shrink as the font grows: ratio 7 gives 26, 10 gives 20, and 13 gives
        ' 14.
        LowPer = 20 + 2 * (10 - gintFontRatioL)

        Select Case gintPrnBANGO
            Case 1
            Case 4
            Case 7
            Case 41
                ' Only this print number shows the extra button and moves the help button to make
                ' room.
                Command1.Left = 360
                _comSenPrn1_5.Visible = True
        End Select

        PageNow = 1

        DialogDesign(Me, 554, 500, 800, 800, chkSenPrn3, _comSenPrn1_4, gintFontRatioL, gintLesson, New Task(Sub() frmMASKLessonchkbox()), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
        '## 2005/10/18 推移校対応 ---


        Me.Controls.AddRange(chkSenPrn3)

        Me.ResumeLayout()

    End Sub
	
	Private Sub frmMASKLessonchkbox()

        Dim i As Integer
        For i = 1 To gintLesson
            If gintTColorFlg = 0 Then
                chkSenPrn3(i).ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000012)
            Else
                chkSenPrn3(i).ForeColor = System.Drawing.ColorTranslator.FromOle(Lesson(i).lngColor)
            End If
            ' Row within the column is (i-1) Mod PagePer Mod LowPer. With LowPer 20, row r sits at
            ' r*280+1000 twips; 1/15 converts to pixels, and the result is then divided by the
            ' system font ratio.
            chkSenPrn3(i).Top = 1 / 15 * ((((i - 1) Mod PagePer Mod LowPer) * 280) / LowPer * 20 + 1000) / GSngSysFntHRatio
            ' Column index is the page-relative position divided by LowPer. At ratio 7 the
            ' comparison is True (-1), so the divisor becomes LowPer-1, which widens the column
            ' pitch.
            chkSenPrn3(i).Left = 1 / 15 * (Int(((i - 1) Mod PagePer) / LowPer) * 1700 / (LowPer + (gintFontRatioL = 7)) * 20 + 500) / GSngSysFntHRatio
            chkSenPrn3(i).Text = Trim(Lesson(i).strName)
            ' Box i belongs to page Int((i-1)/PagePer)+1; for example, i 41 with PagePer 40 is on
            ' page 2.
            chkSenPrn3(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            chkSenPrn3(i).TabIndex = i
            chkSenPrn3(i).Font = NFontSize(chkSenPrn3(0).Font, chkSenPrn3(0).Font.SizeInPoints * gintFontRatioL / 10)
            chkSenPrn3(i).Height = chkSenPrn3(0).Height * gintFontRatioL / 10
            ' Because True is -1, the width gains 50 twips at any ratio other than 10 and 280 more
            ' at 13 before converting to pixels.
            chkSenPrn3(i).Width = 1 / 15 * (15 *
                                      chkSenPrn3(0).Width * gintFontRatioL / 10 -
                                      (gintFontRatioL <> 10) * 50 - (gintFontRatioL = 13) * 280)

            ' Longer names get a tooltip and a smaller font: 2 points smaller from 6 characters,
            ' and 3.5 points smaller from 9 characters.
            If Len(Trim(Lesson(i).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn3(i), Trim(Lesson(i).strName))
                chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 2)
                If Len(Trim(Lesson(i).strName)) >= 9 Then
                    chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 1.5)
                End If
            End If

            ' Detaching before restoring optMASK stops the handler from rewriting Lesson and
            ' repainting. Re-adding afterwards leaves a single subscription per box even when
            ' layout runs again.
            RemoveHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged


            chkSenPrn3(i).CheckState = Lesson(i).optMASK

            AddHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
        Next i

    End Sub
	''' <summary>
	''' Not bound to the Paint event; the font-option handler calls it to rerun the layout.
	''' </summary>
	Private Sub frmMASKLessonSEL_Paint(ByVal eventSender As System.Object)

        ''## 2005/10/18 推移校対応 +++
        DialogDesign(Me, 554, 500, 800, 800, chkSenPrn3, _comSenPrn1_4, gintFontRatioL, gintLesson, New Task(Sub() frmMASKLessonchkbox()), PageLow, LowPer, PagePer, PageMax, WidthMax, PageNow, True)
        ''## 2005/10/18 推移校対応 ---

    End Sub
	
	
	Private Sub frmMASKLessonSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Integer
        Dim ProcCNT As Integer
		
		' 科目マスクオプション ( 0=off 1=on)
		ProcCNT = 0
		' Runs for either close button, so the box states always reach Lesson regardless of
		' closetype.
		For i = 1 To gintLesson
			If chkSenPrn3(i).CheckState = 1 Then
				Lesson(i).optMASK = 1
				ProcCNT = ProcCNT + 1
			Else
				Lesson(i).optMASK = 0
			End If
		Next i

    End Sub
	
	
	Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Option4_7.CheckedChanged, _Option4_10.CheckedChanged, _Option4_13.CheckedChanged
		' Unchecking the previous option also raises this event, so only the newly checked one
		' acts. Its Tag carries the ratio.
		If CBool(eventSender.Checked) Then
			Dim Index As Integer = CInt(eventSender.Tag)
			gintFontRatioL = Index
			SaveSetting("belneDexT", "SIZE", "FontRatioL", CStr(gintFontRatioL))

			LowPer = 20 + 2 * (10 - gintFontRatioL) '新’02/11
			' The column count Int(n/LowPer)+1, times the column pitch plus a fixed margin in
			' twips, is compared against the form width in twips.
			PageMax = Int(((Int(gintLesson / LowPer) + 1) * 1700 / LowPer * 20 + 1668) / (15 * Me.Width))
			Call frmMASKLessonSEL_Paint(Me)
		End If
	End Sub
	
	
	Private Sub frmMASKLessonSEL_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Disposes every array element, including the designer template in slot 0.
		Array.ForEach(chkSenPrn3, Sub(cBx) cBx.Dispose())
	End Sub
	
End Class

' Lets the user tick which classes to include, paging the class checkboxes and writing each tick
' back to the matching Class_Renamed entry's optMASK. Load builds the checkbox array and passes
' frmMClassSELchkbox to DialogDesign, which lays out and fills the boxes. After that, the checkbox
' handler keeps optMASK in step with each tick, and the buttons and the grade combo set ticks in
' bulk. The sFin and avoidpaintall flags gate these handlers. FormClosing writes every state back
' once more, and FormClosed disposes the boxes.
Option Strict Off
Option Explicit On

Public Class frmMASKClassSEL
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Button 0 sets 1 and button 1 sets 2, so closing the form any other way leaves the default of
	''' 2.
	''' </summary>
	Dim closetype As Integer = 2
	
	Private WidthMax As Integer
	Private PageNow As Integer '//選択中の年組設定頁
	Private PageLow As Integer
	Private PageMax As Integer
	''' <summary>
	''' Boxes shown per page; class i falls on page Int((i-1)/PagePer)+1.
	''' </summary>
	Private PagePer As Integer
	
	''' <summary>
	''' Slot 0 holds the designer box _chkSenPrn1_0, and slots 1 to gintClass hold one box per
	''' class, whose Tag is read as its index.
	''' </summary>
	Public chkSenPrn3() As System.Windows.Forms.CheckBox
	
	Private teaRes As Integer
	
	Dim intTjunMax As Integer

    ''' <summary>
    ''' Set while many boxes change at once so that each change skips sfrmPaintALL, leaving one
    ''' repaint at the end.
    ''' </summary>
    Private avoidpaintall As Boolean = False
	
	'9/8/00
	Private sFin As Boolean = False
	
	'============================================================
	'作成日時　2000/03/08
	'修正履歴
	'============================================================
	
    Private Shared _instance As frmMASKClassSEL

    '* ********************************************************************************************
    '機能      : このプロパティはフォームの唯一のインスタンスを返します。
    ' *********************************************************************************************
    Public Shared ReadOnly Property Instance() As frmMASKClassSEL
        Get
            'まだインスタンスが生成されていないか、
            '既に破棄されているとき
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                'フォームのインスタンスを生成
                _instance = New frmMASKClassSEL()
            End If
            'フォームのインスタンスを返す
            Return _instance
        End Get
    End Property
    ''' <summary>
    ''' Ignores events before Load finishes and events from slot 0; a checked state (1) sets optMASK
    ''' to 1 and any other state sets it to 0.
    ''' </summary>
    Private Sub chkSenPrn3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If Not sFin Then Exit Sub

        Dim Index As Integer = eventSender.Tag

        If Index = 0 Then Exit Sub
        If chkSenPrn3(Index).CheckState = 1 Then
            Class_Renamed(Index).optMASK = 1
        Else
            Class_Renamed(Index).optMASK = 0
        End If
        If Not avoidpaintall Then
            sfrmPaintALL()
        End If
    End Sub

    Private Sub Combo2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo2.SelectedIndexChanged
        Dim i As Integer
        Dim Ret As Integer

        If Not sFin Then Exit Sub
        If Not Combo2.Enabled Then Exit Sub

        ' 2 means nothing was attempted. After OK, 0 means no class matched and 1 means at least
        ' one matched, and only 0 shows the warning.
        Ret = 2

        ' Index 1 is the "学年指定" prompt inserted at Load, so only indexes above 1 name a grade.
        If Combo2.SelectedIndex > 1 And Combo2.Enabled = True Then
            Select Case MsgBox(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex) & "のクラスを追加します", MsgBoxStyle.OkCancel, "学年指定")
                Case MsgBoxResult.Ok
                    Ret = 0
                    avoidpaintall = True
                    For i = 1 To gintClass
                        ' A match is tested on trimmed text, so trailing spaces in strZoku1 or in
                        ' the item still match.
                        If Trim(Class_Renamed(i).strZoku1) = Trim(FenteRio.CMBGetItemString(Combo2, Combo2.SelectedIndex)) Then
                            chkSenPrn3(i).CheckState = 1 '//チェックつける
                            Ret = 1
                        End If
                    Next
                    avoidpaintall = False
                    sfrmPaintALL()
                Case MsgBoxResult.Cancel
            End Select
        End If

        If Ret = 0 Then
			MsgBox("指定された学年の属性を持つクラスが見つかりませんでした。クラスの詳細設定で学年の指定を確認してください", MsgBoxStyle.Information, "学年指定")
			
		End If
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		subHELPOpen("html/05076nu8.htm")
	End Sub
	
	''' <summary>
	''' The button Tag picks the action: 0 and 1 close with different closetype values, 2 ticks all,
	''' 3 clears all, and 4 shows the next page.
	''' </summary>
	Private Sub comSenPrn1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comSenPrn1_5.Click, _comSenPrn1_3.Click, _comSenPrn1_2.Click, _comSenPrn1_0.Click, _comSenPrn1_4.Click
		Dim Index As Integer = CInt(eventSender.Tag)
		Dim i As Integer
		Dim sr As Integer
		Dim Er As Integer
		
		Select Case Index
			Case 0
				closetype = 1
				Me.Close()
			Case 1
				closetype = 2
				Me.Close()
			Case 2
				avoidpaintall = True
				For i = 1 To gintClass
					chkSenPrn3(i).CheckState = 1 '//チェックつける
				Next 
				avoidpaintall = False
				sfrmPaintALL()
			Case 3 '//すべてのチェックはずす
				avoidpaintall = True
				For i = 1 To gintClass
					chkSenPrn3(i).CheckState = 0 '//チェックはずす
				Next 
				avoidpaintall = False
				sfrmPaintALL()
			Case 4
				' Worked example with PagePer=20, PageNow=2 and gintClass=45: boxes 21 to 40 are
				' hidden and PageNow becomes 3. Boxes 41 to 45 are then shown, and the loop stops
				' at 46. Going past PageMax wraps back to page 1.
				sr = ((PageNow - 1) * PagePer) + 1
				Er = (PageNow * PagePer)
				For i = sr To Er
					If i > gintClass Then Exit For
					chkSenPrn3(i).Visible = False
				Next 
				PageNow = PageNow + 1
				If PageMax < PageNow Then
					PageNow = 1
				End If
				sr = ((PageNow - 1) * PagePer) + 1
				Er = (PageNow * PagePer)
				For i = sr To Er
					If i > gintClass Then Exit For
					chkSenPrn3(i).Visible = True
				Next 
                System.Windows.Forms.Application.DoEvents()
        End Select
        System.Windows.Forms.Application.DoEvents()

    End Sub
	
	''' <summary>
	''' Combo2 stays disabled and sFin stays False while the boxes and items are built, so neither
	''' handler reacts to this setup. PagePer, PageMax and the other paging fields are assigned
	''' nowhere else here, so the layout and paging rely on DialogDesign filling them.
	''' </summary>
	Private Sub frmMClassSEL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		intTjunMax = 0
		Me.SuspendLayout()

        '//印刷(セット)しないボタンをインビジブル
        _comSenPrn1_5.Visible = False

        CntMake.CheckBoxARM(chkSenPrn3, gintClass)

        ' Slot 0 is replaced by the designer box, which both the click handler and the layout loop
        ' skip.
        chkSenPrn3(0) = _chkSenPrn1_0

        '// 学年の指定入力コンボボックスを作る
        Combo2.Enabled = False
        sComb2Set(Combo2, "")
        Combo2.Items.Insert(1, "学年指定")
        Combo2.SelectedIndex = 1
        Combo2.Enabled = True

        '// コマンドボタン(全選択、全解除、表示頁切替、更新)の位置を変更

        Select Case gintPrnBANGO
            Case 41
                Command1.Left = 360
                _comSenPrn1_5.Visible = True
        End Select

		
		'2006/12/13
		PageNow = 1
		
		'dialog設定----------------------------
		Call DialogDesign(Me, 554, 500, 500, 800, chkSenPrn3, _comSenPrn1_4, 10, gintClass, New Task(AddressOf frmMClassSELchkbox), PageLow, 20, PagePer, PageMax, WidthMax, PageNow, True)
		'-------------------------------------------------------------
		
		sFin = True
		
		'//クラスチェックボックス生成
		Me.Controls.AddRange(chkSenPrn3)
		Me.ResumeLayout()
    End Sub

    '//クラスチェックボックス生成
    Private Sub frmMClassSELchkbox()
        Dim i As Integer
        '2006/12/13
        '//クラスチェックボックスの文字変更など

        For i = 1 To gintClass
            ' Each column holds 20 rows. For i=23 and PagePer=40, the row is 22 Mod 40 Mod 20 + 1
            ' = 3, giving Top = (3*280+500)/15 ≈ 89, and the column is Int(22/20)=1, giving Left =
            ' (2*1700-1000)/15 = 160, both then divided by GSngSysFntHRatio.
            chkSenPrn3(i).Top = 1 / 15 * (((i - 1) Mod PagePer Mod 20 + 1) * 280 + 500) / GSngSysFntHRatio
            chkSenPrn3(i).Left = 1 / 15 * ((Int(((i - 1) Mod PagePer) / 20) + 1) * 1700 - 1000) / GSngSysFntHRatio
            chkSenPrn3(i).Text = Trim(Class_Renamed(i).strName)
            chkSenPrn3(i).Visible = Int((i - 1) / PagePer) + 1 = PageNow
            chkSenPrn3(i).TabIndex = i
            chkSenPrn3(i).Height = 15
            ' Names of 6 or more characters get a tooltip and a font 2 points smaller; names of 9
            ' or more lose a further 1.5 points.
            If Len(Trim(Class_Renamed(i).strName)) >= 6 Then
                ToolTip1.SetToolTip(chkSenPrn3(i), Trim(Class_Renamed(i).strName))
                chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 2)
                If Len(Trim(Class_Renamed(i).strName)) >= 9 Then
                    chkSenPrn3(i).Font = NFontSize(chkSenPrn3(i).Font, chkSenPrn3(i).Font.SizeInPoints - 1.5)
                End If
            End If

            ' The handler is detached while the saved optMASK is loaded, so loading it does not
            ' write back or repaint.
            RemoveHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
            chkSenPrn3(i).CheckState = Class_Renamed(i).optMASK
            AddHandler chkSenPrn3(i).CheckStateChanged, AddressOf chkSenPrn3_CheckStateChanged
        Next i
    End Sub
	''' <summary>
	''' Every class is overwritten from its box whichever button closed the form.
	''' </summary>
	Private Sub frmMClassSEL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim i As Integer
		Dim cnt As Integer
		
		cnt = 0
		For i = 1 To gintClass
			If chkSenPrn3(i).CheckState = System.Windows.Forms.CheckState.Checked Then
				Class_Renamed(i).optMASK = 1
				cnt = cnt + 1
				
			Else
				Class_Renamed(i).optMASK = 0
			End If
		Next 
		
	End Sub
	Private Sub frmMClassSEL_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Array.ForEach(Me.chkSenPrn3, Sub(cBx)
										 cBx.Dispose()
									 End Sub)
	End Sub
End Class

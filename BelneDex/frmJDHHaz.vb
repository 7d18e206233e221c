Option Strict Off
Option Explicit On

Partial Public Class frmJDHHaz
	Inherits System.Windows.Forms.Form
	
	Dim gintJDEL As New Define.tbl1416(True)
	Dim Xsize, Ysize As Single
	Dim XOsize, YOsize As Single
	Dim XGsize, YGsize As Single
	
	Private Shared _instance As frmJDHHaz
	
	Public Shared ReadOnly Property Instance() As frmJDHHaz
		Get
			' Closing the form disposes it, so a new instance is created whenever the old one is
			' gone.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmJDHHaz
			End If
			
			Return _instance
		End Get
	End Property
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		
		mdi2020.Instance.Enabled = True
		Me.Close()
		Exit Sub
		
	End Sub
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Dim N, N1, N2, iii As Integer
		Dim K As Integer
		Dim shm As Integer
		Dim intKTMATI As Integer = 0
		Dim intHutuMATI As Integer = 0
		
		ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
		ItteModosi.ItteCount = ItteModosi.ItteCount + 1
		' Marks the data as changed.
		gintUpdateFlg = 1
		
		' These run before any entry is touched, so they see the schedules as they were before
		' unplacing.
		Call sItteS(0)
		Call sItteJ(0)
		
		'授業
		For N1 = 1 To gintJyugyo
			For N = 1 To JUGYO(N1).numMAX
				If JUGYO(N1).intDnum(N) > 0 And JUGYO(N1).intHnum(N) > 0 AndAlso gintJDEL.iNM(JUGYO(N1).intDnum(N), JUGYO(N1).intHnum(N)) > 0 Then
					' The masks are those of menuHAZUSHIZ: the period mask, then the teacher, class and
					' subject masks when they are switched on.
					shm = 0
					If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(JUGYO(N1).intDnum(N), JUGYO(N1).intHnum(N)) > 0 Then shm = 1
					If gintTeachMASK = 1 AndAlso Teach(JUGYO(N1).CRLT(0).intT).optMASK = 1 Then shm = 1
					If gintClassMASK = 1 AndAlso Class_Renamed(JUGYO(N1).CRLT(0).intC).optMASK = 1 Then shm = 1
					If gintLessonMASK = 1 AndAlso Lesson(JUGYO(N1).CRLT(0).intL).optMASK = 1 Then shm = 1
					
					If shm = 1 Then
						intHutuMATI = 1
					ElseIf JUGYO(N1).intHOPT(N) >= 19 Then
						' Codes 20 to 23 are fixed lessons; they stay placed.
						intKTMATI = 1
					Else
						JUGYO(N1).intDnum(N) = 0
						JUGYO(N1).intHnum(N) = 0
						' A slot of a linked run (11 to 13) takes every slot with the same intJnum with
						' it, so the run is unplaced whole rather than left partly placed.
						Select Case JUGYO(N1).intHOPT(N)
							Case 11, 12, 13
								K = JUGYO(N1).intJnum(N)
								For N2 = 1 To JUGYO(N1).numMAX
									If JUGYO(N1).intJnum(N2) = K Then
										JUGYO(N1).intDnum(N2) = 0
										JUGYO(N1).intHnum(N2) = 0
									End If
								Next N2
						End Select
					End If
				End If
			Next N
		Next N1
		
		'選択合同展開ＴＴ授業
		For N1 = 1 To gintSJyugyo
			For N = 1 To Sentaku(N1).numMAX
				If Sentaku(N1).intDnum(N) > 0 And Sentaku(N1).intHnum(N) > 0 AndAlso gintJDEL.iNM(Sentaku(N1).intDnum(N), Sentaku(N1).intHnum(N)) > 0 Then
					shm = 0
					If gintMASK.iNM(0, 0) <> 0 And gintMASK.iNM(Sentaku(N1).intDnum(N), Sentaku(N1).intHnum(N)) > 0 Then shm = 1
					' Only the member rows taking part in this slot (○ at position N of jFlg) count.
					For iii = 1 To Sentaku(N1).intCRLTMAX
						If Mid(Sentaku(N1).CRLT(iii).jFlg, N, 1) = "○" Then
							If gintTeachMASK = 1 AndAlso Teach(Sentaku(N1).CRLT(iii).intT).optMASK = 1 Then shm = 1
							If gintClassMASK = 1 AndAlso Class_Renamed(Sentaku(N1).CRLT(iii).intC).optMASK = 1 Then shm = 1
							If gintLessonMASK = 1 AndAlso Lesson(Sentaku(N1).CRLT(iii).intL).optMASK = 1 Then shm = 1
						End If
					Next iii
					
					If shm = 1 Then
						intHutuMATI = 1
					ElseIf Sentaku(N1).intHOPT(N) >= 39 Then
						' Codes 40 to 43 are fixed; they stay placed.
						intKTMATI = 1
					Else
						Sentaku(N1).intDnum(N) = 0
						Sentaku(N1).intHnum(N) = 0
						' Same run rule for 31 to 33.
						Select Case Sentaku(N1).intHOPT(N)
							Case 31, 32, 33
								K = Sentaku(N1).intJnum(N)
								For N2 = 1 To Sentaku(N1).numMAX
									If Sentaku(N1).intJnum(N2) = K Then
										Sentaku(N1).intDnum(N2) = 0
										Sentaku(N1).intHnum(N2) = 0
									End If
								Next N2
						End Select
					End If
				End If
			Next N
		Next N1
		
		' Placement tables are rebuilt from the cleared entries before everything is repainted.
		Call sJSSETALL(True)
		Call sfrmPaintALL()
		
		If intKTMATI = 1 And intHutuMATI = 0 Then
			MsgBox("確定授業は駒はずしできませんでした。通常授業に変えてから作業して下さい", MsgBoxStyle.Information, "確定授業があります")
		ElseIf intKTMATI = 1 And intHutuMATI = 1 Then
			MsgBox("マスクされた授業や確定授業は駒はずしできませんでした。マスクを無効にし、確定授業は通常授業に変えてから作業して下さい", MsgBoxStyle.Information, "マスクが有効で確定授業があります")
		ElseIf intKTMATI = 0 And intHutuMATI = 1 Then
			MsgBox("マスクされた授業は駒はずしできませんでした。オプションのマスクを無効にしてから作業して下さい", MsgBoxStyle.Information, "マスクが有効です")
		End If
		
		' Re-enable the main window. FormClosing does this as well, so every way of closing the
		' form restores it.
		mdi2020.Instance.Enabled = True
		Me.Close()
		
	End Sub
	
	Private Sub frmJDHHaz_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' The size is divided by the system font ratio. Example: a ratio of 0.5 doubles 340 to
		' 680.
		Me.Width = CInt(340 / GSngSysFntHRatio)
		Me.Height = CInt(360 / GSngSysFntHRatio)
		' Painting here also computes the cell sizes that the mouse handler relies on.
		Picture1_Paint(Picture1)
		Exit Sub
		
	End Sub
	
	Private Sub frmJDHHaz_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        ' Repaint on closing. The Cancel value is passed back unchanged, so closing is never
        ' blocked.
        Call Picture1_Paint(Picture1)
		eventArgs.Cancel = Cancel
		mdi2020.Instance.Enabled = True
		
	End Sub
	
	Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
		Dim Button As Integer = eventArgs.Button \ &H100000
		Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
		Dim N, M, O As Integer
		Dim kks As Single = 2
		
		' Map the click to a cell: M is the day column and N the hour row, both 1-based. This
		' needs XOsize and YOsize, which only Picture1_Paint sets. Example: XOsize 80 and X 170
		' give M 3.
		M = Int(X / XOsize) + 1
		N = Int(Y / YOsize) + 1
		
		' Clicking toggles a cell between 0 and 1. Any other value is left as it is.
		Select Case gintJDEL.iNM(M, N)
			Case 0
				gintJDEL.iNM(M, N) = 1
			Case 1
				gintJDEL.iNM(M, N) = 0
		End Select
		
		Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Picture1.Image)
		' A marked cell is drawn with colour 5 and a red cross. An unmarked cell falls back to its
		' colour in gintKihon.
		O = gintKihon.iNM(M, N)
		If gintJDEL.iNM(M, N) > 0 Then
			O = 5
		End If
        Call PRcaMaker(ClsO(O), G, XOsize * (M - 1) + XGsize, YOsize * (N - 1) + YGsize, Xsize, Ysize)
		If O = 5 Then
            Call POLNMaker(G, XOsize * (M - 1) + XGsize, YOsize * (N - 1) + YGsize, XOsize * (M - 1) + XGsize + Xsize, YOsize * (N - 1) + YGsize + Ysize, RGB(255, 0, 0), kks)
            Call POLNMaker(G, XOsize * (M - 1) + XGsize + Xsize, YOsize * (N - 1) + YGsize, XOsize * (M - 1) + XGsize, YOsize * (N - 1) + YGsize + Ysize, RGB(255, 0, 0), kks)
		End If
		Call sfrmPaintALLnMe(Me)
		Call Picture1_Paint(Picture1)
		Call Picture1.Refresh()
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	
	Private Sub Picture1_Paint(ByVal eventSender As System.Object)
		Dim N, M, O As Integer
		Dim kks As Single = 2
		
		' Any drawing error is skipped silently, and painting carries on with the next step.
		On Error Resume Next
		Call ClsP(Picture1)
		
		Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Picture1.Image)
		' Each cell takes a pitch of width/gintDay, and the box drawn inside it is
		' width/(gintDay+1), centred in the pitch. Example: width 400 and gintDay 5 give pitch 80,
		' box 66.67 and side margin 6.67. The same applies vertically with gintHour.
		Xsize = Picture1.ClientRectangle.Width / (gintDay + 1)
		XOsize = Picture1.ClientRectangle.Width / gintDay
		XGsize = (XOsize - Xsize) / 2
		Ysize = Picture1.ClientRectangle.Height / (gintHour + 1)
		YOsize = Picture1.ClientRectangle.Height / gintHour
		YGsize = (YOsize - Ysize) / 2
		For M = 1 To gintDay
			For N = 1 To gintHour
				O = gintKihon.iNM(M, N)
				If gintJDEL.iNM(M, N) > 0 Then
					O = 5
				End If
                Call PRcaMaker(ClsO(O), G, XOsize * (M - 1) + XGsize, YOsize * (N - 1) + YGsize, Xsize, Ysize)
				If O = 5 Then
                    Call POLNMaker(G, XOsize * (M - 1) + XGsize, YOsize * (N - 1) + YGsize, XOsize * (M - 1) + XGsize + Xsize, YOsize * (N - 1) + YGsize + Ysize, RGB(255, 0, 0), kks)
                    Call POLNMaker(G, XOsize * (M - 1) + XGsize + Xsize, YOsize * (N - 1) + YGsize, XOsize * (M - 1) + XGsize, YOsize * (N - 1) + YGsize + Ysize, RGB(255, 0, 0), kks)
				End If
			Next 
		Next 
		System.Windows.Forms.Application.DoEvents()
		Exit Sub
		
	End Sub
End Class

' Lets the user mark day-and-hour cells on a grid, then removes every scheduled slot that falls on
' a marked cell from both the JUGYO and Sentaku tables. Picture1_Paint lays out the grid from
' gintDay and gintHour and stores the cell sizes in form fields. Picture1_MouseUp reuses those
' sizes to turn a click into a cell and toggles that cell in gintJDEL. Command4_Click reads
' gintJDEL, deletes the matching slots, relinks neighbouring HOPT codes, compacts the arrays and
' renumbers Knum and Jnum, then rebuilds, repaints and closes. Every close path sets
' mdi2020.Instance.Enabled back to True.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Public Class frmJDHDel
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Marks chosen in this form, indexed (day, hour). A value above 0 means slots on that cell are
	''' deleted by Command4_Click. Clicks only toggle between 0 and 1, and each new form instance
	''' starts with a new table.
	''' </summary>
	Dim gintJDEL As New Define.tbl1416(True)
	Dim L2 As Integer
	Dim l0 As Integer
	Dim L1 As Integer
	Dim L3 As Integer
	Dim JNO As Integer
	Dim Jnum As Integer
	''' <summary>
	''' Cell drawing size (Xsize/Ysize), pitch per cell (XOsize/YOsize) and the margin that centres
	''' a cell inside its pitch (XGsize/YGsize). They are set in Picture1_Paint and read by
	''' Picture1_MouseUp, so a click maps to the right cell only after a paint has run.
	''' </summary>
	Dim Xsize, Ysize As Single
	Dim XOsize, YOsize As Single
	Dim XGsize, YGsize As Single
	
	Private Shared _instance As frmJDHDel
	
	Public Shared ReadOnly Property Instance() As frmJDHDel
		Get
			' A new form is built when none exists or the last one was disposed, so a disposed
			' form is replaced rather than reused, and its marks start empty again.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmJDHDel
			End If
			
			Return _instance
		End Get
	End Property
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		
		' Cancel path: JUGYO, Sentaku and gintJDEL are left untouched before the main window is
		' re-enabled.
		mdi2020.Instance.Enabled = True
		Me.Close()
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Both tables are handled the same way. Each entry's slots are walked from numMAX down to 1. A
	''' slot whose (intDnum, intHnum) cell is marked in gintJDEL is cleared, its neighbours' HOPT
	''' codes are adjusted, and every later slot is shifted down one place. Walking backwards means
	''' the shift only moves slots already checked, so no slot is skipped.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Dim i, N, N1, N2 As Integer
		Dim NNN As Short
		Dim Nb As Short
		Dim Nd As Integer
		
		' The undo counters and update flag are bumped, and sItteJ and sItteS are called, before
		' any slot is changed.
		ItteModosi.TesuCNT = ItteModosi.TesuCNT + 1
		ItteModosi.ItteCount = ItteModosi.ItteCount + 1
		gintUpdateFlg = 1
		
		Call sItteJ(0)
		Call sItteS(0)
		'削除
		
		If gintJyugyo > 0 Then
			For N1 = 1 To gintJyugyo
                If JUGYO(N1).numMAX > 0 Then
                    For N = JUGYO(N1).numMAX To 1 Step -1
                        If gintJDEL.iNM(JUGYO(N1).intDnum(N), JUGYO(N1).intHnum(N)) > 0 Then
                            ' Day and hour are zeroed first, so the Select below works only from
                            ' the HOPT codes.
                            JUGYO(N1).intDnum(N) = 0
                            JUGYO(N1).intHnum(N) = 0
                            ' HOPT codes pair up by their last digit. A slot coded x3 looks back
                            ' to slot N-1, and one coded x1 or x2 looks forward to slot N+1. JUGYO
                            ' uses the 1x and 2x families; the Sentaku block below uses 3x and 4x
                            ' with the same rules.
                            Select Case JUGYO(N1).intHOPT(N)
                                Case 23
                                    '隣が講義の実習だった場合は講義へ
                                    'その他の場合は何にもなし
                                    If N > 1 Then
                                        ' Example: HOPT 22 at N-1 and 23 at N. Deleting N turns
                                        ' N-1 into 23. If N-1 is 21 it becomes 20, and any other
                                        ' neighbour is left alone. At N = 1 there is no earlier
                                        ' slot, so only slot N is cleared.
                                        Select Case JUGYO(N1).intHOPT(N - 1)
                                            Case 22
                                                JUGYO(N1).intHOPT(N - 1) = 23 '講義Kへ
                                                JUGYO(N1).intHOPT(N) = 0 '実習なし
                                                JUGYO(N1).intJnum(N) = 0
                                                JUGYO(N1).intKnum(N) = 0
                                                
                                            Case 21
                                                JUGYO(N1).intHOPT(N - 1) = 20 '講義1へ
                                                JUGYO(N1).intHOPT(N) = 0 '実習なし
                                                JUGYO(N1).intJnum(N) = 0
                                                JUGYO(N1).intKnum(N) = 0
                                            Case Else
                                                JUGYO(N1).intHOPT(N) = 0 '実習なし
                                                JUGYO(N1).intJnum(N) = 0
                                                JUGYO(N1).intKnum(N) = 0
                                        End Select
                                    Else
                                        JUGYO(N1).intHOPT(N) = 0
                                        JUGYO(N1).intJnum(N) = 0
                                        JUGYO(N1).intKnum(N) = 0
                                    End If
                                Case 21, 22
                                    '隣が講義1だったら講義へその他の場合には何にもなし
                                    NNN = JUGYO(N1).intHOPT(N + 1)
                                    Select Case NNN
                                        Case 22, 23
                                            JUGYO(N1).intHOPT(N + 1) = 20 '講義1へ
                                            JUGYO(N1).intKnum(N + 1) = JUGYO(N1).intKnum(N)
                                            JUGYO(N1).intHOPT(N) = 0 '実習なし
                                            JUGYO(N1).intJnum(N) = 0
                                            JUGYO(N1).intKnum(N) = 0
                                        Case Else
                                            JUGYO(N1).intHOPT(N) = 0 '実習なし
                                            JUGYO(N1).intJnum(N) = 0
                                            JUGYO(N1).intKnum(N) = 0
                                    End Select
                                Case 13
                                    '隣が講義の実習だった場合は講義へ
                                    'その他の場合は何にもなし
                                    If N > 1 Then
                                        ' Same rule as case 23 for the 1x family: 12 before
                                        ' becomes 13, and 11 before becomes 10.
                                        Select Case JUGYO(N1).intHOPT(N - 1)
                                            Case 12
                                                JUGYO(N1).intHOPT(N - 1) = 13 '講義Kへ
                                                JUGYO(N1).intHOPT(N) = 0 '実習なし
                                                JUGYO(N1).intJnum(N) = 0
                                                JUGYO(N1).intKnum(N) = 0
                                            Case 11
                                                JUGYO(N1).intHOPT(N - 1) = 10 '講義1へ
                                                JUGYO(N1).intHOPT(N) = 0 '実習なし
                                                JUGYO(N1).intJnum(N) = 0
                                                JUGYO(N1).intKnum(N) = 0
                                            Case Else
                                                JUGYO(N1).intHOPT(N) = 0 '実習なし
                                                JUGYO(N1).intJnum(N) = 0
                                                JUGYO(N1).intKnum(N) = 0
                                        End Select
                                    Else
                                        JUGYO(N1).intHOPT(N) = 0
                                        JUGYO(N1).intJnum(N) = 0
                                        JUGYO(N1).intKnum(N) = 0
                                    End If
                                    
                                Case 11, 12
                                    '隣が講義1だったら講義へその他の場合には何にもなし
                                    Nb = JUGYO(N1).intHOPT(N + 1)
                                    Select Case Nb
                                        Case 12, 13
                                            JUGYO(N1).intHOPT(N + 1) = 10 '講義1へ
                                            JUGYO(N1).intKnum(N + 1) = JUGYO(N1).intKnum(N)
                                            JUGYO(N1).intHOPT(N) = 0 '実習なし
                                            JUGYO(N1).intJnum(N) = 0
                                            JUGYO(N1).intKnum(N) = 0
                                        Case Else
                                            JUGYO(N1).intHOPT(N) = 0 '実習なし
                                            JUGYO(N1).intJnum(N) = 0
                                            JUGYO(N1).intKnum(N) = 0
                                    End Select
                                Case Else
                                    ' Slots with any other HOPT clear only their own fields;
                                    ' neighbours are not touched.
                                    JUGYO(N1).intHOPT(N) = 0 '実習なし
                                    JUGYO(N1).intJnum(N) = 0
                                    JUGYO(N1).intKnum(N) = 0
                            End Select
                            
                            'これで一つ削除された。	と言ってもデーター上のみ
                            For N2 = N To JUGYO(N1).numMAX - 1
                                ' Each slot after N moves down one place. When N is the last slot,
                                ' the loop body does not run. The old last position keeps its
                                ' values here but falls outside numMAX after the decrement.
                                JUGYO(N1).intDnum(N2) = JUGYO(N1).intDnum(N2 + 1)
                                JUGYO(N1).intHnum(N2) = JUGYO(N1).intHnum(N2 + 1)
                                JUGYO(N1).intHOPT(N2) = JUGYO(N1).intHOPT(N2 + 1)
                                JUGYO(N1).intJnum(N2) = JUGYO(N1).intJnum(N2 + 1)
                                JUGYO(N1).intKnum(N2) = JUGYO(N1).intKnum(N2 + 1)
                            Next 
                            JUGYO(N1).numMAX = JUGYO(N1).numMAX - 1
                            
                            JUGYO(N1).CRLT(0).jFlg = VB.Left(JUGYO(N1).CRLT(0).jFlg, N - 1) & Mid(JUGYO(N1).CRLT(0).jFlg, N + 1)
                            JUGYO(N1).CRLT(0).jFlg = JUGYO(N1).CRLT(0).jFlg & "　"
                        End If
                    Next 
                    
                    '基本0に限って考える
                    Nd = 0
                    ' Rebuilds the links for the remaining slots. Knum becomes the slot's
                    ' position, and Jnum becomes the position of the latest slot at or before it
                    ' whose HOPT is 10, 11, 20 or 21 (0 if there is none yet). Example: HOPT 10,
                    ' 12, 13, 0, 20, 23 gives Knum 1 to 6 and Jnum 1, 1, 1, 1, 5, 5.
                    For N = 1 To JUGYO(N1).numMAX
                        JUGYO(N1).intKnum(N) = CShort(N)
                        If JUGYO(N1).intHOPT(N) = 10 Or JUGYO(N1).intHOPT(N) = 11 Or JUGYO(N1).intHOPT(N) = 20 Or JUGYO(N1).intHOPT(N) = 21 Then
                            Nd = N
                        End If
                        JUGYO(N1).intJnum(N) = CShort(Nd)
                    Next 
                End If
			Next   
		End If
		
		If gintSJyugyo > 0 Then
			' Sentaku gets the same treatment with HOPT families 3x and 4x. Here N is the entry
			' index and N1 is the slot index.
			For N = 1 To gintSJyugyo
				If Sentaku(N).numMAX > 0 Then
					For N1 = Sentaku(N).numMAX To 1 Step -1 '終りから削除してゆく。
						If gintJDEL.iNM(Sentaku(N).intDnum(N1), Sentaku(N).intHnum(N1)) > 0 Then
							Sentaku(N).intDnum(N1) = 0 '授業である。
							Sentaku(N).intHnum(N1) = 0 '授業である。
							Select Case Sentaku(N).intHOPT(N1)
									
								Case 43
									'隣が講義の実習だった場合は講義へ
									'その他の場合は何にもなし
									If N1 > 1 Then
										Select Case Sentaku(N).intHOPT(N1 - 1)
											Case 42
												Sentaku(N).intHOPT(N1 - 1) = 43 '講義Kへ
												Sentaku(N).intHOPT(N1) = 0 '実習なし
												Sentaku(N).intJnum(N1) = 0
												Sentaku(N).intKnum(N1) = 0
												
											Case 41
												Sentaku(N).intHOPT(N1 - 1) = 40 '講義1へ
												Sentaku(N).intHOPT(N1) = 0 '実習なし
												Sentaku(N).intJnum(N1) = 0
												Sentaku(N).intKnum(N1) = 0
											Case Else
												Sentaku(N).intHOPT(N1) = 0 '実習なし
												Sentaku(N).intJnum(N1) = 0
												Sentaku(N).intKnum(N1) = 0
										End Select
									Else
										Sentaku(N).intHOPT(N1) = 0
										Sentaku(N).intJnum(N1) = 0
										Sentaku(N).intKnum(N1) = 0
									End If
								Case 41, 42
									'隣が講義1だったら講義へその他の場合には何にもなし
									NNN = Sentaku(N).intHOPT(N1 + 1)
									Select Case NNN
										Case 42, 43
											Sentaku(N).intHOPT(N1 + 1) = 40 '講義1へ
											Sentaku(N).intHOPT(N1) = 0 '実習なし
											Sentaku(N).intJnum(N1) = 0
											Sentaku(N).intKnum(N1) = 0
										Case Else
											Sentaku(N).intHOPT(N1) = 0 '実習なし
											Sentaku(N).intJnum(N1) = 0
											Sentaku(N).intKnum(N1) = 0
									End Select
								Case 33
									'隣が講義の実習だった場合は講義へ
									'その他の場合は何にもなし
									If N1 > 1 Then
										Select Case Sentaku(N).intHOPT(N1 - 1)
											Case 32
												Sentaku(N).intHOPT(N1 - 1) = 33 '講義Kへ
												Sentaku(N).intHOPT(N1) = 0 '実習なし
												Sentaku(N).intJnum(N1) = 0
												Sentaku(N).intKnum(N1) = 0
												
											Case 31
												Sentaku(N).intHOPT(N1 - 1) = 30 '講義1へ
												Sentaku(N).intHOPT(N1) = 0 '実習なし
												Sentaku(N).intJnum(N1) = 0
												Sentaku(N).intKnum(N1) = 0
											Case Else
												Sentaku(N).intHOPT(N1) = 0 '実習なし
												Sentaku(N).intJnum(N1) = 0
												Sentaku(N).intKnum(N1) = 0
										End Select
									Else
										Sentaku(N).intHOPT(N1) = 0
										Sentaku(N).intJnum(N1) = 0
										Sentaku(N).intKnum(N1) = 0
									End If
								Case 31, 32
									'隣が講義だったら講義へその他の場合には何にもなし
									Nd = Sentaku(N).intHOPT(N1 + 1)
									Select Case Nd
										Case 32, 33
											Sentaku(N).intHOPT(N1 + 1) = 30 '講義にへ
											Sentaku(N).intHOPT(N1) = 0 '実習なし
											Sentaku(N).intJnum(N1) = 0
											Sentaku(N).intKnum(N1) = 0
										Case Else
											Sentaku(N).intHOPT(N1) = 0 '実習なし
											Sentaku(N).intJnum(N1) = 0
											Sentaku(N).intKnum(N1) = 0
									End Select
								Case Else
									Sentaku(N).intHOPT(N1) = 0 '実習なし
									Sentaku(N).intJnum(N1) = 0
									Sentaku(N).intKnum(N1) = 0
							End Select
							
							'これで一つ削除された。	と言ってもデーター上のみ
							For N2 = N1 To Sentaku(N).numMAX - 1
								Sentaku(N).intDnum(N2) = Sentaku(N).intDnum(N2 + 1)
								Sentaku(N).intHnum(N2) = Sentaku(N).intHnum(N2 + 1)
								Sentaku(N).intHOPT(N2) = Sentaku(N).intHOPT(N2 + 1)
								Sentaku(N).intJnum(N2) = Sentaku(N).intJnum(N2 + 1)
								Sentaku(N).intKnum(N2) = Sentaku(N).intKnum(N2 + 1)
								For i = 1 To Sentaku(N).intCRLTMAX
									' Every CRLT row from 1 to intCRLTMAX shifts its flag
									' character along with the slot, one character at a time
									' through the Mid statement, so the flags stay aligned with
									' their slots. Row 0 is not touched for this table.
									Mid(Sentaku(N).CRLT(i).jFlg, N2, 1) = Mid(CStr(Sentaku(N).CRLT(i).jFlg), N2 + 1, 1)
								Next 
							Next 
							' After the For loop, N2 holds numMAX. The loop exits one past numMAX
							' - 1, or starts at numMAX when the deleted slot was last. These lines
							' therefore clear the vacated last slot before numMAX shrinks.
							Sentaku(N).intDnum(N2) = 0
							Sentaku(N).intHnum(N2) = 0
							Sentaku(N).intJnum(N2) = 0
							Sentaku(N).intKnum(N2) = 0
							Sentaku(N).intHOPT(N2) = 0
							Sentaku(N).numMAX = Sentaku(N).numMAX - 1
							' The vacated last flag character in each CRLT row becomes a
							' full-width space, keeping the string length.
							For i = 1 To Sentaku(N).intCRLTMAX
								Mid(Sentaku(N).CRLT(i).jFlg, N2, 1) = "　"
							Next 
						End If
					Next 
					
					'基本0に限って考える
					Nd = 0
					' Same renumbering as for JUGYO, with 30, 31, 40 and 41 as the codes that
					' reset Jnum to the current position.
					For N1 = 1 To Sentaku(N).numMAX
						Sentaku(N).intKnum(N1) = CShort(N1)
						If Sentaku(N).intHOPT(N1) = 30 Or Sentaku(N).intHOPT(N1) = 31 Or Sentaku(N).intHOPT(N1) = 40 Or Sentaku(N).intHOPT(N1) = 41 Then
							Nd = N1
						End If
						Sentaku(N).intJnum(N1) = CShort(Nd)
					Next 
				End If
			Next 
		End If
		
		' After both tables change, ReDimIN runs and sJSSETALL(True) is called twice before the
		' window is repainted. The form closes only after all of this.
		Call ReDimIN()
		sJSSETALL(True)
		sJSSETALL(True)
		sfrmPaintALLnMe(Me)
		
		mdi2020.Instance.Enabled = True
		Me.Close()
		
	End Sub
	
	Private Sub frmJDHDel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Size is divided by GSngSysFntHRatio; with a ratio of 2, 340 by 360 becomes 170 by 180.
		' Painting here also sets the cell sizes that clicks rely on.
		Me.Width = CInt(340 / GSngSysFntHRatio)
		Me.Height = CInt(360 / GSngSysFntHRatio)
		Picture1_Paint(Picture1)
		Exit Sub
		
	End Sub
	
	Private Sub frmJDHDel_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' Cancel is read and written back unchanged, so this handler never blocks the close.
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Call Picture1_Paint(Picture1)
		eventArgs.Cancel = Cancel
		' This runs on every close, including closes not made through Command1 or Command4.
		mdi2020.Instance.Enabled = True
		
	End Sub
	
	Private Sub Picture1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseUp
		' Button is the MouseButtons value divided by &H100000, so left gives 1 and right gives 2.
		Dim Button As Integer = eventArgs.Button \ &H100000
		Dim Shift As Integer = System.Math.Abs(CInt((System.Windows.Forms.Control.ModifierKeys And System.Windows.Forms.Keys.Shift) = System.Windows.Forms.Keys.Shift))
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
		Dim N, M, O As Integer
		Dim kks As Single = 2
		
		' Maps the click to a cell using the pitch from the last paint. Example: with XOsize 60
		' and X = 130, Int(2.17) + 1 = 3, the third day column.
		M = Int(X / XOsize) + 1
		N = Int(Y / YOsize) + 1
		
		' Toggles the mark. A value other than 0 or 1 is left as it is.
		Select Case gintJDEL.iNM(M, N)
			Case 0
				gintJDEL.iNM(M, N) = 1
			Case 1
				gintJDEL.iNM(M, N) = 0
		End Select
		
		Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Picture1.Image)
		' Redraws only the clicked cell with the same rules as Picture1_Paint: colour from
		' gintKihon, or colour index 5 with a red cross when marked.
		O = gintKihon.iNM(M, N)
		If gintJDEL.iNM(M, N) > 0 Then
			O = 5
		End If
        Call PRcaMaker(ClsO(O), G, XOsize * (M - 1) + XGsize, YOsize * (N - 1) + YGsize, Xsize, Ysize)
		If O = 5 Then
            Call POLNMaker(G, XOsize * (M - 1) + XGsize, YOsize * (N - 1) + YGsize, XOsize * (M - 1) + XGsize + Xsize, YOsize * (N - 1) + YGsize + Ysize, RGB(255, 0, 0), kks)
            Call POLNMaker(G, XOsize * (M - 1) + XGsize + Xsize, YOsize * (N - 1) + YGsize, XOsize * (M - 1) + XGsize, YOsize * (N - 1) + YGsize + Ysize, RGB(255, 0, 0), kks)
		End If
		G.Dispose()
		' After the single-cell draw, the whole window and then the full grid are repainted, the
		' control is refreshed and pending messages are processed.
		Call sfrmPaintALLnMe(Me)
		Call Picture1_Paint(Picture1)
		Call Picture1.Refresh()
		System.Windows.Forms.Application.DoEvents()
	End Sub
	
	
	Private Sub Picture1_Paint(ByVal eventSender As System.Object)
		Dim N, M, O As Integer
		Dim kks As Single = 2
		
		' Any error raised below is skipped, and execution continues with the next statement.
		On Error Resume Next
		Call ClsP(Picture1)
		
		Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Picture1.Image)
		' Cells are one (gintDay + 1)th of the width but spaced one gintDay-th apart, and the
		' difference is split on both sides. Example: width 300 and gintDay 5 give Xsize 50,
		' XOsize 60 and XGsize 5, so cell 3 spans x 125 to 175. Heights work the same way with
		' gintHour.
		Xsize = Picture1.ClientRectangle.Width / (gintDay + 1)
		XOsize = Picture1.ClientRectangle.Width / gintDay
		XGsize = (XOsize - Xsize) / 2
		Ysize = Picture1.ClientRectangle.Height / (gintHour + 1)
		YOsize = Picture1.ClientRectangle.Height / gintHour
		YGsize = (YOsize - Ysize) / 2
		For M = 1 To gintDay
			For N = 1 To gintHour
				' Base colour comes from gintKihon for the cell. A marked cell overrides it with
				' colour 5 and gets two red diagonals of width kks.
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
		G.Dispose()
		System.Windows.Forms.Application.DoEvents()
		Exit Sub
		
	End Sub
End Class

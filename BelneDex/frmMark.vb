Option Strict Off
Option Explicit On

''' <summary>
''' Legend of the marks drawn on the timetable cells (frmTenav3 Disp1, FenteRio
''' ClassPicture1_Paint): the cell images (ClsO) of each kind of lesson, and the frames and lines
''' drawn over them. It reads no timetable data.
''' </summary>
Partial Public Class frmMark
	Inherits System.Windows.Forms.Form

	Private Shared _instance As frmMark

	Public Shared ReadOnly Property Instance() As frmMark
		Get
			' A closed form is disposed, so a new one is built.
			If _instance Is Nothing OrElse _instance.IsDisposed Then
				_instance = New frmMark()
			End If
			Return _instance
		End Get
	End Property

	' Sample cell size, the pen width of the drawing code, and the row pitch.
	Private Const CW As Single = 56
	Private Const CH As Single = 22
	Private Const LW As Single = 2
	Private Const ROWH As Single = 28

	Private Sub frmMark_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Picture1_Paint()
	End Sub

	''' <summary>
	''' Draws a sample cell with ClsO(no), or a grey outline when that image is not loaded.
	''' </summary>
	Private Sub sCell(ByRef g As System.Drawing.Graphics, ByVal no As Integer, ByVal x As Single, ByVal y As Single, ByVal wid As Single, ByVal hei As Single)
		If ClsO(no) IsNot Nothing Then
			PRcaMaker(ClsO(no), g, x, y, wid, hei)
		Else
			PRLNMaker(g, x, y, x + wid, y + hei, RGB(192, 192, 192), 1)
		End If
	End Sub

	Private Sub Picture1_Paint()
		Dim g As System.Drawing.Graphics
		Dim x, y As Single
		Dim i As Integer
		' Cell images of the placed pieces, as the timetable views map intHOPT to ClsO: 10 -> 2,
		' 11-13 -> 58, 20 -> 6, 21-23 -> 62, 30 -> 3, 31-33 -> 59, 40 -> 4, 41-43 -> 60, 90/91 -> 41.
		Dim intKind() As Integer = {2, 58, 6, 62, 3, 59, 4, 60, 41}
		Dim strKind() As String = {"授業（単駒）", "連続授業", "確定授業", "確定授業（連続）",
			"選択合同展開ＴＴ授業", "選択合同展開ＴＴ授業（連続）", "確定の選択合同展開ＴＴ授業",
			"確定の選択合同展開ＴＴ授業（連続）", "禁制時間"}

		If Not ClsP(Picture1) Then Exit Sub
		g = System.Drawing.Graphics.FromImage(Picture1.Image)
		g.Clear(Picture1.BackColor)

		x = 12
		y = 8
		PSTRMaker(x, y, Picture1.Font, Picture1.ForeColor, g, "■ 駒の種類")
		y = y + 20
		For i = 0 To intKind.Length - 1
			sCell(g, intKind(i), x, y, CW, CH)
			PSTRMaker(x + CW + 12, y + 4, Picture1.Font, Picture1.ForeColor, g, strKind(i))
			y = y + ROWH
		Next i

		y = y + 6
		PSTRMaker(x, y, Picture1.Font, Picture1.ForeColor, g, "■ 駒に重ねて描く枠と線")
		y = y + 20

		' Frames, in the colours of the drawing code.
		sCell(g, 2, x, y, CW, CH)
		PRLNMaker(g, x, y, x + CW - LW, y + CH - LW, RGB(240, 200, 0), LW)
		PSTRMaker(x + CW + 12, y + 4, Picture1.Font, Picture1.ForeColor, g, "黄色の枠：条件に注意が必要な授業")
		y = y + ROWH

		sCell(g, 2, x, y, CW, CH)
		PRLNMaker(g, x, y, x + CW - LW, y + CH - LW, RGB(255, 10, 0), LW)
		PSTRMaker(x + CW + 12, y + 4, Picture1.Font, Picture1.ForeColor, g, "赤色の枠：条件に違反している授業")
		y = y + ROWH

		sCell(g, 2, x, y, CW, CH)
		PRLNMaker(g, x, y, x + CW - LW, y + CH - LW, RGB(0, 0, 255), LW)
		PSTRMaker(x + CW + 12, y + 4, Picture1.Font, Picture1.ForeColor, g, "青色の枠：手戻し表示で変わる授業、提案の授業")
		y = y + ROWH

		sCell(g, 2, x, y, CW, CH)
		PRLNMaker(g, x, y, x + CW - LW, y + CH - LW, RGB(250, 100, 250), LW)
		PSTRMaker(x + CW + 12, y + 4, Picture1.Font, Picture1.ForeColor, g, "桃色の枠：ドラッグ中の授業と同じ授業")
		y = y + ROWH

		sCell(g, 2, x, y, CW, CH)
		PRLNMaker(g, x, y, x + CW - LW, y + CH - LW, RGB(0, 0, 0), LW)
		PSTRMaker(x + CW + 12, y + 4, Picture1.Font, Picture1.ForeColor, g, "黒色の枠：ドラッグ元の駒、先生か教室が未設定の授業")
		y = y + ROWH

		' Mask lines: the period mask runs top-left to bottom-right, the teacher mask the other
		' way, and the class and subject masks along the middle.
		sCell(g, 2, x, y, CW, CH)
		POLNMaker(g, x, y, x + CW, y + CH, RGB(255, 0, 0), LW)
		PSTRMaker(x + CW + 12, y + 4, Picture1.Font, Picture1.ForeColor, g, "赤い斜線（＼）：時間のマスク")
		y = y + ROWH

		sCell(g, 2, x, y, CW, CH)
		POLNMaker(g, x + CW, y, x, y + CH, RGB(255, 0, 0), LW)
		PSTRMaker(x + CW + 12, y + 4, Picture1.Font, Picture1.ForeColor, g, "赤い斜線（／）：先生のマスク")
		y = y + ROWH

		sCell(g, 2, x, y, CW, CH)
		POLNMaker(g, x + CW, y + CH / 2, x, y + CH / 2, RGB(255, 0, 0), LW)
		PSTRMaker(x + CW + 12, y + 4, Picture1.Font, Picture1.ForeColor, g, "赤い横線：クラスや科目のマスク")
		y = y + ROWH

		' The double-booking badge: black bars on the right and bottom edges and the count.
		sCell(g, 2, x, y, CW, CH)
		PRFLMaker(g, x + CW - 4, y, x + CW + 2, y + CH, RGB(0, 0, 0))
		PRFLMaker(g, x, y + CH - 4, x + CW + 2, y + CH, RGB(0, 0, 0))
		PSTRMaker(x + CW - 18, y + 2, Picture1.Font, Picture1.ForeColor, g, "3")
		PSTRMaker(x + CW + 12, y + 4, Picture1.Font, Picture1.ForeColor, g, "影と数字：同じ時間に入っている授業の数")
		y = y + ROWH

		' The move check of a dragged piece is drawn in the lower-right quarter of each cell; 10 is
		' the image of an allowed move.
		sCell(g, 2, x, y, CW, CH)
		sCell(g, 10, x + CW / 2, y + CH / 2, CW / 2 - 1, CH / 2)
		PSTRMaker(x + CW + 12, y + 4, Picture1.Font, Picture1.ForeColor, g, "右下の小さなマーク：ドラッグ中の授業を移せるかの判定")

		g.Dispose()
		Picture1.Refresh()
	End Sub
End Class

' Fills class CC's strZoku3 with the trimmed names of every teacher whose intRoom equals CC,
' joined by "、".
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ketugou
	Public Sub MsTanninSet(ByRef CC As Integer)
		Dim i As Integer
		' Cleared first so repeated calls don't append names twice; it stays empty when no teacher
		' matches.
		MClass(CC).strZoku3 = ""
		For i = 1 To MintTeach
			If MTeach(i).intRoom = CC Then
				If VB.Trim(MClass(CC).strZoku3) = "" Then
					MClass(CC).strZoku3 = VB.Trim(MTeach(i).strName)
				Else
					MClass(CC).strZoku3 = VB.Trim(MClass(CC).strZoku3) & "、" & VB.Trim(MTeach(i).strName)
				End If
			End If
		Next 
	End Sub
End Module

' Part of a form class that hands out one live instance, remembers the calling form when shown,
' switches a group of buttons together, writes a message into a picture box's image, and orders
' selected pairs in TENAOSI.TeSU.
Partial Public Class frmTEIAN
    Inherits System.Windows.Forms.Form

    Public WithEvents Timer1 As System.Windows.Forms.Timer

    Overloads Sub Show(ByVal callForm As Form)
        Me.Show()
        bringfrontform = callForm 'ADD 2018
    End Sub

    Public Shared ReadOnly Property Instance() As frmTEIAN ' ADD2019-04
        Get
            ' A new form is built on first use and again after the earlier one was disposed, so
            ' callers never get a disposed form.
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmTEIAN
            End If
            Return _instance
        End Get
    End Property

    ''' <summary>
    ''' Only Command7 entries 2 to 5 change; the others keep their state.
    ''' </summary>
    Private Sub sCom7Enabled(ByRef swCom7 As Boolean)
        Command7(2).Enabled = swCom7
        Command7(3).Enabled = swCom7
        Command7(4).Enabled = swCom7
        Command7(5).Enabled = swCom7
    End Sub

    Private Sub sPicture2Mes(ByRef sMes As String)
        FenteRio.ClsP(Picture2)
        Dim x, y As Single
        Dim g As Graphics

        ' Picture2.Image must already be set, since FromImage rejects Nothing; the text is drawn
        ' from the top-left corner in black.
        g = Graphics.FromImage(Picture2.Image)
        x = 0
        y = 0
        Picture2.ForeColor = ColorTranslator.FromOle(0)
        FenteRio.PSTRMaker(x, y, Picture2.Font, Picture2.ForeColor, g, sMes)
        g.Dispose()
    End Sub

    Private Sub sSrtTeNA()
        Dim dmyTE As Integer
        Dim dmyNA As Integer
        Dim i, j As Integer

        ' Bubble sort of rows 0 to selMAX, ascending by column 1, moving both columns so each pair
        ' stays together; rows (5,9),(7,3) with selMAX 1 become (7,3),(5,9), and equal keys keep
        ' their order.
        If selMAX > 0 Then
            For i = 0 To selMAX - 1
                For j = selMAX - 1 To i Step -1
                    If TENAOSI.TeSU(j, 1) > TENAOSI.TeSU(j + 1, 1) Then
                        dmyTE = TENAOSI.TeSU(j, 0)
                        dmyNA = TENAOSI.TeSU(j, 1)
                        TENAOSI.TeSU(j, 0) = TENAOSI.TeSU(j + 1, 0)
                        TENAOSI.TeSU(j, 1) = TENAOSI.TeSU(j + 1, 1)
                        TENAOSI.TeSU(j + 1, 0) = dmyTE
                        TENAOSI.TeSU(j + 1, 1) = dmyNA
                    End If
                Next j
            Next i
        End If
    End Sub

End Class

''' <summary>
''' A form that lets the user map each grade in listNotUsedGakunens onto one of the grades in
''' dicUsedGakunens, then rewrites the tKantan records to match. Both public collections must be
''' filled before the form loads, because SetGridViewValues does nothing unless both are non-empty.
''' Load builds one grid row per unused grade and a dropdown of used-grade names. The button turns
''' the choices into dicReplaceGakunens, asks for confirmation if any row is blank, then converts
''' tKantan and closes. Instance hands out one shared form and creates a new one once the old one is
''' disposed.
''' </summary>
Public Class frmSetteiWZKantanFix
    Public dicUsedGakunens As New Dictionary(Of Integer, Integer)
    Public listNotUsedGakunens As New List(Of Integer)
    Public dicReplaceGakunens As New Dictionary(Of Integer, Integer)
    Private Shared _instance As frmSetteiWZKantanFix

    Public Shared ReadOnly Property Instance As frmSetteiWZKantanFix
        Get
            If _instance Is Nothing OrElse _instance.IsDisposed Then
                _instance = New frmSetteiWZKantanFix
            End If

            Return _instance
        End Get
    End Property

    'フォームロード
    Private Sub frmSetteiWZKantanFix_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            '補完リストをセット
            SetGridViewValues()
            '幅調整
            FenteRio.DGVColWidAdjust(GridFix)
            FenteRio.DGVRowH(GridFix, 16)
        Catch ex As Exception
        End Try
    End Sub

    '補完リストをセット
    Friend Sub SetGridViewValues()
        ' If either collection is empty, the grid keeps its designer state and the dropdown keeps
        ' its old items.
        If dicUsedGakunens.Count > 0 AndAlso listNotUsedGakunens.Count > 0 Then
            '行数を確定する＝ループ
            Me.GridFix.RowCount = Me.listNotUsedGakunens.Count
            For row As Integer = 0 To Me.GridFix.RowCount - 1
                '戻り値の格納
                Me.GridFix(0, row).Value = gstrNEN(Me.listNotUsedGakunens.Item(row))
            Next

            '補完リストオブジェクトクリア
            If Me.ColumnAfter.Items IsNot Nothing AndAlso Me.ColumnAfter.Items.Count > 0 Then
                Me.ColumnAfter.Items.Clear()
            End If

            '補完リストにセット
            Array.ForEach(Of Integer)(dicUsedGakunens.Keys.ToArray, Sub(wkinside As Integer)
                                                                        Me.ColumnAfter.Items.Add(gstrNEN(wkinside))
                                                                    End Sub)
        End If
    End Sub

    Private Sub ConvertKantanByDictionary()
        '簡単設定のデータを読み込む
        tKantan = Array.ConvertAll(Of tblKantan, tblKantan)(tKantan, Function(wkinside As tblKantan) As tblKantan
                                                                         ' Only records whose grade is a key are changed; for
                                                                         ' example, with the mapping {5→3}, a record with
                                                                         ' iGakunen 5 gets 3 and other records pass through
                                                                         ' unchanged.
                                                                         If dicReplaceGakunens.ContainsKey(wkinside.iGakunen) Then
                                                                             wkinside.iGakunen = dicReplaceGakunens.Item(wkinside.iGakunen)
                                                                             ' A blank class name falls back to sWakeback before
                                                                             ' fKantanClass is called with the new grade.
                                                                             If wkinside.sWake = "" AndAlso wkinside.sWakeback <> "" Then wkinside.sWake = wkinside.sWakeback
                                                                             fKantanClass(wkinside.sWake, wkinside.iGakunen, wkinside.iSen)
                                                                         End If
                                                                         Return wkinside
                                                                     End Function)
    End Sub

    '閉じる押下
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '未入力はないか？
        Dim flgEmptyExists As Boolean = False
        dicReplaceGakunens.Clear()
        For iCount As Integer = 0 To Me.GridFix.RowCount - 1
            ' A blank row leaves its grade out of the mapping, so its records stay as they are.
            If Me.GridFix(1, iCount).Value Is Nothing OrElse Me.GridFix(1, iCount).Value = "" Then
                flgEmptyExists = True
                Continue For
            End If

            '該当学年探して、辞書に追加
            For i As Integer = 1 To GintNEN_MAX
                If gstrNEN(i) = Me.GridFix(1, iCount).Value Then
                    ' The first mapping stored for a grade is kept; the dictionary is cleared at
                    ' the start of each click, so entries from an earlier click do not stay after Cancel.
                    If Not dicReplaceGakunens.ContainsKey(Me.listNotUsedGakunens(iCount)) Then
                        dicReplaceGakunens.Add(Me.listNotUsedGakunens(iCount), i)
                    End If
                End If
            Next
        Next

        '未入力項目があった場合、確認を取る
        If flgEmptyExists AndAlso MsgBox("未入力項目があります。処理を継続しますか？", MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
            Exit Sub
        End If

        ConvertKantanByDictionary()

        '閉じる
        Me.Close()
    End Sub

End Class

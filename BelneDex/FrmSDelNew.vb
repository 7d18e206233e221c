''' <summary>
''' Deletes the user's chosen entries from the shared Sentaku list of joint/TT classes, which holds
''' gintSJyugyo entries starting at index 1, with one checkbox per entry. Button1 checks every entry
''' whose name contains a search string. On closing, the checkbox states are copied into
''' prin.gintPrnOptSen flags and the user confirms. Unless closetype is 2, an undo snapshot is
''' taken, the unchecked entries are compacted to the front through PwkSENTAKU, and SentakuPrepareAI
''' runs on the shorter list. The firsttime flag lets SomeActionOfchkbox precheck the SelSentaku
''' entry only between Loading and AfterLoading.
''' </summary>
Public Class FrmSDelNew
    Private Shared _instance As FrmSDelNew
    Public Shared ReadOnly Property Instance() As FrmSDelNew
        Get
            ' A new form is created when none exists or the previous one was disposed, so callers
            ' never get a dead form.
            If _instance Is Nothing OrElse _instance.IsDisposed Then _instance = New FrmSDelNew
            Return _instance
        End Get
    End Property
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The Static flag keeps its value across clicks, so a second click is ignored while the
        ' input box or message box is still open.
        Static inw As Boolean
        If inw Then Exit Sub
        inw = True
        'ｴﾗｰが起きても次の行から実行する
        On Error Resume Next
        ' The search runs only when there is at least one entry.
        If gintSJyugyo > 0 Then
            Dim List As String
            Dim Flg As Integer = 0
            Dim CNT4 As Integer
            List = FenteRio.InhInputBox("検索する選択授業名を入力してください" & vbCr & vbCr & _
                "選択授業名に検索文字列が含まれている選択合同展開TT授業を選択します", "選択授業名の検索", "", -1, -1)
            If Trim(List) <> "" Then
                For CNT4 = 1 To gintSJyugyo
                    ' Matches add to the existing checks and never clear any. A query of only
                    ' spaces is treated as empty above and searches nothing.
                    If InStr(Trim(Sentaku(CNT4).strName), Trim(List)) > 0 Then
                        Flg = 1
                        chkSenPrn3(CNT4).CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Next CNT4
                ' Flg stays 0 only when no name contained the query.
                If Flg = 0 Then MsgBox("[" & List & "]" & "を含む選択合同展開TT授業が見つかりませんでした", MsgBoxStyle.Critical, "選択授業名の検索")
            End If
        End If
        inw = False
    End Sub
    Private firsttime As Boolean = True

    Private Sub FrmSDelNew_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim pwkyou As Integer
        Dim cntselect As Integer
        Dim i As Integer
        Dim intLOG_CNT As Integer

        intLOG_CNT = 0

        Dim GintWkBangou As Integer

        For GintWkBangou = 1 To gintSJyugyo
            ' Every flag is rewritten from its checkbox before any prompt, so the flags match the
            ' boxes even when the delete is later abandoned.
            If chkSenPrn3(GintWkBangou).CheckState = System.Windows.Forms.CheckState.Checked Then
                prin.gintPrnOptSen(GintWkBangou).FLG = 1
                intLOG_CNT = intLOG_CNT + 1
            Else
                prin.gintPrnOptSen(GintWkBangou).FLG = 0
            End If
        Next GintWkBangou

        ' A closetype of 2 skips both prompts and goes straight to the abort exit.
        If closetype = 2 Then GoTo comabort
        If intLOG_CNT = 0 Then
            ' If nothing is checked, the method returns without deleting. Yes sets closetype to 2
            ' and cancels this close, while No lets the form close.
            If MsgBox("選択授業が指定されていません。削除を継続しますか？", MsgBoxStyle.YesNo, "削除確認") = MsgBoxResult.Yes Then
                closetype = 2
                e.Cancel = True
            End If
            Exit Sub
        End If

        If MsgBoxResult.Cancel = MsgBox("指定の選択合同展開TT授業を削除します", MsgBoxStyle.OkCancel, "削除確認") Then
            closetype = 2
        End If
comabort:
        '取りやめの時
        If closetype = 2 Then Exit Sub
        ' The work array is grown to one slot past the last entry, and that spare slot gets a
        ' fresh record.
        ReDim Preserve PwkSENTAKU(gintSJyugyo + 1)

        PwkSENTAKU(gintSJyugyo + 1) = New TblAllJYUGYO(True)
        TesuCNT = TesuCNT + 1
        ItteCount = ItteCount + 1
        gintUpdateFlg = 1

        ' The step count, the undo count and the update flag are bumped before the undo snapshot
        ' is recorded.
        ItteModosi.sItteS(0)

        'もどしデータ作成
        pwkyou = 0
        PwkSENTAKU(0).Initialize()
        ' For example, with 4 entries and only entry 2 checked, entries 1, 3 and 4 are copied to
        ' slots 1 to 3, and pwkyou ends at 3.
        For cntselect = 1 To gintSJyugyo
            If prin.gintPrnOptSen(cntselect).FLG = 0 Then
                pwkyou = pwkyou + 1
                PwkSENTAKU(pwkyou) = tblGoudoClones(Sentaku(cntselect))
            End If
        Next
        'もどし
        For i = 0 To pwkyou
            Sentaku(i) = tblGoudoClones(PwkSENTAKU(i))
        Next
        gintSJyugyo = pwkyou
        SentakuPrepareAI()
    End Sub

    Public Overrides Sub SomeActionOfchkbox(cntS As Integer)
        If firsttime Then
            ' This runs only during loading, since firsttime is cleared in AfterLoading. Later
            ' checkbox actions do nothing here.
            If cntS = SelSentaku Then
                chkSenPrn3(cntS).CheckState = System.Windows.Forms.CheckState.Checked
            End If
        End If
    End Sub
    Public Overrides Sub Loading()

        firsttime = True
        MyBase.Loading()
    End Sub
    Public Overrides Sub AfterLoading()
        MyBase.AfterLoading()
        firsttime = False
    End Sub
End Class

' Lets the user pick one option from a set of radio buttons and then opens the settings form for
' that choice. Each radio button's Tag is copied into selectOption whenever that button becomes
' checked. The OK button publishes the value in gintTeaOptsel, shows frmTeachOPTSet modally and
' closes this form. Load resets the selection to the first button and, only while
' MESfrmTeachOPTSel is 0, shows guide text through frmAutoReport.
Option Strict Off
Option Explicit On
Partial Public Class frmTeachOPTSel
	Inherits System.Windows.Forms.Form
	
	' 個別設定メニューにおける設定画面用フォーム
	Public comKekaNokori() As System.Windows.Forms.Button
	Public selOpt() As System.Windows.Forms.RadioButton
	
	Dim closetype As Short
	Dim sortButton As Short
	Dim selectOption As Short
	
	Private Shared _instance As frmTeachOPTSel

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
		MdiParent = mdi2020.Instance
		mdi2020.Instance.Show()
	End Sub

    Public Shared ReadOnly Property Instance() As frmTeachOPTSel
        Get
            ' A new form is built on first use or once the previous one has been disposed, so each
            ' new instance starts from the Load defaults.
            If _instance Is Nothing OrElse _instance.IsDisposed Then

                _instance = New frmTeachOPTSel
            End If
            Return _instance
        End Get
    End Property

    Private Sub comKekaNokori_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _comKekaNokori_1.Click, _comKekaNokori_0.Click
        Dim tmpButton As Short

        ' Tag 0 means OK and 1 means Cancel; Option Strict Off lets the Tag convert to Short.
        tmpButton = eventSender.Tag
        Select Case tmpButton

            Case 0
                Me.Visible = False
                ' The choice goes into the global before the settings form opens; ShowDialog
                ' blocks until that form closes, and only then does this form close.
                gintTeaOptsel = selectOption

                frmTeachOPTSet.Instance.ShowDialog(mdi2020.Instance)

                Me.Close()
            Case 1
                closetype = 1
                Me.Close()
        End Select
    End Sub

    Private Sub frmTeachOPTSel_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        comKekaNokori = New System.Windows.Forms.Button() {_comKekaNokori_0, _comKekaNokori_1}

        selOpt = New System.Windows.Forms.RadioButton() {_selOpt_0, _selOpt_1, _selOpt_2, _selOpt_3, _selOpt_6, _selOpt_9}

        ' Designer sizes are divided by the font ratio, e.g. a ratio of 1.5 gives height 226 and
        ' width 215.
        Me.Height = 339 / GSngSysFntHRatio
        Me.Width = 322 / GSngSysFntHRatio

        selectOption = 0
        ' Checking this button can raise selOpt_CheckedChanged, which then replaces selectOption
        ' with that button's Tag.
        selOpt(0).Checked = True

        ' The flag is set to 1 below, so the guide text appears only on the first load.
        If MESfrmTeachOPTSel = 0 Then
            gstrGuideMES(1) = "先生個別のオプションを一括して設定・変更します。" & vbCr & vbCr & _
                              "変更するオプションをクリックして指定し[ＯＫ]をクリックします。" & vbCr & vbCr & _
                              "[キャンセル]で変更を中止します"
            gintGuideFLG = 1
            frmAutoReport.Instance.Visible = True
            gintGuideNum = 0
            MESfrmTeachOPTSel = 1
        End If
    End Sub

    Private Sub selOpt_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _selOpt_9.CheckedChanged, _selOpt_6.CheckedChanged, _selOpt_3.CheckedChanged, _selOpt_0.CheckedChanged, _selOpt_1.CheckedChanged, _selOpt_2.CheckedChanged, _selOpt_5.CheckedChanged, _selOpt_7.CheckedChanged, _selOpt_8.CheckedChanged, _selOpt_10.CheckedChanged, _selOpt_4.CheckedChanged, _selOpt_11.CheckedChanged
        ' The button being unchecked also raises this event; only the newly checked one updates
        ' selectOption.
        If eventSender.Checked Then
            selectOption = eventSender.Tag
        End If
    End Sub
End Class

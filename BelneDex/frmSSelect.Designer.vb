<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSSelect
#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Public ToolTip1 As System.Windows.Forms.ToolTip
    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents _Option4_7 As System.Windows.Forms.RadioButton
    Public WithEvents _Option4_10 As System.Windows.Forms.RadioButton
    Public WithEvents _Option4_13 As System.Windows.Forms.RadioButton
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents _chkSenPrn3_0 As System.Windows.Forms.RadioButton
    Public WithEvents _comSenPrn3_0 As System.Windows.Forms.Button
    Public WithEvents _comSenPrn3_1 As System.Windows.Forms.Button
    Public WithEvents _comSenPrn3_4 As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    '注: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSSelect))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command6 = New System.Windows.Forms.Button
        Me._chkSenPrn3_0 = New System.Windows.Forms.RadioButton
        Me._comSenPrn3_0 = New System.Windows.Forms.Button
        Me._comSenPrn3_1 = New System.Windows.Forms.Button
        Me.Frame4 = New System.Windows.Forms.GroupBox
        Me._Option4_7 = New System.Windows.Forms.RadioButton
        Me._Option4_10 = New System.Windows.Forms.RadioButton
        Me._Option4_13 = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me._comSenPrn3_4 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Frame4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Command6.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Location = New System.Drawing.Point(4, 24)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(57, 20)
        Me.Command6.TabIndex = 10
        Me.Command6.Text = "検 索"
        Me.ToolTip1.SetToolTip(Me.Command6, "選択授業名を検索し検索文字列が含まれている最初に見つけた選択合同展開TT授業を選択します")
        Me.Command6.UseVisualStyleBackColor = False
        '
        '_chkSenPrn3_0
        '
        Me._chkSenPrn3_0.BackColor = System.Drawing.SystemColors.Control
        Me._chkSenPrn3_0.Checked = True
        Me._chkSenPrn3_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._chkSenPrn3_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._chkSenPrn3_0.Location = New System.Drawing.Point(0, 176)
        Me._chkSenPrn3_0.Name = "_chkSenPrn3_0"
        Me._chkSenPrn3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._chkSenPrn3_0.Size = New System.Drawing.Size(110, 19)
        Me._chkSenPrn3_0.TabIndex = 2
        Me._chkSenPrn3_0.TabStop = True
        Me._chkSenPrn3_0.Tag = 0
        Me.ToolTip1.SetToolTip(Me._chkSenPrn3_0, "ダブルクリックで移動します")
        Me._chkSenPrn3_0.UseVisualStyleBackColor = False
        Me._chkSenPrn3_0.Visible = False
        '
        '_comSenPrn3_0
        '
        Me._comSenPrn3_0.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn3_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn3_0.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn3_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn3_0.Location = New System.Drawing.Point(4, 2)
        Me._comSenPrn3_0.Name = "_comSenPrn3_0"
        Me._comSenPrn3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn3_0.Size = New System.Drawing.Size(65, 20)
        Me._comSenPrn3_0.TabIndex = 1
        Me._comSenPrn3_0.Tag = 0
        Me._comSenPrn3_0.Text = "移 動"
        Me.ToolTip1.SetToolTip(Me._comSenPrn3_0, "指定の選択授業に移動します")
        Me._comSenPrn3_0.UseVisualStyleBackColor = False
        '
        '_comSenPrn3_1
        '
        Me._comSenPrn3_1.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn3_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn3_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._comSenPrn3_1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn3_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn3_1.Location = New System.Drawing.Point(72, 2)
        Me._comSenPrn3_1.Name = "_comSenPrn3_1"
        Me._comSenPrn3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn3_1.Size = New System.Drawing.Size(81, 20)
        Me._comSenPrn3_1.TabIndex = 0
        Me._comSenPrn3_1.Tag = 1
        Me._comSenPrn3_1.Text = "ｷｬﾝｾﾙ"
        Me.ToolTip1.SetToolTip(Me._comSenPrn3_1, "取りやめます")
        Me._comSenPrn3_1.UseVisualStyleBackColor = False
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me._Option4_7)
        Me.Frame4.Controls.Add(Me._Option4_10)
        Me.Frame4.Controls.Add(Me._Option4_13)
        Me.Frame4.Controls.Add(Me.Label2)
        Me.Frame4.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(64, 22)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(88, 26)
        Me.Frame4.TabIndex = 5
        Me.Frame4.TabStop = False
        '
        '_Option4_7
        '
        Me._Option4_7.BackColor = System.Drawing.SystemColors.Control
        Me._Option4_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option4_7.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option4_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option4_7.Location = New System.Drawing.Point(58, 9)
        Me._Option4_7.Name = "_Option4_7"
        Me._Option4_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option4_7.Size = New System.Drawing.Size(27, 13)
        Me._Option4_7.TabIndex = 8
        Me._Option4_7.TabStop = True
        Me._Option4_7.Tag = 7
        Me._Option4_7.Text = "小"
        Me._Option4_7.UseVisualStyleBackColor = False
        '
        '_Option4_10
        '
        Me._Option4_10.BackColor = System.Drawing.SystemColors.Control
        Me._Option4_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option4_10.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option4_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option4_10.Location = New System.Drawing.Point(31, 9)
        Me._Option4_10.Name = "_Option4_10"
        Me._Option4_10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option4_10.Size = New System.Drawing.Size(27, 13)
        Me._Option4_10.TabIndex = 7
        Me._Option4_10.TabStop = True
        Me._Option4_10.Tag = 10
        Me._Option4_10.Text = "中"
        Me._Option4_10.UseVisualStyleBackColor = False
        '
        '_Option4_13
        '
        Me._Option4_13.BackColor = System.Drawing.SystemColors.Control
        Me._Option4_13.Cursor = System.Windows.Forms.Cursors.Default
        Me._Option4_13.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._Option4_13.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Option4_13.Location = New System.Drawing.Point(3, 9)
        Me._Option4_13.Name = "_Option4_13"
        Me._Option4_13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Option4_13.Size = New System.Drawing.Size(27, 13)
        Me._Option4_13.TabIndex = 6
        Me._Option4_13.TabStop = True
        Me._Option4_13.Tag = 13
        Me._Option4_13.Text = "大"
        Me._Option4_13.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(50, 12)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "文字サイズ"
        '
        '_comSenPrn3_4
        '
        Me._comSenPrn3_4.BackColor = System.Drawing.SystemColors.Control
        Me._comSenPrn3_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._comSenPrn3_4.Enabled = False
        Me._comSenPrn3_4.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me._comSenPrn3_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._comSenPrn3_4.Location = New System.Drawing.Point(440, 0)
        Me._comSenPrn3_4.Name = "_comSenPrn3_4"
        Me._comSenPrn3_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._comSenPrn3_4.Size = New System.Drawing.Size(89, 36)
        Me._comSenPrn3_4.TabIndex = 4
        Me._comSenPrn3_4.Tag = 4
        Me._comSenPrn3_4.Text = "表示頁切替"
        Me._comSenPrn3_4.UseVisualStyleBackColor = False
        Me._comSenPrn3_4.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Label1.Location = New System.Drawing.Point(160, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(276, 51)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "移動先の選択合同展開ＴＴ授業をダブルクリックするかチェックをつけて移動ボタンをクリックしてください。背景がピンク色の選択・合同・展開・ＴＴ授業は未設定などのエラーがあります。設定内容を修正してください。"
        '
        'frmSSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me._comSenPrn3_1
        Me.ClientSize = New System.Drawing.Size(541, 286)
        Me.Controls.Add(Me.Command6)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me._chkSenPrn3_0)
        Me.Controls.Add(Me._comSenPrn3_0)
        Me.Controls.Add(Me._comSenPrn3_1)
        Me.Controls.Add(Me._comSenPrn3_4)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 25)
        Me.MinimizeBox = False
        Me.Name = "frmSSelect"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "選択合同展開ＴＴ授業の選択"
        Me.Frame4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class

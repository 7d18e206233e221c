<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMsg
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
		Me.MdiParent = mdi2020.Instance : mdi2020.Instance.Show()
	End Sub
	'Form は dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Timer4 As System.Windows.Forms.Timer
    Public WithEvents Timer3 As System.Windows.Forms.Timer
    Public WithEvents comCHUDAN As System.Windows.Forms.Button
    Public WithEvents Timer2 As System.Windows.Forms.Timer
	Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents Pict1 As System.Windows.Forms.PictureBox
    Public WithEvents picBox As System.Windows.Forms.PictureBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblMessage As System.Windows.Forms.Label
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMsg))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer4 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.comCHUDAN = New System.Windows.Forms.Button()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Pict1 = New System.Windows.Forms.PictureBox()
        Me.picBox = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.PanelLearning = New System.Windows.Forms.Panel()
        Me.LabelLearnStand = New System.Windows.Forms.Label()
        Me.PanelLearnSave = New System.Windows.Forms.Panel()
        Me.ButtonSavedOpen = New System.Windows.Forms.Button()
        Me.LabelLearnSavePath = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LabelLoopCount = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.Pict1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.PanelLearning.SuspendLayout()
        Me.PanelLearnSave.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer4
        '
        Me.Timer4.Interval = 1000
        '
        'Timer3
        '
        Me.Timer3.Enabled = True
        Me.Timer3.Interval = 300
        '
        'comCHUDAN
        '
        Me.comCHUDAN.BackColor = System.Drawing.SystemColors.Control
        Me.comCHUDAN.Cursor = System.Windows.Forms.Cursors.Default
        Me.comCHUDAN.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.comCHUDAN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.comCHUDAN.Location = New System.Drawing.Point(297, 41)
        Me.comCHUDAN.Name = "comCHUDAN"
        Me.comCHUDAN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.comCHUDAN.Size = New System.Drawing.Size(57, 20)
        Me.comCHUDAN.TabIndex = 3
        Me.comCHUDAN.Text = "中 断"
        Me.comCHUDAN.UseVisualStyleBackColor = False
        '
        'Timer2
        '
        Me.Timer2.Interval = 1000
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'Pict1
        '
        Me.Pict1.BackColor = System.Drawing.SystemColors.Control
        Me.Pict1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pict1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pict1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Pict1.Location = New System.Drawing.Point(9, 10)
        Me.Pict1.Name = "Pict1"
        Me.Pict1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pict1.Size = New System.Drawing.Size(33, 33)
        Me.Pict1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pict1.TabIndex = 2
        Me.Pict1.TabStop = False
        '
        'picBox
        '
        Me.picBox.BackColor = System.Drawing.SystemColors.Control
        Me.picBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picBox.Cursor = System.Windows.Forms.Cursors.Default
        Me.picBox.ErrorImage = Nothing
        Me.picBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picBox.Location = New System.Drawing.Point(15, 66)
        Me.picBox.Name = "picBox"
        Me.picBox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picBox.Size = New System.Drawing.Size(347, 25)
        Me.picBox.TabIndex = 1
        Me.picBox.TabStop = False
        Me.picBox.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(57, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(153, 17)
        Me.Label1.TabIndex = 4
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.BackColor = System.Drawing.Color.Transparent
        Me.lblMessage.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMessage.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lblMessage.Location = New System.Drawing.Point(55, 10)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMessage.Size = New System.Drawing.Size(237, 15)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "実行中です。そのままお待ち下さい。"
        Me.lblMessage.UseMnemonic = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.TableLayoutPanel1.Controls.Add(Me.PanelLearning, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(394, 239)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'PanelLearning
        '
        Me.PanelLearning.AutoSize = True
        Me.PanelLearning.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelLearning.Controls.Add(Me.LabelLearnStand)
        Me.PanelLearning.Controls.Add(Me.PanelLearnSave)
        Me.PanelLearning.Controls.Add(Me.Label6)
        Me.PanelLearning.Controls.Add(Me.Label5)
        Me.PanelLearning.Controls.Add(Me.LabelLoopCount)
        Me.PanelLearning.Controls.Add(Me.Label3)
        Me.PanelLearning.Controls.Add(Me.Label2)
        Me.PanelLearning.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelLearning.Location = New System.Drawing.Point(3, 99)
        Me.PanelLearning.Name = "PanelLearning"
        Me.PanelLearning.Size = New System.Drawing.Size(388, 137)
        Me.PanelLearning.TabIndex = 1
        '
        'LabelLearnStand
        '
        Me.LabelLearnStand.AutoSize = True
        Me.LabelLearnStand.Location = New System.Drawing.Point(38, 39)
        Me.LabelLearnStand.Name = "LabelLearnStand"
        Me.LabelLearnStand.Size = New System.Drawing.Size(212, 12)
        Me.LabelLearnStand.TabIndex = 7
        Me.LabelLearnStand.Text = "諦めにくさ係数：あと　で次の周回へ行きます"
        '
        'PanelLearnSave
        '
        Me.PanelLearnSave.Controls.Add(Me.ButtonSavedOpen)
        Me.PanelLearnSave.Controls.Add(Me.LabelLearnSavePath)
        Me.PanelLearnSave.Controls.Add(Me.Label8)
        Me.PanelLearnSave.Controls.Add(Me.Label7)
        Me.PanelLearnSave.Location = New System.Drawing.Point(61, 55)
        Me.PanelLearnSave.Name = "PanelLearnSave"
        Me.PanelLearnSave.Size = New System.Drawing.Size(265, 55)
        Me.PanelLearnSave.TabIndex = 5
        '
        'ButtonSavedOpen
        '
        Me.ButtonSavedOpen.Location = New System.Drawing.Point(160, 32)
        Me.ButtonSavedOpen.Name = "ButtonSavedOpen"
        Me.ButtonSavedOpen.Size = New System.Drawing.Size(95, 20)
        Me.ButtonSavedOpen.TabIndex = 8
        Me.ButtonSavedOpen.Text = "保存場所を開く"
        Me.ButtonSavedOpen.UseVisualStyleBackColor = False
        '
        'LabelLearnSavePath
        '
        Me.LabelLearnSavePath.AutoEllipsis = True
        Me.LabelLearnSavePath.Location = New System.Drawing.Point(44, 18)
        Me.LabelLearnSavePath.Name = "LabelLearnSavePath"
        Me.LabelLearnSavePath.Size = New System.Drawing.Size(215, 12)
        Me.LabelLearnSavePath.TabIndex = 7
        Me.LabelLearnSavePath.Text = "保存場所"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(35, 12)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "場所："
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(2, 2)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(23, 12)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "あり"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(63, 57)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(24, 12)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "なし"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(22, 57)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(35, 12)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "保存："
        '
        'LabelLoopCount
        '
        Me.LabelLoopCount.AutoSize = True
        Me.LabelLoopCount.Location = New System.Drawing.Point(63, 22)
        Me.LabelLoopCount.Name = "LabelLoopCount"
        Me.LabelLoopCount.Size = New System.Drawing.Size(0, 12)
        Me.LabelLoopCount.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(22, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(35, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "現在："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(7, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "学習駒入れステータス"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.comCHUDAN)
        Me.Panel1.Controls.Add(Me.lblMessage)
        Me.Panel1.Controls.Add(Me.Pict1)
        Me.Panel1.Controls.Add(Me.picBox)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.MaximumSize = New System.Drawing.Size(388, 90)
        Me.Panel1.MinimumSize = New System.Drawing.Size(388, 90)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(388, 90)
        Me.Panel1.TabIndex = 0
        '
        'frmMsg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(394, 239)
        Me.ControlBox = False
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 25)
        Me.Name = "frmMsg"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "イデアのＡＩ時間割"
        CType(Me.Pict1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.PanelLearning.ResumeLayout(False)
        Me.PanelLearning.PerformLayout()
        Me.PanelLearnSave.ResumeLayout(False)
        Me.PanelLearnSave.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PanelLearning As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents LabelLoopCount As Label
    Friend WithEvents PanelLearnSave As Panel
    Friend WithEvents ButtonSavedOpen As Button
    Friend WithEvents LabelLearnSavePath As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents LabelLearnStand As Label
#End Region
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOClassSEL
#Region "Windows フォーム デザイナによって生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public WithEvents _comSenPrn1_2 As System.Windows.Forms.Button
	Public WithEvents _chkSenPrn1_0 As System.Windows.Forms.RadioButton
	Public WithEvents _comSenPrn1_0 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn1_1 As System.Windows.Forms.Button
	Public WithEvents _comSenPrn1_4 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components=New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager=New System.ComponentModel.ComponentResourceManager(GetType(frmOClassSEL))
		Me.ToolTip1=New System.Windows.Forms.ToolTip(Me.components)
		Me._comSenPrn1_2=New System.Windows.Forms.Button
		Me._comSenPrn1_0=New System.Windows.Forms.Button
		Me._comSenPrn1_1=New System.Windows.Forms.Button
		Me._chkSenPrn1_0=New System.Windows.Forms.RadioButton
		Me._comSenPrn1_4=New System.Windows.Forms.Button
		Me.Command1=New System.Windows.Forms.Button
		Me.SuspendLayout
		Me._comSenPrn1_2.BackColor=System.Drawing.SystemColors.Control
		Me._comSenPrn1_2.Cursor=System.Windows.Forms.Cursors.Default
		Me._comSenPrn1_2.FlatStyle=System.Windows.Forms.FlatStyle.System
		Me._comSenPrn1_2.ForeColor=System.Drawing.SystemColors.ControlText
		Me._comSenPrn1_2.Location=New System.Drawing.Point(204, 12)
		Me._comSenPrn1_2.Margin=New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._comSenPrn1_2.Name="_comSenPrn1_2"
		Me._comSenPrn1_2.RightToLeft=System.Windows.Forms.RightToLeft.No
		Me._comSenPrn1_2.Size=New System.Drawing.Size(134, 30)
		Me._comSenPrn1_2.TabIndex=5
		Me._comSenPrn1_2.Tag=2
		Me._comSenPrn1_2.Text="行編集　終了"
		Me.ToolTip1.SetToolTip(Me._comSenPrn1_2, "選択された先生に変更します")
		Me._comSenPrn1_2.UseVisualStyleBackColor=false
		Me._comSenPrn1_0.BackColor=System.Drawing.SystemColors.Control
		Me._comSenPrn1_0.Cursor=System.Windows.Forms.Cursors.Default
		Me._comSenPrn1_0.FlatStyle=System.Windows.Forms.FlatStyle.System
		Me._comSenPrn1_0.ForeColor=System.Drawing.SystemColors.ControlText
		Me._comSenPrn1_0.Location=New System.Drawing.Point(12, 12)
		Me._comSenPrn1_0.Margin=New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._comSenPrn1_0.Name="_comSenPrn1_0"
		Me._comSenPrn1_0.RightToLeft=System.Windows.Forms.RightToLeft.No
		Me._comSenPrn1_0.Size=New System.Drawing.Size(86, 30)
		Me._comSenPrn1_0.TabIndex=3
		Me._comSenPrn1_0.Tag=0
		Me._comSenPrn1_0.Text="次　へ"
		Me.ToolTip1.SetToolTip(Me._comSenPrn1_0, "選択されたクラスに変更します")
		Me._comSenPrn1_0.UseVisualStyleBackColor=false
		Me._comSenPrn1_1.BackColor=System.Drawing.SystemColors.Control
		Me._comSenPrn1_1.Cursor=System.Windows.Forms.Cursors.Default
		Me._comSenPrn1_1.DialogResult=System.Windows.Forms.DialogResult.Cancel
		Me._comSenPrn1_1.FlatStyle=System.Windows.Forms.FlatStyle.System
		Me._comSenPrn1_1.ForeColor=System.Drawing.SystemColors.ControlText
		Me._comSenPrn1_1.Location=New System.Drawing.Point(105, 12)
		Me._comSenPrn1_1.Margin=New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._comSenPrn1_1.Name="_comSenPrn1_1"
		Me._comSenPrn1_1.RightToLeft=System.Windows.Forms.RightToLeft.No
		Me._comSenPrn1_1.Size=New System.Drawing.Size(84, 30)
		Me._comSenPrn1_1.TabIndex=2
		Me._comSenPrn1_1.Tag=1
		Me._comSenPrn1_1.Text="ｷｬﾝｾﾙ"
		Me.ToolTip1.SetToolTip(Me._comSenPrn1_1, "取りやめます")
		Me._comSenPrn1_1.UseVisualStyleBackColor=false
		Me._chkSenPrn1_0.BackColor=System.Drawing.SystemColors.Control
		Me._chkSenPrn1_0.Cursor=System.Windows.Forms.Cursors.Default
		Me._chkSenPrn1_0.Font=New System.Drawing.Font("MS UI Gothic", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me._chkSenPrn1_0.ForeColor=System.Drawing.SystemColors.ControlText
		Me._chkSenPrn1_0.Location=New System.Drawing.Point(48, 86)
		Me._chkSenPrn1_0.Margin=New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._chkSenPrn1_0.Name="_chkSenPrn1_0"
		Me._chkSenPrn1_0.RightToLeft=System.Windows.Forms.RightToLeft.No
		Me._chkSenPrn1_0.Size=New System.Drawing.Size(171, 28)
		Me._chkSenPrn1_0.TabIndex=4
		Me._chkSenPrn1_0.TabStop=true
		Me._chkSenPrn1_0.Tag=0
		Me._chkSenPrn1_0.Text="Option1"
		Me._chkSenPrn1_0.UseVisualStyleBackColor=false
		Me._chkSenPrn1_0.Visible=false
		Me._comSenPrn1_4.BackColor=System.Drawing.SystemColors.Control
		Me._comSenPrn1_4.Cursor=System.Windows.Forms.Cursors.Default
		Me._comSenPrn1_4.Enabled=false
		Me._comSenPrn1_4.FlatStyle=System.Windows.Forms.FlatStyle.System
		Me._comSenPrn1_4.ForeColor=System.Drawing.SystemColors.ControlText
		Me._comSenPrn1_4.Location=New System.Drawing.Point(564, 12)
		Me._comSenPrn1_4.Margin=New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me._comSenPrn1_4.Name="_comSenPrn1_4"
		Me._comSenPrn1_4.RightToLeft=System.Windows.Forms.RightToLeft.No
		Me._comSenPrn1_4.Size=New System.Drawing.Size(122, 30)
		Me._comSenPrn1_4.TabIndex=1
		Me._comSenPrn1_4.Tag=4
		Me._comSenPrn1_4.Text="表示頁切替"
		Me._comSenPrn1_4.UseVisualStyleBackColor=false
		Me._comSenPrn1_4.Visible=false
		Me.Command1.BackColor=System.Drawing.SystemColors.Control
		Me.Command1.Cursor=System.Windows.Forms.Cursors.Default
		Me.Command1.FlatStyle=System.Windows.Forms.FlatStyle.System
		Me.Command1.ForeColor=System.Drawing.SystemColors.ControlText
		Me.Command1.Location=New System.Drawing.Point(456, 12)
		Me.Command1.Margin=New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Command1.Name="Command1"
		Me.Command1.RightToLeft=System.Windows.Forms.RightToLeft.No
		Me.Command1.Size=New System.Drawing.Size(98, 30)
		Me.Command1.TabIndex=0
		Me.Command1.Text="ﾍﾙﾌﾟ"
		Me.Command1.UseVisualStyleBackColor=false
		Me.AcceptButton=Me._comSenPrn1_0
		Me.AutoScaleDimensions=New System.Drawing.SizeF(144!, 144!)
		Me.AutoScaleMode=System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor=System.Drawing.SystemColors.Control
		Me.CancelButton=Me._comSenPrn1_1
		Me.ClientSize=New System.Drawing.Size(798, 333)
		Me.Controls.Add(Me._comSenPrn1_2)
		Me.Controls.Add(Me._chkSenPrn1_0)
		Me.Controls.Add(Me._comSenPrn1_0)
		Me.Controls.Add(Me._comSenPrn1_1)
		Me.Controls.Add(Me._comSenPrn1_4)
		Me.Controls.Add(Me.Command1)
		Me.Cursor=System.Windows.Forms.Cursors.Default
		Me.Icon=CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
		Me.Location=New System.Drawing.Point(4, 25)
		Me.Margin=New System.Windows.Forms.Padding(4, 4, 4, 4)
		Me.Name="frmOClassSEL"
		Me.RightToLeft=System.Windows.Forms.RightToLeft.No
		Me.StartPosition=System.Windows.Forms.FormStartPosition.Manual
		Me.Text="授業のクラス設定"
		Me.ResumeLayout(false)

End Sub
#End Region 
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetteiWZ2a
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form は dispose をオーバーライドして、コンポーネント一覧をクリーンアップします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents _OptTouroku_0 As System.Windows.Forms.RadioButton
	Public WithEvents _OptTouroku_1 As System.Windows.Forms.RadioButton
	Public WithEvents ComTUGI As System.Windows.Forms.Button
	Public WithEvents ComMae As System.Windows.Forms.Button
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.Label1 = New System.Windows.Forms.Label()
		Me._OptTouroku_0 = New System.Windows.Forms.RadioButton()
		Me._OptTouroku_1 = New System.Windows.Forms.RadioButton()
		Me.ComTUGI = New System.Windows.Forms.Button()
		Me.ComMae = New System.Windows.Forms.Button()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(12, 10)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(380, 44)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "授業がすでに登録されています。"
		'
		'_OptTouroku_0
		'
		Me._OptTouroku_0.Checked = True
		Me._OptTouroku_0.Location = New System.Drawing.Point(24, 60)
		Me._OptTouroku_0.Name = "_OptTouroku_0"
		Me._OptTouroku_0.Size = New System.Drawing.Size(368, 20)
		Me._OptTouroku_0.TabIndex = 1
		Me._OptTouroku_0.TabStop = True
		Me._OptTouroku_0.Text = "登録済みの授業はそのままにして、授業を追加する"
		'
		'_OptTouroku_1
		'
		Me._OptTouroku_1.Location = New System.Drawing.Point(24, 86)
		Me._OptTouroku_1.Name = "_OptTouroku_1"
		Me._OptTouroku_1.Size = New System.Drawing.Size(368, 20)
		Me._OptTouroku_1.TabIndex = 2
		Me._OptTouroku_1.Text = "登録済みの授業をすべて削除してから、授業を登録する"
		'
		'ComMae
		'
		Me.ComMae.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.ComMae.Location = New System.Drawing.Point(236, 120)
		Me.ComMae.Name = "ComMae"
		Me.ComMae.Size = New System.Drawing.Size(75, 25)
		Me.ComMae.TabIndex = 4
		Me.ComMae.Text = "戻 る"
		Me.ComMae.UseVisualStyleBackColor = True
		'
		'ComTUGI
		'
		Me.ComTUGI.Location = New System.Drawing.Point(317, 120)
		Me.ComTUGI.Name = "ComTUGI"
		Me.ComTUGI.Size = New System.Drawing.Size(75, 25)
		Me.ComTUGI.TabIndex = 3
		Me.ComTUGI.Text = "次 へ"
		Me.ComTUGI.UseVisualStyleBackColor = True
		'
		'frmSetteiWZ2a
		'
		Me.AcceptButton = Me.ComTUGI
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.CancelButton = Me.ComMae
		Me.ClientSize = New System.Drawing.Size(404, 156)
		Me.Controls.Add(Me.ComMae)
		Me.Controls.Add(Me.ComTUGI)
		Me.Controls.Add(Me._OptTouroku_1)
		Me.Controls.Add(Me._OptTouroku_0)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSetteiWZ2a"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "授業の簡単設定"
		Me.ResumeLayout(False)
	End Sub
#End Region
End Class

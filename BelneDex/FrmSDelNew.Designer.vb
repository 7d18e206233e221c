<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSDelNew
    Inherits BelneDex.frmSentakuBase

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows Form Designer で必要です。
    'Windows Form デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.LabelDescription = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Frame4.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelDescription
        '
        Me.LabelDescription.Location = New System.Drawing.Point(185, 12)
        Me.LabelDescription.Name = "LabelDescription"
        Me.LabelDescription.Size = New System.Drawing.Size(175, 41)
        Me.LabelDescription.TabIndex = 19
        Me.LabelDescription.Text = "削除する選択合同展開ＴＴ授業にチェックをつけてください"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(4, 31)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(59, 22)
        Me.Button1.TabIndex = 20
        Me.Button1.Text = "検索"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'FrmSDelNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LabelDescription)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.LowPer = 26
        Me.Name = "FrmSDelNew"
        Me.Text = "選択合同展開ＴＴ授業の削除"
        Me.Controls.SetChildIndex(Me._comSenPrn3_4, 0)
        Me.Controls.SetChildIndex(Me._comSenPrn3_1, 0)
        Me.Controls.SetChildIndex(Me._comSenPrn3_0, 0)
        Me.Controls.SetChildIndex(Me._chkSenPrn3_0, 0)
        Me.Controls.SetChildIndex(Me.Frame4, 0)
        Me.Controls.SetChildIndex(Me.LabelDescription, 0)
        Me.Controls.SetChildIndex(Me.Button1, 0)
        Me.Frame4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelDescription As Label
    Friend WithEvents Button1 As Button
End Class

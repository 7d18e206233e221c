<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJyuSen
    Inherits BelneDex.frmJyugyoBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJyuSen))
    Me.Frame4.SuspendLayout()
    Me.SuspendLayout()
    '
    'フォーム デザイナーのサポートに必要です。
    Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    '
    Me.ClientSize = New System.Drawing.Size(943, 450)
    Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
    Me.LowPer = 14
    Me.Name = "frmJyuSen"
    Me.Text = "対象となる授業の選択"
    Me.Frame4.ResumeLayout(false)
    Me.ResumeLayout(false)

End Sub

End Class

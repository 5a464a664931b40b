<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressDialogExForm
    Inherits Global.RL3.Windows.Forms.ProgressDialogForm

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.transferLabel = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'transferLabel
        '
        Me.transferLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.transferLabel.AutoEllipsis = True
        Me.transferLabel.Location = New System.Drawing.Point(12, 76)
        Me.transferLabel.Name = "transferLabel"
        Me.transferLabel.Size = New System.Drawing.Size(376, 18)
        Me.transferLabel.TabIndex = 3
        '
        'CanceledButton
        '
        Me.CanceledButton.Location = New System.Drawing.Point(303, 105)
        '
        'ProgressDialogExForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(400, 140)
        Me.Controls.Add(Me.transferLabel)
        Me.Name = "ProgressDialogExForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents transferLabel As System.Windows.Forms.Label
End Class

Namespace Global.RL3.Windows.Forms

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class ProgressDialogForm
        Inherits System.Windows.Forms.Form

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
            Me.messageLabel = New System.Windows.Forms.Label()
            Me.processProgressBar = New System.Windows.Forms.ProgressBar()
            Me.CanceledButton = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'messageLabel
            '
            Me.messageLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.messageLabel.AutoEllipsis = True
            Me.messageLabel.Location = New System.Drawing.Point(12, 12)
            Me.messageLabel.Name = "messageLabel"
            Me.messageLabel.Size = New System.Drawing.Size(376, 30)
            Me.messageLabel.TabIndex = 0
            '
            'processProgressBar
            '
            Me.processProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.processProgressBar.Location = New System.Drawing.Point(12, 48)
            Me.processProgressBar.Name = "processProgressBar"
            Me.processProgressBar.Size = New System.Drawing.Size(376, 20)
            Me.processProgressBar.TabIndex = 1
            '
            'CanceledButton
            '
            Me.CanceledButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CanceledButton.Location = New System.Drawing.Point(303, 85)
            Me.CanceledButton.Name = "CanceledButton"
            Me.CanceledButton.Size = New System.Drawing.Size(85, 23)
            Me.CanceledButton.TabIndex = 2
            Me.CanceledButton.Text = "キャンセル"
            Me.CanceledButton.UseVisualStyleBackColor = True
            '
            'ProgressDialogForm
            '
            ' No font scaling: Mono scales an inherited form's base controls twice (once per
            ' InitializeComponent), which pushes them past the derived form's edge. Pixel layout.
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.ClientSize = New System.Drawing.Size(400, 120)
            Me.ControlBox = False
            Me.Controls.Add(Me.CanceledButton)
            Me.Controls.Add(Me.processProgressBar)
            Me.Controls.Add(Me.messageLabel)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "ProgressDialogForm"
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "処理中"
            Me.ResumeLayout(False)

        End Sub
        Public WithEvents messageLabel As System.Windows.Forms.Label
        Public WithEvents processProgressBar As System.Windows.Forms.ProgressBar
        Public WithEvents CanceledButton As System.Windows.Forms.Button
    End Class

End Namespace

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageCompassTool
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
    Me.redoToolButton = New System.Windows.Forms.ToolStripButton()
    Me.undoToolButton = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.ToolStrip1.SuspendLayout()
    Me.SuspendLayout()
    '
    'ToolStrip1
    '
    Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.redoToolButton, Me.undoToolButton, Me.ToolStripSeparator1})
    Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
    Me.ToolStrip1.Name = "ToolStrip1"
    Me.ToolStrip1.Size = New System.Drawing.Size(240, 25)
    Me.ToolStrip1.TabIndex = 0
    Me.ToolStrip1.Text = "ToolStrip1"
    '
    'redoToolButton
    '
    Me.redoToolButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
    Me.redoToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.redoToolButton.Image = My.Resources.Resources.EditRedo
    Me.redoToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.redoToolButton.Name = "redoToolButton"
    Me.redoToolButton.Size = New System.Drawing.Size(23, 22)
    Me.redoToolButton.Text = "やり直し"
    '
    'undoToolButton
    '
    Me.undoToolButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
    Me.undoToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
    Me.undoToolButton.Image = My.Resources.Resources.EditUndo
    Me.undoToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
    Me.undoToolButton.Name = "undoToolButton"
    Me.undoToolButton.Size = New System.Drawing.Size(23, 22)
    Me.undoToolButton.Text = "元に戻す"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
    '
    'ImageCompassTool
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.ToolStrip1)
    Me.Name = "ImageCompassTool"
    Me.Size = New System.Drawing.Size(240, 520)
    Me.ToolStrip1.ResumeLayout(False)
    Me.ToolStrip1.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
  Friend WithEvents redoToolButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents undoToolButton As System.Windows.Forms.ToolStripButton
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator

End Class

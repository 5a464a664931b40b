<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageTrimTool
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImageTrimTool))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.redoToolButton = New System.Windows.Forms.ToolStripButton
        Me.undoToolButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.dragToolButton = New System.Windows.Forms.ToolStripButton
        Me.rectToolButton = New System.Windows.Forms.ToolStripButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.bottomUpDown = New System.Windows.Forms.NumericUpDown
        Me.rightUpDown = New System.Windows.Forms.NumericUpDown
        Me.leftUpDown = New System.Windows.Forms.NumericUpDown
        Me.topUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.executeButton = New System.Windows.Forms.Button
        Me.destinateLabel = New System.Windows.Forms.Label
        Me.sourceLabel = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.bottomUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rightUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.leftUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.topUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.redoToolButton, Me.undoToolButton, Me.ToolStripSeparator1, Me.dragToolButton, Me.rectToolButton})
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
        'dragToolButton
        '
        Me.dragToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.dragToolButton.Image = CType(resources.GetObject("dragToolButton.Image"), System.Drawing.Image)
        Me.dragToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.dragToolButton.Name = "dragToolButton"
        Me.dragToolButton.Size = New System.Drawing.Size(23, 22)
        Me.dragToolButton.Text = "ドラッグ移動"
        '
        'rectToolButton
        '
        Me.rectToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.rectToolButton.Image = CType(resources.GetObject("rectToolButton.Image"), System.Drawing.Image)
        Me.rectToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.rectToolButton.Name = "rectToolButton"
        Me.rectToolButton.Size = New System.Drawing.Size(23, 22)
        Me.rectToolButton.Text = "矩形設定"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.bottomUpDown)
        Me.GroupBox1.Controls.Add(Me.rightUpDown)
        Me.GroupBox1.Controls.Add(Me.leftUpDown)
        Me.GroupBox1.Controls.Add(Me.topUpDown)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 106)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'bottomUpDown
        '
        Me.bottomUpDown.Location = New System.Drawing.Point(85, 74)
        Me.bottomUpDown.Maximum = New Decimal(New Integer() {4096, 0, 0, 0})
        Me.bottomUpDown.Name = "bottomUpDown"
        Me.bottomUpDown.Size = New System.Drawing.Size(60, 19)
        Me.bottomUpDown.TabIndex = 7
        '
        'rightUpDown
        '
        Me.rightUpDown.Location = New System.Drawing.Point(156, 46)
        Me.rightUpDown.Maximum = New Decimal(New Integer() {4096, 0, 0, 0})
        Me.rightUpDown.Name = "rightUpDown"
        Me.rightUpDown.Size = New System.Drawing.Size(60, 19)
        Me.rightUpDown.TabIndex = 5
        '
        'leftUpDown
        '
        Me.leftUpDown.Location = New System.Drawing.Point(33, 46)
        Me.leftUpDown.Maximum = New Decimal(New Integer() {4096, 0, 0, 0})
        Me.leftUpDown.Name = "leftUpDown"
        Me.leftUpDown.Size = New System.Drawing.Size(60, 19)
        Me.leftUpDown.TabIndex = 3
        '
        'topUpDown
        '
        Me.topUpDown.Location = New System.Drawing.Point(85, 18)
        Me.topUpDown.Maximum = New Decimal(New Integer() {4096, 0, 0, 0})
        Me.topUpDown.Name = "topUpDown"
        Me.topUpDown.Size = New System.Drawing.Size(60, 19)
        Me.topUpDown.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(62, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 12)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "下"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(133, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(17, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "右"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "左"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(62, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "上"
        '
        'executeButton
        '
        Me.executeButton.Location = New System.Drawing.Point(7, 184)
        Me.executeButton.Name = "executeButton"
        Me.executeButton.Size = New System.Drawing.Size(100, 30)
        Me.executeButton.TabIndex = 6
        Me.executeButton.Text = "トリミング実行"
        Me.executeButton.UseVisualStyleBackColor = True
        '
        'destinateLabel
        '
        Me.destinateLabel.AutoSize = True
        Me.destinateLabel.Location = New System.Drawing.Point(84, 162)
        Me.destinateLabel.Name = "destinateLabel"
        Me.destinateLabel.Size = New System.Drawing.Size(61, 12)
        Me.destinateLabel.TabIndex = 5
        Me.destinateLabel.Text = "100 × 100"
        '
        'sourceLabel
        '
        Me.sourceLabel.AutoSize = True
        Me.sourceLabel.Location = New System.Drawing.Point(84, 143)
        Me.sourceLabel.Name = "sourceLabel"
        Me.sourceLabel.Size = New System.Drawing.Size(61, 12)
        Me.sourceLabel.TabIndex = 3
        Me.sourceLabel.Text = "100 × 100"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 162)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(71, 12)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "新しいサイズ："
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 143)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(70, 12)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "元のサイズ　："
        '
        'ImageTrimTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.executeButton)
        Me.Controls.Add(Me.destinateLabel)
        Me.Controls.Add(Me.sourceLabel)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ImageTrimTool"
        Me.Size = New System.Drawing.Size(240, 520)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.bottomUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rightUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.leftUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.topUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents redoToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents undoToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents dragToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents rectToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents bottomUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents rightUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents leftUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents topUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents executeButton As System.Windows.Forms.Button
    Friend WithEvents destinateLabel As System.Windows.Forms.Label
    Friend WithEvents sourceLabel As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageResizeTool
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.redoToolButton = New System.Windows.Forms.ToolStripButton()
        Me.undoToolButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.aspectRadioButton = New System.Windows.Forms.RadioButton()
        Me.notResizeCheckBox = New System.Windows.Forms.CheckBox()
        Me.variantRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.fixedComboBox = New System.Windows.Forms.ComboBox()
        Me.specHeightUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ratioUpDown = New System.Windows.Forms.NumericUpDown()
        Me.specWidthUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ratioRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.specRadioButton = New System.Windows.Forms.RadioButton()
        Me.fixedRadioButton = New System.Windows.Forms.RadioButton()
        Me.sourceCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.sourceLabel = New System.Windows.Forms.Label()
        Me.destinateLabel = New System.Windows.Forms.Label()
        Me.executeButton = New System.Windows.Forms.Button()
        Me.autoResizeCheckBox = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.specHeightUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ratioUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.specWidthUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'aspectRadioButton
        '
        Me.aspectRadioButton.AutoSize = True
        Me.aspectRadioButton.Location = New System.Drawing.Point(8, 28)
        Me.aspectRadioButton.Name = "aspectRadioButton"
        Me.aspectRadioButton.Size = New System.Drawing.Size(147, 16)
        Me.aspectRadioButton.TabIndex = 1
        Me.aspectRadioButton.TabStop = True
        Me.aspectRadioButton.Text = "次のサイズに画像を収める"
        Me.aspectRadioButton.UseVisualStyleBackColor = True
        '
        'notResizeCheckBox
        '
        Me.notResizeCheckBox.Location = New System.Drawing.Point(24, 48)
        Me.notResizeCheckBox.Name = "notResizeCheckBox"
        Me.notResizeCheckBox.Size = New System.Drawing.Size(200, 30)
        Me.notResizeCheckBox.TabIndex = 2
        Me.notResizeCheckBox.Text = "指定サイズ以下の画像はリサイズを行わない"
        Me.notResizeCheckBox.UseVisualStyleBackColor = True
        '
        'variantRadioButton
        '
        Me.variantRadioButton.AutoSize = True
        Me.variantRadioButton.Location = New System.Drawing.Point(8, 83)
        Me.variantRadioButton.Name = "variantRadioButton"
        Me.variantRadioButton.Size = New System.Drawing.Size(193, 16)
        Me.variantRadioButton.TabIndex = 3
        Me.variantRadioButton.TabStop = True
        Me.variantRadioButton.Text = "次のサイズに画像を合わせる（変形）"
        Me.variantRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.fixedComboBox)
        Me.GroupBox1.Controls.Add(Me.specHeightUpDown)
        Me.GroupBox1.Controls.Add(Me.ratioUpDown)
        Me.GroupBox1.Controls.Add(Me.specWidthUpDown)
        Me.GroupBox1.Controls.Add(Me.ratioRadioButton)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.specRadioButton)
        Me.GroupBox1.Controls.Add(Me.fixedRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 104)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 164)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        '
        'fixedComboBox
        '
        Me.fixedComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.fixedComboBox.FormattingEnabled = True
        Me.fixedComboBox.Items.AddRange(New Object() {"320 × 240", "640 × 480", "800 × 600", "1024 × 768", "1152 × 864", "1280 × 1024", "1600 × 1200"})
        Me.fixedComboBox.Location = New System.Drawing.Point(21, 40)
        Me.fixedComboBox.Name = "fixedComboBox"
        Me.fixedComboBox.Size = New System.Drawing.Size(200, 20)
        Me.fixedComboBox.TabIndex = 1
        '
        'specHeightUpDown
        '
        Me.specHeightUpDown.Location = New System.Drawing.Point(160, 88)
        Me.specHeightUpDown.Maximum = New Decimal(New Integer() {4096, 0, 0, 0})
        Me.specHeightUpDown.Name = "specHeightUpDown"
        Me.specHeightUpDown.Size = New System.Drawing.Size(60, 19)
        Me.specHeightUpDown.TabIndex = 6
        '
        'ratioUpDown
        '
        Me.ratioUpDown.DecimalPlaces = 1
        Me.ratioUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.ratioUpDown.Location = New System.Drawing.Point(21, 135)
        Me.ratioUpDown.Maximum = New Decimal(New Integer() {50, 0, 0, 65536})
        Me.ratioUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.ratioUpDown.Name = "ratioUpDown"
        Me.ratioUpDown.Size = New System.Drawing.Size(60, 19)
        Me.ratioUpDown.TabIndex = 8
        Me.ratioUpDown.Value = New Decimal(New Integer() {1, 0, 0, 65536})
        '
        'specWidthUpDown
        '
        Me.specWidthUpDown.Location = New System.Drawing.Point(54, 88)
        Me.specWidthUpDown.Maximum = New Decimal(New Integer() {4096, 0, 0, 0})
        Me.specWidthUpDown.Name = "specWidthUpDown"
        Me.specWidthUpDown.Size = New System.Drawing.Size(60, 19)
        Me.specWidthUpDown.TabIndex = 4
        '
        'ratioRadioButton
        '
        Me.ratioRadioButton.AutoSize = True
        Me.ratioRadioButton.Location = New System.Drawing.Point(10, 113)
        Me.ratioRadioButton.Name = "ratioRadioButton"
        Me.ratioRadioButton.Size = New System.Drawing.Size(47, 16)
        Me.ratioRadioButton.TabIndex = 7
        Me.ratioRadioButton.TabStop = True
        Me.ratioRadioButton.Text = "倍率"
        Me.ratioRadioButton.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(125, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 12)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "縦幅"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(19, 90)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "横幅"
        '
        'specRadioButton
        '
        Me.specRadioButton.AutoSize = True
        Me.specRadioButton.Location = New System.Drawing.Point(10, 66)
        Me.specRadioButton.Name = "specRadioButton"
        Me.specRadioButton.Size = New System.Drawing.Size(76, 16)
        Me.specRadioButton.TabIndex = 2
        Me.specRadioButton.TabStop = True
        Me.specRadioButton.Text = "指定サイズ"
        Me.specRadioButton.UseVisualStyleBackColor = True
        '
        'fixedRadioButton
        '
        Me.fixedRadioButton.AutoSize = True
        Me.fixedRadioButton.Location = New System.Drawing.Point(10, 18)
        Me.fixedRadioButton.Name = "fixedRadioButton"
        Me.fixedRadioButton.Size = New System.Drawing.Size(76, 16)
        Me.fixedRadioButton.TabIndex = 0
        Me.fixedRadioButton.TabStop = True
        Me.fixedRadioButton.Text = "定型サイズ"
        Me.fixedRadioButton.UseVisualStyleBackColor = True
        '
        'sourceCheckBox
        '
        Me.sourceCheckBox.Location = New System.Drawing.Point(8, 274)
        Me.sourceCheckBox.Name = "sourceCheckBox"
        Me.sourceCheckBox.Size = New System.Drawing.Size(226, 30)
        Me.sourceCheckBox.TabIndex = 5
        Me.sourceCheckBox.Text = "実行前の元イメージから常にリサイズ"
        Me.sourceCheckBox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 312)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 12)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "元のサイズ　："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 331)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 12)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "新しいサイズ："
        '
        'sourceLabel
        '
        Me.sourceLabel.AutoSize = True
        Me.sourceLabel.Location = New System.Drawing.Point(83, 312)
        Me.sourceLabel.Name = "sourceLabel"
        Me.sourceLabel.Size = New System.Drawing.Size(61, 12)
        Me.sourceLabel.TabIndex = 7
        Me.sourceLabel.Text = "100 × 100"
        '
        'destinateLabel
        '
        Me.destinateLabel.AutoSize = True
        Me.destinateLabel.Location = New System.Drawing.Point(83, 331)
        Me.destinateLabel.Name = "destinateLabel"
        Me.destinateLabel.Size = New System.Drawing.Size(61, 12)
        Me.destinateLabel.TabIndex = 9
        Me.destinateLabel.Text = "100 × 100"
        '
        'executeButton
        '
        Me.executeButton.Location = New System.Drawing.Point(6, 353)
        Me.executeButton.Name = "executeButton"
        Me.executeButton.Size = New System.Drawing.Size(100, 30)
        Me.executeButton.TabIndex = 10
        Me.executeButton.Text = "リサイズ実行"
        Me.executeButton.UseVisualStyleBackColor = True
        '
        'autoResizeCheckBox
        '
        Me.autoResizeCheckBox.Location = New System.Drawing.Point(7, 399)
        Me.autoResizeCheckBox.Name = "autoResizeCheckBox"
        Me.autoResizeCheckBox.Size = New System.Drawing.Size(227, 30)
        Me.autoResizeCheckBox.TabIndex = 11
        Me.autoResizeCheckBox.Text = "新しい画像を開くときは自動的にリサイズする"
        Me.autoResizeCheckBox.UseVisualStyleBackColor = True
        Me.autoResizeCheckBox.UseWaitCursor = True
        Me.autoResizeCheckBox.Visible = False
        '
        'ImageResizeTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.autoResizeCheckBox)
        Me.Controls.Add(Me.executeButton)
        Me.Controls.Add(Me.destinateLabel)
        Me.Controls.Add(Me.sourceLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.variantRadioButton)
        Me.Controls.Add(Me.sourceCheckBox)
        Me.Controls.Add(Me.notResizeCheckBox)
        Me.Controls.Add(Me.aspectRadioButton)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ImageResizeTool"
        Me.Size = New System.Drawing.Size(240, 520)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.specHeightUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ratioUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.specWidthUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents redoToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents undoToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents aspectRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents notResizeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents variantRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents fixedComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents specHeightUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ratioUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents specWidthUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ratioRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents specRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents fixedRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents sourceCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents sourceLabel As System.Windows.Forms.Label
    Friend WithEvents destinateLabel As System.Windows.Forms.Label
    Friend WithEvents executeButton As System.Windows.Forms.Button
    Friend WithEvents autoResizeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
End Class

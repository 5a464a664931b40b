<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageSecretTool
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImageSecretTool))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.redoToolButton = New System.Windows.Forms.ToolStripButton
        Me.undoToolButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.fontToolButton = New System.Windows.Forms.ToolStripButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.opacityUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.darkRadioButton = New System.Windows.Forms.RadioButton
        Me.lightRadioButton = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.alignRadioButton8 = New System.Windows.Forms.RadioButton
        Me.alignRadioButton5 = New System.Windows.Forms.RadioButton
        Me.alignRadioButton2 = New System.Windows.Forms.RadioButton
        Me.alignRadioButton7 = New System.Windows.Forms.RadioButton
        Me.alignRadioButton4 = New System.Windows.Forms.RadioButton
        Me.alignRadioButton1 = New System.Windows.Forms.RadioButton
        Me.alignRadioButton6 = New System.Windows.Forms.RadioButton
        Me.alignRadioButton3 = New System.Windows.Forms.RadioButton
        Me.alignRadioButton0 = New System.Windows.Forms.RadioButton
        Me.regionAlignRadioButton = New System.Windows.Forms.RadioButton
        Me.regionScreenRadioButton = New System.Windows.Forms.RadioButton
        Me.heightUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.widthUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.executeButton = New System.Windows.Forms.Button
        Me.autoSecretCheckBox = New System.Windows.Forms.CheckBox
        Me.stringTextBox = New ImageMaster.MaxByteLengthTextBox(Me.components)
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.ToolStrip1.SuspendLayout()
        CType(Me.opacityUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.heightUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.widthUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.redoToolButton, Me.undoToolButton, Me.ToolStripSeparator1, Me.fontToolButton})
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
        'fontToolButton
        '
        Me.fontToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.fontToolButton.Image = CType(resources.GetObject("fontToolButton.Image"), System.Drawing.Image)
        Me.fontToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.fontToolButton.Name = "fontToolButton"
        Me.fontToolButton.Size = New System.Drawing.Size(23, 22)
        Me.fontToolButton.Text = "フォントの設定"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "透かし文字"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "不透明度"
        '
        'opacityUpDown
        '
        Me.opacityUpDown.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.opacityUpDown.Location = New System.Drawing.Point(67, 65)
        Me.opacityUpDown.Name = "opacityUpDown"
        Me.opacityUpDown.Size = New System.Drawing.Size(60, 19)
        Me.opacityUpDown.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(133, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "(100で不透明)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(34, 12)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "明るさ"
        '
        'darkRadioButton
        '
        Me.darkRadioButton.AutoSize = True
        Me.darkRadioButton.Location = New System.Drawing.Point(65, 90)
        Me.darkRadioButton.Name = "darkRadioButton"
        Me.darkRadioButton.Size = New System.Drawing.Size(45, 16)
        Me.darkRadioButton.TabIndex = 7
        Me.darkRadioButton.TabStop = True
        Me.darkRadioButton.Text = "暗い"
        Me.darkRadioButton.UseVisualStyleBackColor = True
        '
        'lightRadioButton
        '
        Me.lightRadioButton.AutoSize = True
        Me.lightRadioButton.Location = New System.Drawing.Point(116, 90)
        Me.lightRadioButton.Name = "lightRadioButton"
        Me.lightRadioButton.Size = New System.Drawing.Size(54, 16)
        Me.lightRadioButton.TabIndex = 8
        Me.lightRadioButton.TabStop = True
        Me.lightRadioButton.Text = "明るい"
        Me.lightRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.regionAlignRadioButton)
        Me.GroupBox1.Controls.Add(Me.regionScreenRadioButton)
        Me.GroupBox1.Controls.Add(Me.heightUpDown)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.widthUpDown)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 112)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 160)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "配置"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.alignRadioButton8)
        Me.GroupBox2.Controls.Add(Me.alignRadioButton5)
        Me.GroupBox2.Controls.Add(Me.alignRadioButton2)
        Me.GroupBox2.Controls.Add(Me.alignRadioButton7)
        Me.GroupBox2.Controls.Add(Me.alignRadioButton4)
        Me.GroupBox2.Controls.Add(Me.alignRadioButton1)
        Me.GroupBox2.Controls.Add(Me.alignRadioButton6)
        Me.GroupBox2.Controls.Add(Me.alignRadioButton3)
        Me.GroupBox2.Controls.Add(Me.alignRadioButton0)
        Me.GroupBox2.Location = New System.Drawing.Point(10, 62)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(88, 88)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'alignRadioButton8
        '
        Me.alignRadioButton8.AutoSize = True
        Me.alignRadioButton8.Location = New System.Drawing.Point(63, 63)
        Me.alignRadioButton8.Name = "alignRadioButton8"
        Me.alignRadioButton8.Size = New System.Drawing.Size(14, 13)
        Me.alignRadioButton8.TabIndex = 8
        Me.alignRadioButton8.TabStop = True
        Me.alignRadioButton8.UseVisualStyleBackColor = True
        '
        'alignRadioButton5
        '
        Me.alignRadioButton5.AutoSize = True
        Me.alignRadioButton5.Location = New System.Drawing.Point(63, 40)
        Me.alignRadioButton5.Name = "alignRadioButton5"
        Me.alignRadioButton5.Size = New System.Drawing.Size(14, 13)
        Me.alignRadioButton5.TabIndex = 5
        Me.alignRadioButton5.TabStop = True
        Me.alignRadioButton5.UseVisualStyleBackColor = True
        '
        'alignRadioButton2
        '
        Me.alignRadioButton2.AutoSize = True
        Me.alignRadioButton2.Location = New System.Drawing.Point(63, 17)
        Me.alignRadioButton2.Name = "alignRadioButton2"
        Me.alignRadioButton2.Size = New System.Drawing.Size(14, 13)
        Me.alignRadioButton2.TabIndex = 2
        Me.alignRadioButton2.TabStop = True
        Me.alignRadioButton2.UseVisualStyleBackColor = True
        '
        'alignRadioButton7
        '
        Me.alignRadioButton7.AutoSize = True
        Me.alignRadioButton7.Location = New System.Drawing.Point(37, 63)
        Me.alignRadioButton7.Name = "alignRadioButton7"
        Me.alignRadioButton7.Size = New System.Drawing.Size(14, 13)
        Me.alignRadioButton7.TabIndex = 7
        Me.alignRadioButton7.TabStop = True
        Me.alignRadioButton7.UseVisualStyleBackColor = True
        '
        'alignRadioButton4
        '
        Me.alignRadioButton4.AutoSize = True
        Me.alignRadioButton4.Location = New System.Drawing.Point(37, 40)
        Me.alignRadioButton4.Name = "alignRadioButton4"
        Me.alignRadioButton4.Size = New System.Drawing.Size(14, 13)
        Me.alignRadioButton4.TabIndex = 4
        Me.alignRadioButton4.TabStop = True
        Me.alignRadioButton4.UseVisualStyleBackColor = True
        '
        'alignRadioButton1
        '
        Me.alignRadioButton1.AutoSize = True
        Me.alignRadioButton1.Location = New System.Drawing.Point(37, 17)
        Me.alignRadioButton1.Name = "alignRadioButton1"
        Me.alignRadioButton1.Size = New System.Drawing.Size(14, 13)
        Me.alignRadioButton1.TabIndex = 1
        Me.alignRadioButton1.TabStop = True
        Me.alignRadioButton1.UseVisualStyleBackColor = True
        '
        'alignRadioButton6
        '
        Me.alignRadioButton6.AutoSize = True
        Me.alignRadioButton6.Location = New System.Drawing.Point(11, 63)
        Me.alignRadioButton6.Name = "alignRadioButton6"
        Me.alignRadioButton6.Size = New System.Drawing.Size(14, 13)
        Me.alignRadioButton6.TabIndex = 6
        Me.alignRadioButton6.TabStop = True
        Me.alignRadioButton6.UseVisualStyleBackColor = True
        '
        'alignRadioButton3
        '
        Me.alignRadioButton3.AutoSize = True
        Me.alignRadioButton3.Location = New System.Drawing.Point(11, 40)
        Me.alignRadioButton3.Name = "alignRadioButton3"
        Me.alignRadioButton3.Size = New System.Drawing.Size(14, 13)
        Me.alignRadioButton3.TabIndex = 3
        Me.alignRadioButton3.TabStop = True
        Me.alignRadioButton3.UseVisualStyleBackColor = True
        '
        'alignRadioButton0
        '
        Me.alignRadioButton0.AutoSize = True
        Me.alignRadioButton0.Location = New System.Drawing.Point(11, 17)
        Me.alignRadioButton0.Name = "alignRadioButton0"
        Me.alignRadioButton0.Size = New System.Drawing.Size(14, 13)
        Me.alignRadioButton0.TabIndex = 0
        Me.alignRadioButton0.TabStop = True
        Me.alignRadioButton0.UseVisualStyleBackColor = True
        '
        'regionAlignRadioButton
        '
        Me.regionAlignRadioButton.AutoSize = True
        Me.regionAlignRadioButton.Location = New System.Drawing.Point(10, 42)
        Me.regionAlignRadioButton.Name = "regionAlignRadioButton"
        Me.regionAlignRadioButton.Size = New System.Drawing.Size(71, 16)
        Me.regionAlignRadioButton.TabIndex = 1
        Me.regionAlignRadioButton.TabStop = True
        Me.regionAlignRadioButton.Text = "固定配置"
        Me.regionAlignRadioButton.UseVisualStyleBackColor = True
        '
        'regionScreenRadioButton
        '
        Me.regionScreenRadioButton.AutoSize = True
        Me.regionScreenRadioButton.Location = New System.Drawing.Point(10, 18)
        Me.regionScreenRadioButton.Name = "regionScreenRadioButton"
        Me.regionScreenRadioButton.Size = New System.Drawing.Size(71, 16)
        Me.regionScreenRadioButton.TabIndex = 0
        Me.regionScreenRadioButton.TabStop = True
        Me.regionScreenRadioButton.Text = "画面中央"
        Me.regionScreenRadioButton.UseVisualStyleBackColor = True
        '
        'heightUpDown
        '
        Me.heightUpDown.Location = New System.Drawing.Point(145, 96)
        Me.heightUpDown.Maximum = New Decimal(New Integer() {4096, 0, 0, 0})
        Me.heightUpDown.Name = "heightUpDown"
        Me.heightUpDown.Size = New System.Drawing.Size(60, 19)
        Me.heightUpDown.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(110, 98)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 12)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "縦幅"
        '
        'widthUpDown
        '
        Me.widthUpDown.Location = New System.Drawing.Point(145, 71)
        Me.widthUpDown.Maximum = New Decimal(New Integer() {4096, 0, 0, 0})
        Me.widthUpDown.Name = "widthUpDown"
        Me.widthUpDown.Size = New System.Drawing.Size(60, 19)
        Me.widthUpDown.TabIndex = 4
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(110, 73)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "横幅"
        '
        'executeButton
        '
        Me.executeButton.Location = New System.Drawing.Point(7, 281)
        Me.executeButton.Name = "executeButton"
        Me.executeButton.Size = New System.Drawing.Size(100, 30)
        Me.executeButton.TabIndex = 10
        Me.executeButton.Text = "透かし実行"
        Me.executeButton.UseVisualStyleBackColor = True
        '
        'autoSecretCheckBox
        '
        Me.autoSecretCheckBox.Location = New System.Drawing.Point(8, 328)
        Me.autoSecretCheckBox.Name = "autoSecretCheckBox"
        Me.autoSecretCheckBox.Size = New System.Drawing.Size(226, 30)
        Me.autoSecretCheckBox.TabIndex = 11
        Me.autoSecretCheckBox.Text = "新しい画像を開くときは電子透かしを自動的に付ける"
        Me.autoSecretCheckBox.UseVisualStyleBackColor = True
        Me.autoSecretCheckBox.Visible = False
        '
        'stringTextBox
        '
        Me.stringTextBox.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.stringTextBox.Location = New System.Drawing.Point(7, 40)
        Me.stringTextBox.MaxByteLength = 127
        Me.stringTextBox.Name = "stringTextBox"
        Me.stringTextBox.Size = New System.Drawing.Size(224, 19)
        Me.stringTextBox.TabIndex = 2
        '
        'ImageSecretTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.stringTextBox)
        Me.Controls.Add(Me.autoSecretCheckBox)
        Me.Controls.Add(Me.executeButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lightRadioButton)
        Me.Controls.Add(Me.darkRadioButton)
        Me.Controls.Add(Me.opacityUpDown)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ImageSecretTool"
        Me.Size = New System.Drawing.Size(240, 520)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.opacityUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.heightUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.widthUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents redoToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents undoToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents fontToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents opacityUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents darkRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents lightRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents alignRadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents alignRadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents alignRadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents alignRadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents alignRadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents alignRadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents alignRadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents alignRadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents alignRadioButton0 As System.Windows.Forms.RadioButton
    Friend WithEvents regionAlignRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents regionScreenRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents heightUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents widthUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents executeButton As System.Windows.Forms.Button
    Friend WithEvents autoSecretCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents stringTextBox As MaxByteLengthTextBox
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
End Class

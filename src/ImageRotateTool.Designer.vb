Option Strict On
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageRotateTool
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために Dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImageRotateTool))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.redoToolButton = New System.Windows.Forms.ToolStripButton()
        Me.undoToolButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.colorToolButton = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rotateFlipButton4 = New System.Windows.Forms.Button()
        Me.rotateFlipButton3 = New System.Windows.Forms.Button()
        Me.rotateFlipButton2 = New System.Windows.Forms.Button()
        Me.rotateFlipButton1 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.executeButton = New System.Windows.Forms.Button()
        Me.sourceCheckBox = New System.Windows.Forms.CheckBox()
        Me.cutRegionCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.backgroundPictureBox = New System.Windows.Forms.PictureBox()
        Me.colorBlueLabel = New System.Windows.Forms.Label()
        Me.colorGreenLabel = New System.Windows.Forms.Label()
        Me.colorRedLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.angleUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.backgroundPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.angleUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.redoToolButton, Me.undoToolButton, Me.ToolStripSeparator1, Me.colorToolButton})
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
        'colorToolButton
        '
        Me.colorToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.colorToolButton.Image = CType(resources.GetObject("colorToolButton.Image"), System.Drawing.Image)
        Me.colorToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.colorToolButton.Name = "colorToolButton"
        Me.colorToolButton.Size = New System.Drawing.Size(23, 22)
        Me.colorToolButton.Text = "色の設定"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rotateFlipButton4)
        Me.GroupBox1.Controls.Add(Me.rotateFlipButton3)
        Me.GroupBox1.Controls.Add(Me.rotateFlipButton2)
        Me.GroupBox1.Controls.Add(Me.rotateFlipButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 130)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'rotateFlipButton4
        '
        Me.rotateFlipButton4.Image = CType(resources.GetObject("rotateFlipButton4.Image"), System.Drawing.Image)
        Me.rotateFlipButton4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rotateFlipButton4.Location = New System.Drawing.Point(10, 90)
        Me.rotateFlipButton4.Name = "rotateFlipButton4"
        Me.rotateFlipButton4.Size = New System.Drawing.Size(210, 30)
        Me.rotateFlipButton4.TabIndex = 3
        Me.rotateFlipButton4.Text = "上下反転"
        Me.rotateFlipButton4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.rotateFlipButton4.UseVisualStyleBackColor = True
        '
        'rotateFlipButton3
        '
        Me.rotateFlipButton3.Image = CType(resources.GetObject("rotateFlipButton3.Image"), System.Drawing.Image)
        Me.rotateFlipButton3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rotateFlipButton3.Location = New System.Drawing.Point(10, 54)
        Me.rotateFlipButton3.Name = "rotateFlipButton3"
        Me.rotateFlipButton3.Size = New System.Drawing.Size(210, 30)
        Me.rotateFlipButton3.TabIndex = 2
        Me.rotateFlipButton3.Text = "左右反転"
        Me.rotateFlipButton3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.rotateFlipButton3.UseVisualStyleBackColor = True
        '
        'rotateFlipButton2
        '
        Me.rotateFlipButton2.Image = CType(resources.GetObject("rotateFlipButton2.Image"), System.Drawing.Image)
        Me.rotateFlipButton2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rotateFlipButton2.Location = New System.Drawing.Point(120, 18)
        Me.rotateFlipButton2.Name = "rotateFlipButton2"
        Me.rotateFlipButton2.Size = New System.Drawing.Size(100, 30)
        Me.rotateFlipButton2.TabIndex = 1
        Me.rotateFlipButton2.Text = "右90度回転"
        Me.rotateFlipButton2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.rotateFlipButton2.UseVisualStyleBackColor = True
        '
        'rotateFlipButton1
        '
        Me.rotateFlipButton1.Image = CType(resources.GetObject("rotateFlipButton1.Image"), System.Drawing.Image)
        Me.rotateFlipButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.rotateFlipButton1.Location = New System.Drawing.Point(10, 18)
        Me.rotateFlipButton1.Name = "rotateFlipButton1"
        Me.rotateFlipButton1.Size = New System.Drawing.Size(100, 30)
        Me.rotateFlipButton1.TabIndex = 0
        Me.rotateFlipButton1.Text = "左90度回転"
        Me.rotateFlipButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.rotateFlipButton1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.executeButton)
        Me.GroupBox2.Controls.Add(Me.sourceCheckBox)
        Me.GroupBox2.Controls.Add(Me.cutRegionCheckBox)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.angleUpDown)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 164)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(230, 236)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "任意回転"
        '
        'executeButton
        '
        Me.executeButton.Location = New System.Drawing.Point(10, 193)
        Me.executeButton.Name = "executeButton"
        Me.executeButton.Size = New System.Drawing.Size(100, 30)
        Me.executeButton.TabIndex = 5
        Me.executeButton.Text = "回転実行"
        Me.executeButton.UseVisualStyleBackColor = True
        '
        'sourceCheckBox
        '
        Me.sourceCheckBox.Location = New System.Drawing.Point(10, 157)
        Me.sourceCheckBox.Name = "sourceCheckBox"
        Me.sourceCheckBox.Size = New System.Drawing.Size(210, 30)
        Me.sourceCheckBox.TabIndex = 4
        Me.sourceCheckBox.Text = "実行前の元イメージから常に回転"
        Me.sourceCheckBox.UseVisualStyleBackColor = True
        '
        'cutRegionCheckBox
        '
        Me.cutRegionCheckBox.Location = New System.Drawing.Point(10, 121)
        Me.cutRegionCheckBox.Name = "cutRegionCheckBox"
        Me.cutRegionCheckBox.Size = New System.Drawing.Size(210, 30)
        Me.cutRegionCheckBox.TabIndex = 3
        Me.cutRegionCheckBox.Text = "イメージサイズからはみ出す領域をカットする"
        Me.cutRegionCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.backgroundPictureBox)
        Me.GroupBox3.Controls.Add(Me.colorBlueLabel)
        Me.GroupBox3.Controls.Add(Me.colorGreenLabel)
        Me.GroupBox3.Controls.Add(Me.colorRedLabel)
        Me.GroupBox3.Location = New System.Drawing.Point(10, 43)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(210, 72)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "背景色"
        '
        'backgroundPictureBox
        '
        Me.backgroundPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.backgroundPictureBox.Location = New System.Drawing.Point(8, 18)
        Me.backgroundPictureBox.Name = "backgroundPictureBox"
        Me.backgroundPictureBox.Size = New System.Drawing.Size(60, 44)
        Me.backgroundPictureBox.TabIndex = 0
        Me.backgroundPictureBox.TabStop = False
        '
        'colorBlueLabel
        '
        Me.colorBlueLabel.AutoSize = True
        Me.colorBlueLabel.Location = New System.Drawing.Point(77, 50)
        Me.colorBlueLabel.Name = "colorBlueLabel"
        Me.colorBlueLabel.Size = New System.Drawing.Size(33, 12)
        Me.colorBlueLabel.TabIndex = 2
        Me.colorBlueLabel.Text = "B = 0"
        '
        'colorGreenLabel
        '
        Me.colorGreenLabel.AutoSize = True
        Me.colorGreenLabel.Location = New System.Drawing.Point(77, 34)
        Me.colorGreenLabel.Name = "colorGreenLabel"
        Me.colorGreenLabel.Size = New System.Drawing.Size(33, 12)
        Me.colorGreenLabel.TabIndex = 1
        Me.colorGreenLabel.Text = "G = 0"
        '
        'colorRedLabel
        '
        Me.colorRedLabel.AutoSize = True
        Me.colorRedLabel.Location = New System.Drawing.Point(77, 18)
        Me.colorRedLabel.Name = "colorRedLabel"
        Me.colorRedLabel.Size = New System.Drawing.Size(33, 12)
        Me.colorRedLabel.TabIndex = 0
        Me.colorRedLabel.Text = "R = 0"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "角度"
        '
        'angleUpDown
        '
        Me.angleUpDown.DecimalPlaces = 1
        Me.angleUpDown.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.angleUpDown.Location = New System.Drawing.Point(45, 18)
        Me.angleUpDown.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.angleUpDown.Minimum = New Decimal(New Integer() {360, 0, 0, -2147483648})
        Me.angleUpDown.Name = "angleUpDown"
        Me.angleUpDown.Size = New System.Drawing.Size(60, 19)
        Me.angleUpDown.TabIndex = 1
        '
        'ImageRotateTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ImageRotateTool"
        Me.Size = New System.Drawing.Size(240, 520)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.backgroundPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.angleUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents redoToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents undoToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents colorToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rotateFlipButton4 As System.Windows.Forms.Button
    Friend WithEvents rotateFlipButton3 As System.Windows.Forms.Button
    Friend WithEvents rotateFlipButton2 As System.Windows.Forms.Button
    Friend WithEvents rotateFlipButton1 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents executeButton As System.Windows.Forms.Button
    Friend WithEvents sourceCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents cutRegionCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents backgroundPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents colorBlueLabel As System.Windows.Forms.Label
    Friend WithEvents colorGreenLabel As System.Windows.Forms.Label
    Friend WithEvents colorRedLabel As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents angleUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog

End Class

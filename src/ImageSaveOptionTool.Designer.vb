<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageSaveOptionTool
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImageSaveOptionTool))
        Me.saveBeforeProgressBar = New System.Windows.Forms.ProgressBar()
        Me.saveAfterProgressBar = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.saveBeforeLabel = New System.Windows.Forms.Label()
        Me.saveAfterLabel = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.quantumLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.quantumTrackBar = New System.Windows.Forms.TrackBar()
        Me.quantumRadioButton = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.upperLimitLabel = New System.Windows.Forms.Label()
        Me.filesizeUpDown = New System.Windows.Forms.NumericUpDown()
        Me.filesizeRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.quantumAutoLabel = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.progressiveCheckBox = New System.Windows.Forms.CheckBox()
        Me.subsampGroupBox = New System.Windows.Forms.GroupBox()
        Me.subsampRadioButton2 = New System.Windows.Forms.RadioButton()
        Me.subsampRadioButton1 = New System.Windows.Forms.RadioButton()
        Me.subsampRadioButton0 = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.testImageKit = New AxIMAGEKIT7Lib.AxImageKit()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbMode4 = New System.Windows.Forms.RadioButton()
        Me.rbMode3 = New System.Windows.Forms.RadioButton()
        Me.rbMode2 = New System.Windows.Forms.RadioButton()
        Me.rbMode1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        CType(Me.quantumTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.filesizeUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.subsampGroupBox.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.testImageKit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'saveBeforeProgressBar
        '
        Me.saveBeforeProgressBar.Location = New System.Drawing.Point(10, 51)
        Me.saveBeforeProgressBar.Name = "saveBeforeProgressBar"
        Me.saveBeforeProgressBar.Size = New System.Drawing.Size(220, 15)
        Me.saveBeforeProgressBar.TabIndex = 1
        '
        'saveAfterProgressBar
        '
        Me.saveAfterProgressBar.Location = New System.Drawing.Point(10, 97)
        Me.saveAfterProgressBar.Name = "saveAfterProgressBar"
        Me.saveAfterProgressBar.Size = New System.Drawing.Size(220, 15)
        Me.saveAfterProgressBar.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "保存前のファイルサイズ"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 82)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(114, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "保存後のファイルサイズ"
        '
        'saveBeforeLabel
        '
        Me.saveBeforeLabel.BackColor = System.Drawing.Color.Transparent
        Me.saveBeforeLabel.Location = New System.Drawing.Point(30, 69)
        Me.saveBeforeLabel.Name = "saveBeforeLabel"
        Me.saveBeforeLabel.Size = New System.Drawing.Size(200, 15)
        Me.saveBeforeLabel.TabIndex = 2
        Me.saveBeforeLabel.Text = "1000バイト"
        Me.saveBeforeLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'saveAfterLabel
        '
        Me.saveAfterLabel.BackColor = System.Drawing.Color.Transparent
        Me.saveAfterLabel.Location = New System.Drawing.Point(30, 115)
        Me.saveAfterLabel.Name = "saveAfterLabel"
        Me.saveAfterLabel.Size = New System.Drawing.Size(200, 15)
        Me.saveAfterLabel.TabIndex = 5
        Me.saveAfterLabel.Text = "1000バイト"
        Me.saveAfterLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.quantumLabel)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.quantumTrackBar)
        Me.GroupBox1.Controls.Add(Me.quantumRadioButton)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 128)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 88)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(150, 66)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(46, 12)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "サイズ大"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 66)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 12)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "サイズ小"
        '
        'quantumLabel
        '
        Me.quantumLabel.AutoSize = True
        Me.quantumLabel.Location = New System.Drawing.Point(199, 41)
        Me.quantumLabel.Name = "quantumLabel"
        Me.quantumLabel.Size = New System.Drawing.Size(23, 12)
        Me.quantumLabel.TabIndex = 4
        Me.quantumLabel.Text = "100"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(155, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 12)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "高品質"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "低品質"
        '
        'quantumTrackBar
        '
        Me.quantumTrackBar.AutoSize = False
        Me.quantumTrackBar.Location = New System.Drawing.Point(8, 38)
        Me.quantumTrackBar.Maximum = 100
        Me.quantumTrackBar.Minimum = 1
        Me.quantumTrackBar.Name = "quantumTrackBar"
        Me.quantumTrackBar.Size = New System.Drawing.Size(188, 19)
        Me.quantumTrackBar.TabIndex = 3
        Me.quantumTrackBar.TickFrequency = 5
        Me.quantumTrackBar.Value = 1
        '
        'quantumRadioButton
        '
        Me.quantumRadioButton.AutoSize = True
        Me.quantumRadioButton.Location = New System.Drawing.Point(8, 0)
        Me.quantumRadioButton.Name = "quantumRadioButton"
        Me.quantumRadioButton.Size = New System.Drawing.Size(80, 16)
        Me.quantumRadioButton.TabIndex = 0
        Me.quantumRadioButton.TabStop = True
        Me.quantumRadioButton.Text = "画質を優先"
        Me.quantumRadioButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.upperLimitLabel)
        Me.GroupBox2.Controls.Add(Me.filesizeUpDown)
        Me.GroupBox2.Controls.Add(Me.filesizeRadioButton)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.quantumAutoLabel)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 222)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(230, 54)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        '
        'upperLimitLabel
        '
        Me.upperLimitLabel.AutoSize = True
        Me.upperLimitLabel.Location = New System.Drawing.Point(129, 2)
        Me.upperLimitLabel.Name = "upperLimitLabel"
        Me.upperLimitLabel.Size = New System.Drawing.Size(38, 12)
        Me.upperLimitLabel.TabIndex = 5
        Me.upperLimitLabel.Text = "Label3"
        '
        'filesizeUpDown
        '
        Me.filesizeUpDown.Location = New System.Drawing.Point(10, 23)
        Me.filesizeUpDown.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.filesizeUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.filesizeUpDown.Name = "filesizeUpDown"
        Me.filesizeUpDown.Size = New System.Drawing.Size(50, 19)
        Me.filesizeUpDown.TabIndex = 1
        Me.filesizeUpDown.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'filesizeRadioButton
        '
        Me.filesizeRadioButton.AutoSize = True
        Me.filesizeRadioButton.Location = New System.Drawing.Point(8, 0)
        Me.filesizeRadioButton.Name = "filesizeRadioButton"
        Me.filesizeRadioButton.Size = New System.Drawing.Size(119, 16)
        Me.filesizeRadioButton.TabIndex = 0
        Me.filesizeRadioButton.TabStop = True
        Me.filesizeRadioButton.Text = "ファイルサイズを優先"
        Me.filesizeRadioButton.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(92, 25)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(99, 12)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "（画質は自動調整）"
        '
        'quantumAutoLabel
        '
        Me.quantumAutoLabel.AutoSize = True
        Me.quantumAutoLabel.Location = New System.Drawing.Point(199, 25)
        Me.quantumAutoLabel.Name = "quantumAutoLabel"
        Me.quantumAutoLabel.Size = New System.Drawing.Size(23, 12)
        Me.quantumAutoLabel.TabIndex = 4
        Me.quantumAutoLabel.Text = "100"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(66, 25)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(20, 12)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "KB"
        '
        'progressiveCheckBox
        '
        Me.progressiveCheckBox.AutoSize = True
        Me.progressiveCheckBox.Location = New System.Drawing.Point(8, 282)
        Me.progressiveCheckBox.Name = "progressiveCheckBox"
        Me.progressiveCheckBox.Size = New System.Drawing.Size(165, 16)
        Me.progressiveCheckBox.TabIndex = 8
        Me.progressiveCheckBox.Text = "プログレッシブJPEGとして保存"
        Me.progressiveCheckBox.UseVisualStyleBackColor = True
        '
        'subsampGroupBox
        '
        Me.subsampGroupBox.Controls.Add(Me.subsampRadioButton2)
        Me.subsampGroupBox.Controls.Add(Me.subsampRadioButton1)
        Me.subsampGroupBox.Controls.Add(Me.subsampRadioButton0)
        Me.subsampGroupBox.Location = New System.Drawing.Point(4, 304)
        Me.subsampGroupBox.Name = "subsampGroupBox"
        Me.subsampGroupBox.Size = New System.Drawing.Size(230, 44)
        Me.subsampGroupBox.TabIndex = 9
        Me.subsampGroupBox.TabStop = False
        Me.subsampGroupBox.Text = "YCrCbサンプリング"
        '
        'subsampRadioButton2
        '
        Me.subsampRadioButton2.AutoSize = True
        Me.subsampRadioButton2.Location = New System.Drawing.Point(112, 18)
        Me.subsampRadioButton2.Name = "subsampRadioButton2"
        Me.subsampRadioButton2.Size = New System.Drawing.Size(45, 16)
        Me.subsampRadioButton2.TabIndex = 2
        Me.subsampRadioButton2.TabStop = True
        Me.subsampRadioButton2.Text = "4:4:4"
        Me.subsampRadioButton2.UseVisualStyleBackColor = True
        '
        'subsampRadioButton1
        '
        Me.subsampRadioButton1.AutoSize = True
        Me.subsampRadioButton1.Location = New System.Drawing.Point(61, 18)
        Me.subsampRadioButton1.Name = "subsampRadioButton1"
        Me.subsampRadioButton1.Size = New System.Drawing.Size(45, 16)
        Me.subsampRadioButton1.TabIndex = 1
        Me.subsampRadioButton1.TabStop = True
        Me.subsampRadioButton1.Text = "4:2:2"
        Me.subsampRadioButton1.UseVisualStyleBackColor = True
        '
        'subsampRadioButton0
        '
        Me.subsampRadioButton0.AutoSize = True
        Me.subsampRadioButton0.Location = New System.Drawing.Point(10, 18)
        Me.subsampRadioButton0.Name = "subsampRadioButton0"
        Me.subsampRadioButton0.Size = New System.Drawing.Size(45, 16)
        Me.subsampRadioButton0.TabIndex = 0
        Me.subsampRadioButton0.TabStop = True
        Me.subsampRadioButton0.Text = "4:1:1"
        Me.subsampRadioButton0.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.testImageKit)
        Me.GroupBox4.Location = New System.Drawing.Point(4, 354)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(230, 191)
        Me.GroupBox4.TabIndex = 10
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "保存後の画質"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(4, 173)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(163, 12)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "ダブルクリックすると画像を開きます"
        '
        'testImageKit
        '
        Me.testImageKit.Location = New System.Drawing.Point(6, 16)
        Me.testImageKit.Name = "testImageKit"
        Me.testImageKit.OcxState = CType(resources.GetObject("testImageKit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.testImageKit.Size = New System.Drawing.Size(216, 152)
        Me.testImageKit.TabIndex = 0
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbMode4)
        Me.Panel1.Controls.Add(Me.rbMode3)
        Me.Panel1.Controls.Add(Me.rbMode2)
        Me.Panel1.Controls.Add(Me.rbMode1)
        Me.Panel1.Location = New System.Drawing.Point(8, 21)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(226, 29)
        Me.Panel1.TabIndex = 15
        '
        'rbMode4
        '
        Me.rbMode4.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbMode4.Location = New System.Drawing.Point(168, 0)
        Me.rbMode4.Name = "rbMode4"
        Me.rbMode4.Size = New System.Drawing.Size(56, 27)
        Me.rbMode4.TabIndex = 18
        Me.rbMode4.TabStop = True
        Me.rbMode4.Text = "地図"
        Me.rbMode4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbMode4.UseVisualStyleBackColor = True
        '
        'rbMode3
        '
        Me.rbMode3.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbMode3.Location = New System.Drawing.Point(111, 0)
        Me.rbMode3.Name = "rbMode3"
        Me.rbMode3.Size = New System.Drawing.Size(56, 27)
        Me.rbMode3.TabIndex = 17
        Me.rbMode3.TabStop = True
        Me.rbMode3.Text = "写真"
        Me.rbMode3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbMode3.UseVisualStyleBackColor = True
        '
        'rbMode2
        '
        Me.rbMode2.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbMode2.Location = New System.Drawing.Point(53, 0)
        Me.rbMode2.Name = "rbMode2"
        Me.rbMode2.Size = New System.Drawing.Size(56, 27)
        Me.rbMode2.TabIndex = 16
        Me.rbMode2.TabStop = True
        Me.rbMode2.Text = "間取"
        Me.rbMode2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbMode2.UseVisualStyleBackColor = True
        '
        'rbMode1
        '
        Me.rbMode1.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbMode1.Location = New System.Drawing.Point(0, 0)
        Me.rbMode1.Name = "rbMode1"
        Me.rbMode1.Size = New System.Drawing.Size(52, 27)
        Me.rbMode1.TabIndex = 15
        Me.rbMode1.TabStop = True
        Me.rbMode1.Text = "原紙"
        Me.rbMode1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbMode1.UseVisualStyleBackColor = True
        '
        'ImageSaveOptionTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.subsampGroupBox)
        Me.Controls.Add(Me.progressiveCheckBox)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.saveAfterLabel)
        Me.Controls.Add(Me.saveBeforeLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.saveAfterProgressBar)
        Me.Controls.Add(Me.saveBeforeProgressBar)
        Me.Name = "ImageSaveOptionTool"
        Me.Size = New System.Drawing.Size(240, 548)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.quantumTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.filesizeUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.subsampGroupBox.ResumeLayout(False)
        Me.subsampGroupBox.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.testImageKit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents saveBeforeProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents saveAfterProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents saveBeforeLabel As System.Windows.Forms.Label
    Friend WithEvents saveAfterLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents quantumLabel As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents quantumTrackBar As System.Windows.Forms.TrackBar
    Friend WithEvents quantumRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents filesizeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents quantumAutoLabel As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents progressiveCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents subsampGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents subsampRadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents subsampRadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents subsampRadioButton0 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents testImageKit As AxIMAGEKIT7Lib.AxImageKit
    Friend WithEvents filesizeUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents upperLimitLabel As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rbMode4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMode3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMode2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMode1 As System.Windows.Forms.RadioButton

End Class

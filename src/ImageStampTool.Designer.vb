<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageStampTool
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' 必要なデザイナ変数です。
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' 使用中のリソースをすべてクリーンアップします。
    ''' </summary>
    ''' <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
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

    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip

    ''' <summary>
    ''' デザイナ サポートに必要なメソッドです。このメソッドの内容を 
    ''' コード エディタで変更しないでください。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImageStampTool))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.openToolButton = New System.Windows.Forms.ToolStripButton()
        Me.colorToolButton = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.stampImageKit = New AxIMAGEKIT7Lib.AxImageKit()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.transPictureBox = New System.Windows.Forms.PictureBox()
        Me.colorBlueLabel = New System.Windows.Forms.Label()
        Me.colorGreenLabel = New System.Windows.Forms.Label()
        Me.colorRedLabel = New System.Windows.Forms.Label()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ToolStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.stampImageKit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.transPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.openToolButton, Me.colorToolButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(240, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'openToolButton
        '
        Me.openToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.openToolButton.Image = CType(resources.GetObject("openToolButton.Image"), System.Drawing.Image)
        Me.openToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.openToolButton.Name = "openToolButton"
        Me.openToolButton.Size = New System.Drawing.Size(23, 22)
        Me.openToolButton.Text = "開く"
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
        Me.GroupBox1.Controls.Add(Me.stampImageKit)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(230, 178)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "スタンプ画像"
        '
        'stampImageKit
        '
        Me.stampImageKit.Location = New System.Drawing.Point(6, 16)
        Me.stampImageKit.Name = "stampImageKit"
        Me.stampImageKit.OcxState = CType(resources.GetObject("stampImageKit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.stampImageKit.Size = New System.Drawing.Size(216, 152)
        Me.stampImageKit.TabIndex = 0
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.transPictureBox)
        Me.GroupBox3.Controls.Add(Me.colorBlueLabel)
        Me.GroupBox3.Controls.Add(Me.colorGreenLabel)
        Me.GroupBox3.Controls.Add(Me.colorRedLabel)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 212)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(230, 72)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "背景色"
        '
        'transPictureBox
        '
        Me.transPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.transPictureBox.Location = New System.Drawing.Point(8, 18)
        Me.transPictureBox.Name = "transPictureBox"
        Me.transPictureBox.Size = New System.Drawing.Size(60, 44)
        Me.transPictureBox.TabIndex = 0
        Me.transPictureBox.TabStop = False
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
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ImageStampTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "ImageStampTool"
        Me.Size = New System.Drawing.Size(240, 520)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.stampImageKit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.transPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents openToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents colorToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents transPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents colorBlueLabel As System.Windows.Forms.Label
    Friend WithEvents colorGreenLabel As System.Windows.Forms.Label
    Friend WithEvents colorRedLabel As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents stampImageKit As AxIMAGEKIT7Lib.AxImageKit

End Class

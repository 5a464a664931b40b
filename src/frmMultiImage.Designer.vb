<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMultiImage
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMultiImage))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.pageImageKit = New AxIMAGEKIT7Lib.AxImageKit()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.previousToolButton = New System.Windows.Forms.ToolStripButton()
        Me.nextToolButton = New System.Windows.Forms.ToolStripButton()
        Me.pageCountLabel = New System.Windows.Forms.ToolStripLabel()
        Me.okButton = New System.Windows.Forms.Button()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.widthLabel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.heightLabel = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.bitCountLabel = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.pageImageKit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 46)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.pageImageKit)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ToolStrip1)
        Me.SplitContainer1.Panel2MinSize = 27
        Me.SplitContainer1.Size = New System.Drawing.Size(220, 245)
        Me.SplitContainer1.SplitterDistance = 214
        Me.SplitContainer1.TabIndex = 2
        '
        'pageImageKit
        '
        Me.pageImageKit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pageImageKit.Location = New System.Drawing.Point(0, 0)
        Me.pageImageKit.Name = "pageImageKit"
        Me.pageImageKit.OcxState = CType(resources.GetObject("pageImageKit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.pageImageKit.Size = New System.Drawing.Size(220, 214)
        Me.pageImageKit.TabIndex = 2
        '
        'ToolStrip1
        '
        Me.ToolStrip1.CanOverflow = False
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.previousToolButton, Me.nextToolButton, Me.pageCountLabel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(220, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'previousToolButton
        '
        Me.previousToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.previousToolButton.Image = CType(resources.GetObject("previousToolButton.Image"), System.Drawing.Image)
        Me.previousToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.previousToolButton.Name = "previousToolButton"
        Me.previousToolButton.Size = New System.Drawing.Size(23, 22)
        '
        'nextToolButton
        '
        Me.nextToolButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.nextToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.nextToolButton.Image = CType(resources.GetObject("nextToolButton.Image"), System.Drawing.Image)
        Me.nextToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.nextToolButton.Name = "nextToolButton"
        Me.nextToolButton.Size = New System.Drawing.Size(23, 22)
        '
        'pageCountLabel
        '
        Me.pageCountLabel.AutoSize = False
        Me.pageCountLabel.Name = "pageCountLabel"
        Me.pageCountLabel.Size = New System.Drawing.Size(172, 22)
        Me.pageCountLabel.Text = "123"
        '
        'okButton
        '
        Me.okButton.Location = New System.Drawing.Point(238, 46)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(100, 30)
        Me.okButton.TabIndex = 3
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'closeButton
        '
        Me.closeButton.Location = New System.Drawing.Point(238, 82)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(100, 30)
        Me.closeButton.TabIndex = 4
        Me.closeButton.Text = "Cancel"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(196, 24)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "ファイルに複数のイメージが存在します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "取り込みたいイメージを選択してください。"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(238, 204)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 12)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "幅"
        '
        'widthLabel
        '
        Me.widthLabel.AutoSize = True
        Me.widthLabel.Location = New System.Drawing.Point(273, 204)
        Me.widthLabel.Name = "widthLabel"
        Me.widthLabel.Size = New System.Drawing.Size(23, 12)
        Me.widthLabel.TabIndex = 7
        Me.widthLabel.Text = "000"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(238, 226)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(25, 12)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "高さ"
        '
        'heightLabel
        '
        Me.heightLabel.AutoSize = True
        Me.heightLabel.Location = New System.Drawing.Point(273, 226)
        Me.heightLabel.Name = "heightLabel"
        Me.heightLabel.Size = New System.Drawing.Size(23, 12)
        Me.heightLabel.TabIndex = 9
        Me.heightLabel.Text = "000"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(238, 248)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 12)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "色数"
        '
        'bitCountLabel
        '
        Me.bitCountLabel.AutoSize = True
        Me.bitCountLabel.Location = New System.Drawing.Point(273, 248)
        Me.bitCountLabel.Name = "bitCountLabel"
        Me.bitCountLabel.Size = New System.Drawing.Size(23, 12)
        Me.bitCountLabel.TabIndex = 11
        Me.bitCountLabel.Text = "000"
        '
        'frmMultiImage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(344, 303)
        Me.ControlBox = False
        Me.Controls.Add(Me.bitCountLabel)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.heightLabel)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.widthLabel)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "frmMultiImage"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "複数イメージの選択"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.pageImageKit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pageImageKit As AxIMAGEKIT7Lib.AxImageKit
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents previousToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents nextToolButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents pageCountLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents widthLabel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents heightLabel As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents bitCountLabel As System.Windows.Forms.Label
End Class

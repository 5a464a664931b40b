<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImageSelect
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
        Me.components = New System.ComponentModel.Container()
        Me.pnlFrame = New System.Windows.Forms.Panel()
        Me.pnlMoveRegion = New System.Windows.Forms.Panel()
        Me.picMoveRegion = New System.Windows.Forms.PictureBox()
        Me.chkToroku = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.pbSave = New System.Windows.Forms.Button()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.pnlFrame.SuspendLayout()
        Me.pnlMoveRegion.SuspendLayout()
        CType(Me.picMoveRegion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFrame
        '
        Me.pnlFrame.AutoScroll = True
        Me.pnlFrame.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFrame.Controls.Add(Me.pnlMoveRegion)
        Me.pnlFrame.Location = New System.Drawing.Point(12, 12)
        Me.pnlFrame.Name = "pnlFrame"
        Me.pnlFrame.Size = New System.Drawing.Size(930, 430)
        Me.pnlFrame.TabIndex = 12
        '
        'pnlMoveRegion
        '
        Me.pnlMoveRegion.BackColor = System.Drawing.Color.Silver
        Me.pnlMoveRegion.Controls.Add(Me.picMoveRegion)
        Me.pnlMoveRegion.Location = New System.Drawing.Point(3, 3)
        Me.pnlMoveRegion.Name = "pnlMoveRegion"
        Me.pnlMoveRegion.Size = New System.Drawing.Size(300, 1200)
        Me.pnlMoveRegion.TabIndex = 1
        '
        'picMoveRegion
        '
        Me.picMoveRegion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.picMoveRegion.BackColor = System.Drawing.Color.Silver
        Me.picMoveRegion.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picMoveRegion.Location = New System.Drawing.Point(3, 3)
        Me.picMoveRegion.Name = "picMoveRegion"
        Me.picMoveRegion.Size = New System.Drawing.Size(283, 1975)
        Me.picMoveRegion.TabIndex = 14
        Me.picMoveRegion.TabStop = False
        '
        'chkToroku
        '
        Me.chkToroku.AutoSize = True
        Me.chkToroku.Location = New System.Drawing.Point(12, 21)
        Me.chkToroku.Name = "chkToroku"
        Me.chkToroku.Size = New System.Drawing.Size(139, 16)
        Me.chkToroku.TabIndex = 13
        Me.chkToroku.Text = "写真1から順次登録する"
        Me.chkToroku.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(11, 460)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(566, 16)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "取込する画像の順番を入換えてください。登録時は、順番の先頭から順に登録されます。"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkToroku)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 487)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(169, 52)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "取込時設定"
        '
        'pbSave
        '
        Me.pbSave.Location = New System.Drawing.Point(829, 469)
        Me.pbSave.Name = "pbSave"
        Me.pbSave.Size = New System.Drawing.Size(105, 70)
        Me.pbSave.TabIndex = 16
        Me.pbSave.Text = "取込開始"
        Me.pbSave.UseVisualStyleBackColor = True
        '
        'Timer2
        '
        '
        'frmImageSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(946, 551)
        Me.Controls.Add(Me.pbSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlFrame)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmImageSelect"
        Me.Text = "保存画像並び替え"
        Me.TopMost = True
        Me.pnlFrame.ResumeLayout(False)
        Me.pnlMoveRegion.ResumeLayout(False)
        CType(Me.picMoveRegion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlFrame As System.Windows.Forms.Panel
    Friend WithEvents pnlMoveRegion As System.Windows.Forms.Panel
    Friend WithEvents picMoveRegion As System.Windows.Forms.PictureBox
    Friend WithEvents chkToroku As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pbSave As System.Windows.Forms.Button
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageCommentTool
    Inherits System.Windows.Forms.UserControl

    'UserControl1 はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnCommentRank = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.cmbComment = New System.Windows.Forms.ComboBox
        Me.btnRefresh = New System.Windows.Forms.Button
        Me.btnRefresh2 = New System.Windows.Forms.Button
        Me.cmbEazyComment = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnCommentRank2 = New System.Windows.Forms.Button
        Me.txtImageSimpleComment = New ImageMaster.MaxByteLengthTextBox(Me.components)
        Me.txtImageComment = New ImageMaster.MaxByteLengthTextBox(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 84)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(190, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "HPに表示する画像コメントを設定します"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 248)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(214, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "HPに表示する簡易画像コメントを設定します"
        '
        'btnCommentRank
        '
        Me.btnCommentRank.Location = New System.Drawing.Point(3, 28)
        Me.btnCommentRank.Name = "btnCommentRank"
        Me.btnCommentRank.Size = New System.Drawing.Size(77, 21)
        Me.btnCommentRank.TabIndex = 6
        Me.btnCommentRank.Text = "画像コメント"
        Me.btnCommentRank.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(181, 12)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "よく使用する画像コメントを登録します"
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.IntegralHeight = False
        Me.ListBox1.ItemHeight = 12
        Me.ListBox1.Location = New System.Drawing.Point(5, 494)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(232, 23)
        Me.ListBox1.TabIndex = 17
        Me.ListBox1.Visible = False
        '
        'cmbComment
        '
        Me.cmbComment.FormattingEnabled = True
        Me.cmbComment.Location = New System.Drawing.Point(3, 49)
        Me.cmbComment.MaxLength = 50
        Me.cmbComment.Name = "cmbComment"
        Me.cmbComment.Size = New System.Drawing.Size(181, 20)
        Me.cmbComment.TabIndex = 18
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(186, 48)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(37, 21)
        Me.btnRefresh.TabIndex = 19
        Me.btnRefresh.Text = "反映"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnRefresh2
        '
        Me.btnRefresh2.Location = New System.Drawing.Point(187, 340)
        Me.btnRefresh2.Name = "btnRefresh2"
        Me.btnRefresh2.Size = New System.Drawing.Size(37, 21)
        Me.btnRefresh2.TabIndex = 23
        Me.btnRefresh2.Text = "反映"
        Me.btnRefresh2.UseVisualStyleBackColor = True
        Me.btnRefresh2.Visible = False
        '
        'cmbEazyComment
        '
        Me.cmbEazyComment.FormattingEnabled = True
        Me.cmbEazyComment.Location = New System.Drawing.Point(4, 341)
        Me.cmbEazyComment.MaxLength = 10
        Me.cmbEazyComment.Name = "cmbEazyComment"
        Me.cmbEazyComment.Size = New System.Drawing.Size(181, 20)
        Me.cmbEazyComment.TabIndex = 22
        Me.cmbEazyComment.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 305)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(205, 12)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "よく使用する簡易画像コメントを登録します"
        Me.Label4.Visible = False
        '
        'btnCommentRank2
        '
        Me.btnCommentRank2.Location = New System.Drawing.Point(4, 320)
        Me.btnCommentRank2.Name = "btnCommentRank2"
        Me.btnCommentRank2.Size = New System.Drawing.Size(96, 21)
        Me.btnCommentRank2.TabIndex = 20
        Me.btnCommentRank2.Text = "簡易画像コメント"
        Me.btnCommentRank2.UseVisualStyleBackColor = True
        Me.btnCommentRank2.Visible = False
        '
        'txtImageSimpleComment
        '
        Me.txtImageSimpleComment.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtImageSimpleComment.Location = New System.Drawing.Point(5, 269)
        Me.txtImageSimpleComment.MaxLength = 10
        Me.txtImageSimpleComment.Name = "txtImageSimpleComment"
        Me.txtImageSimpleComment.Size = New System.Drawing.Size(219, 19)
        Me.txtImageSimpleComment.TabIndex = 5
        '
        'txtImageComment
        '
        Me.txtImageComment.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtImageComment.Location = New System.Drawing.Point(4, 99)
        Me.txtImageComment.MaxLength = 50
        Me.txtImageComment.Multiline = True
        Me.txtImageComment.Name = "txtImageComment"
        Me.txtImageComment.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtImageComment.Size = New System.Drawing.Size(219, 135)
        Me.txtImageComment.TabIndex = 3
        '
        'ImageCommentTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnRefresh2)
        Me.Controls.Add(Me.cmbEazyComment)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnCommentRank2)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.cmbComment)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnCommentRank)
        Me.Controls.Add(Me.txtImageSimpleComment)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtImageComment)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ImageCommentTool"
        Me.Size = New System.Drawing.Size(240, 520)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtImageComment As MaxByteLengthTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtImageSimpleComment As MaxByteLengthTextBox
    Friend WithEvents btnCommentRank As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents cmbComment As System.Windows.Forms.ComboBox
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnRefresh2 As System.Windows.Forms.Button
    Friend WithEvents cmbEazyComment As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCommentRank2 As System.Windows.Forms.Button

End Class

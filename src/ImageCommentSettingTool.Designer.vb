<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageCommentSettingTool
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.画像 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.コメント = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rbMode5 = New System.Windows.Forms.RadioButton()
        Me.rbMode4 = New System.Windows.Forms.RadioButton()
        Me.rbMode3 = New System.Windows.Forms.RadioButton()
        Me.rbMode2 = New System.Windows.Forms.RadioButton()
        Me.rbMode1 = New System.Windows.Forms.RadioButton()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 48)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "簡易コメントの初期値を設定します。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "※コメントの背景色が赤色の場合は編集が" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "終了していません。Enterを押してください。"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.画像, Me.コメント})
        Me.DataGridView1.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.DataGridView1.Location = New System.Drawing.Point(5, 94)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.RowTemplate.Height = 21
        Me.DataGridView1.Size = New System.Drawing.Size(219, 389)
        Me.DataGridView1.TabIndex = 5
        '
        '画像
        '
        Me.画像.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.画像.HeaderText = "画像"
        Me.画像.Name = "画像"
        Me.画像.ReadOnly = True
        Me.画像.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.画像.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.画像.Width = 35
        '
        'コメント
        '
        Me.コメント.HeaderText = "コメント"
        Me.コメント.MaxInputLength = 10
        Me.コメント.MinimumWidth = 10
        Me.コメント.Name = "コメント"
        Me.コメント.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.rbMode5)
        Me.Panel1.Controls.Add(Me.rbMode4)
        Me.Panel1.Controls.Add(Me.rbMode3)
        Me.Panel1.Controls.Add(Me.rbMode2)
        Me.Panel1.Controls.Add(Me.rbMode1)
        Me.Panel1.Location = New System.Drawing.Point(0, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(237, 29)
        Me.Panel1.TabIndex = 16
        '
        'rbMode5
        '
        Me.rbMode5.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbMode5.Location = New System.Drawing.Point(192, 0)
        Me.rbMode5.Name = "rbMode5"
        Me.rbMode5.Size = New System.Drawing.Size(45, 27)
        Me.rbMode5.TabIndex = 19
        Me.rbMode5.TabStop = True
        Me.rbMode5.Text = "建一"
        Me.rbMode5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbMode5.UseVisualStyleBackColor = True
        '
        'rbMode4
        '
        Me.rbMode4.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbMode4.Location = New System.Drawing.Point(147, 0)
        Me.rbMode4.Name = "rbMode4"
        Me.rbMode4.Size = New System.Drawing.Size(45, 27)
        Me.rbMode4.TabIndex = 18
        Me.rbMode4.TabStop = True
        Me.rbMode4.Text = "建全"
        Me.rbMode4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbMode4.UseVisualStyleBackColor = True
        '
        'rbMode3
        '
        Me.rbMode3.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbMode3.Location = New System.Drawing.Point(102, 0)
        Me.rbMode3.Name = "rbMode3"
        Me.rbMode3.Size = New System.Drawing.Size(45, 27)
        Me.rbMode3.TabIndex = 17
        Me.rbMode3.TabStop = True
        Me.rbMode3.Text = "土地"
        Me.rbMode3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbMode3.UseVisualStyleBackColor = True
        '
        'rbMode2
        '
        Me.rbMode2.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbMode2.Location = New System.Drawing.Point(46, 0)
        Me.rbMode2.Name = "rbMode2"
        Me.rbMode2.Size = New System.Drawing.Size(56, 27)
        Me.rbMode2.TabIndex = 16
        Me.rbMode2.TabStop = True
        Me.rbMode2.Text = "マンション"
        Me.rbMode2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbMode2.UseVisualStyleBackColor = True
        '
        'rbMode1
        '
        Me.rbMode1.Appearance = System.Windows.Forms.Appearance.Button
        Me.rbMode1.Location = New System.Drawing.Point(0, 0)
        Me.rbMode1.Name = "rbMode1"
        Me.rbMode1.Size = New System.Drawing.Size(45, 27)
        Me.rbMode1.TabIndex = 15
        Me.rbMode1.TabStop = True
        Me.rbMode1.Text = "戸建"
        Me.rbMode1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.rbMode1.UseVisualStyleBackColor = True
        '
        'ImageCommentSettingTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ImageCommentSettingTool"
        Me.Size = New System.Drawing.Size(240, 520)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents rbMode5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMode4 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMode3 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMode2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMode1 As System.Windows.Forms.RadioButton
    Friend WithEvents 画像 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents コメント As System.Windows.Forms.DataGridViewTextBoxColumn

End Class

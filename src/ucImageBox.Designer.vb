<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucImageBox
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
		Me.picImage = New System.Windows.Forms.PictureBox()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.lblName = New System.Windows.Forms.Label()
		Me.chkSelect = New System.Windows.Forms.CheckBox()
		CType(Me.picImage,System.ComponentModel.ISupportInitialize).BeginInit
		Me.Panel1.SuspendLayout
		Me.SuspendLayout
		'
		'picImage
		'
		Me.picImage.BackColor = System.Drawing.Color.White
		Me.picImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.picImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.picImage.Location = New System.Drawing.Point(0, 25)
		Me.picImage.Name = "picImage"
		Me.picImage.Size = New System.Drawing.Size(211, 158)
		Me.picImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
		Me.picImage.TabIndex = 0
		Me.picImage.TabStop = false
		'
		'Panel1
		'
		Me.Panel1.AllowDrop = true
		Me.Panel1.BackColor = System.Drawing.Color.Gray
		Me.Panel1.Controls.Add(Me.lblName)
		Me.Panel1.Controls.Add(Me.chkSelect)
		Me.Panel1.Controls.Add(Me.picImage)
		Me.Panel1.ForeColor = System.Drawing.Color.Black
		Me.Panel1.Location = New System.Drawing.Point(0, 0)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(214, 186)
		Me.Panel1.TabIndex = 1
		'
		'lblName
		'
		Me.lblName.AutoSize = true
		Me.lblName.Location = New System.Drawing.Point(9, 6)
		Me.lblName.Name = "lblName"
		Me.lblName.Size = New System.Drawing.Size(38, 12)
		Me.lblName.TabIndex = 2
		Me.lblName.Text = "Label1"
		'
		'chkSelect
		'
		Me.chkSelect.AutoSize = true
		Me.chkSelect.Location = New System.Drawing.Point(129, 3)
		Me.chkSelect.Name = "chkSelect"
		Me.chkSelect.Size = New System.Drawing.Size(82, 16)
		Me.chkSelect.TabIndex = 1
		Me.chkSelect.Text = "CheckBox1"
		Me.chkSelect.UseVisualStyleBackColor = true
		Me.chkSelect.Visible = false
		'
		'ucImageBox
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 12!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.Panel1)
		Me.Name = "ucImageBox"
		Me.Size = New System.Drawing.Size(215, 188)
		CType(Me.picImage,System.ComponentModel.ISupportInitialize).EndInit
		Me.Panel1.ResumeLayout(false)
		Me.Panel1.PerformLayout
		Me.ResumeLayout(false)

End Sub
    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkSelect As System.Windows.Forms.CheckBox
    Friend WithEvents lblName As System.Windows.Forms.Label

End Class

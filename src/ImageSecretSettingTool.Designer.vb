<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImageSecretSettingTool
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
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkMap = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkGazo21 = New System.Windows.Forms.CheckBox()
        Me.chkGazo20 = New System.Windows.Forms.CheckBox()
        Me.chkGazo19 = New System.Windows.Forms.CheckBox()
        Me.chkGazo18 = New System.Windows.Forms.CheckBox()
        Me.chkGazo17 = New System.Windows.Forms.CheckBox()
        Me.chkGazo16 = New System.Windows.Forms.CheckBox()
        Me.chkGazo15 = New System.Windows.Forms.CheckBox()
        Me.chkGazo14 = New System.Windows.Forms.CheckBox()
        Me.chkGazo13 = New System.Windows.Forms.CheckBox()
        Me.chkGazo12 = New System.Windows.Forms.CheckBox()
        Me.chkGazo11 = New System.Windows.Forms.CheckBox()
        Me.chkGazo10 = New System.Windows.Forms.CheckBox()
        Me.chkGazo9 = New System.Windows.Forms.CheckBox()
        Me.chkGazo8 = New System.Windows.Forms.CheckBox()
        Me.chkGazo7 = New System.Windows.Forms.CheckBox()
        Me.chkGazo6 = New System.Windows.Forms.CheckBox()
        Me.chkGazo5 = New System.Windows.Forms.CheckBox()
        Me.chkGazo4 = New System.Windows.Forms.CheckBox()
        Me.chkGazo3 = New System.Windows.Forms.CheckBox()
        Me.chkGazo2 = New System.Windows.Forms.CheckBox()
        Me.chkGazo1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkMadori4 = New System.Windows.Forms.CheckBox()
        Me.chkMadori3 = New System.Windows.Forms.CheckBox()
        Me.chkMadori2 = New System.Windows.Forms.CheckBox()
        Me.chkMadori1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkGenshi = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkMap)
        Me.GroupBox4.Location = New System.Drawing.Point(7, 424)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(218, 45)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "地図"
        '
        'chkMap
        '
        Me.chkMap.AutoSize = True
        Me.chkMap.Location = New System.Drawing.Point(20, 18)
        Me.chkMap.Name = "chkMap"
        Me.chkMap.Size = New System.Drawing.Size(48, 16)
        Me.chkMap.TabIndex = 1
        Me.chkMap.Text = "地図"
        Me.chkMap.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkGazo21)
        Me.GroupBox3.Controls.Add(Me.chkGazo20)
        Me.GroupBox3.Controls.Add(Me.chkGazo19)
        Me.GroupBox3.Controls.Add(Me.chkGazo18)
        Me.GroupBox3.Controls.Add(Me.chkGazo17)
        Me.GroupBox3.Controls.Add(Me.chkGazo16)
        Me.GroupBox3.Controls.Add(Me.chkGazo15)
        Me.GroupBox3.Controls.Add(Me.chkGazo14)
        Me.GroupBox3.Controls.Add(Me.chkGazo13)
        Me.GroupBox3.Controls.Add(Me.chkGazo12)
        Me.GroupBox3.Controls.Add(Me.chkGazo11)
        Me.GroupBox3.Controls.Add(Me.chkGazo10)
        Me.GroupBox3.Controls.Add(Me.chkGazo9)
        Me.GroupBox3.Controls.Add(Me.chkGazo8)
        Me.GroupBox3.Controls.Add(Me.chkGazo7)
        Me.GroupBox3.Controls.Add(Me.chkGazo6)
        Me.GroupBox3.Controls.Add(Me.chkGazo5)
        Me.GroupBox3.Controls.Add(Me.chkGazo4)
        Me.GroupBox3.Controls.Add(Me.chkGazo3)
        Me.GroupBox3.Controls.Add(Me.chkGazo2)
        Me.GroupBox3.Controls.Add(Me.chkGazo1)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 156)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(218, 262)
        Me.GroupBox3.TabIndex = 11
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "写真"
        '
        'chkGazo21
        '
        Me.chkGazo21.AutoSize = True
        Me.chkGazo21.Location = New System.Drawing.Point(124, 238)
        Me.chkGazo21.Name = "chkGazo21"
        Me.chkGazo21.Size = New System.Drawing.Size(84, 16)
        Me.chkGazo21.TabIndex = 22
        Me.chkGazo21.Text = "写真21以降"
        Me.chkGazo21.UseVisualStyleBackColor = True
        '
        'chkGazo20
        '
        Me.chkGazo20.AutoSize = True
        Me.chkGazo20.Location = New System.Drawing.Point(124, 216)
        Me.chkGazo20.Name = "chkGazo20"
        Me.chkGazo20.Size = New System.Drawing.Size(60, 16)
        Me.chkGazo20.TabIndex = 21
        Me.chkGazo20.Text = "写真20"
        Me.chkGazo20.UseVisualStyleBackColor = True
        '
        'chkGazo19
        '
        Me.chkGazo19.AutoSize = True
        Me.chkGazo19.Location = New System.Drawing.Point(124, 194)
        Me.chkGazo19.Name = "chkGazo19"
        Me.chkGazo19.Size = New System.Drawing.Size(60, 16)
        Me.chkGazo19.TabIndex = 20
        Me.chkGazo19.Text = "写真19"
        Me.chkGazo19.UseVisualStyleBackColor = True
        '
        'chkGazo18
        '
        Me.chkGazo18.AutoSize = True
        Me.chkGazo18.Location = New System.Drawing.Point(124, 172)
        Me.chkGazo18.Name = "chkGazo18"
        Me.chkGazo18.Size = New System.Drawing.Size(60, 16)
        Me.chkGazo18.TabIndex = 19
        Me.chkGazo18.Text = "写真18"
        Me.chkGazo18.UseVisualStyleBackColor = True
        '
        'chkGazo17
        '
        Me.chkGazo17.AutoSize = True
        Me.chkGazo17.Location = New System.Drawing.Point(124, 150)
        Me.chkGazo17.Name = "chkGazo17"
        Me.chkGazo17.Size = New System.Drawing.Size(60, 16)
        Me.chkGazo17.TabIndex = 18
        Me.chkGazo17.Text = "写真17"
        Me.chkGazo17.UseVisualStyleBackColor = True
        '
        'chkGazo16
        '
        Me.chkGazo16.AutoSize = True
        Me.chkGazo16.Location = New System.Drawing.Point(124, 128)
        Me.chkGazo16.Name = "chkGazo16"
        Me.chkGazo16.Size = New System.Drawing.Size(60, 16)
        Me.chkGazo16.TabIndex = 17
        Me.chkGazo16.Text = "写真16"
        Me.chkGazo16.UseVisualStyleBackColor = True
        '
        'chkGazo15
        '
        Me.chkGazo15.AutoSize = True
        Me.chkGazo15.Location = New System.Drawing.Point(124, 106)
        Me.chkGazo15.Name = "chkGazo15"
        Me.chkGazo15.Size = New System.Drawing.Size(60, 16)
        Me.chkGazo15.TabIndex = 16
        Me.chkGazo15.Text = "写真15"
        Me.chkGazo15.UseVisualStyleBackColor = True
        '
        'chkGazo14
        '
        Me.chkGazo14.AutoSize = True
        Me.chkGazo14.Location = New System.Drawing.Point(124, 84)
        Me.chkGazo14.Name = "chkGazo14"
        Me.chkGazo14.Size = New System.Drawing.Size(60, 16)
        Me.chkGazo14.TabIndex = 15
        Me.chkGazo14.Text = "写真14"
        Me.chkGazo14.UseVisualStyleBackColor = True
        '
        'chkGazo13
        '
        Me.chkGazo13.AutoSize = True
        Me.chkGazo13.Location = New System.Drawing.Point(124, 62)
        Me.chkGazo13.Name = "chkGazo13"
        Me.chkGazo13.Size = New System.Drawing.Size(60, 16)
        Me.chkGazo13.TabIndex = 14
        Me.chkGazo13.Text = "写真13"
        Me.chkGazo13.UseVisualStyleBackColor = True
        '
        'chkGazo12
        '
        Me.chkGazo12.AutoSize = True
        Me.chkGazo12.Location = New System.Drawing.Point(124, 40)
        Me.chkGazo12.Name = "chkGazo12"
        Me.chkGazo12.Size = New System.Drawing.Size(60, 16)
        Me.chkGazo12.TabIndex = 13
        Me.chkGazo12.Text = "写真12"
        Me.chkGazo12.UseVisualStyleBackColor = True
        '
        'chkGazo11
        '
        Me.chkGazo11.AutoSize = True
        Me.chkGazo11.Location = New System.Drawing.Point(124, 18)
        Me.chkGazo11.Name = "chkGazo11"
        Me.chkGazo11.Size = New System.Drawing.Size(60, 16)
        Me.chkGazo11.TabIndex = 12
        Me.chkGazo11.Text = "写真11"
        Me.chkGazo11.UseVisualStyleBackColor = True
        '
        'chkGazo10
        '
        Me.chkGazo10.AutoSize = True
        Me.chkGazo10.Location = New System.Drawing.Point(20, 216)
        Me.chkGazo10.Name = "chkGazo10"
        Me.chkGazo10.Size = New System.Drawing.Size(60, 16)
        Me.chkGazo10.TabIndex = 11
        Me.chkGazo10.Text = "写真10"
        Me.chkGazo10.UseVisualStyleBackColor = True
        '
        'chkGazo9
        '
        Me.chkGazo9.AutoSize = True
        Me.chkGazo9.Location = New System.Drawing.Point(20, 194)
        Me.chkGazo9.Name = "chkGazo9"
        Me.chkGazo9.Size = New System.Drawing.Size(54, 16)
        Me.chkGazo9.TabIndex = 10
        Me.chkGazo9.Text = "写真9"
        Me.chkGazo9.UseVisualStyleBackColor = True
        '
        'chkGazo8
        '
        Me.chkGazo8.AutoSize = True
        Me.chkGazo8.Location = New System.Drawing.Point(20, 172)
        Me.chkGazo8.Name = "chkGazo8"
        Me.chkGazo8.Size = New System.Drawing.Size(54, 16)
        Me.chkGazo8.TabIndex = 9
        Me.chkGazo8.Text = "写真8"
        Me.chkGazo8.UseVisualStyleBackColor = True
        '
        'chkGazo7
        '
        Me.chkGazo7.AutoSize = True
        Me.chkGazo7.Location = New System.Drawing.Point(20, 150)
        Me.chkGazo7.Name = "chkGazo7"
        Me.chkGazo7.Size = New System.Drawing.Size(54, 16)
        Me.chkGazo7.TabIndex = 8
        Me.chkGazo7.Text = "写真7"
        Me.chkGazo7.UseVisualStyleBackColor = True
        '
        'chkGazo6
        '
        Me.chkGazo6.AutoSize = True
        Me.chkGazo6.Location = New System.Drawing.Point(20, 128)
        Me.chkGazo6.Name = "chkGazo6"
        Me.chkGazo6.Size = New System.Drawing.Size(54, 16)
        Me.chkGazo6.TabIndex = 7
        Me.chkGazo6.Text = "写真6"
        Me.chkGazo6.UseVisualStyleBackColor = True
        '
        'chkGazo5
        '
        Me.chkGazo5.AutoSize = True
        Me.chkGazo5.Location = New System.Drawing.Point(20, 106)
        Me.chkGazo5.Name = "chkGazo5"
        Me.chkGazo5.Size = New System.Drawing.Size(54, 16)
        Me.chkGazo5.TabIndex = 6
        Me.chkGazo5.Text = "写真5"
        Me.chkGazo5.UseVisualStyleBackColor = True
        '
        'chkGazo4
        '
        Me.chkGazo4.AutoSize = True
        Me.chkGazo4.Location = New System.Drawing.Point(20, 84)
        Me.chkGazo4.Name = "chkGazo4"
        Me.chkGazo4.Size = New System.Drawing.Size(54, 16)
        Me.chkGazo4.TabIndex = 5
        Me.chkGazo4.Text = "写真4"
        Me.chkGazo4.UseVisualStyleBackColor = True
        '
        'chkGazo3
        '
        Me.chkGazo3.AutoSize = True
        Me.chkGazo3.Location = New System.Drawing.Point(20, 62)
        Me.chkGazo3.Name = "chkGazo3"
        Me.chkGazo3.Size = New System.Drawing.Size(54, 16)
        Me.chkGazo3.TabIndex = 4
        Me.chkGazo3.Text = "写真3"
        Me.chkGazo3.UseVisualStyleBackColor = True
        '
        'chkGazo2
        '
        Me.chkGazo2.AutoSize = True
        Me.chkGazo2.Location = New System.Drawing.Point(20, 40)
        Me.chkGazo2.Name = "chkGazo2"
        Me.chkGazo2.Size = New System.Drawing.Size(54, 16)
        Me.chkGazo2.TabIndex = 3
        Me.chkGazo2.Text = "写真2"
        Me.chkGazo2.UseVisualStyleBackColor = True
        '
        'chkGazo1
        '
        Me.chkGazo1.AutoSize = True
        Me.chkGazo1.Location = New System.Drawing.Point(20, 18)
        Me.chkGazo1.Name = "chkGazo1"
        Me.chkGazo1.Size = New System.Drawing.Size(54, 16)
        Me.chkGazo1.TabIndex = 2
        Me.chkGazo1.Text = "写真1"
        Me.chkGazo1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkMadori4)
        Me.GroupBox2.Controls.Add(Me.chkMadori3)
        Me.GroupBox2.Controls.Add(Me.chkMadori2)
        Me.GroupBox2.Controls.Add(Me.chkMadori1)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 83)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(218, 67)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "間取"
        '
        'chkMadori4
        '
        Me.chkMadori4.AutoSize = True
        Me.chkMadori4.Location = New System.Drawing.Point(124, 40)
        Me.chkMadori4.Name = "chkMadori4"
        Me.chkMadori4.Size = New System.Drawing.Size(54, 16)
        Me.chkMadori4.TabIndex = 4
        Me.chkMadori4.Text = "間取4"
        Me.chkMadori4.UseVisualStyleBackColor = True
        '
        'chkMadori3
        '
        Me.chkMadori3.AutoSize = True
        Me.chkMadori3.Location = New System.Drawing.Point(124, 18)
        Me.chkMadori3.Name = "chkMadori3"
        Me.chkMadori3.Size = New System.Drawing.Size(54, 16)
        Me.chkMadori3.TabIndex = 3
        Me.chkMadori3.Text = "間取3"
        Me.chkMadori3.UseVisualStyleBackColor = True
        '
        'chkMadori2
        '
        Me.chkMadori2.AutoSize = True
        Me.chkMadori2.Location = New System.Drawing.Point(20, 40)
        Me.chkMadori2.Name = "chkMadori2"
        Me.chkMadori2.Size = New System.Drawing.Size(54, 16)
        Me.chkMadori2.TabIndex = 2
        Me.chkMadori2.Text = "間取2"
        Me.chkMadori2.UseVisualStyleBackColor = True
        '
        'chkMadori1
        '
        Me.chkMadori1.AutoSize = True
        Me.chkMadori1.Location = New System.Drawing.Point(20, 18)
        Me.chkMadori1.Name = "chkMadori1"
        Me.chkMadori1.Size = New System.Drawing.Size(54, 16)
        Me.chkMadori1.TabIndex = 1
        Me.chkMadori1.Text = "間取1"
        Me.chkMadori1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkGenshi)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 35)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(219, 42)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "原紙"
        '
        'chkGenshi
        '
        Me.chkGenshi.AutoSize = True
        Me.chkGenshi.Location = New System.Drawing.Point(21, 18)
        Me.chkGenshi.Name = "chkGenshi"
        Me.chkGenshi.Size = New System.Drawing.Size(48, 16)
        Me.chkGenshi.TabIndex = 0
        Me.chkGenshi.Text = "原紙"
        Me.chkGenshi.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(213, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "新しい画像を開く時に電子透かしを付けます"
        '
        'ImageSelectSettingTool
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ImageSelectSettingTool"
        Me.Size = New System.Drawing.Size(240, 520)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chkMap As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGazo21 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo20 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo19 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo18 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo17 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo16 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo15 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo14 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo13 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo12 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo11 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo10 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkGazo1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkMadori4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMadori3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMadori2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkMadori1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGenshi As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class

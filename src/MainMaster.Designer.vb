<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainMaster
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
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ファイルToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.登録ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RoomDrawToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.削除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.閉じるToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.選択ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.選択ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.全選択ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.解除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.反転ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.サイズToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rdbMode2 = New System.Windows.Forms.RadioButton()
        Me.rdbMode1 = New System.Windows.Forms.RadioButton()
        Me.pnlFrame = New System.Windows.Forms.Panel()
        Me.pnlMoveRegion = New System.Windows.Forms.Panel()
        Me.picMoveRegion = New System.Windows.Forms.PictureBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pbReset = New System.Windows.Forms.Button()
        Me.pbSave = New System.Windows.Forms.Button()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnRefresh2 = New System.Windows.Forms.Button()
        Me.cmbEazyComment = New System.Windows.Forms.ComboBox()
        Me.btnCommentRank2 = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.cmbComment = New System.Windows.Forms.ComboBox()
        Me.pbImageSave = New System.Windows.Forms.Button()
        Me.btnCommentRank = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkOption = New System.Windows.Forms.CheckBox()
        Me.chkHpOpen = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtComment = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtKaniComment = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rdTorokuMode2 = New System.Windows.Forms.RadioButton()
        Me.rdTorokuMode1 = New System.Windows.Forms.RadioButton()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.ddlabel = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.pnlFrame.SuspendLayout()
        Me.pnlMoveRegion.SuspendLayout()
        CType(Me.picMoveRegion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルToolStripMenuItem, Me.選択ToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(944, 26)
        Me.MenuStrip1.TabIndex = 1
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ファイルToolStripMenuItem
        '
        Me.ファイルToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.登録ToolStripMenuItem, Me.RoomDrawToolStripMenuItem, Me.削除ToolStripMenuItem, Me.閉じるToolStripMenuItem})
        Me.ファイルToolStripMenuItem.Name = "ファイルToolStripMenuItem"
        Me.ファイルToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.ファイルToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.ファイルToolStripMenuItem.Size = New System.Drawing.Size(85, 22)
        Me.ファイルToolStripMenuItem.Text = "ファイル(&F)"
        '
        '登録ToolStripMenuItem
        '
        Me.登録ToolStripMenuItem.Name = "登録ToolStripMenuItem"
        Me.登録ToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.登録ToolStripMenuItem.Text = "登録(&A)"
        '
        'RoomDrawToolStripMenuItem
        '
        Me.RoomDrawToolStripMenuItem.Image = My.Resources.Resources.madori
        Me.RoomDrawToolStripMenuItem.Name = "RoomDrawToolStripMenuItem"
        Me.RoomDrawToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.RoomDrawToolStripMenuItem.Text = "登録(RoomDraw)(&R)"
        '
        '削除ToolStripMenuItem
        '
        Me.削除ToolStripMenuItem.Name = "削除ToolStripMenuItem"
        Me.削除ToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.削除ToolStripMenuItem.Text = "削除(&D)"
        '
        '閉じるToolStripMenuItem
        '
        Me.閉じるToolStripMenuItem.Name = "閉じるToolStripMenuItem"
        Me.閉じるToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.閉じるToolStripMenuItem.Text = "閉じる(&C)"
        '
        '選択ToolStripMenuItem
        '
        Me.選択ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.選択ToolStripMenuItem1, Me.サイズToolStripMenuItem})
        Me.選択ToolStripMenuItem.Name = "選択ToolStripMenuItem"
        Me.選択ToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.選択ToolStripMenuItem.Size = New System.Drawing.Size(62, 22)
        Me.選択ToolStripMenuItem.Text = "表示(&V)"
        '
        '選択ToolStripMenuItem1
        '
        Me.選択ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.全選択ToolStripMenuItem, Me.解除ToolStripMenuItem, Me.反転ToolStripMenuItem})
        Me.選択ToolStripMenuItem1.Name = "選択ToolStripMenuItem1"
        Me.選択ToolStripMenuItem1.Size = New System.Drawing.Size(112, 22)
        Me.選択ToolStripMenuItem1.Text = "選択"
        '
        '全選択ToolStripMenuItem
        '
        Me.全選択ToolStripMenuItem.Name = "全選択ToolStripMenuItem"
        Me.全選択ToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.全選択ToolStripMenuItem.Text = "全選択"
        '
        '解除ToolStripMenuItem
        '
        Me.解除ToolStripMenuItem.Name = "解除ToolStripMenuItem"
        Me.解除ToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.解除ToolStripMenuItem.Text = "解除"
        '
        '反転ToolStripMenuItem
        '
        Me.反転ToolStripMenuItem.Name = "反転ToolStripMenuItem"
        Me.反転ToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.反転ToolStripMenuItem.Text = "反転"
        '
        'サイズToolStripMenuItem
        '
        Me.サイズToolStripMenuItem.Name = "サイズToolStripMenuItem"
        Me.サイズToolStripMenuItem.Size = New System.Drawing.Size(112, 22)
        Me.サイズToolStripMenuItem.Text = "サイズ"
        Me.サイズToolStripMenuItem.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdbMode2)
        Me.GroupBox1.Controls.Add(Me.rdbMode1)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(213, 50)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "表示画像の分類を選択してください"
        '
        'rdbMode2
        '
        Me.rdbMode2.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdbMode2.AutoSize = True
        Me.rdbMode2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbMode2.Location = New System.Drawing.Point(108, 16)
        Me.rdbMode2.Name = "rdbMode2"
        Me.rdbMode2.Size = New System.Drawing.Size(96, 29)
        Me.rdbMode2.TabIndex = 1
        Me.rdbMode2.TabStop = True
        Me.rdbMode2.Text = "　写　真　"
        Me.rdbMode2.UseVisualStyleBackColor = True
        '
        'rdbMode1
        '
        Me.rdbMode1.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdbMode1.AutoSize = True
        Me.rdbMode1.BackColor = System.Drawing.SystemColors.Control
        Me.rdbMode1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbMode1.Location = New System.Drawing.Point(6, 16)
        Me.rdbMode1.Name = "rdbMode1"
        Me.rdbMode1.Size = New System.Drawing.Size(96, 29)
        Me.rdbMode1.TabIndex = 0
        Me.rdbMode1.TabStop = True
        Me.rdbMode1.Text = "　間　取　"
        Me.rdbMode1.UseVisualStyleBackColor = False
        '
        'pnlFrame
        '
        Me.pnlFrame.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.pnlFrame.AutoScroll = True
        Me.pnlFrame.BackColor = System.Drawing.Color.Silver
        Me.pnlFrame.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlFrame.Controls.Add(Me.pnlMoveRegion)
        Me.pnlFrame.Location = New System.Drawing.Point(0, 80)
        Me.pnlFrame.Name = "pnlFrame"
        Me.pnlFrame.Size = New System.Drawing.Size(930, 430)
        Me.pnlFrame.TabIndex = 11
        '
        'pnlMoveRegion
        '
        Me.pnlMoveRegion.BackColor = System.Drawing.Color.Silver
        Me.pnlMoveRegion.Controls.Add(Me.picMoveRegion)
        Me.pnlMoveRegion.Location = New System.Drawing.Point(0, 0)
        Me.pnlMoveRegion.Name = "pnlMoveRegion"
        Me.pnlMoveRegion.Size = New System.Drawing.Size(300, 1200)
        Me.pnlMoveRegion.TabIndex = 1
        '
        'picMoveRegion
        '
        Me.picMoveRegion.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picMoveRegion.BackColor = System.Drawing.Color.Silver
        Me.picMoveRegion.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.picMoveRegion.Location = New System.Drawing.Point(0, 20)
        Me.picMoveRegion.Name = "picMoveRegion"
        Me.picMoveRegion.Size = New System.Drawing.Size(300, 1200)
        Me.picMoveRegion.TabIndex = 14
        Me.picMoveRegion.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.pbReset)
        Me.GroupBox2.Controls.Add(Me.pbSave)
        Me.GroupBox2.Location = New System.Drawing.Point(477, 28)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(195, 50)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "並びの保存"
        Me.GroupBox2.Visible = False
        '
        'pbReset
        '
        Me.pbReset.Font = New System.Drawing.Font("MS UI Gothic", 14.25!)
        Me.pbReset.Location = New System.Drawing.Point(99, 16)
        Me.pbReset.Name = "pbReset"
        Me.pbReset.Size = New System.Drawing.Size(87, 28)
        Me.pbReset.TabIndex = 1
        Me.pbReset.Text = "取り消し"
        Me.pbReset.UseVisualStyleBackColor = True
        '
        'pbSave
        '
        Me.pbSave.Font = New System.Drawing.Font("MS UI Gothic", 14.25!)
        Me.pbSave.Location = New System.Drawing.Point(6, 15)
        Me.pbSave.Name = "pbSave"
        Me.pbSave.Size = New System.Drawing.Size(87, 29)
        Me.pbSave.TabIndex = 0
        Me.pbSave.Text = "保　存"
        Me.pbSave.UseVisualStyleBackColor = True
        '
        'Timer2
        '
        '
        'Panel1
        '
        Me.Panel1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Panel1.BackColor = System.Drawing.Color.Silver
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.btnRefresh2)
        Me.Panel1.Controls.Add(Me.cmbEazyComment)
        Me.Panel1.Controls.Add(Me.btnCommentRank2)
        Me.Panel1.Controls.Add(Me.btnRefresh)
        Me.Panel1.Controls.Add(Me.cmbComment)
        Me.Panel1.Controls.Add(Me.pbImageSave)
        Me.Panel1.Controls.Add(Me.btnCommentRank)
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.txtComment)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtKaniComment)
        Me.Panel1.Location = New System.Drawing.Point(0, 513)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(893, 128)
        Me.Panel1.TabIndex = 13
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(281, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 12)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "簡易画像コメント"
        '
        'btnRefresh2
        '
        Me.btnRefresh2.Location = New System.Drawing.Point(542, 9)
        Me.btnRefresh2.Name = "btnRefresh2"
        Me.btnRefresh2.Size = New System.Drawing.Size(37, 21)
        Me.btnRefresh2.TabIndex = 24
        Me.btnRefresh2.Text = "反映"
        Me.btnRefresh2.UseVisualStyleBackColor = True
        Me.btnRefresh2.Visible = False
        '
        'cmbEazyComment
        '
        Me.cmbEazyComment.FormattingEnabled = True
        Me.cmbEazyComment.Location = New System.Drawing.Point(384, 9)
        Me.cmbEazyComment.MaxLength = 10
        Me.cmbEazyComment.Name = "cmbEazyComment"
        Me.cmbEazyComment.Size = New System.Drawing.Size(157, 20)
        Me.cmbEazyComment.TabIndex = 23
        Me.cmbEazyComment.Visible = False
        '
        'btnCommentRank2
        '
        Me.btnCommentRank2.Location = New System.Drawing.Point(282, 8)
        Me.btnCommentRank2.Name = "btnCommentRank2"
        Me.btnCommentRank2.Size = New System.Drawing.Size(102, 21)
        Me.btnCommentRank2.TabIndex = 22
        Me.btnCommentRank2.Text = "簡易画像コメント"
        Me.btnCommentRank2.UseVisualStyleBackColor = True
        Me.btnCommentRank2.Visible = False
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(542, 57)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(37, 21)
        Me.btnRefresh.TabIndex = 21
        Me.btnRefresh.Text = "反映"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'cmbComment
        '
        Me.cmbComment.FormattingEnabled = True
        Me.cmbComment.Location = New System.Drawing.Point(360, 57)
        Me.cmbComment.MaxLength = 50
        Me.cmbComment.Name = "cmbComment"
        Me.cmbComment.Size = New System.Drawing.Size(181, 20)
        Me.cmbComment.TabIndex = 20
        '
        'pbImageSave
        '
        Me.pbImageSave.Location = New System.Drawing.Point(702, 79)
        Me.pbImageSave.Name = "pbImageSave"
        Me.pbImageSave.Size = New System.Drawing.Size(107, 37)
        Me.pbImageSave.TabIndex = 15
        Me.pbImageSave.Text = "保存"
        Me.pbImageSave.UseVisualStyleBackColor = True
        '
        'btnCommentRank
        '
        Me.btnCommentRank.Location = New System.Drawing.Point(282, 56)
        Me.btnCommentRank.Name = "btnCommentRank"
        Me.btnCommentRank.Size = New System.Drawing.Size(77, 21)
        Me.btnCommentRank.TabIndex = 14
        Me.btnCommentRank.Text = "画像コメント"
        Me.btnCommentRank.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.chkOption)
        Me.GroupBox3.Controls.Add(Me.chkHpOpen)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Location = New System.Drawing.Point(17, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(198, 113)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 30)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(44, 12)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "HP公開"
        '
        'chkOption
        '
        Me.chkOption.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkOption.Location = New System.Drawing.Point(83, 66)
        Me.chkOption.Name = "chkOption"
        Me.chkOption.Size = New System.Drawing.Size(104, 37)
        Me.chkOption.TabIndex = 2
        Me.chkOption.Text = "　一　般　"
        Me.chkOption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkOption.UseVisualStyleBackColor = True
        '
        'chkHpOpen
        '
        Me.chkHpOpen.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkHpOpen.Location = New System.Drawing.Point(83, 18)
        Me.chkHpOpen.Name = "chkHpOpen"
        Me.chkHpOpen.Size = New System.Drawing.Size(104, 37)
        Me.chkHpOpen.TabIndex = 1
        Me.chkHpOpen.Text = "　公　開　"
        Me.chkHpOpen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkHpOpen.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 80)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 12)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "画像公開"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(623, 63)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 12)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "0/50文字"
        Me.Label4.Visible = False
        '
        'txtComment
        '
        Me.txtComment.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtComment.Location = New System.Drawing.Point(283, 78)
        Me.txtComment.MaxLength = 50
        Me.txtComment.Name = "txtComment"
        Me.txtComment.Size = New System.Drawing.Size(395, 19)
        Me.txtComment.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(625, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "0/10文字"
        Me.Label2.Visible = False
        '
        'txtKaniComment
        '
        Me.txtKaniComment.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtKaniComment.Location = New System.Drawing.Point(283, 30)
        Me.txtKaniComment.MaxLength = 10
        Me.txtKaniComment.Name = "txtKaniComment"
        Me.txtKaniComment.Size = New System.Drawing.Size(395, 19)
        Me.txtKaniComment.TabIndex = 3
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rdTorokuMode2)
        Me.GroupBox4.Controls.Add(Me.rdTorokuMode1)
        Me.GroupBox4.Location = New System.Drawing.Point(223, 28)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(246, 50)
        Me.GroupBox4.TabIndex = 14
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "操作モードを選択してください"
        '
        'rdTorokuMode2
        '
        Me.rdTorokuMode2.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdTorokuMode2.AutoSize = True
        Me.rdTorokuMode2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdTorokuMode2.Location = New System.Drawing.Point(143, 16)
        Me.rdTorokuMode2.Name = "rdTorokuMode2"
        Me.rdTorokuMode2.Size = New System.Drawing.Size(96, 29)
        Me.rdTorokuMode2.TabIndex = 1
        Me.rdTorokuMode2.TabStop = True
        Me.rdTorokuMode2.Text = "　移　動　"
        Me.rdTorokuMode2.UseVisualStyleBackColor = True
        '
        'rdTorokuMode1
        '
        Me.rdTorokuMode1.Appearance = System.Windows.Forms.Appearance.Button
        Me.rdTorokuMode1.AutoSize = True
        Me.rdTorokuMode1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdTorokuMode1.Location = New System.Drawing.Point(6, 16)
        Me.rdTorokuMode1.Name = "rdTorokuMode1"
        Me.rdTorokuMode1.Size = New System.Drawing.Size(131, 29)
        Me.rdTorokuMode1.TabIndex = 0
        Me.rdTorokuMode1.TabStop = True
        Me.rdTorokuMode1.Text = "　登録/閲覧　"
        Me.rdTorokuMode1.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.AllowDrop = True
        Me.TextBox1.Location = New System.Drawing.Point(723, 30)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(120, 50)
        Me.TextBox1.TabIndex = 15
        Me.TextBox1.Text = "ここに画像をドラッグアンドドロップしてください"
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.TextBox1.Visible = False
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(72, 22)
        Me.ToolStripStatusLabel1.Text = "ファイル名"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(96, 22)
        Me.ToolStripStatusLabel2.Text = "ファイルサイズ"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StatusStrip1.AutoSize = False
        Me.StatusStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 657)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(500, 27)
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(0, 22)
        '
        'Timer1
        '
        '
        'Timer3
        '
        '
        'ddlabel
        '
        Me.ddlabel.AllowDrop = True
        Me.ddlabel.BackColor = System.Drawing.SystemColors.Control
        Me.ddlabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ddlabel.Location = New System.Drawing.Point(684, 32)
        Me.ddlabel.Name = "ddlabel"
        Me.ddlabel.Size = New System.Drawing.Size(252, 41)
        Me.ddlabel.TabIndex = 16
        Me.ddlabel.Text = "ここに画像をドラッグアンドドロップしてください"
        Me.ddlabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'MainMaster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Silver
        Me.ClientSize = New System.Drawing.Size(944, 685)
        Me.Controls.Add(Me.ddlabel)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.pnlFrame)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "MainMaster"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "画像編集マスタ【 xxxx番の一覧 】"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.pnlFrame.ResumeLayout(False)
        Me.pnlMoveRegion.ResumeLayout(False)
        CType(Me.picMoveRegion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ファイルToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 登録ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 削除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 閉じるToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 選択ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 選択ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全選択ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 解除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 反転ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents サイズToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbMode2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdbMode1 As System.Windows.Forms.RadioButton
    Friend WithEvents pnlFrame As System.Windows.Forms.Panel
    Friend WithEvents pnlMoveRegion As System.Windows.Forms.Panel
    Friend WithEvents picMoveRegion As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtKaniComment As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtComment As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkHpOpen As System.Windows.Forms.CheckBox
    Friend WithEvents chkOption As System.Windows.Forms.CheckBox
    Friend WithEvents pbImageSave As System.Windows.Forms.Button
    Friend WithEvents btnCommentRank As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents rdTorokuMode2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdTorokuMode1 As System.Windows.Forms.RadioButton
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents RoomDrawToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pbReset As System.Windows.Forms.Button
    Friend WithEvents pbSave As System.Windows.Forms.Button
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents cmbComment As System.Windows.Forms.ComboBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnRefresh2 As System.Windows.Forms.Button
    Friend WithEvents cmbEazyComment As System.Windows.Forms.ComboBox
    Friend WithEvents btnCommentRank2 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents ddlabel As System.Windows.Forms.Label

End Class

Partial Class frmImageShow
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImageShow))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.fileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.openMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.saveMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.saveAsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.saveOptionMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.deleteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.printMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.propertyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.closeMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.undoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.redoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.refreshMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.imageMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editToolMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.imageSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.resizeMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.trimMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.rotateMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.secretMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.effectMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.imageSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.commentMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.commentSettingMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.imageSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.resizeSettingMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.secretSettingMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.viewMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.zoomMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.zoomScaleMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.zoomWidthMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.zoomHeightMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.zoomSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ratio800MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ratio600MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ratio400MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ratio200MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ratio100MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ratio075MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ratio050MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ratio025MenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.panMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.viewSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.rulerMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.gridMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.explorerMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.explorerSourceMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.explorerEditableMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.compassMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.qrcodeMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.stripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.openToolButton = New System.Windows.Forms.ToolStripButton
        Me.saveToolButton = New System.Windows.Forms.ToolStripButton
        Me.printToolButton = New System.Windows.Forms.ToolStripButton
        Me.stripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.deleteToolButton = New System.Windows.Forms.ToolStripButton
        Me.stripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.RoomDrawToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.imageToolButton = New System.Windows.Forms.ToolStripDropDownButton
        Me.stripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.zoomToolButton = New System.Windows.Forms.ToolStripSplitButton
        Me.stripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.closeToolButton = New System.Windows.Forms.ToolStripButton
        Me.spanToolLabel = New System.Windows.Forms.ToolStripLabel
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.fileNameLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.imageSizeLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.fileSizeLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.zoomPropertyLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.mainImageKit = New AxIMAGEKIT7Lib.AxImageKit
        Me.toolPanel = New System.Windows.Forms.Panel
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.toolLabel = New System.Windows.Forms.ToolStripLabel
        Me.toolCloseToolButton = New System.Windows.Forms.ToolStripButton
        Me.progressToolBar = New System.Windows.Forms.ToolStripProgressBar
        Me.editableTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.selFunctionTimer = New System.Windows.Forms.Timer(Me.components)
        Me.tooltipTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.mainImageKit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileMenuItem, Me.editMenuItem, Me.imageMenuItem, Me.viewMenuItem, Me.toolMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(844, 26)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'fileMenuItem
        '
        Me.fileMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.openMenuItem, Me.fileSeparator1, Me.saveMenuItem, Me.saveAsMenuItem, Me.saveOptionMenuItem, Me.fileSeparator2, Me.deleteMenuItem, Me.fileSeparator3, Me.printMenuItem, Me.propertyMenuItem, Me.fileSeparator4, Me.closeMenuItem})
        Me.fileMenuItem.Name = "fileMenuItem"
        Me.fileMenuItem.Size = New System.Drawing.Size(85, 22)
        Me.fileMenuItem.Text = "ファイル(&F)"
        '
        'openMenuItem
        '
        Me.openMenuItem.Image = CType(resources.GetObject("openMenuItem.Image"), System.Drawing.Image)
        Me.openMenuItem.Name = "openMenuItem"
        Me.openMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.openMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.openMenuItem.Text = "開く(&O)"
        '
        'fileSeparator1
        '
        Me.fileSeparator1.Name = "fileSeparator1"
        Me.fileSeparator1.Size = New System.Drawing.Size(187, 6)
        '
        'saveMenuItem
        '
        Me.saveMenuItem.Image = CType(resources.GetObject("saveMenuItem.Image"), System.Drawing.Image)
        Me.saveMenuItem.Name = "saveMenuItem"
        Me.saveMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.saveMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.saveMenuItem.Text = "保存(&S)"
        '
        'saveAsMenuItem
        '
        Me.saveAsMenuItem.Name = "saveAsMenuItem"
        Me.saveAsMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.saveAsMenuItem.Text = "名前を付けて保存(&A)"
        '
        'saveOptionMenuItem
        '
        Me.saveOptionMenuItem.Name = "saveOptionMenuItem"
        Me.saveOptionMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.saveOptionMenuItem.Text = "保存設定(&E)"
        '
        'fileSeparator2
        '
        Me.fileSeparator2.Name = "fileSeparator2"
        Me.fileSeparator2.Size = New System.Drawing.Size(187, 6)
        '
        'deleteMenuItem
        '
        Me.deleteMenuItem.Image = CType(resources.GetObject("deleteMenuItem.Image"), System.Drawing.Image)
        Me.deleteMenuItem.Name = "deleteMenuItem"
        Me.deleteMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.deleteMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.deleteMenuItem.Text = "削除(&D)"
        '
        'fileSeparator3
        '
        Me.fileSeparator3.Name = "fileSeparator3"
        Me.fileSeparator3.Size = New System.Drawing.Size(187, 6)
        '
        'printMenuItem
        '
        Me.printMenuItem.Image = CType(resources.GetObject("printMenuItem.Image"), System.Drawing.Image)
        Me.printMenuItem.Name = "printMenuItem"
        Me.printMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.printMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.printMenuItem.Text = "印刷(&P)"
        '
        'propertyMenuItem
        '
        Me.propertyMenuItem.Name = "propertyMenuItem"
        Me.propertyMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.propertyMenuItem.Text = "プロパティ(&R)"
        '
        'fileSeparator4
        '
        Me.fileSeparator4.Name = "fileSeparator4"
        Me.fileSeparator4.Size = New System.Drawing.Size(187, 6)
        '
        'closeMenuItem
        '
        Me.closeMenuItem.Name = "closeMenuItem"
        Me.closeMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.closeMenuItem.Text = "閉じる(&X)"
        '
        'editMenuItem
        '
        Me.editMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.undoMenuItem, Me.redoMenuItem, Me.editSeparator1, Me.refreshMenuItem})
        Me.editMenuItem.Name = "editMenuItem"
        Me.editMenuItem.Size = New System.Drawing.Size(61, 22)
        Me.editMenuItem.Text = "編集(&E)"
        '
        'undoMenuItem
        '
        Me.undoMenuItem.Image = My.Resources.Resources.EditUndo
        Me.undoMenuItem.Name = "undoMenuItem"
        Me.undoMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.undoMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.undoMenuItem.Text = "元に戻す(&U)"
        '
        'redoMenuItem
        '
        Me.redoMenuItem.Image = My.Resources.Resources.EditRedo
        Me.redoMenuItem.Name = "redoMenuItem"
        Me.redoMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.redoMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.redoMenuItem.Text = "やり直し(&R)"
        '
        'editSeparator1
        '
        Me.editSeparator1.Name = "editSeparator1"
        Me.editSeparator1.Size = New System.Drawing.Size(223, 6)
        '
        'refreshMenuItem
        '
        Me.refreshMenuItem.Name = "refreshMenuItem"
        Me.refreshMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.refreshMenuItem.Text = "最初の状態に戻す(&F)"
        '
        'imageMenuItem
        '
        Me.imageMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.editToolMenuItem, Me.imageSeparator1, Me.resizeMenuItem, Me.trimMenuItem, Me.rotateMenuItem, Me.secretMenuItem, Me.effectMenuItem, Me.imageSeparator2, Me.commentMenuItem, Me.commentSettingMenuItem, Me.imageSeparator3, Me.resizeSettingMenuItem, Me.secretSettingMenuItem})
        Me.imageMenuItem.Name = "imageMenuItem"
        Me.imageMenuItem.Size = New System.Drawing.Size(59, 22)
        Me.imageMenuItem.Text = "画像(&I)"
        '
        'editToolMenuItem
        '
        Me.editToolMenuItem.Name = "editToolMenuItem"
        Me.editToolMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.editToolMenuItem.Text = "画像編集(&E)"
        '
        'imageSeparator1
        '
        Me.imageSeparator1.Name = "imageSeparator1"
        Me.imageSeparator1.Size = New System.Drawing.Size(211, 6)
        '
        'resizeMenuItem
        '
        Me.resizeMenuItem.Name = "resizeMenuItem"
        Me.resizeMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.resizeMenuItem.Text = "リサイズ(&R)"
        '
        'trimMenuItem
        '
        Me.trimMenuItem.Name = "trimMenuItem"
        Me.trimMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.trimMenuItem.Text = "トリミング(&T)"
        '
        'rotateMenuItem
        '
        Me.rotateMenuItem.Name = "rotateMenuItem"
        Me.rotateMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.rotateMenuItem.Text = "回転・反転(&O)"
        '
        'secretMenuItem
        '
        Me.secretMenuItem.Name = "secretMenuItem"
        Me.secretMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.secretMenuItem.Text = "電子透かし(&S)"
        '
        'effectMenuItem
        '
        Me.effectMenuItem.Name = "effectMenuItem"
        Me.effectMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.effectMenuItem.Text = "画像効果(&F)"
        '
        'imageSeparator2
        '
        Me.imageSeparator2.Name = "imageSeparator2"
        Me.imageSeparator2.Size = New System.Drawing.Size(211, 6)
        '
        'commentMenuItem
        '
        Me.commentMenuItem.Name = "commentMenuItem"
        Me.commentMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.commentMenuItem.Text = "画像コメント(&C)"
        '
        'commentSettingMenuItem
        '
        Me.commentSettingMenuItem.Name = "commentSettingMenuItem"
        Me.commentSettingMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.commentSettingMenuItem.Text = "簡易コメント初期設定(&K)"
        '
        'imageSeparator3
        '
        Me.imageSeparator3.Name = "imageSeparator3"
        Me.imageSeparator3.Size = New System.Drawing.Size(211, 6)
        '
        'resizeSettingMenuItem
        '
        Me.resizeSettingMenuItem.Name = "resizeSettingMenuItem"
        Me.resizeSettingMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.resizeSettingMenuItem.Text = "自動リサイズ設定(&A)"
        '
        'secretSettingMenuItem
        '
        Me.secretSettingMenuItem.Name = "secretSettingMenuItem"
        Me.secretSettingMenuItem.Size = New System.Drawing.Size(214, 22)
        Me.secretSettingMenuItem.Text = "自動透かし設定(&U)"
        '
        'viewMenuItem
        '
        Me.viewMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.zoomMenuItem, Me.panMenuItem, Me.viewSeparator1, Me.rulerMenuItem, Me.gridMenuItem})
        Me.viewMenuItem.Name = "viewMenuItem"
        Me.viewMenuItem.Size = New System.Drawing.Size(62, 22)
        Me.viewMenuItem.Text = "表示(&V)"
        '
        'zoomMenuItem
        '
        Me.zoomMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.zoomScaleMenuItem, Me.zoomWidthMenuItem, Me.zoomHeightMenuItem, Me.zoomSeparator1, Me.ratio800MenuItem, Me.ratio600MenuItem, Me.ratio400MenuItem, Me.ratio200MenuItem, Me.ratio100MenuItem, Me.ratio075MenuItem, Me.ratio050MenuItem, Me.ratio025MenuItem})
        Me.zoomMenuItem.Image = CType(resources.GetObject("zoomMenuItem.Image"), System.Drawing.Image)
        Me.zoomMenuItem.Name = "zoomMenuItem"
        Me.zoomMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.zoomMenuItem.Text = "ズーム(&Z)"
        '
        'zoomScaleMenuItem
        '
        Me.zoomScaleMenuItem.Name = "zoomScaleMenuItem"
        Me.zoomScaleMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.zoomScaleMenuItem.Text = "イメージ全体(&P)"
        '
        'zoomWidthMenuItem
        '
        Me.zoomWidthMenuItem.Name = "zoomWidthMenuItem"
        Me.zoomWidthMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.zoomWidthMenuItem.Text = "イメージ幅(&W)"
        '
        'zoomHeightMenuItem
        '
        Me.zoomHeightMenuItem.Name = "zoomHeightMenuItem"
        Me.zoomHeightMenuItem.Size = New System.Drawing.Size(167, 22)
        Me.zoomHeightMenuItem.Text = "イメージ高さ(&H)"
        '
        'zoomSeparator1
        '
        Me.zoomSeparator1.Name = "zoomSeparator1"
        Me.zoomSeparator1.Size = New System.Drawing.Size(164, 6)
        '
        'ratio800MenuItem
        '
        Me.ratio800MenuItem.Name = "ratio800MenuItem"
        Me.ratio800MenuItem.Size = New System.Drawing.Size(167, 22)
        Me.ratio800MenuItem.Text = "&800％"
        '
        'ratio600MenuItem
        '
        Me.ratio600MenuItem.Name = "ratio600MenuItem"
        Me.ratio600MenuItem.Size = New System.Drawing.Size(167, 22)
        Me.ratio600MenuItem.Text = "&600％"
        '
        'ratio400MenuItem
        '
        Me.ratio400MenuItem.Name = "ratio400MenuItem"
        Me.ratio400MenuItem.Size = New System.Drawing.Size(167, 22)
        Me.ratio400MenuItem.Text = "&400％"
        '
        'ratio200MenuItem
        '
        Me.ratio200MenuItem.Name = "ratio200MenuItem"
        Me.ratio200MenuItem.Size = New System.Drawing.Size(167, 22)
        Me.ratio200MenuItem.Text = "2&00％"
        '
        'ratio100MenuItem
        '
        Me.ratio100MenuItem.Checked = True
        Me.ratio100MenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ratio100MenuItem.Name = "ratio100MenuItem"
        Me.ratio100MenuItem.Size = New System.Drawing.Size(167, 22)
        Me.ratio100MenuItem.Text = "&100％"
        '
        'ratio075MenuItem
        '
        Me.ratio075MenuItem.Name = "ratio075MenuItem"
        Me.ratio075MenuItem.Size = New System.Drawing.Size(167, 22)
        Me.ratio075MenuItem.Text = "&75％"
        '
        'ratio050MenuItem
        '
        Me.ratio050MenuItem.Name = "ratio050MenuItem"
        Me.ratio050MenuItem.Size = New System.Drawing.Size(167, 22)
        Me.ratio050MenuItem.Text = "&50％"
        '
        'ratio025MenuItem
        '
        Me.ratio025MenuItem.Name = "ratio025MenuItem"
        Me.ratio025MenuItem.Size = New System.Drawing.Size(167, 22)
        Me.ratio025MenuItem.Text = "&25％"
        '
        'panMenuItem
        '
        Me.panMenuItem.Name = "panMenuItem"
        Me.panMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.panMenuItem.Text = "パンウィンドウ(&P)"
        '
        'viewSeparator1
        '
        Me.viewSeparator1.Name = "viewSeparator1"
        Me.viewSeparator1.Size = New System.Drawing.Size(174, 6)
        '
        'rulerMenuItem
        '
        Me.rulerMenuItem.Name = "rulerMenuItem"
        Me.rulerMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.rulerMenuItem.Text = "定規表示(&R)"
        '
        'gridMenuItem
        '
        Me.gridMenuItem.Name = "gridMenuItem"
        Me.gridMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.gridMenuItem.Text = "グリッド表示(&G)"
        '
        'toolMenuItem
        '
        Me.toolMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.explorerMenuItem, Me.toolSeparator1, Me.compassMenuItem, Me.qrcodeMenuItem})
        Me.toolMenuItem.Name = "toolMenuItem"
        Me.toolMenuItem.Size = New System.Drawing.Size(74, 22)
        Me.toolMenuItem.Text = "ツール(&T)"
        '
        'explorerMenuItem
        '
        Me.explorerMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.explorerSourceMenuItem, Me.explorerEditableMenuItem})
        Me.explorerMenuItem.Name = "explorerMenuItem"
        Me.explorerMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.explorerMenuItem.Text = "外部アプリで表示(&T)"
        '
        'explorerSourceMenuItem
        '
        Me.explorerSourceMenuItem.Name = "explorerSourceMenuItem"
        Me.explorerSourceMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.explorerSourceMenuItem.Text = "元画像を表示(&S)"
        '
        'explorerEditableMenuItem
        '
        Me.explorerEditableMenuItem.Name = "explorerEditableMenuItem"
        Me.explorerEditableMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.explorerEditableMenuItem.Text = "編集画像を表示(&E)"
        '
        'toolSeparator1
        '
        Me.toolSeparator1.Name = "toolSeparator1"
        Me.toolSeparator1.Size = New System.Drawing.Size(187, 6)
        Me.toolSeparator1.Visible = False
        '
        'compassMenuItem
        '
        Me.compassMenuItem.Name = "compassMenuItem"
        Me.compassMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.compassMenuItem.Text = "コンパス設定(&C)"
        Me.compassMenuItem.Visible = False
        '
        'qrcodeMenuItem
        '
        Me.qrcodeMenuItem.Name = "qrcodeMenuItem"
        Me.qrcodeMenuItem.Size = New System.Drawing.Size(190, 22)
        Me.qrcodeMenuItem.Text = "QRコード設定(Q)"
        Me.qrcodeMenuItem.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.stripSeparator1, Me.openToolButton, Me.saveToolButton, Me.printToolButton, Me.stripSeparator2, Me.deleteToolButton, Me.stripSeparator3, Me.RoomDrawToolStripButton, Me.imageToolButton, Me.stripSeparator4, Me.zoomToolButton, Me.stripSeparator5, Me.closeToolButton, Me.spanToolLabel})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 26)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(844, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'stripSeparator1
        '
        Me.stripSeparator1.Name = "stripSeparator1"
        Me.stripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'openToolButton
        '
        Me.openToolButton.Image = CType(resources.GetObject("openToolButton.Image"), System.Drawing.Image)
        Me.openToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.openToolButton.Name = "openToolButton"
        Me.openToolButton.Size = New System.Drawing.Size(71, 22)
        Me.openToolButton.Text = "開く(&O)"
        Me.openToolButton.ToolTipText = "開く(O)"
        '
        'saveToolButton
        '
        Me.saveToolButton.Image = CType(resources.GetObject("saveToolButton.Image"), System.Drawing.Image)
        Me.saveToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.saveToolButton.Name = "saveToolButton"
        Me.saveToolButton.Size = New System.Drawing.Size(70, 22)
        Me.saveToolButton.Text = "保存(&S)"
        Me.saveToolButton.ToolTipText = "保存(S)"
        '
        'printToolButton
        '
        Me.printToolButton.Image = CType(resources.GetObject("printToolButton.Image"), System.Drawing.Image)
        Me.printToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.printToolButton.Name = "printToolButton"
        Me.printToolButton.Size = New System.Drawing.Size(69, 22)
        Me.printToolButton.Text = "印刷(&P)"
        Me.printToolButton.ToolTipText = "印刷(P)"
        '
        'stripSeparator2
        '
        Me.stripSeparator2.Name = "stripSeparator2"
        Me.stripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'deleteToolButton
        '
        Me.deleteToolButton.Image = CType(resources.GetObject("deleteToolButton.Image"), System.Drawing.Image)
        Me.deleteToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.deleteToolButton.Name = "deleteToolButton"
        Me.deleteToolButton.Size = New System.Drawing.Size(71, 22)
        Me.deleteToolButton.Text = "削除(&D)"
        Me.deleteToolButton.ToolTipText = "削除(D)"
        '
        'stripSeparator3
        '
        Me.stripSeparator3.Name = "stripSeparator3"
        Me.stripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'RoomDrawToolStripButton
        '
        Me.RoomDrawToolStripButton.Image = My.Resources.Resources.madori
        Me.RoomDrawToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RoomDrawToolStripButton.Name = "RoomDrawToolStripButton"
        Me.RoomDrawToolStripButton.Size = New System.Drawing.Size(76, 22)
        Me.RoomDrawToolStripButton.Text = "間取編集"
        '
        'imageToolButton
        '
        Me.imageToolButton.Image = CType(resources.GetObject("imageToolButton.Image"), System.Drawing.Image)
        Me.imageToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.imageToolButton.Name = "imageToolButton"
        Me.imageToolButton.Size = New System.Drawing.Size(100, 22)
        Me.imageToolButton.Text = "画像操作(&I)"
        '
        'stripSeparator4
        '
        Me.stripSeparator4.Name = "stripSeparator4"
        Me.stripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'zoomToolButton
        '
        Me.zoomToolButton.Image = CType(resources.GetObject("zoomToolButton.Image"), System.Drawing.Image)
        Me.zoomToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.zoomToolButton.Name = "zoomToolButton"
        Me.zoomToolButton.Size = New System.Drawing.Size(94, 22)
        Me.zoomToolButton.Text = "ズーム(&Z)"
        '
        'stripSeparator5
        '
        Me.stripSeparator5.Name = "stripSeparator5"
        Me.stripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'closeToolButton
        '
        Me.closeToolButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.closeToolButton.Image = CType(resources.GetObject("closeToolButton.Image"), System.Drawing.Image)
        Me.closeToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.closeToolButton.Name = "closeToolButton"
        Me.closeToolButton.Size = New System.Drawing.Size(82, 22)
        Me.closeToolButton.Text = "閉じる(&X)"
        Me.closeToolButton.ToolTipText = "閉じる(X)"
        '
        'spanToolLabel
        '
        Me.spanToolLabel.Name = "spanToolLabel"
        Me.spanToolLabel.Size = New System.Drawing.Size(99, 22)
        Me.spanToolLabel.Text = "グリッド間隔(&G)"
        Me.spanToolLabel.ToolTipText = "グリッド間隔(G)"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileNameLabel, Me.imageSizeLabel, Me.fileSizeLabel, Me.zoomPropertyLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 604)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(844, 27)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'fileNameLabel
        '
        Me.fileNameLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.fileNameLabel.Name = "fileNameLabel"
        Me.fileNameLabel.Size = New System.Drawing.Size(72, 22)
        Me.fileNameLabel.Text = "ファイル名"
        '
        'imageSizeLabel
        '
        Me.imageSizeLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.imageSizeLabel.Name = "imageSizeLabel"
        Me.imageSizeLabel.Size = New System.Drawing.Size(72, 22)
        Me.imageSizeLabel.Text = "画像サイズ"
        '
        'fileSizeLabel
        '
        Me.fileSizeLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.fileSizeLabel.Name = "fileSizeLabel"
        Me.fileSizeLabel.Size = New System.Drawing.Size(96, 22)
        Me.fileSizeLabel.Text = "ファイルサイズ"
        '
        'zoomPropertyLabel
        '
        Me.zoomPropertyLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.zoomPropertyLabel.Name = "zoomPropertyLabel"
        Me.zoomPropertyLabel.Size = New System.Drawing.Size(48, 22)
        Me.zoomPropertyLabel.Text = "ズーム"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 51)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.mainImageKit)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.toolPanel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ToolStrip2)
        Me.SplitContainer1.Panel2MinSize = 240
        Me.SplitContainer1.Size = New System.Drawing.Size(844, 553)
        Me.SplitContainer1.SplitterDistance = 574
        Me.SplitContainer1.TabIndex = 5
        '
        'mainImageKit
        '
        Me.mainImageKit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainImageKit.Location = New System.Drawing.Point(0, 0)
        Me.mainImageKit.Name = "mainImageKit"
        Me.mainImageKit.OcxState = CType(resources.GetObject("mainImageKit.OcxState"), System.Windows.Forms.AxHost.State)
        Me.mainImageKit.Size = New System.Drawing.Size(572, 551)
        Me.mainImageKit.TabIndex = 0
        '
        'toolPanel
        '
        Me.toolPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.toolPanel.Location = New System.Drawing.Point(0, 25)
        Me.toolPanel.Name = "toolPanel"
        Me.toolPanel.Size = New System.Drawing.Size(264, 526)
        Me.toolPanel.TabIndex = 1
        '
        'ToolStrip2
        '
        Me.ToolStrip2.CanOverflow = False
        Me.ToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.toolLabel, Me.toolCloseToolButton, Me.progressToolBar})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(264, 25)
        Me.ToolStrip2.TabIndex = 0
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'toolLabel
        '
        Me.toolLabel.Name = "toolLabel"
        Me.toolLabel.Size = New System.Drawing.Size(56, 22)
        Me.toolLabel.Text = "ツール名"
        '
        'toolCloseToolButton
        '
        Me.toolCloseToolButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.toolCloseToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolCloseToolButton.Image = My.Resources.Resources.ToolClose
        Me.toolCloseToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolCloseToolButton.Name = "toolCloseToolButton"
        Me.toolCloseToolButton.Size = New System.Drawing.Size(23, 22)
        Me.toolCloseToolButton.Text = "ToolStripButton1"
        '
        'progressToolBar
        '
        Me.progressToolBar.Name = "progressToolBar"
        Me.progressToolBar.Size = New System.Drawing.Size(120, 22)
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ShowAlways = True
        Me.ToolTip1.StripAmpersands = True
        '
        'frmImageShow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(844, 631)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(800, 660)
        Me.Name = "frmImageShow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "画像表示"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.mainImageKit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

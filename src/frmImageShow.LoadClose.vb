' Runs the image display dialog for one property photo, from the caller's settings through
' loading, the settings file and closing. The caller sets the key properties (index, number,
' class, upload flag, member), ShowType and TempDirectory, then calls ShowDialog, which returns
' _dialogResult. Load resolves the image path through gImageObj, loads saved settings with Read,
' opens the image with NewOpen and then adjusts the controls for the mode. Closing offers to save
' unsaved work, FormClosed writes settings back and deletes the temporary file, and Disposed
' detaches the handlers and tool owner forms. _processStatus, _closeCancel and _dialogResult are
' the flags these steps share.
Imports System.Threading
Imports System.IO
Imports ImageKit.ImageKit
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Partial Public Class frmImageShow
    Inherits System.Windows.Forms.Form

#Region "フォームパラメータ"

    ''' <summary>
    ''' Backs m_index, which Load copies into the save-option and comment tools and passes to every
    ''' gImageObj lookup, so it must be set before ShowDialog.
    ''' </summary>
    Public Property ImageIndex() As Long
        Get
            Return m_index
        End Get
        Set(ByVal value As Long)
            m_index = value
        End Set
    End Property

    ''' <summary>
    ''' Load copies m_symbol into the comment-setting tool's BukkenSyubetu.
    ''' </summary>
    Public Property BukkenSymbol() As Long
        Get
            Return m_symbol
        End Get
        Set(ByVal value As Long)
            m_symbol = value
        End Set
    End Property

    ''' <summary>
    ''' m_Number is the first key passed to gImageObj.ImagePath, PhotoFolderPath and Check.
    ''' </summary>
    Public Property BukkenNo() As Long
        Get
            Return m_Number
        End Get
        Set(ByVal value As Long)
            m_Number = value
        End Set
    End Property

    ''' <summary>
    ''' m_Class is the third key in the same gImageObj lookups.
    ''' </summary>
    Public Property BukkenClass() As Long
        Get
            Return m_Class
        End Get
        Set(ByVal value As Long)
            m_Class = value
        End Set
    End Property

    ''' <summary>
    ''' Auto-property holding the upload flag; BukkenHpUp below reads and writes this same value,
    ''' and saving passes it on as ImageHpOpen.
    ''' </summary>
    Public Property m_Upload As Boolean

    Public Property BukkenHpUp() As Boolean
        Get
            Return m_Upload
        End Get
        Set(ByVal value As Boolean)
            m_Upload = value
        End Set
    End Property

    ''' <summary>
    ''' m_Member is the last key in the gImageObj lookups and is also written to the history record
    ''' on save.
    ''' </summary>
    Public Property BukkenMember() As Long
        Get
            Return m_Member
        End Get
        Set(ByVal value As Long)
            m_Member = value
        End Set
    End Property

    Public Property m_Comment As String
    Public Property m_EazyComment As String
    Public Property dtImage As Data.DataTable
    ''' <summary>
    ''' Selects the Load path: NewOpen moves the resolved path into SavedFileName and opens with an
    ''' empty name, LoadEditable and LoadOnly first check the image, and GetExif stops after
    ''' settings are read. It also drives InitialControls and the save target.
    ''' </summary>
    Public Property ShowType As ImageDefine.ImageShowMode

    ''' <summary>
    ''' Returns _dialogResult: Save after a successful save, None when opening fails in Load, and
    ''' Error when Load throws. ShowDialog returns this same value.
    ''' </summary>
    Public ReadOnly Property DialogResult() As ImageDefine.ImageShowResult
        Get
            Return _dialogResult
        End Get
    End Property

    ''' <summary>
    ''' In NewOpen mode Load empties this after copying the resolved path to SavedFileName; saving
    ''' writes to SavedFileName when that is not empty.
    ''' </summary>
    Public Property FileName As String
    Public Property SavedFileName As String
    Public Property AllowExif As Boolean

    Public ReadOnly Property IsExif() As Boolean
        Get
            Return _isExif
        End Get
    End Property

    Public ReadOnly Property ExifParam() As ExifGpsParam
        Get
            Return _exifParam
        End Get
    End Property

    ''' <summary>
    ''' Must be set before Load: a GUID-named .jpg inside it becomes _temporaryFile, which
    ''' FormClosed deletes.
    ''' </summary>
    Public Property TempDirectory As String
    Public Property InitDirectory As String
    Public Property OutputDirectory As String
    Public Property AllowAllFiles As Integer

    ''' <summary>
    ''' Menu items and their tool buttons share one handler each. Any handler added here needs a
    ''' matching line in RemoveEventHandler, which Disposed calls.
    ''' </summary>
    Private Sub AddEventHandler()
        ' マウス入場を親フォームに持っていく。
        AddHandler SplitContainer1.MouseEnter, AddressOf Me.frmImageShow_MouseEnter
        AddHandler MenuStrip1.MouseEnter, AddressOf Me.frmImageShow_MouseEnter
        AddHandler ToolStrip1.MouseEnter, AddressOf Me.frmImageShow_MouseEnter
        AddHandler ToolStrip2.MouseEnter, AddressOf Me.frmImageShow_MouseEnter
        AddHandler StatusStrip1.MouseEnter, AddressOf Me.frmImageShow_MouseEnter
        ' 選択機能マウス入場（親フォームに移動）
        AddHandler imageMenuItem.MouseEnter, AddressOf Me.imageMenuItem_MouseEnter
        AddHandler imageToolButton.MouseEnter, AddressOf Me.imageMenuItem_MouseEnter
        AddHandler zoomMenuItem.MouseEnter, AddressOf Me.zoomMenuItem_MouseEnter
        AddHandler zoomToolButton.MouseEnter, AddressOf Me.zoomMenuItem_MouseEnter
        ' ファイル
        AddHandler openMenuItem.Click, AddressOf Me.openMenuItem_Click
        AddHandler openToolButton.Click, AddressOf Me.openMenuItem_Click
        AddHandler saveMenuItem.Click, AddressOf Me.saveMenuItem_Click
        AddHandler saveToolButton.Click, AddressOf Me.saveMenuItem_Click
        AddHandler deleteMenuItem.Click, AddressOf Me.deleteMenuItem_Click
        AddHandler deleteToolButton.Click, AddressOf Me.deleteMenuItem_Click
        AddHandler printMenuItem.Click, AddressOf Me.printMenuItem_Click
        AddHandler printToolButton.Click, AddressOf Me.printMenuItem_Click
        AddHandler closeMenuItem.Click, AddressOf Me.closeMenuItem_Click
        AddHandler closeToolButton.Click, AddressOf Me.closeMenuItem_Click
        ' 表示倍率
        AddHandler zoomScaleMenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        AddHandler zoomWidthMenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        AddHandler zoomHeightMenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        AddHandler ratio800MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        AddHandler ratio600MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        AddHandler ratio400MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        AddHandler ratio200MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        AddHandler ratio100MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        AddHandler ratio075MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        AddHandler ratio050MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        AddHandler ratio025MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        '関連付け起動
        AddHandler explorerSourceMenuItem.Click, AddressOf Me.explorerImageMenuItem_Click
        AddHandler explorerEditableMenuItem.Click, AddressOf Me.explorerImageMenuItem_Click
        ' イメージ(編集系）
        AddHandler spanToolUpDown.ValueChanged, AddressOf Me.spanToolUpDown_ValueChanged
    End Sub

    ''' <summary>
    ''' Mirrors AddEventHandler line for line; RemoveHandler on a delegate that is not attached does
    ''' nothing.
    ''' </summary>
    Private Sub RemoveEventHandler()

        ' マウス入場を親フォームに持っていく。
        RemoveHandler SplitContainer1.MouseEnter, AddressOf Me.frmImageShow_MouseEnter
        RemoveHandler MenuStrip1.MouseEnter, AddressOf Me.frmImageShow_MouseEnter
        RemoveHandler ToolStrip1.MouseEnter, AddressOf Me.frmImageShow_MouseEnter
        RemoveHandler ToolStrip2.MouseEnter, AddressOf Me.frmImageShow_MouseEnter
        RemoveHandler StatusStrip1.MouseEnter, AddressOf Me.frmImageShow_MouseEnter
        ' 選択機能マウス入場（親フォームに移動）
        RemoveHandler imageMenuItem.MouseEnter, AddressOf Me.imageMenuItem_MouseEnter
        RemoveHandler imageToolButton.MouseEnter, AddressOf Me.imageMenuItem_MouseEnter
        RemoveHandler zoomMenuItem.MouseEnter, AddressOf Me.zoomMenuItem_MouseEnter
        RemoveHandler zoomToolButton.MouseEnter, AddressOf Me.zoomMenuItem_MouseEnter
        ' ファイル
        RemoveHandler openMenuItem.Click, AddressOf Me.openMenuItem_Click
        RemoveHandler openToolButton.Click, AddressOf Me.openMenuItem_Click
        RemoveHandler saveMenuItem.Click, AddressOf Me.saveMenuItem_Click
        RemoveHandler saveToolButton.Click, AddressOf Me.saveMenuItem_Click
        RemoveHandler deleteMenuItem.Click, AddressOf Me.deleteMenuItem_Click
        RemoveHandler deleteToolButton.Click, AddressOf Me.deleteMenuItem_Click
        RemoveHandler printMenuItem.Click, AddressOf Me.printMenuItem_Click
        RemoveHandler printToolButton.Click, AddressOf Me.printMenuItem_Click
        RemoveHandler closeMenuItem.Click, AddressOf Me.closeMenuItem_Click
        RemoveHandler closeToolButton.Click, AddressOf Me.closeMenuItem_Click
        ' 表示倍率
        RemoveHandler zoomScaleMenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        RemoveHandler zoomWidthMenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        RemoveHandler zoomHeightMenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        RemoveHandler ratio800MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        RemoveHandler ratio600MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        RemoveHandler ratio400MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        RemoveHandler ratio200MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        RemoveHandler ratio100MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        RemoveHandler ratio075MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        RemoveHandler ratio050MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        RemoveHandler ratio025MenuItem.Click, AddressOf Me.zoomChangeMenuItem_Click
        '関連付け起動
        RemoveHandler explorerSourceMenuItem.Click, AddressOf Me.explorerImageMenuItem_Click
        RemoveHandler explorerEditableMenuItem.Click, AddressOf Me.explorerImageMenuItem_Click
        ' イメージ(編集系）
        RemoveHandler spanToolUpDown.ValueChanged, AddressOf Me.spanToolUpDown_ValueChanged
    End Sub
#End Region

    ''' <summary>
    ''' Runs the base modal loop and discards its Windows.Forms result, returning the image-specific
    ''' result set while the form was open.
    ''' </summary>
    Public Function ShowDialog() As ImageDefine.ImageShowResult
        MyBase.ShowDialog()
        Return _dialogResult
    End Function
    '保存先フォルダのパス
    Private m_MakeFolderPath As String
    ''' <summary>
    ''' Order matters: the keys go to the tools, the path is resolved, the temp path and settings
    ''' file are set, Read loads settings, and only then is the image opened.
    ''' </summary>
    Private Sub frmImageShow_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Logger.LogWrite(Me.Name & ".frmImageShow_Load", Logger.MessageType.Debug, Nothing)
        Try
            '画像インデックス値
            _saveOptionTool.FileIndex = m_index
            _commentTool.FileIndex = m_index
            'コメント記載対象画像種別
            _commentSettingTool.BukkenSyubetu = m_symbol
            'ファイル名を取得
            FileName = DefineCommon.gImageObj.ImagePath(m_Number, m_index, m_Class, m_Upload, m_Member)
            ' Each path and check call gets the same five values, so every key property must be
            ' assigned before the form loads.
            Dim b_makepath As String = DefineCommon.gImageObj.PhotoFolderPath(m_Number, m_index, m_Class, m_Upload, m_Member)
            m_MakeFolderPath = b_makepath
            ' For a new image, the resolved path is kept as the save target, and FileName is
            ' emptied so NewOpen is called with an empty name.
            If ShowType = ImageDefine.ImageShowMode.NewOpen Then
                '新規ロード
                SavedFileName = FileName
                FileName = ""
            ElseIf ShowType = ImageDefine.ImageShowMode.LoadEditable OrElse _
                ShowType = ImageDefine.ImageShowMode.LoadOnly Then
                '既存ロード
                If DefineCommon.gImageObj.Check(m_Number, m_index, m_Class, m_Upload, m_Member) Then
                    MsgBox("画像ファイルが見つかりません。", _
                        MsgBoxStyle.Critical, "画像表示")
                    WindowPosition.ReadWindowPosition(Me)
                    Me.Close()
                    Return
                End If
            End If
            ' テンポラリファイルの生成
            _temporaryFile = Utils.AddBackslashEndsWith(TempDirectory, "\") & Guid.NewGuid.ToString & ".jpg"
            ' システムデータファイルの保存場所
            _systemDataFile = DefineCommon._SystemDataFile
            ' Needs _systemDataFile set just above, because it opens that file. It runs before the
            ' GetExif exit, so settings load in every mode that gets this far.
            Read()
            ' プロパティ取得モードの場合
            If ShowType = ImageDefine.ImageShowMode.GetExif Then
                Exit Sub
            End If
            ' On success the form is positioned, its controls are adjusted and the edit timer
            ' starts. The caption shows the photo group and order only outside NewOpen mode.
            If NewOpen(FileName) Then
                WindowPosition.ReadWindowPosition(Me)
                Me.InitialControls()
                editableTimer.Start()
                If ShowType <> ImageDefine.ImageShowMode.NewOpen Then
                    Me.Text = Me.PhotoFormCaption()
                End If
            Else
                ' Zero opacity keeps the form from flashing on screen while Close runs, and the
                ' None result tells the caller nothing was done.
                Me.Opacity = 0 ' 一度表示しないでCLOSEを行う
                WindowPosition.ReadWindowPosition(Me)
                _dialogResult = ImageDefine.ImageShowResult.None
                Me.Close()
            End If
        Catch ex As Exception
            ' Any exception in Load ends the dialog with Error, which makes FormClosed skip
            ' writing window position and settings.
            Logger.LogWrite(Me.Name & ".frmImageShow_Load", Logger.MessageType.Err, ex)
            Me.Opacity = 0 ' 一度表示しないでCLOSEを行う
            _dialogResult = ImageDefine.ImageShowResult.Error
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Hovering over the strips, menus or split container gives the form focus without a click; a
    ''' disabled form is left alone.
    ''' </summary>
    Private Sub frmImageShow_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.Enabled = True Then
            Me.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the right panel 240 pixels wide: SplitterDistance = Width − SplitterWidth − 240, so a
    ''' 1000-pixel container with a 4-pixel splitter gives 756. If the result is out of range the
    ''' setter throws, the catch logs it, and Finally still resumes layout.
    ''' </summary>
    Private Sub frmImageShow_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.SuspendLayout()
            With Me.SplitContainer1
                .SplitterDistance = .Width - .SplitterWidth - 240
            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".frmImageShow_Resize", Logger.MessageType.Err, ex)
        Finally
            Me.ResumeLayout()
        End Try
    End Sub

#Region "フォームクローズ関係"

    ''' <summary>
    ''' An active edit is ended first and the state reset to DispOnly, so a later reopen starts
    ''' clean. The pan window is closed, then a save prompt appears if the image changed or was
    ''' newly opened.
    ''' </summary>
    Private Sub frmImageShow_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs)
        Logger.LogWrite(Me.Name & ".frmImageShow_FormClosing", Logger.MessageType.Debug, Nothing)
        ' 編集中の場合は編集終了のみ行う
        If _processStatus = ImageDefine.ProcessStatusType.Editable Then
            EndEdit()
        End If
        '再編集が行われるためここでリセット
        _processStatus = ImageDefine.ProcessStatusType.DispOnly
        If _onPanWindow Then ClosePanWindow(True)
        ' 変更されている場合は保存されていないメッセージ表示を行う
        If IsChanged() OrElse _imageNewOpend Then
            Dim CloseRet As DialogResult
            CloseRet = MessageBox.Show("画像が保存されていません。保存しますか？", "画像イメージ保存確認", _
                                       MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If CloseRet = Windows.Forms.DialogResult.Yes Then
                ' PerformClick runs saveMenuItem_Click, which resets _closeCancel and sets it to
                ' True only when QualitySave fails. That flag decides whether this close is
                ' cancelled.
                saveMenuItem.PerformClick()
                If _closeCancel = True Then
                    e.Cancel = True
                End If
                Exit Sub
            ElseIf CloseRet = Windows.Forms.DialogResult.Cancel Then
                ' Cancel keeps the form open; No falls through and closes without saving.
                e.Cancel = True
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stops the timer, writes settings unless the result is Error, and deletes the temporary file.
    ''' The image handles are released in Finally even if writing or deleting throws.
    ''' </summary>
    Private Sub frmImageShow_FormClosed(sender As Object, e As FormClosedEventArgs)
        Logger.LogWrite(Me.Name & ".frmImageShow_FormClosed", Logger.MessageType.Debug, Nothing)
        Try
            ' タイマーを止める
            editableTimer.Stop()

            ' 終了状態に応じた後処理
            If _dialogResult <> ImageDefine.ImageShowResult.Error Then
                ' 位置等のウィンドウ情報を書き込む
                WindowPosition.WriteWindowPosition(Me)
                ' Write logs and rethrows on failure; the catch here then logs again, and the
                ' temp-file deletion below does not run for that close.
                Write()
            End If
            ' テンポラリーファイルの削除
            If File.Exists(_temporaryFile) Then
                Dim attr As FileAttributes = File.GetAttributes(_temporaryFile)
                ' File.Delete throws on a read-only file, so only the ReadOnly bit is cleared and
                ' the other attributes are kept.
                attr = attr And Not FileAttributes.ReadOnly
                File.SetAttributes(_temporaryFile, attr)
                File.Delete(_temporaryFile)
            End If
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".frmImageShow_FormClosed", Logger.MessageType.Err, ex)
        Finally
            ClearHandle(_escapeEditHandle)
            ClearHandle(_undoHandle)
            ClearHandle(_redoHandle)
            ClearHandle(_sourceHandle)
            ClearHandle(_originalHandle)
        End Try
    End Sub

    ''' <summary>
    ''' Detaches every handler wired in AddEventHandler and clears OwnerForm on all thirteen tools,
    ''' so none of them still refers to this form.
    ''' </summary>
    Private Sub frmImageShow_Disposed(sender As Object, e As EventArgs)
        ' イベントハンドラーの削除
        Me.RemoveEventHandler()
        '' 各ツールのフォームをNULLに設定する(破棄)
        _compassTool.OwnerForm = Nothing
        _effectTool.OwnerForm = Nothing
        _qrcodeTool.OwnerForm = Nothing
        _resizeTool.OwnerForm = Nothing
        _rotateTool.OwnerForm = Nothing
        _saveOptionTool.OwnerForm = Nothing
        _secretTool.OwnerForm = Nothing
        _stampTool.OwnerForm = Nothing
        _trimTool.OwnerForm = Nothing
        _commentTool.OwnerForm = Nothing
        _commentSettingTool.OwnerForm = Nothing
        _resizeSettingTool.OwnerForm = Nothing
        _secretSettingTool.OwnerForm = Nothing
    End Sub

    ''' <summary>
    ''' Write の逆。各ツールの設定を読み、続けて ImageProperty のキーを読む。
    ''' </summary>
    Private Sub Read()
        Logger.LogWrite(Me.Name & ".Read", Logger.MessageType.Debug, Nothing)
        ' The profile is disposed by Using even when a read throws. The exception is logged and
        ' rethrown, and Load's catch turns it into an Error result.
        Using profile = New IniProfile(_systemDataFile)
            Try
                With profile
                    ' Eight tools read their own settings before the ImageProperty keys. Defaults
                    ' for the keys: ruler off, grid span 10, grid off, tooltips off, pan window at
                    ' 0,0 with size 200 and hidden.
                    _saveOptionTool.Read(profile)
                    _resizeTool.Read(profile)
                    _rotateTool.Read(profile)
                    _secretTool.Read(profile)
                    _commentTool.Read(profile)
                    _commentSettingTool.Read(profile)
                    _resizeSettingTool.Read(profile)
                    _secretSettingTool.Read(profile)
                    .ApplicationName = "ImageProperty"
                    .KeyName = "ShowRuler"
                    rulerMenuItem.Checked = .GetBoolean(False)
                    .KeyName = "GridSpan"
                    ' If the stored span lies outside the up-down's Minimum–Maximum range, setting
                    ' Value throws ArgumentOutOfRangeException and the whole load fails.
                    spanToolUpDown.Value = .GetInteger(10)
                    .KeyName = "ShowGrid"
                    gridMenuItem.Checked = .GetBoolean(False)
                    .KeyName = "ShowToolTip"
                    _showTooltip = .GetBoolean(False)
                    .KeyName = "PanWindow.Left"
                    _panLocation.X = .GetInteger(0)
                    .KeyName = "PanWindow.Top"
                    _panLocation.Y = .GetInteger(0)
                    .KeyName = "PanWindow.Size"
                    _panSize = .GetInteger(200)
                    .KeyName = "ShowPanWindow"
                    panMenuItem.Checked = .GetBoolean(False)
                End With
                ' Runs after the pan location, size and visibility are loaded, because it depends
                ' on those values.
                InitPanWindow()
            Catch ex As Exception
                Logger.LogWrite(Me.Name & ".Read", Logger.MessageType.Err, ex)
                Throw ex
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Writes the same tools and keys in the same order Read reads them. Each Boolean is stored as
    ''' an integer through Convert.ToInt32, so True becomes 1 and False becomes 0.
    ''' </summary>
    Private Sub Write()
        Logger.LogWrite(Me.Name & ".Write", Logger.MessageType.Debug, Nothing)
        Using profile = New IniProfile(_systemDataFile)
            Try
                With profile
                    _saveOptionTool.Write(profile)
                    _resizeTool.Write(profile)
                    _rotateTool.Write(profile)
                    _secretTool.Write(profile)
                    _commentTool.Write(profile)
                    _commentSettingTool.Write(profile)
                    _resizeSettingTool.Write(profile)
                    _secretSettingTool.Write(profile)
                    .ApplicationName = "ImageProperty"
                    .KeyName = "ShowRuler"
                    .SetInteger(Convert.ToInt32(rulerMenuItem.Checked))
                    .KeyName = "GridSpan"
                    .SetInteger(Convert.ToInt32(spanToolUpDown.Value))
                    .KeyName = "ShowGrid"
                    .SetInteger(Convert.ToInt32(gridMenuItem.Checked))
                    .KeyName = "ShowToolTip"
                    .SetInteger(Convert.ToInt32(_showTooltip))
                    .KeyName = "PanWindow.Left"
                    .SetInteger(_panLocation.X)
                    .KeyName = "PanWindow.Top"
                    .SetInteger(_panLocation.Y)
                    .KeyName = "PanWindow.Size"
                    .SetInteger(_panSize)
                    .KeyName = "ShowPanWindow"
                    .SetInteger(Convert.ToInt32(panMenuItem.Checked))
                End With
            Catch ex As Exception
                Logger.LogWrite(Me.Name & ".Write", Logger.MessageType.Err, ex)
                Throw ex
            End Try
        End Using
    End Sub

#End Region

    ''' <summary>
    ''' Hides controls by mode. NewOpen hides delete, print and the room-draw button. The load modes
    ''' hide open, and LoadOnly also hides saving, deleting, editing and image commands. Other modes
    ''' keep the designer defaults.
    ''' </summary>
    Private Sub InitialControls()
        Logger.LogWrite(Me.Name & ".InitialControls", Logger.MessageType.Debug, Nothing)
        '' フォームコントロールの可視性初期化
        Select Case ShowType
            Case ImageDefine.ImageShowMode.NewOpen
                deleteMenuItem.Visible = False
                deleteToolButton.Visible = False
                printMenuItem.Visible = False
                printToolButton.Visible = False
                fileSeparator2.Visible = False
                stripSeparator2.Visible = False
                RoomDrawToolStripButton.Visible = False
            Case ImageDefine.ImageShowMode.LoadEditable, ImageDefine.ImageShowMode.LoadOnly
                openMenuItem.Visible = False
                openToolButton.Visible = False
                fileSeparator1.Visible = False
                '2013.11.26
                If oPlanDraw.Tag Then
                    RoomDrawToolStripButton.Visible = IsPlanDraw()
                Else
                    RoomDrawToolStripButton.Visible = False
                End If
                If ShowType = ImageDefine.ImageShowMode.LoadOnly Then
                    saveMenuItem.Visible = False
                    saveToolButton.Visible = False
                    saveAsMenuItem.Visible = False
                    saveOptionMenuItem.Visible = False
                    deleteMenuItem.Visible = False
                    deleteToolButton.Visible = False
                    editMenuItem.Visible = False
                    imageMenuItem.Visible = False
                    imageToolButton.Visible = False
                    fileSeparator2.Visible = False
                    fileSeparator3.Visible = False
                    stripSeparator2.Visible = False
                    stripSeparator3.Visible = False
                    ' A hidden item's shortcut key still runs it, so the hidden ones lose theirs.
                    openMenuItem.ShortcutKeys = Keys.None
                    saveMenuItem.ShortcutKeys = Keys.None
                    deleteMenuItem.ShortcutKeys = Keys.None
                    undoMenuItem.ShortcutKeys = Keys.None
                    redoMenuItem.ShortcutKeys = Keys.None
                End If
        End Select

    End Sub

    'フォームキャプション
    Private Function PhotoFormCaption() As String
        Dim photoOrder As Long
        Dim photoGroup As Integer
        Dim Ret As String = String.Empty

        photoOrder = 0
        photoGroup = 0
        photoOrder = gImageObj.Photo_OrderNumber(m_index)
        photoGroup = gImageObj.Photo_GroupGet(m_index)
        Select Case photoGroup
            Case 1
                Ret = "間取"
            Case 2
                Ret = "写真"
        End Select

        If photoGroup <= 2 And photoGroup <> 0 Then
            PhotoFormCaption = "画像表示　【 " & Ret & photoOrder & " 】"
        Else
            PhotoFormCaption = "画像表示"
        End If
    End Function

#Region "ファイル操作処理"

    ''' <summary>
    ''' Calls NewOpen again with an empty name, the same call Load makes in NewOpen mode.
    ''' </summary>
    Private Sub openMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Logger.LogWrite(Me.Name & ".openMenuItem_Click", Logger.MessageType.Debug, Nothing)
        Me.NewOpen(String.Empty)
    End Sub

    ''' <summary>
    ''' Any edit is ended before saving, so the saved image includes it.
    ''' </summary>
    Private Sub saveMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Logger.LogWrite(Me.Name & ".saveMenuItem_Click", Logger.MessageType.Debug, Nothing)
        If _processStatus = ImageDefine.ProcessStatusType.Editable Then
            EndEdit()
        End If
        _processStatus = ImageDefine.ProcessStatusType.DispOnly
        _closeCancel = False
        ' In NewOpen mode the target is SavedFileName, the path resolved in Load, unless that is
        ' empty. Other modes overwrite the existing file after clearing its ReadOnly bit.
        Dim saveFile As String = FileName
        Select Case ShowType
            Case ImageDefine.ImageShowMode.NewOpen
                If SavedFileName <> String.Empty Then
                    saveFile = SavedFileName
                End If
            Case Else
                ' 既存ファイルは書き込み属性を変更する
                Dim attr As FileAttributes = File.GetAttributes(saveFile)
                attr = attr And Not FileAttributes.ReadOnly
                File.SetAttributes(saveFile, attr)
        End Select
        ' A failed save sets _closeCancel and keeps the form open, and FormClosing reads that flag
        ' when the save came from its prompt.
        If Not Me.QualitySave(saveFile, _saveOptionTool.SaveParam, ImageDefine.SaveDeviceType.File) Then
            _closeCancel = True
            Exit Sub
        End If
        '履歴処理
        Dim oEventImage As New ImageMaker
        With oEventImage
            .ImageIndex = m_index
            .ImageHpOpen = m_Upload
            .ImageMember = m_Member
            .Comment = _commentTool.ImageComment
            .EasyComment = _commentTool.ImageEasyComment
        End With
        oEventImage.ImageRecordWrite(False)
        ' 終了ステータスを設定
        _imageChanged = False
        _imageNewOpend = False
        _dialogResult = ImageDefine.ImageShowResult.Save
        Me.Close()
    End Sub

    ''' <summary>
    ''' Passes an empty path to QualitySave and ignores its result. Unlike Save, it leaves the
    ''' dialog result, change flags and open form as they were.
    ''' </summary>
    Private Sub saveAsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saveAsMenuItem.Click
        Logger.LogWrite(Me.Name & ".saveAsMenuItem_Click", Logger.MessageType.Debug, Nothing)
        If _processStatus = ImageDefine.ProcessStatusType.Editable Then
            EndEdit()
        End If
        _processStatus = ImageDefine.ProcessStatusType.DispOnly
        Me.QualitySave(String.Empty, _saveOptionTool.SaveParam, ImageDefine.SaveDeviceType.File)
    End Sub

#End Region

End Class

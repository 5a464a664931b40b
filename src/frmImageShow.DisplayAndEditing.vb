' Drives how the loaded image is shown and changed on this form. Disp sets the display mode and
' zoom on mainImageKit, then refreshes the status bar labels, the grid and ruler, and the pan
' window; resizes and edits call it again afterwards. Image states are kept as integer handles
' from CopyImage. CopyHandle, RestoreHandle and ClearHandle copy, swap in and free them, and the
' undo, redo, source and escape handles are rebuilt through them, each freed before it is
' replaced. BeginEdit and EndEdit bracket a session of the control's edit toolbar, loading and
' saving its settings in the ImageProperty section of the system data file, while a timer watches
' the selected edit function; AutoProcessing runs resize then watermark as one undo step.
Imports Microsoft.VisualBasic.ApplicationServices
Imports RL3.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class frmImageShow
    Inherits System.Windows.Forms.Form

    '処理バー
    Private Sub Disp(ByVal showMode As IMAGEKIT7Lib.DispModeConstants, ByVal zoomRatio As Double, Optional ByVal updateCancel As Boolean = False, Optional ByVal forceClaer As Boolean = False)
        ' Applies showMode to mainImageKit and brings every dependent view in line with it.
        ' forceClaer turns display off first so the control redraws from scratch. updateCancel
        ' True skips re-applying the resize and trim tools. Only zoom mode uses zoomRatio and
        ' shows scroll bars. Other modes leave _zoomRatio as it was, so a later call of
        ' Disp(_showMode, _zoomRatio) after switching back to zoom reuses the last zoom. Errors
        ' are logged, not rethrown.
        Dim methodName As String = Me.Name & ".Disp"
        Dim paramInfo As String = String.Format("-showMode {0}, zoomRatio {1}, updateCancel {2},forceClaer {3}", showMode, zoomRatio, updateCancel, forceClaer)
        Logger.LogWrite(methodName & paramInfo, Logger.MessageType.Debug, Nothing)
        Try
            With Me.mainImageKit
                If forceClaer Then
                    .Display(IMAGEKIT7Lib.DispModeConstants.DisplayOffConst)
                End If
                .Refresh()
                .Display(showMode)
                '▽再表示に想定していない。
                If showMode = IMAGEKIT7Lib.DispModeConstants.DisplayZoomConst Then
                    .DispScaleX = zoomRatio
                    .DispScaleY = zoomRatio
                    .ScrollBar = True
                    '画面サイズとイメージサイズが異なった場合、イメージスクロールバーの表示にともなって画面サイズが小さくなる。そのため、ここでスクロールバーをセット
                    'その際にコントロールサイズが変わるかもしれないので、ズームレートは画像表示に遷移する前に記録しておいたものを使用する
                    Me._zoomRatio = zoomRatio
                Else
                    .ScrollBar = False
                End If
                ' _showMode must be stored before DispZoomStatus runs, because that method picks
                ' its label text from this field, not from the argument.
                Me._showMode = showMode
                'つづけて再表示してしまおう
                If updateCancel = False Then
                    ' Apply is run on the resize and trim tools now that the display has changed;
                    ' callers that pass updateCancel True skip both.
                    Me._resizeTool.Apply()
                    Me._trimTool.Apply()
                End If
                Me.DispImageStatus()
                Me.DispZoomStatus()
                Me.ShowGridScreen()
                ' The pan window is tied to zoom mode. In zoom mode the menu item is enabled and a
                ' checked item shows the window. In any other mode the item is disabled, and a
                ' checked item is unchecked and its window closed, with the window position saved
                ' by ClosePanWindow.
                If showMode = IMAGEKIT7Lib.DispModeConstants.DisplayZoomConst Then
                    Me.panMenuItem.Enabled = True
                    If Me.panMenuItem.Checked Then
                        Me.ShowPanWindow()
                    End If
                Else
                    Me.panMenuItem.Enabled = False
                    If Me.panMenuItem.Checked Then
                        Me.panMenuItem.Checked = False
                        Me.ClosePanWindow()
                    End If
                End If
            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Disp", Logger.MessageType.Err, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the three status bar labels. The file name always comes from _originalFile, even with
    ''' no image loaded. Size, bit depth and file size appear only when CanProcessing is true;
    ''' otherwise both labels are set to empty strings. The byte count uses the "#,0" format, so
    ''' 1234567 bytes are shown as 1,234,567 after the unit form from Converter.ToUnitByte. The File
    ''' COM object is released in Finally whether or not the formatting succeeds.
    ''' </summary>
    Private Sub DispImageStatus()
        Dim methodName As String = Me.Name & ".DispImageStatus"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        Dim file As IMAGEKIT7Lib.File = Nothing
        Try
            '▽ｽﾃｰﾀｽﾊﾞｰにファイルの情報を表示
            Me.fileNameLabel.Text = System.IO.Path.GetFileName(Me._originalFile)
            Dim imageInfo As String = String.Empty
            Dim fileInfo As String = String.Empty
            If CanProcessing() Then
                file = Me.mainImageKit.File
                imageInfo = String.Format("画像元ｻｲｽﾞ：{0} × {1} × {2} bit | 現ｻｲｽﾞ：{3} × {4}", file.FileWidth, file.FileHeight, file.FileBitCount, Me.mainImageKit.ImageWidth, Me.mainImageKit.ImageHeight)
                fileInfo = String.Format("ﾌｧｲﾙｻｲｽﾞ：{0} ({1:#,0}) ﾊﾞｲﾄ", Converter.ToUnitByte(file.FileSize), file.FileSize)
            End If
            Me.imageSizeLabel.Text = imageInfo
            Me.fileSizeLabel.Text = fileInfo
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
        Finally
            Utils.ReleaseComObject(file)
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the zoom label from _showMode, so Disp must set that field first. The whole, width
    ''' and height modes get fixed texts. Zoom mode shows DispScaleX times 100, so a scale of 0.5
    ''' reads 50%. A mode not listed leaves the label unchanged.
    ''' </summary>
    Private Sub DispZoomStatus()
        Dim methodName As String = Me.Name & ".DispZoomStatus"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        Try
            With Me.mainImageKit
                Select Case Me._showMode
                    Case IMAGEKIT7Lib.DispModeConstants.DisplayAllConst
                        Me.zoomPropertyLabel.Text = "ｲﾒｰｼﾞ全体"
                    Case IMAGEKIT7Lib.DispModeConstants.DisplayWidthConst
                        Me.zoomPropertyLabel.Text = "ｲﾒｰｼﾞ幅"
                    Case IMAGEKIT7Lib.DispModeConstants.DisplayHeightConst
                        Me.zoomPropertyLabel.Text = "ｲﾒｰｼﾞ高さ"
                    Case IMAGEKIT7Lib.DispModeConstants.DisplayZoomConst
                        Me.zoomPropertyLabel.Text = String.Format("実寸：{0}%", .DispScaleX * 100)
                End Select
            End With
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Syncs the ruler and grid overlays with their menu check states and does nothing when no
    ''' image is loaded. Ruler on sets Grad to pixel units. Grid on sets pixel spacing from
    ''' spanToolUpDown, shows the spacing controls, and turns on pixel tooltips only when
    ''' _showTooltip is set. Grid off hides the spacing controls and clears the tooltip whatever
    ''' _showTooltip is.
    ''' </summary>
    Private Sub ShowGridScreen()
        Dim methodName As String = Me.Name & ".ShowGridScreen"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        If CanProcessing() = False Then Exit Sub
        '▽ｸﾞﾘｯﾄﾞ表示切り替え
        With Me.mainImageKit
            If rulerMenuItem.Checked Then
                .Grad = IMAGEKIT7Lib.UnitConstants.UnitPixelConst
            Else
                .Grad = IMAGEKIT7Lib.UnitConstants.UnitNoneConst
            End If
            If gridMenuItem.Checked Then
                .Grid = IMAGEKIT7Lib.UnitConstants.UnitPixelConst
                .GridSpace = spanToolUpDown.Value
                spanToolLabel.Visible = True
                spanToolUpDown.Visible = True
                If _showTooltip Then
                    .ToolTip = IMAGEKIT7Lib.UnitConstants.UnitPixelConst
                End If
            Else
                .Grid = IMAGEKIT7Lib.UnitConstants.UnitNoneConst
                spanToolLabel.Visible = False
                spanToolUpDown.Visible = False
                .ToolTip = IMAGEKIT7Lib.UnitConstants.UnitNoneConst
            End If
        End With
    End Sub
    ''' <summary>
    ''' Sets the pan window's fixed options and restores its size and position from _panSize and
    ''' _panLocation. Unlike the show and close methods, it has no CanProcessing guard and does not
    ''' make the window visible.
    ''' </summary>
    Private Sub InitPanWindow()
        Dim methodName As String = Me.Name & ".InitPanWindow"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        Dim pan As IMAGEKIT7Lib.PanWindow = Nothing
        Try
            With Me.mainImageKit
                pan = .PanWindow
                With pan
                    .CloseBox = True
                    .RefineImage = True
                    .Size = Me._panSize
                    .Left = Me._panLocation.X
                    .Top = Me._panLocation.Y
                End With
            End With
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
        Finally
            Utils.ReleaseComObject(pan)
        End Try
    End Sub
    ''' <summary>
    ''' Titles the pan window with the file name of _originalFile and shows it. _onPanWindow is set
    ''' only after Show returns, so an exception leaves the flag unchanged.
    ''' </summary>
    Private Sub ShowPanWindow()
        Dim methodName As String = Me.Name & ".ShowPanWindow"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        If CanProcessing() = False Then Exit Sub
        Dim pan As IMAGEKIT7Lib.PanWindow = Nothing
        Try
            With Me.mainImageKit
                pan = .PanWindow
                With pan
                    .Caption = System.IO.Path.GetFileName(Me._originalFile)
                    .Show(True)
                End With
            End With
            Me._onPanWindow = True
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
        Finally
            Utils.ReleaseComObject(pan)
        End Try
    End Sub
    ''' <summary>
    ''' Copies the pan window's Left and Top into _panLocation before hiding it, so InitPanWindow
    ''' can place it there next time. With pointOnly True only the position is captured and the
    ''' window stays visible; _onPanWindow is set False in both cases.
    ''' </summary>
    Private Sub ClosePanWindow(Optional ByVal pointOnly As Boolean = False)
        Dim methodName As String = Me.Name & ".ClosePanWindow"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        If CanProcessing() = False Then Exit Sub
        Dim pan As IMAGEKIT7Lib.PanWindow = Nothing
        Try
            With Me.mainImageKit
                pan = .PanWindow
                With pan
                    Me._panLocation.X = .Left
                    Me._panLocation.Y = .Top
                    'パン窓のサイズはイメージコントロールでは変更できない仕様。
                    If Not pointOnly Then .Show(False)
                End With
            End With
            Me._onPanWindow = False
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
        Finally
            Utils.ReleaseComObject(pan)
        End Try
    End Sub

    ''' <summary>
    ''' Returns a new handle made by CopyImage, or 0 when the control holds no image. The caller
    ''' owns the returned handle and must free it with ClearHandle. The guard tests the control's
    ''' own ImageHandle, not the argument, so copying a stored handle such as _sourceHandle also
    ''' depends on an image being loaded.
    ''' </summary>
    Protected Friend Function CopyHandle(Optional ByVal handle As Integer = 0) As Integer
        With Me.mainImageKit
            If .ImageHandle <> 0 Then
                Return .CopyImage(handle)
            Else
                Return 0
            End If
        End With
    End Function
    ''' <summary>
    ''' Puts a copy of handle into the control as its image, then frees handle and zeroes the
    ''' caller's variable through ByRef, so a later ClearHandle on the same variable does nothing. A
    ''' zero handle leaves the displayed image as it is.
    ''' </summary>
    Protected Friend Sub RestoreHandle(ByRef handle As Integer)
        With Me.mainImageKit
            If handle <> 0 Then
                .ImageHandle = .CopyImage(handle)
                Me.ClearHandle(handle)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Frees the memory behind handle and sets the caller's variable to 0. Zero counts as empty, so
    ''' repeated calls on the same variable free it once.
    ''' </summary>
    Protected Friend Sub ClearHandle(ByRef handle As Integer)
        If handle <> 0 Then
            Me.mainImageKit.FreeMemory(handle)
            handle = 0
        End If
    End Sub
    ''' <summary>
    ''' With visible True, docks one tool control in toolPanel and expands Panel2. A tool already in
    ''' the panel is left as it is, and a different tool replaces whatever was there. With visible
    ''' False the panel is emptied and collapsed, and visible True with no tool does nothing. The
    ''' stamp tool hides the close button, so it is not closed from there; selFunctionTimer_Tick
    ''' hides the panel when another edit function is chosen.
    ''' </summary>
    Private Sub ImageToolVisible(ByVal visible As Boolean, Optional ByVal tool As IImageTool = Nothing)
        Dim methodName As String = Me.Name & ".ImageToolVisible"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        If visible AndAlso tool IsNot Nothing Then
            ' The tool is received as IImageTool and converted to a Control so it can be added to
            ' the panel and docked.
            Dim temp As Windows.Forms.Control = tool
            If Me.toolPanel.Contains(temp) Then
            Else
                Me.toolPanel.Controls.Clear()
                Me.toolPanel.Controls.Add(temp)
                temp.Dock = DockStyle.Fill
                temp.Show()
                Me.toolLabel.Text = tool.ToolName

                If tool Is Me._stampTool Then
                    Me.toolCloseToolButton.Visible = False
                Else
                    Me.toolCloseToolButton.Visible = True
                End If
                Me.SplitContainer1.Panel2Collapsed = False
            End If
        ElseIf visible = False Then
            Me.toolPanel.Controls.Clear()
            Me.SplitContainer1.Panel2Collapsed = True
        End If
    End Sub
    ''' <summary>
    ''' Closing a tool ends the current process. In the Trim and Secret states, rectangle drawing is
    ''' turned off before the panel collapses, and the status always returns to DispOnly.
    ''' </summary>
    Private Sub toolCloseToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolCloseToolButton.Click
        Dim methodName As String = Me.Name & ".toolCloseToolButton_Click"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        Select Case Me._processStatus
            Case ImageDefine.ProcessStatusType.Trim, ImageDefine.ProcessStatusType.Secret
                Me.SetRectDrawEnable(False)
        End Select
        Me.ImageToolVisible(False)
        Me._processStatus = ImageDefine.ProcessStatusType.DispOnly
    End Sub

    '/▽長い処理時は以下で囲って処理することで、ユーザーにプログレスバーを表示する＋マウスカーソルをずっと表示し続ける。
    Protected Friend Sub BeginProgress()
        ' DoEvents processes queued window messages before the wait cursor and the zeroed bar
        ' appear. Pair each call with EndProgress, which hides the bar and restores the default
        ' cursor.
        Application.DoEvents()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.progressToolBar.Value = 0
        Me.progressToolBar.Visible = True
    End Sub
    Protected Friend Sub RunProgress(ByVal percent As Integer)
        ' percent is assigned directly, so it must lie within the bar's Minimum and Maximum or the
        ' setter throws.
        Me.progressToolBar.Value = percent
    End Sub
    Protected Friend Sub EndProgress()
        Application.DoEvents()
        ' The bar is set to 100 before it is hidden, so the next BeginProgress is the only place
        ' it is reset to 0.
        Me.progressToolBar.Value = 100
        Me.progressToolBar.Visible = False
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
    '\△長い処理時に囲う処理

    '▽画像編集
    Private Sub BeginEdit()
        ' Opens the control's edit toolbar for a session that EndEdit closes. Position, colors,
        ' font and stamp settings are read from the ImageProperty section of _systemDataFile;
        ' without saved values the defaults are black on white, size 9, no styles and no stamp
        ' file. A saved position outside the working area is reset to 0 on that axis only; with a
        ' 1920-wide area starting at 0, Left 3000 becomes 0 while Top is kept.
        Dim methodName As String = Me.Name & ".BeginEdit"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        If CanProcessing() = False Then Exit Sub
        Dim edit As IMAGEKIT7Lib.Edit = Nothing
        Try
            edit = Me.mainImageKit.Edit
            With edit
                .EditEnable = True
                Using config As New IniProfile(Me._systemDataFile)
                    config.ApplicationName = "ImageProperty"

                    config.KeyName = "EditBar.Left"
                    Dim tempLeft As Int16 = config.GetInteger(0)
                    config.KeyName = "EditBar.Top"
                    Dim tempTop As Int16 = config.GetInteger(0)
                    Dim rect As Rectangle = SystemInformation.WorkingArea
                    If tempLeft < rect.Left OrElse tempLeft > rect.Right Then
                        tempLeft = 0
                    End If
                    If tempTop < rect.Top OrElse tempTop > rect.Bottom Then
                        tempTop = 0
                    End If
                    .ToolBarLeft = tempLeft
                    .ToolBarTop = tempTop
                    config.KeyName = "EditBar.ForeColor"
                    ' Colors are stored as OLE color integers, the same form ColorTranslator.ToOle
                    ' gives for the defaults.
                    .ForeColor = config.GetInteger(ColorTranslator.ToOle(Color.Black))
                    config.KeyName = "EditBar.BackColor"
                    .BackColor = config.GetInteger(ColorTranslator.ToOle(Color.White))
                    config.KeyName = "EditBar.FontName"
                    .FontName = config.GetString("ＭＳ ゴシック")
                    config.KeyName = "EditBar.FontSize"
                    .FontSize = config.GetInteger(9)
                    config.KeyName = "EditBar.FontBold"
                    .FontBold = config.GetBoolean(False)
                    config.KeyName = "EditBar.FontItalic"
                    .FontItalic = config.GetBoolean(False)
                    config.KeyName = "EditBar.FontStrikeOut"
                    .FontStrikeOut = config.GetBoolean(False)
                    config.KeyName = "EditBar.FontUnderline"
                    .FontUnderline = config.GetBoolean(False)
                    config.KeyName = "EditBar.StampTransRed"
                    .StampTransRed = config.GetInteger(0)
                    config.KeyName = "EditBar.StampTransGreen"
                    .StampTransGreen = config.GetInteger(0)
                    config.KeyName = "EditBar.StampTransBlue"
                    .StampTransBlue = config.GetInteger(0)
                    config.KeyName = "EditBar.StampBmpFile"
                    .StampBmpFile = config.GetString(String.Empty)
                End Using
                .ToolBarCaption = "編集"
                .ShowToolBar(IMAGEKIT7Lib.EditToolBarModeConstants.EditToolBarShowConst)
                ' The timer starts polling the selected edit function; EndEdit stops it.
                Me.selFunctionTimer.Start()
            End With
            Me.UndoRedoButtonEnable(False, False)
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
        Finally
            ' The snapshot is taken in Finally so it exists even if reading the settings failed.
            ' EndEdit uses it as the pre-edit image for undo and then frees it.
            Me._escapeEditHandle = Me.CopyHandle(Me.mainImageKit.ImageHandle)
            Utils.ReleaseComObject(edit)
        End Try
    End Sub
    ''' <summary>
    ''' Closes the edit session. When EditStatus is true, undo and redo are freed, undo becomes a
    ''' copy of the pre-edit snapshot, Modify is called and _imageChanged is set. The view is then
    ''' redrawn with the stored mode and zoom. The toolbar's current settings are written back to
    ''' the keys BeginEdit reads, so the next session starts where this one ended. Finally frees
    ''' _escapeEditHandle.
    ''' </summary>
    Private Sub EndEdit()
        Dim methodName As String = Me.Name & ".EndEdit"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        Dim edit As IMAGEKIT7Lib.Edit = Nothing
        Try
            edit = Me.mainImageKit.Edit
            With edit
                If .EditStatus Then
                    Me.ClearHandle(Me._undoHandle)
                    Me.ClearHandle(Me._redoHandle)
                    ' Undo holds a copy of the BeginEdit snapshot, not the edited result; the
                    ' snapshot itself is freed in Finally.
                    Me._undoHandle = Me.CopyHandle(Me._escapeEditHandle)
                    .Modify()
                    Me._imageChanged = True
                End If
                Me.Disp(Me._showMode, Me._zoomRatio)
                Using config As New IniProfile(Me._systemDataFile)
                    config.ApplicationName = "ImageProperty"
                    config.KeyName = "EditBar.Left"
                    config.SetInteger(.ToolBarLeft)
                    config.KeyName = "EditBar.Top"
                    config.SetInteger(.ToolBarTop)
                    config.KeyName = "EditBar.ForeColor"
                    config.SetInteger(.ForeColor)
                    config.KeyName = "EditBar.BackColor"
                    config.SetInteger(.BackColor)
                    config.KeyName = "EditBar.FontName"
                    config.SetString(.FontName)
                    config.KeyName = "EditBar.FontSize"
                    config.SetInteger(.FontSize)
                    config.KeyName = "EditBar.FontBold"
                    ' Booleans are written as 0 or 1, which BeginEdit reads back with GetBoolean.
                    config.SetInteger(CInt(IIf(.FontBold = False, 0, 1)))
                    config.KeyName = "EditBar.FontItalic"
                    config.SetInteger(CInt(IIf(.FontItalic = False, 0, 1)))
                    config.KeyName = "EditBar.FontStrikeOut"
                    config.SetInteger(CInt(IIf(.FontStrikeOut = False, 0, 1)))
                    config.KeyName = "EditBar.FontUnderline"
                    config.SetInteger(CInt(IIf(.FontUnderline = False, 0, 1)))
                    config.KeyName = "EditBar.StampTransRed"
                    config.SetInteger(.StampTransRed)
                    config.KeyName = "EditBar.StampTransGreen"
                    config.SetInteger(.StampTransGreen)
                    config.KeyName = "EditBar.StampTransBlue"
                    config.SetInteger(.StampTransBlue)
                    config.KeyName = "EditBar.StampBmpFile"
                    config.SetString(.StampBmpFile)
                End Using
                .ShowToolBar(IMAGEKIT7Lib.EditToolBarModeConstants.EditToolBarHideConst)
                Me.selFunctionTimer.Stop()
            End With
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
        Finally
            Me.ClearHandle(Me._escapeEditHandle)
            Utils.ReleaseComObject(edit)
        End Try
    End Sub
    ''' <summary>
    ''' Polls the edit toolbar while the status is Editable and an image is loaded. The early exits
    ''' come before Stop, so the timer keeps ticking until editing begins. Inside, the timer is
    ''' stopped and then restarted in Finally, so a message box shown here is not re-entered by
    ''' further ticks. Selecting the stamp function opens and applies the stamp tool if the panel is
    ''' collapsed. If the stamp tool is already shown, the handler returns, and Finally still
    ''' restarts the timer. Any other function hides the current tool.
    ''' </summary>
    Private Sub selFunctionTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selFunctionTimer.Tick
        If Me._processStatus <> ImageDefine.ProcessStatusType.Editable Then Exit Sub
        If CanProcessing() = False Then Exit Sub
        Me.selFunctionTimer.Stop()
        Dim methodName As String = Me.Name & ".selFunctionTimer_Tick"
        Dim edit As IMAGEKIT7Lib.Edit = Nothing
        Try
            edit = Me.mainImageKit.Edit
            With edit
                If .Action = IMAGEKIT7Lib.SelEditFuncConstants.SelEditStampConst Then
                    ' If the panel shows a tool other than the stamp tool, neither branch runs,
                    ' and the handler continues to the stamp file check without opening the stamp
                    ' tool.
                    If Me.SplitContainer1.Panel2Collapsed = True Then
                        '未表示ならスタンプツール開く
                        Me.ImageToolVisible(True, Me._stampTool)
                        Me._stampTool.Apply()
                    ElseIf Me.toolPanel.Contains(Me._stampTool) = True Then
                        'スタンプツールがすでに表示されていれば何もしない
                        Exit Sub
                    End If
                    ' An empty StampBmpFile is not checked. Only a set path that no longer exists
                    ' triggers the message and OpenStamp.
                    If .StampBmpFile <> String.Empty Then
                        If System.IO.File.Exists(.StampBmpFile) = False Then
                            MessageBox.Show("スタンプ画像が見つかりません。ファイルを選択してください。", "画像編集", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Me._stampTool.OpenStamp()
                        End If
                    End If
                Else
                    Me.ImageToolVisible(False)
                End If
            End With
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
        Finally
            Utils.ReleaseComObject(edit)
            Me.selFunctionTimer.Start()
        End Try
    End Sub
    '△画像編集
    Protected Friend Sub SetRectDrawEnable(ByVal flg As Boolean, Optional ByVal flg2 As Boolean = False)
        ' Turns rectangle drawing on or off and sets RectDrawFix from flg2. MouseDragImage is
        ' always the opposite of flg. Refresh redraws at once so the change is visible. Unlike
        ' most methods here, errors are logged and rethrown, so callers see them.
        Dim methodName As String = Me.Name & ".SetRectDrawEnable"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        Try
            If CanProcessing() = False Then Exit Sub
            With Me.mainImageKit
                .RectDraw = flg
                .RectDrawFix = flg2
                'トリミング時はﾄﾞﾗｯｸﾞｲﾒｰｼﾞ禁止
                .MouseDragImage = Not flg

                .Refresh()
            End With
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' An image counts as loaded when ImageHandle or ImageKind is nonzero; with both 0, every
    ''' method guarded by this check returns early.
    ''' </summary>
    Protected Friend Function CanProcessing() As Boolean
        Dim methodName As String = Me.Name & ".CanProcessing"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        With Me.mainImageKit
            If .ImageHandle <> 0 OrElse .ImageKind <> 0 Then
                Return True
            End If
        End With
        Return False
    End Function
    '/▽連続自動処理。リサイズ/ウォーターマーク
    Private Sub AutoProcessing()
        ' Runs the automatic resize and then the watermark as one operation. The image before both
        ' steps is copied first. If either step reports a change, undo is replaced by that copy,
        ' overriding the undo that Resizing set, so one undo reverts both steps. The temporary
        ' copy is freed in Finally, and errors are logged and rethrown.
        Dim methodName As String = Me.Name & ".AutoProcessing"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        Dim secondLevelUndoHandle As Integer = 0
        Dim imageChanged As Boolean = False
        Try
            If CanProcessing() = False Then Exit Sub
            secondLevelUndoHandle = Me.CopyHandle(Me.mainImageKit.ImageHandle)
            ' Or, not OrElse, is used, so the watermark step is still evaluated after a successful
            ' resize.
            imageChanged = imageChanged Or Me.AutoResizing()
            imageChanged = imageChanged Or Me.AutoSetWatermark()
            If imageChanged Then
                Me.ClearHandle(Me._undoHandle)
                Me.ClearHandle(Me._redoHandle)
                Me._undoHandle = Me.CopyHandle(secondLevelUndoHandle)
            End If
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
            Throw ex
        Finally
            Me.ClearHandle(secondLevelUndoHandle)
        End Try
    End Sub
    ''' <summary>
    ''' Returns False without work when no image is loaded or ResizeSet(m_index) returns False. When
    ''' CanResize(True) allows it, the size from GetRegion(False) is passed to Resizing, starting
    ''' from the source image if the tool's source check box is ticked. _imageChanged becomes
    ''' IsChanged() or the resize result. The resize tool is applied even when no resize ran, and
    ''' the elapsed time is logged in Finally.
    ''' </summary>
    Private Function AutoResizing() As Boolean
        Dim methodName As String = Me.Name & ".AutoResizing"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        Const negativeResult As Boolean = False
        Dim sw As New Stopwatch
        Try
            If CanProcessing() = False Then Return negativeResult
            If Me._resizeSettingTool.ResizeSet(m_index) = False Then Return negativeResult
            sw.Start()
            Dim resizeResult As Boolean = False
            If Me._resizeTool.CanResize(True) Then
                Dim resizeBasePoint As Size
                resizeBasePoint = Me._resizeTool.GetRegion(False)
                Dim sourceResize = Me._resizeTool.sourceCheckBox.Checked
                resizeResult = Me.Resizing(resizeBasePoint.Width, resizeBasePoint.Height, sourceResize)
                Me._imageChanged = Me.IsChanged() Or resizeResult
            End If
            Me._resizeTool.Apply()
            Return resizeResult
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
            Throw ex
        Finally
            sw.Stop()
            Logger.LogWrite(methodName & String.Format("-ElapsedMilliseconds {0}", sw.ElapsedMilliseconds), Logger.MessageType.Debug, Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Returns False without work when no image is loaded or SecretSet(m_index) returns False.
    ''' Otherwise it applies the secret tool and passes its text, level and font to SetWatermark.
    ''' _imageChanged becomes IsChanged() or the watermark result. Rectangle drawing is turned off
    ''' only when SetWatermark returns normally, and the elapsed time is logged in Finally.
    ''' </summary>
    Private Function AutoSetWatermark() As Boolean
        Dim methodName As String = Me.Name & ".AutoSetWatermark"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        Const negativeResult As Boolean = False
        Dim sw As New Stopwatch
        Try
            If CanProcessing() = False Then Return negativeResult
            If Me._secretSettingTool.SecretSet(m_index) = False Then Return negativeResult
            sw.Start()
            Me._secretTool.Apply()
            Dim watermarkResult As Boolean = False

            Dim sStr As String = Me._secretTool.stringTextBox.Text
            Dim nLev As Integer = Me._secretTool.GetLevel()
            Dim font As Font = Me._secretTool.SecretFont
            watermarkResult = Me.SetWatermark(sStr, nLev, font)
            Me._imageChanged = Me.IsChanged() Or watermarkResult
            Me.SetRectDrawEnable(False)
            Return watermarkResult
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
            Throw ex
        Finally
            sw.Stop()
            Logger.LogWrite(methodName & String.Format("-ElapsedMilliseconds {0}", sw.ElapsedMilliseconds), Logger.MessageType.Debug, Nothing)
        End Try
    End Function

    '/▽縦横の解像度が異なる画像を同じ解像度に補正する(読み出しはファイルオープン時に行う)
    Private Sub OpenAdjustDpi()
        ' Runs only when both DPI values are nonzero and differ; equal values or a 0 on either
        ' axis leave the image untouched.
        Dim methodName As String = Me.Name & ".OpenAdjustDpi"
        Logger.LogWrite(methodName, Logger.MessageType.Debug, Nothing)
        With Me.mainImageKit
            .LayerNo = -1
            If .Xdpi = .Ydpi Or .Xdpi = 0 Or .Ydpi = 0 Then Exit Sub

            ' w and h start as the current pixel size; after AdjustDpiSize, which also returns the
            ' common DPI, they are given to Resizing as the target size.
            Dim w As Long = .ImageWidth, h As Long = .ImageHeight
            Dim dpi As Integer = ImageMaker.AdjustDpiSize(.Xdpi, .Ydpi, w, h)

            ' With source False, the resize works on the current image. _sourceHandle is then
            ' refreshed so that later source-based resizes start from the corrected image.
            If Me.Resizing(w, h, False) Then
                ' Reached only when Resizing succeeds. Both axes then get the single DPI and
                ' SetDpi is called. If Resizing fails, for example because the target exceeds
                ' 4096, the DPI stays unequal after its own message box.
                .Xdpi = dpi : .Ydpi = dpi : .SetDpi()
                Me._sourceSize = New Size(.ImageWidth, .ImageHeight)
                Me.ClearHandle(Me._sourceHandle)
                Me._sourceHandle = Me.CopyHandle(.ImageHandle)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Resizes the displayed image to width by height and returns True on success. Each axis must
    ''' be 1 to 4096, so 5000 by 300 is refused with a message and nothing changes. With source True
    ''' the resize starts from a copy of _sourceHandle, so repeated resizes each begin from the
    ''' source image. On success redo is cleared and undo becomes the pre-resize image, or the
    ''' source image when source is True. Each failure path shows a message box and returns False.
    ''' </summary>
    Protected Friend Function Resizing(ByVal width As Integer, ByVal height As Integer, ByVal source As Boolean) As Boolean
        Dim methodName As String = Me.Name & ".Resizing"
        Dim paramInfo As String = String.Format("-width {0}, height {1}, source {2}", width, height, source)
        Logger.LogWrite(methodName & paramInfo, Logger.MessageType.Debug, Nothing)
        '▽リサイズ
        Const negativeResult As Boolean = False
        If CanProcessing() = False Then
            MessageBox.Show("編集可能な画像が読み込まれていません。", "リサイズ実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return negativeResult
        End If

        Dim effect As IMAGEKIT7Lib.Effect = Nothing
        Dim resizeUndoHandle As Integer = 0
        Dim sw As New Stopwatch
        Try
            effect = Me.mainImageKit.Effect
            sw.Start()
            With Me.mainImageKit
                .LayerNo = -1
                ' The size checks come before any image copy, so the Finally block only releases
                ' the effect object here.
                If width <= 0 OrElse height <= 0 Then
                    MessageBox.Show("1ピクセルを下回るリサイズは実行できません。", "リサイズ実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                If width > 4096 OrElse height > 4096 Then
                    MessageBox.Show("4096ピクセルを超えるリサイズは実行できません。", "リサイズ実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                ' This snapshot is used to roll back on failure and as undo for a non-source
                ' resize. Finally frees it. On the failure paths RestoreHandle zeroes it first, so
                ' it is freed once.
                resizeUndoHandle = Me.CopyHandle(.ImageHandle)
                If source Then
                    ' The control gets a copy of the source, so _sourceHandle itself is never
                    ' resized.
                    .ImageHandle = Me.CopyHandle(Me._sourceHandle)
                End If
                ' On a False result the error code from ErrorStatus is shown, the pre-resize
                ' snapshot is put back and the view is redrawn.
                If effect.Resize(width, height, True) = False Then
                    MessageBox.Show("リサイズ実行時にエラーが発生しました。" & vbNewLine & "エラーコード:" & .ErrorStatus.ToString, "リサイズ実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Me.RestoreHandle(resizeUndoHandle)
                    Me.Disp(Me._showMode, Me._zoomRatio)
                    Return negativeResult
                End If
                Me.ClearHandle(Me._undoHandle)
                Me.ClearHandle(Me._redoHandle)
                If source = True Then
                    Me._undoHandle = Me.CopyHandle(Me._sourceHandle)
                Else
                    Me._undoHandle = Me.CopyHandle(resizeUndoHandle)
                End If

                ' Redisplay reuses the stored mode and zoom and re-applies the resize and trim
                ' tools to the new size.
                Me.Disp(Me._showMode, Me._zoomRatio)
                Return True
            End With
        Catch ex As Exception
            Logger.LogWrite(methodName, Logger.MessageType.Err, ex)
            MessageBox.Show("リサイズ実行時にエラーが発生しました。" & vbNewLine & ex.Message, "リサイズ実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.RestoreHandle(resizeUndoHandle)
            Me.Disp(Me._showMode, Me._zoomRatio)
            Return negativeResult
        Finally
            ' Runs on every path, including the early returns, so the snapshot and the effect COM
            ' object never outlive the call.
            Me.ClearHandle(resizeUndoHandle)
            Utils.ReleaseComObject(effect)
            sw.Stop()
            Logger.LogWrite(methodName & String.Format("-ElapsedMilliseconds {0}", sw.ElapsedMilliseconds), Logger.MessageType.Debug, Nothing)
        End Try
        '△リサイズ
    End Function
End Class

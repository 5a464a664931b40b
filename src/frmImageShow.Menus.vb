' Menu and toolbar handlers for the image viewer form: file actions (save options, delete, print,
' shell properties, open in an external program), undo/redo/rollback, switching between the
' editing tools, zoom, grid and pan window, plus the file-open helpers. Nearly every tool handler
' follows the same order: gate with CanProcessing, return if that tool's state is already active,
' end inline editing or hide the region rectangle, show the tool panel, set _processStatus, then
' call the tool's Apply. _processStatus is the shared state that decides what has to be torn down
' before the next mode starts. editableTimer polls IsChanged, the undo/redo handles and the loaded
' image to enable or disable menus, so the handlers only change state and leave the menu enabling
' to the timer. Undo, Redo and refresh swap image handles between mainImageKit, _undoHandle,
' _redoHandle and _originalHandle.
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Imports IMAGEKIT7Lib

Imports RL3.Windows.Forms

Partial Public Class frmImageShow
    Inherits System.Windows.Forms.Form

#Region "コンポーネントの宣言"

#End Region


#Region "変数定義"

	'オリジナルイメージファイル
	'オリジナルデータのハンドル
	'アンドゥー時の旧データのハンドル
	'リドゥー時の旧データのハンドル
	'表示モード
	'表示倍率
	'表示倍率インデックス
	'処理状態
	'ニューオープンフラグ
	'	初期表示＝False / ファイル呼び処理後やスクロールバー操作に関係なく常時更新したい情報
	'イメージ更新フラグ
	'	初期表示＝False / 更新後の戻る処理向けに有効
	'一時フォルダで開かれたか
	'PANウィンドウ表示中か


	'回転処理
	'効果処理
	'二次元コード処理
	'サイズ変更
	'回転
	'保存オプション
	'切抜き実行
	'トリミング処理
	'コメント操作
	'コメント設定
	'サイズ変更設定
	'切抜設定

#End Region


	''' <summary>
	''' Opens the save-options panel. Unlike the other tools it leaves _processStatus at DispOnly,
	''' so after this handler no edit or region mode stays active.
	''' </summary>
	Private Sub saveOptionMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saveOptionMenuItem.Click
		Logger.LogWrite(Name & ".saveOptionMenuItem_Click", Logger.MessageType.Debug)

		'======================
		'編集可否判定
		If Not CanProcessing() Then Return
		' Already showing the save options panel: nothing to do, and Apply is not run a second
		' time.
		If toolPanel.Contains(_saveOptionTool) Then Return

		' Tears down whichever mode is active so it cannot stay live under the save options panel.
		Select Case _processStatus
			Case ImageDefine.ProcessStatusType.Editable
				'編集中の場合は編集を終了しておく
				EndEdit()

			Case ImageDefine.ProcessStatusType.Trim, _
			 ImageDefine.ProcessStatusType.Secret
				'領域指定中の場合は領域指定を非表示にしておく
				SetRectDrawEnable(FALSE, FALSE)
		End Select

		'======================
		'処理開始
		ImageToolVisible(TRUE, _saveOptionTool)
		_processStatus = ImageDefine.ProcessStatusType.DispOnly
		_saveOptionTool.Apply()
	End Sub


	''' <summary>
	''' Deletes the image file on disk after confirmation, removes its management record, and closes
	''' the form with a Delete result. If the file no longer exists, nothing is deleted and the form
	''' stays open, but editing has still been ended.
	''' </summary>
	Private Sub deleteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Logger.LogWrite(Name & ".deleteMenuItem_Click", Logger.MessageType.Debug)


		If _processStatus = ImageDefine.ProcessStatusType.Editable Then
			'編集中の場合は編集を終了しておく
			EndEdit()
		End If

		_processStatus = ImageDefine.ProcessStatusType.DispOnly

		Dim originalImage As String = FileName
		' Both the dialog and the deletion are skipped when the path does not exist.
		If System.IO.File.Exists(originalImage) Then

			Dim result As System.Windows.Forms.DialogResult = MessageBox.Show("画像ファイルを削除します。よろしいですか？", _
																									 "ファイル削除", _
																									MessageBoxButtons.OKCancel, _
																									MessageBoxIcon.Question, _
																									MessageBoxDefaultButton.Button2)
			If result = System.Windows.Forms.DialogResult.OK Then

				'ファイルの属性を読み取り専用属性を0にして前の画像を削除
				Dim fa As IO.FileAttributes
				' The ReadOnly bit is cleared because File.Delete refuses read-only files. Every
				' other attribute keeps its value, since only that one bit is masked out.
				fa = IO.File.GetAttributes(originalImage)
				fa = fa And Not System.IO.FileAttributes.ReadOnly
				IO.File.SetAttributes(originalImage, fa)

				IO.File.Delete(originalImage)

				'画像管理情報を更新
				Dim makerCls As New ImageMaker
				With makerCls
					' m_index is split on commas, so "3,7" gives the array {"3","7"} and a single
					' value gives a one-element array.
					.ChangeNumber = Split(m_index, ",")
					.ImageRecordDelete()
				End With

				'削除後は画面を閉じて一覧画面へ戻る
				_imageChanged = False
				_imageNewOpend = False
				_dialogResult = ImageDefine.ImageShowResult.Delete
				Close()

			End If
		End If
	End Sub


	''' <summary>
	''' Ends inline editing first so that whatever was drawn is part of the image that Print
	''' outputs.
	''' </summary>
	Private Sub printMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Logger.LogWrite(Name & ".printMenuItem_Click", Logger.MessageType.Debug)

		If _processStatus = ImageDefine.ProcessStatusType.Editable Then
			'編集中の場合は編集を終了しておく
			EndEdit()
		End If

		_processStatus = ImageDefine.ProcessStatusType.DispOnly

		Print()
	End Sub


	''' <summary>
	''' Shows the Windows Shell properties dialog for the original file by calling ShellExecuteEx
	''' with the "properties" verb.
	''' </summary>
	Private Sub propertyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles propertyMenuItem.Click
		Logger.LogWrite(Name & ".propertyMenuItem_Click", Logger.MessageType.Debug)

		Try
			Dim sei As New SHELLEXECUTEINFO
			' ShellExecuteEx requires cbSize to equal the structure size, so it is taken from the
			' marshalled layout of SHELLEXECUTEINFO.
			sei.cbSize = Marshal.SizeOf(sei)
			sei.lpVerb = "properties"
			sei.lpFile = _originalFile
			sei.nShow = 5                            ' SHOW
			sei.fMask = &HC                          ' SEE_MASK_INVOKEIDLIST

			' On failure the Win32 error code is turned into a readable message that is both
			' logged and shown. Any other exception is only logged and the user sees nothing.
			If Not ShellExecuteEx(sei) Then
				Dim winEx As New Win32Exception(Marshal.GetLastWin32Error())
				Logger.LogWrite(Name & ".propertyMenuItem_Click", Logger.MessageType.Err, winEx)

				MessageBox.Show(winEx.Message, Name, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
			End If

		Catch ex As Exception
			Logger.LogWrite(Name & ".propertyMenuItem_Click", Logger.MessageType.Err, ex)
		End Try
	End Sub


	Private Sub closeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Logger.LogWrite(Name & ".closeMenuItem_Click", Logger.MessageType.Debug)

		Close()
	End Sub


	''' <summary>
	''' Reports unsaved changes. It is true when a committed operation set _imageChanged, or when
	''' the ImageKit Edit object reports pending edits (EditStatus).
	''' </summary>
	Protected Friend Function IsChanged() As Boolean
		Dim editObj As Edit = Nothing

		' The Edit COM object is released in Finally, so it is freed on the Return path and when
		' the property read throws.
		Try
			editObj = mainImageKit.Edit

			'イメージ更新フラグ有効か編集モードが有リの場合に更新があることとする
			Return _imageChanged Or editObj.EditStatus

		Finally
			Utils.ReleaseComObject(editObj)
		End Try
	End Function


	''' <summary>
	''' Stops at entry and restarts at exit, so the next interval is measured from the end of this
	''' refresh of menu and button states.
	''' </summary>
	Private Sub editableTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editableTimer.Tick
		editableTimer.Stop()

		'画像ファイルの更新があった場合、操作メニューの表示を切り替える
		saveMenuItem.Enabled = IsChanged() Or _imageNewOpend
		saveToolButton.Enabled = IsChanged() Or _imageNewOpend
		' Rolling back only makes sense when something differs from the loaded image, so
		' _imageNewOpend is not considered here.
		refreshMenuItem.Enabled = IsChanged()

		' During inline editing the undo/redo buttons are left alone. A zero handle means an empty
		' buffer, so an example with _undoHandle=0 and _redoHandle≠0 enables only redo.
		If _processStatus <> ImageDefine.ProcessStatusType.Editable Then
			'編集処理を行っていない場合はやり直し・元へ戻すを切り替える
			Dim undoflg As Boolean = _undoHandle <> 0
			Dim redoflg As Boolean = _redoHandle <> 0
			UndoRedoButtonEnable(undoflg, redoflg)
		End If

		With mainImageKit
			'画像が開かれている場合に保存処理が可能とする
			Dim saveFlg As Boolean = .ImageHandle <> 0 Or .ImageKind <> 0

			'ストックオンリー権限の場合は常に保存不可とする
			If CommandLineControl.cmbInfo.IsStockOnlyAuthrority Then saveFlg = False

			' A stock-only authority overrides an open image, so Save As is disabled whatever the
			' image state.
			saveAsMenuItem.Enabled = saveFlg
		End With


		' Keeps the menu check in step when the pan window has been closed some other way than
		' through this menu.
		If Not _onPanWindow Then panMenuItem.Checked = FALSE

		editableTimer.Start()
	End Sub

#Region "やり直し・元へ戻す操作"

	''' <summary>
	''' Mirrors the undo/redo availability onto the menu and onto the undo/redo buttons of the seven
	''' image tool panels, whether or not each panel is currently visible. The comment, setting and
	''' save-option tools are not touched.
	''' </summary>
	Private Sub UndoRedoButtonEnable(ByVal undoflg As Boolean, ByVal redoflg As Boolean)

		'元へ戻す・やり直しのメニュー操作切り替え
		undoMenuItem.Enabled = undoflg
		redoMenuItem.Enabled = redoflg

		'--------------------
		'処理中のサブコントロールのボタンを操作
		With _resizeTool
			.undoToolButton.Enabled = undoflg
			.redoToolButton.Enabled = redoflg
		End With

		With _trimTool
			.undoToolButton.Enabled = undoflg
			.redoToolButton.Enabled = redoflg
		End With

		With _rotateTool
			.undoToolButton.Enabled = undoflg
			.redoToolButton.Enabled = redoflg
		End With

		With _secretTool
			.undoToolButton.Enabled = undoflg
			.redoToolButton.Enabled = redoflg
		End With

		With _effectTool
			.undoToolButton.Enabled = undoflg
			.redoToolButton.Enabled = redoflg
		End With

		With _compassTool
			.undoToolButton.Enabled = undoflg
			.redoToolButton.Enabled = redoflg
		End With

		With _qrcodeTool
			.undoToolButton.Enabled = undoflg
			.redoToolButton.Enabled = redoflg
		End With

	End Sub


	Private Sub undoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles undoMenuItem.Click
		Logger.LogWrite(Name & ".undoMenuItem_Click", Logger.MessageType.Debug)

		Undo()
	End Sub


	Private Sub redoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles redoMenuItem.Click
		Logger.LogWrite(Name & ".redoMenuItem_Click", Logger.MessageType.Debug)

		Redo()
	End Sub


	''' <summary>
	''' Afterwards the image that was current is available for Redo. Any earlier redo content is
	''' discarded first, so only one step is kept in each direction.
	''' </summary>
	Protected Friend Sub Undo()
		Logger.LogWrite(Name & ".Undo", Logger.MessageType.Debug)

		'現在のイメージをリドゥバッファへ退避し、アンドゥバッファのイメージへ戻す
		ClearHandle(_redoHandle)
		' The current image goes into the redo buffer before the undo image is restored, because
		' restoring replaces mainImageKit's current image.
		_redoHandle = CopyHandle(mainImageKit.ImageHandle)
		RestoreHandle(_undoHandle)

		' Marked as changed because the displayed image no longer matches the last saved or loaded
		' state. The same mode and zoom are then redrawn, so the view does not jump.
		_imageChanged = True
		Disp(_showMode, _zoomRatio)
	End Sub


	''' <summary>
	''' Mirror of Undo: discards the old undo buffer, moves the current image into it and brings
	''' back the redo image.
	''' </summary>
	Protected Friend Sub Redo()
		Logger.LogWrite(Name & ".Redo", Logger.MessageType.Debug)

		'現在のイメージをアンドゥバッファへ退避し、リドゥバッファのイメージへ進める
		ClearHandle(_undoHandle)
		_undoHandle = CopyHandle(mainImageKit.ImageHandle)
		RestoreHandle(_redoHandle)

		_imageChanged = True
		Disp(_showMode, _zoomRatio)
	End Sub


	''' <summary>
	''' Rolls the image back to the state it was in when loaded, discarding every edit and both undo
	''' buffers. Confirmation is only asked for when IsChanged reports changes.
	''' </summary>
	Private Sub refreshMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles refreshMenuItem.Click
		Logger.LogWrite(Name & ".refreshMenuItem_Click", Logger.MessageType.Debug)

		'======================
		'編集可否判定
		If Not CanProcessing() Then Return

		'処理中の場合は内容を破棄しても良いか確認を求める
		If IsChanged() Then
			Dim result As System.Windows.Forms.DialogResult = MessageBox.Show( _
					 "画像イメージを読み込み時の状態に戻します。" & vbCrLf & vbCrLf & _
					 "直前まで行っていた変更内容は全て破棄されます。" & vbCrLf & _
					 "よろしいですか？", _
					 "画像イメージのロールバック", _
					 MessageBoxButtons.YesNo, _
					 MessageBoxIcon.Question, _
					 MessageBoxDefaultButton.Button2)
			If result = System.Windows.Forms.DialogResult.No Then Return
		End If

		'======================
		'処理開始
		Select Case _processStatus
			Case ImageDefine.ProcessStatusType.Editable
				'編集中の場合は編集を終了しておく
				EndEdit()

			Case ImageDefine.ProcessStatusType.Trim, _
			 ImageDefine.ProcessStatusType.Secret
				'領域指定中の場合は領域指定を非表示にしておく
				SetRectDrawEnable(FALSE, FALSE)
		End Select

		' With Nothing as the tool, the tool panel is hidden and no new tool is shown.
		ImageToolVisible(FALSE, Nothing)
		_processStatus = ImageDefine.ProcessStatusType.DispOnly

		'アンドゥー・元へ戻すを初期化（イメージ更新扱いにする）
		ClearHandle(_undoHandle)
		ClearHandle(_redoHandle)

		'イメージ更新フラグをオフとしておく
		_imageChanged = False

		'オリジナルのイメージデータをコピー
		mainImageKit.ImageHandle = CopyHandle(_originalHandle)

		'オリジナルサイズで再表示
		Disp(_showMode, _zoomRatio, FALSE, FALSE)

	End Sub

#End Region

	''' <summary>
	''' Menu and toolbar button share one set of item instances, which is why both lists are cleared
	''' before the items are added to the list the user is opening.
	''' </summary>
	Private Sub imageMenuItem_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			'項目の展開タイミングで内容を追加
			Dim mnuItem As ToolStripDropDownItem = DirectCast(sender, ToolStripDropDownItem)
			' Rebuilt on every hover. The same item instances are re-added, so their handlers and
			' check states are kept.
			' Mono は項目を加えた先の一覧へ移さない(元の一覧に残る)ので、メニューとボタンの両方を空にしてから加える
			imageMenuItem.DropDownItems.Clear()
			imageToolButton.DropDownItems.Clear()
			mnuItem.DropDownItems.AddRange(New ToolStripItem() {editToolMenuItem, _
                                          imageSeparator1, _
                                          resizeMenuItem, _
                                          trimMenuItem, _
                                          rotateMenuItem, _
                                          secretMenuItem, _
                                          imageSeparator2, _
                                          commentMenuItem, _
                                          commentSettingMenuItem, _
                                          imageSeparator3, _
                                          resizeSettingMenuItem, _
                                          secretSettingMenuItem})
			' Focus is taken back only while the form is enabled.
			If Enabled Then Focus()

		Catch ex As Exception
			Logger.LogWrite(Name & ".imageMenuItem_MouseEnter", Logger.MessageType.Err, ex)
		End Try
	End Sub

	''' <summary>
	''' Switches to inline editing on the image. Clicking it again while already editing does
	''' nothing, and an active region rectangle is hidden before BeginEdit.
	''' </summary>
	Private Sub editToolMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editToolMenuItem.Click
		Logger.LogWrite(Name & ".editToolMenuItem_Click", Logger.MessageType.Debug)

		'======================
		'編集可否判定
		If Not CanProcessing() Then Return

		Select Case _processStatus
			Case ImageDefine.ProcessStatusType.Editable
				Return

			Case ImageDefine.ProcessStatusType.Trim, _
			 	ImageDefine.ProcessStatusType.Secret
				'領域指定中の場合は領域指定を非表示にしておく
				SetRectDrawEnable(FALSE, FALSE)
		End Select


		'======================
		'処理開始
		ImageToolVisible(FALSE, Nothing)

		'編集開始指定
		BeginEdit()

		' The state is set after BeginEdit, so other handlers see Editable only once editing has
		' actually started.
		_processStatus = ImageDefine.ProcessStatusType.Editable
	End Sub

	''' <summary>
	''' Opens the resize panel. It ends editing or hides a region first, and a second click while
	''' already resizing does nothing.
	''' </summary>
	Private Sub resizeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles resizeMenuItem.Click
		Logger.LogWrite(Name & ".resizeMenuItem_Click", Logger.MessageType.Debug)

		'======================
		'編集可否判定
		If Not CanProcessing() Then Return

		Select Case _processStatus
			Case ImageDefine.ProcessStatusType.Resize
				Return

			Case ImageDefine.ProcessStatusType.Editable
				'編集中の場合は編集を終了しておく
				EndEdit()

			Case ImageDefine.ProcessStatusType.Trim, _
			 ImageDefine.ProcessStatusType.Secret
				'領域指定中の場合は領域指定を非表示にしておく
				SetRectDrawEnable(FALSE, FALSE)
		End Select

		'======================
		'処理開始
		ImageToolVisible(TRUE, _resizeTool)
		_processStatus = ImageDefine.ProcessStatusType.Resize

		_resizeTool.Apply()
	End Sub

	''' <summary>
	''' Opens the trim panel with an empty region and the rectangle tool selected. The Select has no
	''' case for Secret, because region drawing is switched back on for trimming just below anyway.
	''' </summary>
	Private Sub trimMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trimMenuItem.Click
		Logger.LogWrite(Name & ".trimMenuItem_Click", Logger.MessageType.Debug)

		'======================
		'編集可否判定
		If Not CanProcessing() Then Return

		Select Case _processStatus
			Case ImageDefine.ProcessStatusType.Trim
				Return

			Case ImageDefine.ProcessStatusType.Editable
				'編集中の場合は編集を終了しておく
				EndEdit()
		End Select

		'======================
		'処理開始
		ImageToolVisible(TRUE, _trimTool)
		' The state is set before region drawing is enabled and the trim region reset, so those
		' calls run with Trim already current.
		_processStatus = ImageDefine.ProcessStatusType.Trim

		'領域指定開始
		SetRectDrawEnable(TRUE, FALSE)

		'トリミング領域を初期化
		_trimTool.SetTrimRegion(New Rectangle(0, 0, 0, 0))

		'初期モードへ切り替え
		_trimTool.rectToolButton.Checked = TRUE

		_trimTool.Apply()
	End Sub

	''' <summary>
	''' Opens the rotate panel and follows the same tear-down order as resize.
	''' </summary>
	Private Sub rotateMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rotateMenuItem.Click
		Logger.LogWrite(Name & ".rotateMenuItem_Click", Logger.MessageType.Debug)

		'======================
		'編集可否判定
		If Not CanProcessing() Then Return

		Select Case _processStatus
			Case ImageDefine.ProcessStatusType.Rotate
				Return

			Case ImageDefine.ProcessStatusType.Editable
				'編集中の場合は編集を終了しておく
				EndEdit()

			Case ImageDefine.ProcessStatusType.Trim, _
			 ImageDefine.ProcessStatusType.Secret
				'領域指定中の場合は領域指定を非表示にしておく
				SetRectDrawEnable(FALSE, FALSE)
		End Select

		'======================
		'処理開始
		ImageToolVisible(TRUE, _rotateTool)
		_processStatus = ImageDefine.ProcessStatusType.Rotate

		_rotateTool.Apply()
	End Sub

	''' <summary>
	''' Opens the secret (region) panel. Coming from Trim, the region drawing is left as it is, and
	''' only inline editing is ended.
	''' </summary>
	Private Sub secretMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles secretMenuItem.Click
		Logger.LogWrite(Name & ".secretMenuItem_Click", Logger.MessageType.Debug)

		'======================
		'編集可否判定
		If Not CanProcessing() Then Return

		Select Case _processStatus
			Case ImageDefine.ProcessStatusType.Secret
				Return

			Case ImageDefine.ProcessStatusType.Editable
				'編集中の場合は編集を終了しておく
				EndEdit()
		End Select

		'======================
		'処理開始
		ImageToolVisible(TRUE, _secretTool)
		_processStatus = ImageDefine.ProcessStatusType.Secret

		_secretTool.Apply()
	End Sub
	''' <summary>
	''' Opens the comment panel. The comment and setting handlers have no CanProcessing gate, unlike
	''' the image-changing tools above.
	''' </summary>
	Private Sub commentMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles commentMenuItem.Click
		Logger.LogWrite(Name & ".CommentMenuItem_Click", Logger.MessageType.Debug)

		Select Case _processStatus
			Case ImageDefine.ProcessStatusType.Comment
				Return

			Case ImageDefine.ProcessStatusType.Editable
				'編集中の場合は編集を終了しておく
				EndEdit()

			Case ImageDefine.ProcessStatusType.Trim, _
			 ImageDefine.ProcessStatusType.Secret
				'領域指定中の場合は領域指定を非表示にしておく
				SetRectDrawEnable(FALSE, FALSE)
		End Select

		'======================
		'処理開始
		ImageToolVisible(TRUE, _commentTool)
		_processStatus = ImageDefine.ProcessStatusType.Comment

		_commentTool.Apply()
	End Sub

	''' <summary>
	''' Opens the comment settings panel and follows the same tear-down order as the other tools.
	''' </summary>
	Private Sub commentSettingMenuitem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles commentSettingMenuItem.Click

		Logger.LogWrite(Name & ".CommentSettingMenuitem_Click", Logger.MessageType.Debug)

		Select Case _processStatus
			Case ImageDefine.ProcessStatusType.CommentSetting
				Return

			Case ImageDefine.ProcessStatusType.Editable
				'編集中の場合は編集を終了しておく
				EndEdit()

			Case ImageDefine.ProcessStatusType.Trim, _
			 ImageDefine.ProcessStatusType.Secret
				'領域指定中の場合は領域指定を非表示にしておく
				SetRectDrawEnable(FALSE, FALSE)
		End Select

		'======================
		'処理開始
		ImageToolVisible(TRUE, _commentSettingTool)
		_processStatus = ImageDefine.ProcessStatusType.CommentSetting

		_commentSettingTool.Apply()
	End Sub

	''' <summary>
	''' Opens the resize settings panel.
	''' </summary>
	Private Sub resizeSettingMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles resizeSettingMenuItem.Click
		Logger.LogWrite(Name & ".resizeSettingMenuItem_Click", Logger.MessageType.Debug)

		Select Case _processStatus
			Case ImageDefine.ProcessStatusType.ResizeSetting
				Return

			Case ImageDefine.ProcessStatusType.Editable
				'編集中の場合は編集を終了しておく
				EndEdit()

			Case ImageDefine.ProcessStatusType.Trim, _
			 ImageDefine.ProcessStatusType.Secret
				'領域指定中の場合は領域指定を非表示にしておく
				SetRectDrawEnable(FALSE, FALSE)
		End Select

		'======================
		'処理開始
		ImageToolVisible(TRUE, _resizeSettingTool)
		_processStatus = ImageDefine.ProcessStatusType.ResizeSetting

		_resizeSettingTool.Apply()
	End Sub

	''' <summary>
	''' Opens the secret settings panel.
	''' </summary>
	Private Sub secretSettingMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles secretSettingMenuItem.Click
		Logger.LogWrite(Name & ".selectSettingMenuItem_Click", Logger.MessageType.Debug)

		Select Case _processStatus
			Case ImageDefine.ProcessStatusType.SecretSetting
				Return

			Case ImageDefine.ProcessStatusType.Editable
				'編集中の場合は編集を終了しておく
				EndEdit()

			Case ImageDefine.ProcessStatusType.Trim, _
			 ImageDefine.ProcessStatusType.Secret
				'領域指定中の場合は領域指定を非表示にしておく
				SetRectDrawEnable(FALSE, FALSE)
		End Select

		'======================
		'処理開始
		ImageToolVisible(TRUE, _secretSettingTool)
		_processStatus = ImageDefine.ProcessStatusType.SecretSetting

		_secretSettingTool.Apply()
	End Sub

#Region "表示倍率操作"

	''' <summary>
	''' Same shared-item rebuild as the image menu, this time for the zoom entries.
	''' </summary>
	Private Sub zoomMenuItem_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Try
			'項目の展開タイミングで内容を追加
			Dim mnuItem As ToolStripDropDownItem = DirectCast(sender, ToolStripDropDownItem)
			' Mono は項目を加えた先の一覧へ移さない(元の一覧に残る)ので、メニューとボタンの両方を空にしてから加える
			zoomMenuItem.DropDownItems.Clear()
			zoomToolButton.DropDownItems.Clear()
			mnuItem.DropDownItems.AddRange(New ToolStripItem() {zoomScaleMenuItem, _
                                          zoomWidthMenuItem, _
                                          zoomHeightMenuItem, _
                                          zoomSeparator1, _
                                          ratio800MenuItem, _
                                          ratio600MenuItem, _
                                          ratio400MenuItem, _
                                          ratio200MenuItem, _
                                          ratio100MenuItem, _
                                          ratio075MenuItem, _
                                          ratio050MenuItem, _
                                          ratio025MenuItem})
			If Enabled Then Focus()
		Catch ex As Exception
			Logger.LogWrite(Name & ".zoomMenuItem_MouseEnter", Logger.MessageType.Err, ex)
		End Try

	End Sub

	''' <summary>
	''' Each click on the zoom button moves to the next entry of a fixed cycle: 1 fit whole, 2 fit
	''' width, 3 fit height, then 4–11 for 800% down to 25%. The numbering matches the values
	''' zoomChangeMenuItem_Click writes back into _zoomCount, so the cycle continues from whatever
	''' entry was last chosen.
	''' </summary>
	Private Sub zoomToolButton_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles zoomToolButton.ButtonClick
		Logger.LogWrite(Name & ".zoomToolButton_ButtonClick", Logger.MessageType.Debug)

		'表示倍率操作
		_zoomCount += 1
		' After 11 (25%) the cycle wraps to 1 (fit whole).
		If _zoomCount > 11 Then _zoomCount = 1

		' While the pan window is open the fit modes are skipped. For example, at 11 a click gives
		' 12, which wraps to 1 and is then raised to 4, so the view shows 800%.
		If _onPanWindow Then
			If _zoomCount < 4 Then _zoomCount = 4
		End If

		Select Case _zoomCount
			Case 1
				zoomScaleMenuItem.PerformClick()
			Case 2
				zoomWidthMenuItem.PerformClick()
			Case 3
				zoomHeightMenuItem.PerformClick()
			Case 4
				ratio800MenuItem.PerformClick()
			Case 5
				ratio600MenuItem.PerformClick()
			Case 6
				ratio400MenuItem.PerformClick()
			Case 7
				ratio200MenuItem.PerformClick()
			Case 8
				ratio100MenuItem.PerformClick()
			Case 9
				ratio075MenuItem.PerformClick()
			Case 10
				ratio050MenuItem.PerformClick()
			Case 11
				ratio025MenuItem.PerformClick()
		End Select

	End Sub

	''' <summary>
	''' Handles a zoom entry like a radio group: exactly one entry ends up checked, and the image is
	''' redrawn in the matching mode. Clicking the entry that is already checked returns early
	''' without redrawing.
	''' </summary>
	Private Sub zoomChangeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Logger.LogWrite(Name & ".zoomChangeMenuItem_Click", Logger.MessageType.Debug)

		'--------------------
		'選択された物を除き、他のメニューのチェックを全てオフとする
		Dim selectedMenu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

		'チェックオンならば処理終了
		If selectedMenu.Checked Then Return

		'--------------------
		'チェックオフならば
		zoomScaleMenuItem.Checked = False
		zoomWidthMenuItem.Checked = False
		zoomHeightMenuItem.Checked = False

		ratio800MenuItem.Checked = False
		ratio600MenuItem.Checked = False
		ratio400MenuItem.Checked = False
		ratio200MenuItem.Checked = False
		ratio100MenuItem.Checked = False
		ratio075MenuItem.Checked = False
		ratio050MenuItem.Checked = False
		ratio025MenuItem.Checked = False

		selectedMenu.Checked = True

		'--------------------
		'選択されたモードでイメージを表示
		Select Case True
			Case selectedMenu Is zoomScaleMenuItem
				Disp(DispModeConstants.imgShowWhole, 0, TRUE, FALSE)
				_zoomCount = 1

			Case selectedMenu Is zoomWidthMenuItem
				Disp(DispModeConstants.imgShowWidth, 0, TRUE, FALSE)
				_zoomCount = 2
			Case selectedMenu Is zoomHeightMenuItem
				Disp(DispModeConstants.imgShowHeight, 0, TRUE, FALSE)
				_zoomCount = 3

			Case selectedMenu Is ratio800MenuItem
				Disp(DispModeConstants.imgShowZoom, 8, TRUE, FALSE)
				_zoomCount = 4

			Case selectedMenu Is ratio600MenuItem
				Disp(DispModeConstants.imgShowZoom, 6, TRUE, FALSE)
				_zoomCount = 5
			Case selectedMenu Is ratio400MenuItem
				Disp(DispModeConstants.imgShowZoom, 4, TRUE, FALSE)
				_zoomCount = 6
			Case selectedMenu Is ratio200MenuItem
				Disp(DispModeConstants.imgShowZoom, 2, TRUE, FALSE)
				_zoomCount = 7
			Case selectedMenu Is ratio100MenuItem
				Disp(DispModeConstants.imgShowZoom, 1, TRUE, FALSE)
				_zoomCount = 8
			Case selectedMenu Is ratio075MenuItem
				Disp(DispModeConstants.imgShowZoom, 0.75, TRUE, FALSE)
				_zoomCount = 9
			Case selectedMenu Is ratio050MenuItem
				Disp(DispModeConstants.imgShowZoom, 0.5, TRUE, FALSE)
				_zoomCount = 10
			Case selectedMenu Is ratio025MenuItem
				Disp(DispModeConstants.imgShowZoom, 0.25, TRUE, FALSE)
				_zoomCount = 11
		End Select

	End Sub

#End Region

#Region "グリッド表示操作"

	''' <summary>
	''' The check is flipped first and ShowGridScreen then redraws, so the ruler display follows the
	''' new check state.
	''' </summary>
	Private Sub rulerMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rulerMenuItem.Click
		Logger.LogWrite(Name & ".rulerMenuItem_Click", Logger.MessageType.Debug)

		rulerMenuItem.Checked = Not rulerMenuItem.Checked
		ShowGridScreen()
	End Sub

	''' <summary>
	''' Same toggle-then-redraw order as the ruler, for the grid lines.
	''' </summary>
	Private Sub gridMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles gridMenuItem.Click
		Logger.LogWrite(Name & ".gridMenuItem_Click", Logger.MessageType.Debug)

		gridMenuItem.Checked = Not gridMenuItem.Checked
		ShowGridScreen()
	End Sub

	''' <summary>
	''' Clicking the label moves focus to the spacing input next to it.
	''' </summary>
	Private Sub spanToolLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles spanToolLabel.Click
		Logger.LogWrite(Name & ".spanToolLabel_Click", Logger.MessageType.Debug)
		spanToolUpDown.Focus()

	End Sub

	''' <summary>
	''' Every change of the grid spacing value redraws the grid straight away.
	''' </summary>
	Private Sub spanToolUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

		ShowGridScreen()

	End Sub

#End Region

	Private Sub viewMenuItem_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewMenuItem.MouseEnter

	End Sub

#Region "PANウィンドウ操作"

	''' <summary>
	''' The pan window is only offered in fixed-ratio zoom. In any fit mode the click is ignored and
	''' the check stays unchanged.
	''' </summary>
	Private Sub panMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles panMenuItem.Click
		Logger.LogWrite(Name & ".panMenuItem_Click", Logger.MessageType.Debug)

		If _showMode <> DispModeConstants.imgShowZoom Then Return


		'PANウィンドウ表示中の場合はウィンドウを閉じる。
		'表示されていない場合はウィンドウを表示する
		If Not panMenuItem.Checked Then
			panMenuItem.Checked = True
			ShowPanWindow()
		Else
			panMenuItem.Checked = False
			ClosePanWindow(False)
		End If

	End Sub

#End Region

	''' <summary>
	''' Opens either the original file or the edited image in the program associated with its type.
	''' </summary>
	Private Sub explorerImageMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Logger.LogWrite(Name & ".explorerImageMenuItem_Click", Logger.MessageType.Debug)

		'======================
		'画像ファイルを開く
		Try
			Select Case True
				Case DirectCast(sender, ToolStripMenuItem) Is explorerSourceMenuItem
					Utils.OpenWithAssociatedProgram(_originalFile)

				Case DirectCast(sender, ToolStripMenuItem) Is explorerEditableMenuItem
					' The edited image is first written to _temporaryFile with the current save
					' options. If that save fails, no external program is started.
					If Not QualitySave(_temporaryFile, _saveOptionTool.SaveParam, ImageDefine.SaveDeviceType.File) Then Return
					Utils.OpenWithAssociatedProgram(_temporaryFile)
			End Select

		Catch ex As Exception
			Logger.LogWrite(Name & ".explorerImageMenuItem_Click", Logger.MessageType.Err, ex)
		End Try

	End Sub


	''' <summary>
	''' Loads fileName in place of the current image and resets the form to plain display. It
	''' returns False, leaving the state as it is apart from the ended edit, when Open fails.
	''' </summary>
	Private Function NewOpen(ByVal fileName As String) As Boolean
		Logger.LogWrite(Name & ".NewOpen" & String.Format("-fileName {0}", fileName), Logger.MessageType.Debug)

		' The result starts as False, so every exit that skips the success path reports failure.
		NewOpen = FALSE

		If _processStatus = ImageDefine.ProcessStatusType.Editable Then
			'現在編集中の場合は、編集終了コマンドを発行しておく
			EndEdit()
		End If

		' Editing is ended before Open so that no edit session stays bound to the image being
		' replaced.
		If Open(fileName, -1) Then
			'イメージを開けた場合
			If ShowType = ImageDefine.ImageShowMode.NewOpen Then
				'新規イメージオープン時はイメージフォルダを現在開いている物に変更する
				InitDirectory = IO.Path.GetDirectoryName(_originalFile)

				'新規イメージオープン時は拡大パラメータを適用する
				OpenAdjustDpi()

				' The flag is set before AutoProcessing, and _imageChanged is cleared after it, so
				' the automatic changes are not counted as edits. The new image can still be saved
				' through _imageNewOpend.
				_imageNewOpend = True
				'新規イメージオープン時は自動処理を行う
				AutoProcessing()
			End If

			'イメージ更新フラグをオフとしておく
			_imageChanged = False

			'ツールバーの表示を閉じておく
			ImageToolVisible(FALSE, Nothing)

			'領域指定を終了
			SetRectDrawEnable(FALSE, FALSE)
			' The trim region is cleared together with region drawing, so no rectangle from the
			' previous image stays behind for the new one.
			_trimTool.SetTrimRegion(New Rectangle(0, 0, 0, 0))

			'表示倍率等及び回転角度を初期状態へ反映する
			Disp(_showMode, _zoomRatio, FALSE, FALSE)

			'処理モードを初期モードへ戻す
			_processStatus = ImageDefine.ProcessStatusType.DispOnly
			' Reached only once the image has opened and the view and state have been reset.
			NewOpen = True
		End If
	End Function


#Region "Exif操作"

	''' <summary>
	''' Opens an image for Exif handling. When no FileName is set, the user is asked to pick one. It
	''' returns False on cancel or error, and errors are also shown in a message box.
	''' </summary>
	Public Function ExifOpen() As Boolean
		Logger.LogWrite(Name & ".ExifOpen", Logger.MessageType.Debug)
		Try
			'イメージのトップレイヤーを復元しておく
			With mainImageKit
				' LayerNo -1 restores the top layer before anything is loaded, as the comment
				' above it says.
				.LayerNo = -1
			End With

			If FileName = String.Empty Then
				'ファイルオープンダイアログを開き操作者にパスを選択してもらう
				FileName = OpenDialogIk7("*;jpg;jpeg")
				If FileName = String.Empty Then Return FALSE
			End If

			Dim value As Boolean = OpenFromFile(FileName, 0, True)
			If value Then
				'イメージが開けた場合
				InitDirectory = IO.Path.GetDirectoryName(FileName)

			End If

			Return value

		Catch ex As Exception
			Logger.LogWrite(Name & ".ExifOpen", Logger.MessageType.Err, ex)

			MessageBox.Show("ファイルオープン時にエラーが発生しました。" & vbCrLf & ex.Message, _
											"ファイルオープンエラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

			Return FALSE
		End Try
	End Function

	''' <summary>
	''' Shows ImageKit's own open-file dialog, filtered by openExt, and returns the chosen path, or
	''' an empty string on cancel. Errors are logged and rethrown to the caller.
	''' </summary>
	Private Function OpenDialogIk7(ByVal openExt As String) As String
		Logger.LogWrite(Name & ".OpenDialogIk7" & String.Format("-openExt {0}", openExt), Logger.MessageType.Debug)

		'================================
		'オブジェクト変数定義
		Dim fileObj As IMAGEKIT7Lib.File = Nothing

		Try
			Try
				fileObj = mainImageKit.File

				'イメージのトップレイヤーを復元しておく
				With mainImageKit
					.LayerNo = -1
				End With

				With fileObj
					.LoadPage = 0

					'初期表示ディレクトリが存在する場合には利用する
					If IO.Directory.Exists(InitDirectory) Then
						.FilePath = InitDirectory
					Else
						.FilePath = TempDirectory
					End If

					'操作者にファイル名を選択してもらう
					.FileExt = openExt
					.ExtendedDialog = TRUE
					.Preview = TRUE
					.Information = TRUE

					'ファイル選択ダイアログを開き、画像ファイルを選択
					If Not .OpenFileDialog() Then Return String.Empty
					Return .FileName
				End With

			Catch ex As Exception
				Logger.LogWrite(Name & ".OpenDialogIk7", Logger.MessageType.Err, ex)

				Throw ex
			End Try

		Finally
			IO.Directory.SetCurrentDirectory(Application.StartupPath)
			Utils.ReleaseComObject(fileObj)
		End Try
	End Function


#End Region

End Class

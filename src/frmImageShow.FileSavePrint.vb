' Loads, saves and prints the image held in the form's ImageKit control (mainImageKit). Open gets
' a path, from the dialog when none is given, and loads page 0 through OpenFromFile, which checks
' the header and the 1–4096 pixel bounds first. For a multi-page file Open then picks a page and
' reloads it, resets undo/redo and keeps two copies of the loaded image. QualitySave either saves
' at a fixed quality or calls GetBestJpegQuality, which encodes to memory through Save from
' quality 100 downward until the result fits the size limit. Each COM sub-object fetched from the
' control (File, Exif, Effect, PrintDraw) is released in a Finally block.
Imports System.IO
Imports IMAGEKIT7Lib
Partial Public Class frmImageShow
    Inherits System.Windows.Forms.Form

#Region " File method "

    ''' <summary>
    ''' 画像ファイルを開く
    ''' </summary>
    ''' <param name="fileName">開くファイルの名前(空の場合はファイル選択ダイアログで選択)</param>
    ''' <param name="selectedPage">
    ''' 開こうとしているファイルが多ページファイルであった場合に開くべきページ番号(0基底)
    ''' -1を指定した場合、ページ選択画面を表示してページを選択
    ''' </param>
    ''' <returns>成否</returns>
    Private Function Open(ByVal fileName As String, Optional ByVal selectedPage As Short = -1) As Boolean
        ' A cancelled dialog or page choice returns False with no message; OpenFromFile shows its
        ' own message for a bad header, size or load, and any exception it rethrows is logged and
        ' shown here before False is returned.
        Logger.LogWrite(Me.Name + ".Open" +
            String.Format("-fileName {0}, selectedPage {1}", fileName, selectedPage),
            Logger.MessageType.Debug, Nothing)
        ' Assigned only after the first load succeeds; the Finally block releases it whichever way
        ' the method exits.
        Dim ikFile As IMAGEKIT7Lib.File = Nothing
        Try
            If fileName = String.Empty Then
                'ファイルオープンダイアログを開き操作者にパスを選択してもらう
                fileName = Me.OpenDialogIk7(Me._openExt)
                If fileName = String.Empty Then Return False
            End If

            ' The first load uses the default page 0, so FileMaxPage can be read before any page
            ' is chosen; a single-page file is complete after this call.
            If Not Me.OpenFromFile(fileName) Then Return False
            ikFile = Me.mainImageKit.File
            ' 多ページファイルはページ未指定ならページ選択画面で選択し、そのページを開き直す
            If ikFile.FileMaxPage > 1 Then
                ' A caller that passes a page, for example 1, skips the dialog and reloads page 1
                ' directly; with -1 the frmMultiImage dialog chooses the page.
                If selectedPage = -1 Then selectedPage = Me.SelectMultiPage(fileName)
                ' SelectMultiPage returns -1 on cancel or error, so any negative value ends the
                ' open here.
                If selectedPage < 0 Then Return False
                If Not Me.OpenFromFile(fileName, selectedPage) Then Return False
            End If

            With Me.mainImageKit
                Me._originalFile = fileName
                ' For a single-page file selectedPage is stored exactly as passed, so the default
                ' call keeps -1 here even though page 0 is shown.
                Me._selectedPage = selectedPage
                ' アンドゥー・リドゥーを初期化
                Me.ClearHandle(Me._undoHandle)
                Me.ClearHandle(Me._redoHandle)
                ' 読込時のイメージ(元へ戻す用)と元データ(元データから処理する用)を保持
                Me.ClearHandle(Me._originalHandle)
                ' Each stored handle is cleared before being replaced and filled with its own
                ' CopyHandle, so later edits to the displayed ImageHandle do not reach these two
                ' copies.
                Me._originalHandle = Me.CopyHandle(.ImageHandle)
                Me._originalSize = New Size(.ImageWidth, .ImageHeight)
                Me.ClearHandle(Me._sourceHandle)
                Me._sourceHandle = Me.CopyHandle(.ImageHandle)
                Me._sourceSize = Me._originalSize
            End With
            Return True
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".Open", Logger.MessageType.Err, ex)
            MessageBox.Show("ファイルオープン時にエラーが発生しました。" + ControlChars.CrLf + ex.Message,
                            "ファイルオープンエラー",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Finally
            Utils.ReleaseComObject(ikFile)
        End Try
    End Function

    ''' <summary>
    ''' Loads page pageNo of fileName into the control. With exifOpenOnly the size checks are
    ''' skipped and success also requires Exif GPS data. Library failures are shown with ErrorStatus
    ''' and return False; exceptions are logged and rethrown to the caller.
    ''' </summary>
    Private Function OpenFromFile(ByVal fileName As String, Optional ByVal pageNo As Short = 0, Optional ByVal exifOpenOnly As Boolean = False) As Boolean
        Logger.LogWrite(Me.Name + ".OpenFromFile" +
            String.Format("-fileName {0}, pageNo {1}, exifOpenOnly {2}",
            fileName, pageNo, exifOpenOnly),
            Logger.MessageType.Debug, Nothing)
        Dim ikFile As IMAGEKIT7Lib.File = Nothing
        Dim ikExif As Exif = Nothing
        Dim ret As Boolean = False
        Dim sw As New Stopwatch()
        Try
            ikFile = Me.mainImageKit.File
            ikExif = Me.mainImageKit.File.Exif

            sw.Start()
            With Me.mainImageKit
                .LayerNo = -1
                ikFile.LoadPage = pageNo
                ikFile.FileName = fileName
                ' The header is read and the size checked before LoadFile replaces the shown image.
                '画像属性取得
                If Not ikFile.GetImageFileType() Then
                    MessageBox.Show("ファイルオープン時にエラーが発生しました。" + ControlChars.CrLf + _
                                    "エラーコード：" + .ErrorStatus.ToString(),
                                    "ファイルオープンエラー",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If

                ' The pixel bounds apply only when the image is to be shown: 4096 x 4096 passes,
                ' 4097 x 100 or a zero width is rejected before anything is loaded.
                If Not exifOpenOnly Then
                    '画像が1px以下なら処理しない
                    If ikFile.FileWidth <= 0 OrElse ikFile.FileHeight <= 0 Then
                        MessageBox.Show("画像サイズの大きさが1ピクセルよりも小さい画像は取得できません。",
                                        "ファイルオープンエラー",
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If

                    '画像が4096ピクセル以上なら処理しない
                    If ikFile.FileWidth > 4096 OrElse ikFile.FileHeight > 4096 Then
                        MessageBox.Show("画像サイズの大きさが4096ピクセルを超える画像は取得できません。",
                                        "ファイルオープンエラー",
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If

                If ikFile.LoadFile(LoadFileConstants.ikReadDefault) Then
                    ' Exif state is reset on every successful load, so a plain file never keeps
                    ' the GPS data of the previous file.
                    Me._isExif = False
                    Me._exifParam = Nothing
                    If Not exifOpenOnly Then
                        'ファイルオープンでExif(Jpeg)を検出したらメッセージで教える
                        If ikExif.IsExif Then
                            ' _loadedExif makes the notice appear only while it is still False;
                            ' the 500 ms timer delays the tooltip, and its Tick handler stops the
                            ' timer so it shows once.
                            If Not Me._loadedExif Then
                                Me.tooltipTimer.Interval = 500
                                Me.tooltipTimer.Start()
                                Me._loadedExif = True
                            End If

                            ' When AllowExif is off, GPS data is not read and _isExif stays False
                            ' with _exifParam Nothing.
                            If Me.AllowExif Then
                                Me._isExif = Me.GetExifGpsInfo(Me._exifParam)
                            End If
                        End If
                    Else
                        'Exif読込のみ
                        If ikExif.IsExif Then
                            '位置情報が取得できるかチェック
                            Me._isExif = Me.GetExifGpsInfo(Me._exifParam)
                            ' In Exif-only mode the file has already been loaded into the control
                            ' by LoadFile when a missing GPS block or a non-Exif file is reported
                            ' and False is returned.
                            If Not Me._isExif Then
                                '位置情報がExifに存在しない
                                MessageBox.Show("このファイルにはGPS位置情報が存在しません。",
             "画像読み込み",
             MessageBoxButtons.OK,
             MessageBoxIcon.Exclamation)
                                Return False
                            End If
                        Else
                            'Exifじゃない
                            MessageBox.Show("このファイルはExif(付属情報付きJpeg)ではないため、GPS位置情報を取得できません。",
             "画像読み込み",
             MessageBoxButtons.OK,
             MessageBoxIcon.Exclamation)
                            Return False
                        End If
                    End If

                    Return True
                Else
                    MessageBox.Show("ファイルオープン時にエラーが発生しました。" + ControlChars.CrLf + _
                                    "エラーコード：" + .ErrorStatus.ToString(),
                                    "ファイルオープンエラー",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If

            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".OpenFromFile", Logger.MessageType.Err, ex)
            Throw ex
        Finally
            ' Runs on every exit, including the early Returns, so both COM objects are released
            ' and the elapsed time is always logged.
            Utils.ReleaseComObject(ikFile)
            Utils.ReleaseComObject(ikExif)

            sw.Stop()
            Logger.LogWrite(Me.Name + ".OpenFromFile" +
                String.Format("-ElapsedMilliseconds {0}", sw.ElapsedMilliseconds),
                Logger.MessageType.Debug, Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Returns the 0-based page chosen in frmMultiImage, or -1 when the dialog is cancelled or
    ''' reports a negative PageNo. An error message appears only when ErrorCode is nonzero, so a
    ''' plain cancel is silent. Using disposes the dialog on every path.
    ''' </summary>
    Private Function SelectMultiPage(ByVal fileName As String) As Short
        Logger.LogWrite(Me.Name + ".SelectMultiPage" +
            String.Format("-fileName {0}", fileName), Logger.MessageType.Debug, Nothing)
        Try
            Using f As New frmMultiImage()
                f.FileName = fileName
                If f.ShowDialog(Me) = Windows.Forms.DialogResult.Cancel Then
                    If f.ErrorCode <> 0 Then
                        MessageBox.Show("ファイルオープン時にエラーが発生しました。" + ControlChars.CrLf + _
                                        "エラーコード：" + CStr(f.ErrorCode),
                                        "ファイルオープンエラー",
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    Return -1
                ElseIf f.PageNo < 0 Then
                    If f.ErrorCode <> 0 Then
                        MessageBox.Show("ファイルオープン時にエラーが発生しました。" + ControlChars.CrLf + _
                                        "エラーコード：" + CStr(f.ErrorCode),
                                        "ファイルオープンエラー",
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    Return -1
                Else
                    Return f.PageNo
                End If
            End Using

        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".SelectPage", Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Copies the Exif fields of the loaded file into info and reports whether GPS data is present.
    ''' info is ByRef, so a caller passing Nothing, such as the _exifParam field, receives the new
    ''' instance. When the file is not Exif, info is left untouched and the function ends with its
    ''' implicit False.
    ''' </summary>
    Private Function GetExifGpsInfo(ByRef info As ExifGpsParam) As Boolean
        Logger.LogWrite(Me.Name + ".GetExifGpsInfo", Logger.MessageType.Debug, Nothing)

        Dim ikExif As Exif = Nothing
        Dim ret As Boolean = False
        Try
            ikExif = Me.mainImageKit.File.Exif

            With ikExif
                If .IsExif Then
                    If info Is Nothing Then
                        info = New ExifGpsParam()
                    End If
                    ' Clear resets a reused instance before the fields are copied into it.
                    info.Clear()

                    info.GpsVersion = .GPSVersion
                    info.ISOSpeedRatings = .ISOSpeedRatings
                    info.Latitude = .Latitude
                    info.LatitudeD0 = .LatitudeD0
                    info.LatitudeD1 = .LatitudeD1
                    info.LatitudeM0 = .LatitudeM0
                    info.LatitudeM1 = .LatitudeM1
                    info.LatitudeS0 = .LatitudeS0
                    info.LatitudeS1 = .LatitudeS1
                    info.Longitude = .Longitude
                    info.LongitudeD0 = .LongitudeD0
                    info.LongitudeD1 = .LongitudeD1
                    info.LongitudeM0 = .LongitudeM0
                    info.LongitudeM1 = .LongitudeM1
                    info.LongitudeS0 = .LongitudeS0
                    info.LongitudeS1 = .LongitudeS1
                    info.MainArtist = .MainArtist
                    info.MainCopyright = .MainCopyright
                    info.MainDatetime = .MainDateTime
                    info.MainImageDescription = .MainImageDescription
                    info.MainMake = .MainMake
                    info.MainModel = .MainModel
                    info.MainSoftware = .MainSoftware
                    info.MakerNote = .MakerNote
                    info.MapDatumString = .MapDatum
                    info.Version = .Version
                    info.UserComment = .UserComment
                    info.UserCommentID = .UserCommentID
                    ' GPS counts as present when both the GPS version and the map datum are
                    ' non-empty, or otherwise when both degree values are nonzero: empty strings
                    ' with degrees 35 and 139 give True, while 35 and 0 give False.
                    If .GPSVersion <> String.Empty AndAlso _
                       .MapDatum <> String.Empty Then
                        Return True
                    ElseIf .LatitudeD0 <> 0 AndAlso .LongitudeD0 <> 0 Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".GetExifGpsInfo", Logger.MessageType.Err, ex)
            Throw ex
        Finally
            Utils.ReleaseComObject(ikExif)
        End Try
    End Function

    ''' <summary>
    ''' One-shot handler: stopping the timer first means the tooltip is shown once per Start. It is
    ''' drawn at the control's top-left corner for 5000 ms.
    ''' </summary>
    Private Sub tooltipTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tooltipTimer.Tick
        Me.tooltipTimer.Stop()
        With Me.ToolTip1
            .UseAnimation = True
            .UseFading = True
            .IsBalloon = False
            .ShowAlways = True
            .ToolTipIcon = ToolTipIcon.Info
            .ToolTipTitle = "Exif(Jpeg)画像が読み込まれました"
            Dim toolTipValue As String = _
                        "読み込まれた画像はExif(位置情報付きJpeg)です。" + ControlChars.CrLf + _
                        "＠dreamでは付属情報を除いてノーマルなJpegファイルとして保存します。" + ControlChars.CrLf + _
                        "(読込元には影響がありません。)"
            .Show(toolTipValue, Me.mainImageKit, 0, 0, 5000)
        End With
    End Sub

#End Region

#Region "Save part"

    ''' <summary>
    ''' 品質指定保存
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <param name="saveParam"></param>
    ''' <param name="saveDevice"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Friend Function QualitySave(ByVal fileName As String, ByVal saveParam As JpegParam, Optional ByVal saveDevice As ImageDefine.SaveDeviceType = ImageDefine.SaveDeviceType.File) As Boolean
        ' With Quality priority it saves once at JpegQuantum. Otherwise JpegFileSize is a limit in
        ' units of 1000 bytes (200 means 200,000 bytes), optionally capped by AdjustUpperFileSize,
        ' and the best quality that fits is searched for before the real save. Errors are shown in
        ' a message box.
        Logger.LogWrite(Me.Name + ".QualitySave" +
            String.Format("-fileName {0}, saveDevice {1}",
            fileName, saveDevice),
            Logger.MessageType.Debug, Nothing)
        Dim ret As Boolean = False
        If Not Me.CanProcessing() Then
            MessageBox.Show("保存可能な画像が読み込まれていません。",
                        "ファイルセーブエラー",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Dim qulaity As Integer = 0
        Dim size As Long = 0
        Dim subSamp As JpegSubsampConstants = JpegSubsampConstants.JPEG_SUBSAMP_411
        Dim progressive As Boolean = False

        Dim sw As New Stopwatch()
        Try
            With Me.mainImageKit
                .LayerNo = -1

                '保存ダイヤログ
                If fileName = String.Empty Then
                    fileName = Me.SaveDialogIk7(Me._saveExt)
                    If fileName = String.Empty Then
                        Return False
                    End If
                    ' OutputDirectory is updated only when the path came from the dialog, so the
                    ' next SaveDialogIk7 starts in that folder.
                    Me.OutputDirectory = Path.GetDirectoryName(fileName)
                End If

                sw.Start()

                'パラメータ設定とりあえず担保
                size = saveParam.JpegFileSize
                subSamp = saveParam.JpegSubsamp
                progressive = saveParam.JpegProgressive
                If saveParam.Priority = JpegParam.SavePriority.Quality Then
                    '画質優先の時は普通にサイズ指定なしで保存
                    qulaity = saveParam.JpegQuantum
                    If Not Me.Save(fileName, qulaity, subSamp, progressive, saveDevice) Then
                        Return False
                    End If
                Else
                    'サイズ優先の時はイテレーション処理を入れる
                    '上限サイズをとりあえず担保
                    If saveParam.JpegFileSizeUpperLimit Then
                        ' With the upper-limit flag the target may drop to the size of the source
                        ' file; see AdjustUpperFileSize for the exact rule.
                        size = AdjustUpperFileSize(size)
                    End If
                    ' Each trial inside the search is a full Save to memory, so this can take up
                    ' to 101 encodes. A fit found only at quality 0 also takes the not-possible
                    ' branch below, because only values above 0 are saved.
                    qulaity = Me.GetBestJpegQuality(fileName, size, subSamp, progressive)
                    If qulaity > 0 Then
                        If Not Me.Save(fileName, qulaity, subSamp, progressive, saveDevice) Then
                            Return False
                        End If
                    Else
                        MessageBox.Show("指定のファイルサイズに保存できません。" + ControlChars.CrLf + _
                                        "画質を指定して保存するか、画像サイズを小さくしてください。",
                                        "ファイルセーブエラー",
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If

            End With
            ' Only a disk save has a file whose write time can be stamped; a RawData save writes
            ' nothing to disk.
            If saveDevice = ImageDefine.SaveDeviceType.File Then
                System.IO.File.SetLastWriteTime(fileName, DateTime.Now)
            End If

            '処理成功
            Return True
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".PrioritySave", Logger.MessageType.Err, ex)
            MessageBox.Show("ファイルセーブ時にエラーが発生しました。" + ControlChars.CrLf + ex.Message,
                            "ファイルセーブエラー",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            sw.Stop()
        End Try

    End Function

    ''' <summary>
    ''' 画像を保存
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <param name="jpegQuality"></param>
    ''' <param name="jpegSubsamp"></param>
    ''' <param name="jpegProgressive"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Friend Function Save(ByVal fileName As String, ByVal jpegQuality As Integer,
                                   ByVal jpegSubsamp As JpegSubsampConstants, ByVal jpegProgressive As Boolean,
                                   Optional ByVal saveDevice As ImageDefine.SaveDeviceType = ImageDefine.SaveDeviceType.File) As Boolean
        ' Encodes the current image as JPEG with the given settings, either to fileName on disk or
        ' into the control's raw data memory. A true-colour image with other than 24 bits is
        ' converted to 24 bits first, and other image kinds are refused. Exceptions are only
        ' logged, and the function then ends with its implicit False.
        Dim logParam As String = "-fileName {0}, jpegQuality {1}, jpegSubsamp {2}, jpegProgressive {3}, saveDevice {4}"
        Logger.LogWrite(Me.Name + ".Save" +
            String.Format(logParam,
            fileName, jpegQuality, jpegSubsamp, jpegProgressive, saveDevice),
            Logger.MessageType.Debug, Nothing)
        Dim ret As Boolean = False
        If Not Me.CanProcessing() Then
            MessageBox.Show("保存可能な画像が読み込まれていません。",
                            "ファイルセーブエラー",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Dim ikFile As IMAGEKIT7Lib.File = Nothing
        Dim ikEffect As Effect = Nothing
        Dim sw As New Stopwatch()
        Try
            ikFile = Me.mainImageKit.File
            ikEffect = Me.mainImageKit.Effect

            sw.Start()
            With Me.mainImageKit
                .LayerNo = -1

                If .ImageKind = ImageKindConstants.ikTruecolor Then
                    If .BitCount <> 24 Then
                        'ビット数チェック
                        If Not ikEffect.ConvertColor(24, False, False, 128) Then
                            MessageBox.Show("ファイルセーブ時にエラーが発生しました。" + ControlChars.CrLf + _
                                            "エラーコード：" + .ErrorStatus.ToString, _
                                            "ファイルセーブエラー",
                                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Return False
                        End If
                    End If
                Else
                    '通常の画像以外は保存できない
                    MessageBox.Show("保存できない形式です。",
                                    "ファイルセーブエラー",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If

                ' Callers pass qualities from 0 to 100, which fit in a Short.
                ikFile.JpegQuality = CType(jpegQuality, Short)
                ikFile.JpegSubsamp = jpegSubsamp
                Dim saveFlag As SaveFileConstants = SaveFileConstants.ikSaveDefault
                ' The progressive flag replaces the default flag rather than being combined with
                ' it.
                If jpegProgressive Then
                    saveFlag = SaveFileConstants.ikSaveJpegProgressive
                End If

                Dim errStatus As String = String.Empty
                ' The folder in m_MakeFolderPath is created when missing, before either kind of
                ' save.
                If Not Directory.Exists(Me.m_MakeFolderPath) Then
                    Directory.CreateDirectory(Me.m_MakeFolderPath)
                End If
                ikFile.FileName = fileName
                ' File writes fileName to disk; RawData encodes into memory, where
                ' GetBestJpegQuality reads the result through ImageHandleRawDataSize.
                Select Case saveDevice
                    Case ImageDefine.SaveDeviceType.File
                        If Not ikFile.SaveFile(saveFlag, SaveFileExtConstants.ikSaveExtDefault) Then
                            errStatus = .ErrorStatus.ToString()
                        End If
                    Case ImageDefine.SaveDeviceType.RawData
                        If Not ikFile.SaveFileMem(saveFlag, SaveFileExtConstants.ikSaveExtDefault) Then
                            errStatus = .ErrorStatus.ToString()
                        End If
                End Select
                ' A non-empty errStatus is the only failure signal, so an empty status after the
                ' Select counts as success.
                If errStatus <> String.Empty Then
                    MessageBox.Show("ファイルセーブ時にエラーが発生しました。" + ControlChars.CrLf + _
                                    "エラーコード：" + errStatus, _
                                    "ファイルセーブエラー",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If

                '処理成功
                Return True
            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".Save", Logger.MessageType.Err, ex)
        Finally
            Utils.ReleaseComObject(ikFile)
            Utils.ReleaseComObject(ikEffect)

            sw.Stop()
            Logger.LogWrite(Me.Name + ".Save" +
                String.Format("-ElapsedMilliseconds {0}", sw.ElapsedMilliseconds),
                Logger.MessageType.Debug, Nothing)
        End Try

    End Function


    ''' <summary>
    ''' 現在の状態で後処理かけずに保存できる最高品質を返す
    ''' </summary>
    ''' <param name="fileName">保存ファイル名</param>
    ''' <param name="jpegFileSize">Jpegファイルサイズ</param>
    ''' <returns>保存できる最高品質(NGは0)</returns>
    ''' <remarks></remarks>
    Protected Friend Function GetBestJpegQuality(ByVal fileName As String, ByVal jpegFileSize As Long,
                                                 ByVal jpegSubsamp As JpegSubsampConstants, ByVal jpegProgressive As Boolean) As Integer
        ' Searches quality from 100 down to 0 and returns the first value whose encoded size is at
        ' most jpegFileSize * 1000 bytes. With a limit of 200, if quality 100 gives 310,000 bytes
        ' and quality 87 gives 198,000, then 87 is returned. The result is 0 when nothing can be
        ' processed, when a trial save fails, or when an exception occurs.
        Dim logParam As String = "-fileName {0}, jpegFileSize {1}, jpegSubsamp {2}, jpegProgressive{3}"
        Logger.LogWrite(Me.Name + ".GetBestJpegQuality" +
            String.Format(logParam,
            fileName, jpegFileSize, jpegSubsamp, jpegProgressive),
            Logger.MessageType.Debug, Nothing)
        If Not Me.CanProcessing() Then
            Return 0
        End If

        Dim ikFile As IMAGEKIT7Lib.File = Nothing
        Dim sw As New Stopwatch()
        ' The form is disabled during the search to block input, and the Finally block enables it
        ' again on every path.
        Me.Enabled = False
        Dim ret As Integer = 0
        Try
            ikFile = Me.mainImageKit.File

            sw.Start()
            With Me.mainImageKit
                .LayerNo = -1

                Dim iteration As Integer = 100
                Do
                    ' Progress rises from 0 on the quality-100 trial to 100 on the quality-0
                    ' trial.
                    Me.progressToolBar.Value = 100 - iteration
                    ' The previous trial's encoded data is cleared before each new encode into
                    ' memory.
                    Me.ClearHandle(ikFile.ImageHandleRawData)
                    ' Save shows its own message when it fails, so the search stops at the first
                    ' failure instead of trying lower qualities.
                    If Save(fileName, iteration, jpegSubsamp, jpegProgressive, ImageDefine.SaveDeviceType.RawData) Then
                        If ikFile.ImageHandleRawDataSize <= jpegFileSize * 1000 Then
                            'OKならiterationを返す
                            Return iteration
                        End If
                    Else
                        'セーブできない?
                        Return 0
                    End If
                    iteration -= 1
                Loop Until iteration < 0
            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".GetBestJpegQuality", Logger.MessageType.Err, ex)

            'もしエラー発生したらOFFにしとく
            Return 0
        Finally
            Utils.ReleaseComObject(ikFile)

            sw.Stop()
            Logger.LogWrite(Me.Name + ".GetBestJpegQuality" +
                String.Format("-ElapsedMilliseconds {0}", sw.ElapsedMilliseconds),
                Logger.MessageType.Debug, Nothing)
            Me.Enabled = True
        End Try
    End Function

    ''' <summary>
    ''' Caps the requested limit, in units of 1000 bytes, at the size of the loaded source file when
    ''' that file is smaller and its width and height are at least those of the current image, so
    ''' the image has not been enlarged. For example, a 150,000-byte source with a request of 300
    ''' gives 150. Otherwise, and on any error, the input is returned unchanged.
    ''' </summary>
    Protected Friend Function AdjustUpperFileSize(ByVal jpegFileSize As Long) As Long
        Logger.LogWrite(Me.Name + ".AdjustUpperFileSize" +
            String.Format("-jpegFileSize {0}",
            jpegFileSize), Logger.MessageType.Debug, Nothing)

        If Not Me.CanProcessing() Then
            Return jpegFileSize
        End If

        Dim ikFile As IMAGEKIT7Lib.File = Nothing
        Try
            ikFile = Me.mainImageKit.File

            Dim defWidth As Integer = Me.mainImageKit.ImageWidth
            Dim defHeight As Integer = Me.mainImageKit.ImageHeight
            ' FileSize / 1000 gives a Double, and CType to Long rounds it to the nearest value
            ' with ties to even: 150,499 bytes gives 150, and 150,500 bytes also gives 150.
            If ikFile.FileSize < jpegFileSize * 1000 AndAlso _
                ikFile.FileWidth >= defWidth AndAlso _
                ikFile.FileHeight >= defHeight Then

                'ファイルサイズの方が指定より小さいなら上限にしておく
                jpegFileSize = CType(ikFile.FileSize / 1000, Long)
            End If
            Return jpegFileSize
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".AdjustUpperFileSize", Logger.MessageType.Err, ex)

            '失敗した時は入力を信用するしかない
            Return jpegFileSize
        Finally
            Utils.ReleaseComObject(ikFile)
        End Try
    End Function


    ''' <summary>
    ''' Shows the library's save dialog, starting in OutputDirectory when it exists and in
    ''' TempDirectory otherwise. It returns the chosen path, or an empty string on cancel.
    ''' </summary>
    Private Function SaveDialogIk7(ByVal saveExt As String) As String
        Logger.LogWrite(Me.Name + ".SaveDialogIk7" +
            String.Format("-saveExt {0}",
            saveExt), Logger.MessageType.Debug, Nothing)

        Dim ikFile As IMAGEKIT7Lib.File = Nothing
        Dim saveFileName As String
        Try
            ikFile = Me.mainImageKit.File

            With Me.mainImageKit
                .LayerNo = -1

                If Directory.Exists(Me.OutputDirectory) Then
                    ikFile.FilePath = OutputDirectory
                Else
                    ikFile.FilePath = Me.TempDirectory
                End If
                ikFile.FileExt = saveExt
                ikFile.ExtendedDialog = True
                ikFile.Preview = True
                ikFile.Information = True
                ' FileName is emptied so the dialog opens without a preselected name and only a
                ' newly chosen name is returned.
                ikFile.FileName = String.Empty

                If Not ikFile.SaveFileDialog() Then
                    Return String.Empty
                Else
                    Return ikFile.FileName
                End If
            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".SaveDialogIk7", Logger.MessageType.Err, ex)
            Throw ex
        Finally
            ' The dialog may change the process's current directory, so it is reset to the startup
            ' path whether or not a file was chosen.
            Directory.SetCurrentDirectory(Application.StartupPath)
            Utils.ReleaseComObject(ikFile)
        End Try

    End Function

#End Region

#Region "Print part"

    ''' <summary>
    ''' 印刷
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Print() As Boolean
        ' Prints the current image on one page: printer dialog, start of document and page, paper
        ' size in device pixels, a 5-pixel black frame inset by 10, and the image inset by 50.
        ' docStarted records that EndPage, EndDoc and DeleteDC are still owed, so the Finally
        ' block performs them after any failure once the document has started.
        Logger.LogWrite(Me.Name + ".Print",
            Logger.MessageType.Debug, Nothing)
        If Not Me.CanProcessing() Then
            MessageBox.Show("印刷可能な画像が読み込まれていません。",
                            "ファイル印刷エラー",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        Dim ikPrint As PrintDraw = Nothing
        Dim ret As Boolean = False
        Dim docStarted As Boolean = False
        Dim sw As New Stopwatch()
        Try
            ikPrint = Me.mainImageKit.PrintDraw
            With Me.mainImageKit
                .LayerNo = -1
                ikPrint.ClearProperty()
                ikPrint.Options = 1048588
                If Not ikPrint.PrintDialog() Then
                    Return False
                End If
                ' The document name and the caption and message texts are taken from the current
                ' file name without its extension.
                ikPrint.DocName = Path.GetFileNameWithoutExtension(Me.FileName)
                ikPrint.Caption = ikPrint.DocName + " の印刷"
                ikPrint.Message = ikPrint.DocName + " を印刷中"
                ikPrint.ButtonName = "中止(&A)"


                If Not ikPrint.PrintStartDoc() Then
                    MessageBox.Show("印刷を開始できません。" + ControlChars.CrLf + _
                                    "エラーコード：" + .ErrorStatus.ToString(),
                                    "ファイル印刷エラー",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                docStarted = True
                ikPrint.PrintStartPage()

                Dim left, top, width, height As Integer
                ' The paper bounds are read in pixels so they match the ikDevicePixel mode used by
                ' the drawing calls below.
                If Not ikPrint.GetPaperSize(ikPrint.hDC, left, top, width, height, 0, 0, DeviceUnitModeConstants.ikPrintDrawPixel) Then
                    MessageBox.Show("印刷に失敗しました。" + ControlChars.CrLf + _
                                    "エラーコード：" + .ErrorStatus.ToString(),
                                    "ファイル印刷エラー",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If

                ikPrint.PenMode = PenModeConstants.ikPenCopy
                ikPrint.PenWidth = 5
                ikPrint.PenStyle = PenStyleConstants.ikPenSolid
                ikPrint.PenColor = Color.Black.ToArgb()
                ' With left 0, top 0, width 4800 and height 6800, the frame receives 10, 10, 4790,
                ' 6790 and the image receives 50, 50, 4750, 6750 in the call below.
                ikPrint.Rectangle(ikPrint.hDC, left + 10, top + 10, width - 10, height - 10, OutPutDeviceModeConstants.ikDevicePixel)

                ikPrint.ImageOut(ikPrint.hDC, .ImageHandle, left + 50, top + 50, width - 50, height - 50, True, False, OutPutDeviceModeConstants.ikDevicePixel)

                ikPrint.PrintEndPage()
                ikPrint.PrintEndDoc()
                ikPrint.PrintDeleteDC()
                ' Cleared after the normal close, so the Finally block does not end the page and
                ' document a second time.
                docStarted = False

                Return True
            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".Print", Logger.MessageType.Err, ex)
            MessageBox.Show("ファイル印刷時にエラーが発生しました。" + ControlChars.CrLf + ex.Message,
                            "ファイル印刷エラー",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Finally
            ' The printer dialog may change the current directory, so it is reset on every exit
            ' before the document cleanup and release.
            Directory.SetCurrentDirectory(Application.StartupPath)
            If docStarted Then
                ikPrint.PrintEndPage()
                ikPrint.PrintEndDoc()
                ikPrint.PrintDeleteDC()
            End If
            Utils.ReleaseComObject(ikPrint)

            sw.Stop()
            Logger.LogWrite(Me.Name + ".Print" +
            String.Format("-ElapsedMilliseconds {0}", sw.ElapsedMilliseconds),
            Logger.MessageType.Debug, Nothing)
        End Try
    End Function

#End Region

End Class

' Applies editing operations (trim, rotate or flip, and a text watermark) to the image held in the
' ImageKit control, and handles that control's events. Each edit runs the same sequence. It checks
' CanProcessing, fetches the control's Effect object, selects the standby layer and copies
' ImageHandle into a temporary snapshot before changing anything. On a failed call or an exception
' the snapshot is restored and the view redrawn. On success both undo and redo buffers are
' cleared, undo receives a copy of the pre-edit image, and the view is redrawn with the shared
' _showMode and _zoomRatio. The event handlers keep the trim and watermark tool UpDowns in step
' with the rectangle selection under the _rectDrawCancel flag, refresh the zoom after each
' display, drive the progress meter and open dropped files.
#Region " Option "

Option Explicit On
Option Strict On

#End Region

#Region " Imports "

Imports System.Diagnostics
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

#End Region ' Imports

''' <summary>
''' 拡大画像表示フォーム
''' </summary>
Partial Public Class frmImageShow
    Inherits System.Windows.Forms.Form


#Region " Public method "

#Region "トリミング実行"
    ''' <summary>
    ''' トリミング実行
    ''' </summary>
    ''' <returns>実行結果</returns>
    Protected Friend Function Trimming() As Boolean
        Logger.LogWrite(Me.Name & ".Trimming", Logger.MessageType.Debug, Nothing)
        Dim result As Boolean = False

        ' Checked before the Try, so when nothing editable is loaded the method returns False
        ' without taking a snapshot, fetching Effect or logging an elapsed time.
        If CanProcessing() = False Then
            MessageBox.Show("編集可能な画像が読み込まれていません。", _
                            "トリミング実行エラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' 画像効果用オブジェクト取得
        Dim oEffect As IMAGEKIT7Lib.Effect = Nothing
        ' Stays 0 until the snapshot is taken; the Catch and Finally blocks use whatever this
        ' holds, so an exception raised before the copy reaches them with 0.
        Dim tmpDataHandle As Int32 = 0

        Dim stopwatch As New Stopwatch()
        ' Every Return inside this Try, including the validation exits below, still runs the
        ' Finally block, so the snapshot is cleared, the Effect object released and the elapsed
        ' time logged on every path past the guard.
        Try
            ' Effect is obtained from the control as its own COM object for this call only and is
            ' handed back through Utils.ReleaseComObject in Finally.
            oEffect = Me.mainImageKit.Effect

            ' トリミング実行
            ' 時間計測開始
            stopwatch.Start()

            ' A selection with RectRight or RectBottom at 0, or with zero width or height, counts
            ' as no selection; for example Left 40 and Right 40 is rejected before any snapshot is
            ' made. Only zero extents are tested, so a rectangle whose Left is greater than its
            ' Right passes this check.
            With Me.mainImageKit
                ' レイヤーはスタンバイレイヤー
                .LayerNo = -1

                ' トリミング範囲が未設定の場合
                If .RectRight = 0 OrElse .RectBottom = 0 OrElse .RectLeft - .RectRight = 0 OrElse .RectTop - .RectBottom = 0 Then
                    MessageBox.Show("トリミングを実行する為の領域が選択されていません。", _
                                    "トリミング実行エラー", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

                ' 作業用データ
                tmpDataHandle = Me.CopyHandle(.ImageHandle)

                ' トリミング範囲の設定
                oEffect.RectLeft = .RectLeft
                oEffect.RectTop = .RectTop
                ' Right and bottom are handed to Effect one less than the selection's values: a
                ' selection with RectLeft 10 and RectRight 110 reaches CutRectImage as 10 to 109,
                ' and the same applies vertically.
                oEffect.RectRight = .RectRight - 1
                oEffect.RectBottom = .RectBottom - 1

                ' トリミング実行
                If oEffect.CutRectImage = False Then

                    ' ErrorStatus is read from the control after CutRectImage returns False. The
                    ' snapshot is then put back and the view redrawn, so the displayed image
                    ' matches the state before the call.
                    MessageBox.Show("トリミング実行時にエラーが発生しました。" + Environment.NewLine + "エラーコード:" + .ErrorStatus.ToString(), _
                                    "トリミング実行エラー", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    ' データ復帰
                    Me.RestoreHandle(tmpDataHandle)
                    Me.Disp(Me._showMode, Me._zoomRatio, False, False)

                    Return False
                End If

                ' アンドゥバッファへのコピー
                Me.ClearHandle(Me._undoHandle)
                ' Any successful edit discards both buffers, so redo history left over from an
                ' earlier undo cannot be replayed onto the changed image.
                Me.ClearHandle(Me._redoHandle)
                ' Undo gets its own copy because tmpDataHandle is cleared in the Finally block on
                ' every exit.
                Me._undoHandle = Me.CopyHandle(tmpDataHandle)

                ' トリミングの枠を消す
                Me._trimTool.SetTrimRegion(New Drawing.Rectangle(0, 0, 0, 0))

                ' Redraws with the current show mode and zoom; the EndDispImage handler stores the
                ' scale the control ends on back into _zoomRatio after each display.
                Me.Disp(Me._showMode, Me._zoomRatio, False, False)
            End With
            ' Set only after the cut, the buffer update and the redraw have all completed without
            ' an exception.
            result = True
        Catch ex As Exception
            ' Any exception lands here, including one raised while fetching Effect. The snapshot
            ' is restored and the view redrawn as on the False path, and the method returns False.
            Logger.LogWrite(Me.Name & ".Trimming", Logger.MessageType.Err, ex)

            MessageBox.Show("トリミング実行時にエラーが発生しました。" + Environment.NewLine + ex.Message, _
                            "トリミング実行エラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' データ復帰
            Me.RestoreHandle(tmpDataHandle)
            Me.Disp(Me._showMode, Me._zoomRatio, False, False)

        Finally
            ' Releases the snapshot and the Effect COM object fetched at the start of the Try,
            ' then logs how long the whole attempt took.
            Me.ClearHandle(tmpDataHandle)
            Utils.ReleaseComObject(oEffect)

            '処理時間計測終了
            stopwatch.Stop()
            Logger.LogWrite(Me.Name & ".Trimming" _
                            & String.Format("-ElapsedMilliseconds {0}", stopwatch.ElapsedMilliseconds), _
                            Logger.MessageType.Debug, Nothing)
        End Try

        Return result
    End Function
#End Region

#Region "回転・反転実行"
    ''' <summary>
    ''' 回転・反転実行
    ''' </summary>
    ''' <param name="rotateFlip">回転・反転種別</param>
    ''' <param name="angle">角度</param>
    ''' <param name="color">補完色</param>
    ''' <param name="clip">余白カットフラグ</param>
    ''' <param name="source">常に元データから回転フラグ</param>
    ''' <returns>実行結果</returns>
    Protected Friend Function Rotation( _
                    ByVal rotateFlip As ImageDefine.RotationType, _
                    Optional ByVal angle As Int32 = 0, _
                    Optional ByVal color As Converter.RgbColor = Nothing, _
                    Optional ByVal clip As Boolean = False, _
                    Optional ByVal source As Boolean = False _
                ) As Boolean

        ' Only the rotation type, angle, clip and source flags are logged; the fill colour is not
        ' part of the debug line.
        Dim parameters As String = String.Format("-rotateFlip {0}, angle {1}, clip {2}, source {3}", _
                                                 rotateFlip, angle, clip, source)

        Logger.LogWrite(Me.Name & ".Rotation" & parameters, Logger.MessageType.Debug, Nothing)

        Dim result As Boolean = False

        If CanProcessing() = False Then
            MessageBox.Show("編集可能な画像が読み込まれていません。", _
                            "回転・反転実行エラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' 本関数ローカル変数
        ' 画像効果用オブジェクト
        Dim oEffect As IMAGEKIT7Lib.Effect = Nothing
        Dim tmpDataHandle As Int32 = 0

        Dim stopwatch As New Stopwatch()
        ' Follows the same guard, snapshot, restore-on-failure and cleanup sequence as Trimming,
        ' without a selection check.
        Try
            oEffect = Me.mainImageKit.Effect

            ' 回転実行
            ' 時間計測開始
            stopwatch.Start()

            With Me.mainImageKit
                ' レイヤーはスタンバイレイヤー
                .LayerNo = -1

                ' 作業用データ
                tmpDataHandle = Me.CopyHandle(.ImageHandle)

                ' 元データの状態に戻す（常に元データから回転の場合）
                If rotateFlip = ImageDefine.RotationType.RotateAngle _
                    AndAlso source Then
                    ' With source set for an arbitrary-angle rotation, the working image is
                    ' replaced by a copy of _sourceHandle, so the angle is applied to the original
                    ' image rather than added to earlier rotations. The other rotation types
                    ' ignore source.
                    .ImageHandle = Me.CopyHandle(Me._sourceHandle)
                End If

                ' 反転方向
                Dim flipX As Boolean = False
                Dim flipY As Boolean = False

                ' The fill colour stays 0,0,0 unless the RotateAngle case copies it from color,
                ' the only case that reads that argument.
                Dim red As Int16 = 0
                Dim green As Int16 = 0
                Dim blue As Int16 = 0

                ' 回転種別ごとに内部パラメーターを設定
                Select Case rotateFlip
                    ' The fixed cases overwrite the caller's angle. Rotate90FlipNone passes 9000
                    ' and Rotate270FlipNone passes -9000, so an angle given for RotateAngle must
                    ' be on that same scale. The two flip cases pass 0 with one flip flag set. A
                    ' RotationType not listed here keeps the caller's angle, with no flips and a
                    ' zero fill colour.
                    Case ImageDefine.RotationType.RotateAngle
                        ' 任意角度
                        ' そのまま
                        flipX = False
                        flipY = False

                        ' 戻す色を変換
                        red = color.Red
                        green = color.Green
                        blue = color.Blue

                    Case ImageDefine.RotationType.Rotate90FlipNone
                        ' 90度回転
                        angle = 9000
                        flipX = False
                        flipY = False

                    Case ImageDefine.RotationType.Rotate270FlipNone
                        ' 270度(-90度)回転
                        angle = -9000
                        flipX = False
                        flipY = False

                    Case ImageDefine.RotationType.RotateNoneFlipX
                        ' X方向反転
                        angle = 0
                        flipX = True
                        flipY = False

                    Case ImageDefine.RotationType.RotateNoneFlipY
                        ' Y方向反転
                        angle = 0
                        flipX = False
                        flipY = True

                End Select

                ' 回転
                If oEffect.Rotation(angle, flipX, flipY, True, red, green, blue, clip) = False Then

                    ' The error path restores the snapshot taken before any source replacement, so
                    ' the image returns to what was displayed before the call, not to the
                    ' original.
                    MessageBox.Show("回転・反転実行時にエラーが発生しました。" + Environment.NewLine + "エラーコード:" + .ErrorStatus.ToString(), _
                                    "回転・反転実行エラー", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    ' データ復帰
                    Me.RestoreHandle(tmpDataHandle)
                    Me.Disp(Me._showMode, Me._zoomRatio, False, False)

                    Return False
                End If

                ' アンドゥバッファへのコピー
                Me.ClearHandle(Me._undoHandle)
                Me.ClearHandle(Me._redoHandle)

                ' With source rotation, undo holds a copy of the original image instead of the
                ' pre-call snapshot, so undoing returns to the original even when earlier edits
                ' had been shown.
                If rotateFlip = ImageDefine.RotationType.RotateAngle AndAlso source Then
                    ' 常に元データから回転の場合
                    Me._undoHandle = Me.CopyHandle(Me._sourceHandle)
                Else
                    Me._undoHandle = Me.CopyHandle(tmpDataHandle)
                End If

                Me.Disp(Me._showMode, Me._zoomRatio, False, False)
            End With
            ' Reached only after Rotation returns True and the undo buffer and display have been
            ' updated.
            result = True
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Rotation", Logger.MessageType.Err, ex)

            MessageBox.Show("回転・反転実行時にエラーが発生しました。" + Environment.NewLine + ex.Message, _
                            "回転・反転実行エラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' データ復帰
            Me.RestoreHandle(tmpDataHandle)
            Me.Disp(Me._showMode, Me._zoomRatio, False, False)

        Finally
            Me.ClearHandle(tmpDataHandle)
            Utils.ReleaseComObject(oEffect)

            '処理時間計測終了
            stopwatch.Stop()
            Logger.LogWrite(Me.Name & ".Rotation" _
                            & String.Format("-ElapsedMilliseconds {0}", stopwatch.ElapsedMilliseconds), _
                            Logger.MessageType.Debug, Nothing)
        End Try

        Return result
    End Function
#End Region

#Region "電子透かし"
    ''' <summary>
    ''' 電子透かしセット
    ''' </summary>
    ''' <param name="text">透かし文字列</param>
    ''' <param name="level">透かしレベル</param>
    ''' <param name="font">透かし文字フォント</param>
    ''' <returns>実行結果</returns>
    Protected Friend Function SetWatermark( _
                            ByVal text As String, _
                            ByVal level As Int32, _
                            ByVal font As Font _
                        ) As Boolean

        ' Only the text and level are logged; the font is not part of the debug line.
        Dim parameters As String = String.Format("-text {0}, level {1}", _
                                                 text, level)

        Logger.LogWrite(Me.Name & ".SetWatermark" & parameters, Logger.MessageType.Debug, Nothing)

        Dim result As Boolean = False

        If CanProcessing() = False Then
            MessageBox.Show("編集可能な画像が読み込まれていません。", _
                            "電子透かしセットエラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' 本関数ローカル変数
        ' 画像効果用オブジェクト
        Dim oEffect As IMAGEKIT7Lib.Effect = Nothing
        Dim tmpDataHandle As Int32 = 0

        Dim stopwatch As New Stopwatch()
        Try
            oEffect = Me.mainImageKit.Effect

            ' 電子透かしセット
            ' 時間計測開始
            stopwatch.Start()

            ' The selection rule is the same as in Trimming, and the blank-text check follows it.
            ' Both run before the snapshot, so a rejected call leaves the image and both undo
            ' buffers untouched. A Nothing text makes Trim throw, which the Catch reports as an
            ' error.
            With Me.mainImageKit
                ' レイヤーはスタンバイレイヤー
                .LayerNo = -1

                ' 透かし設定範囲が未設定の場合
                If .RectRight = 0 OrElse .RectBottom = 0 OrElse .RectLeft - .RectRight = 0 OrElse .RectTop - .RectBottom = 0 Then
                    MessageBox.Show("電子透かしを実行する為の領域が選択されていません。", _
                                    "電子透かしセットエラー", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

                ' 透かし文字列が未設定の場合
                If text.Trim = String.Empty Then
                    MessageBox.Show("透かし文字を入力してください。", _
                                    "電子透かしセットエラー", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If

                ' 作業用データ
                tmpDataHandle = Me.CopyHandle(.ImageHandle)

                ' 電子透かしセット

                '文字色;黒，透明色; 白
                For index As Int32 = 1 To 12
                    ' The call is issued twelve times with identical arguments, each writing into
                    ' .ImageHandle; the first False restores the snapshot and returns. Unlike
                    ' Trimming, the selection rectangle is passed without adjustment. CType
                    ' converts Font.Size to Int16 by rounding to nearest with ties to even, so
                    ' 10.5 becomes 10, and a size above 32767 throws OverflowException, which
                    ' reaches the Catch.
                    If oEffect.SetSecretImage( _
                                .ImageHandle, 0, _
                                text, _
                                font.Name, _
                                CType(font.Size, Int16), _
                                CType(font.Bold, Boolean), _
                                CType(font.Italic, Boolean), _
                                CType(font.Underline, Boolean), _
                                CType(font.Strikeout, Boolean), _
                                0, _
                                0, _
                                CType(level, Int32), _
                                CType(.RectLeft, Int32), _
                                CType(.RectTop, Int32), _
                                CType(.RectRight, Int32), _
                                CType(.RectBottom, Int32) _
                            ) = False Then


                        MessageBox.Show("電子透かしセット時にエラーが発生しました。" + Environment.NewLine + "エラーコード:" + .ErrorStatus.ToString(), _
                                        "電子透かしセットエラー", _
                                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                        ' データ復帰
                        Me.RestoreHandle(tmpDataHandle)
                        Me.Disp(Me._showMode, Me._zoomRatio, False, False)

                        Return False
                    End If
                Next

                ' アンドゥバッファへのコピー
                Me.ClearHandle(Me._undoHandle)
                Me.ClearHandle(Me._redoHandle)
                ' The undo buffer receives the image as it was before all twelve passes, so a
                ' single undo removes the whole watermark.
                Me._undoHandle = Me.CopyHandle(tmpDataHandle)

                Me.Disp(Me._showMode, Me._zoomRatio, False, False)
            End With
            result = True
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".SetWatermark", Logger.MessageType.Err, ex)

            MessageBox.Show("電子透かしセット時にエラーが発生しました。" + Environment.NewLine + ex.Message, _
                            "電子透かしセットエラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' データ復帰
            Me.RestoreHandle(tmpDataHandle)
            Me.Disp(Me._showMode, Me._zoomRatio, False, False)
        Finally
            Me.ClearHandle(tmpDataHandle)
            Utils.ReleaseComObject(oEffect)

            '処理時間計測終了
            stopwatch.Stop()
            Logger.LogWrite(Me.Name & ".SetWatermark" _
                            & String.Format("-ElapsedMilliseconds {0}", stopwatch.ElapsedMilliseconds), _
                            Logger.MessageType.Debug, Nothing)
        End Try

        Return result
    End Function
#End Region

#Region "画像効果セット"

    ''' <summary>
    ''' 画像効果セット
    ''' </summary>
    ''' <returns></returns>
    Protected Friend Function SetEffect() As Boolean
        Logger.LogWrite(Me.Name & ".SetEffect", Logger.MessageType.Debug, Nothing)
        Dim result As Boolean = False

        If CanProcessing() = False Then
            MessageBox.Show("編集可能な画像が読み込まれていません。", _
                            "画像効果実行エラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' 画像効果用オブジェクト取得
        Dim oEffect As IMAGEKIT7Lib.Effect = Nothing
        Dim tmpDataHandle As Int32 = 0

        Dim stopwatch As New Stopwatch()
        Try
            oEffect = Me.mainImageKit.Effect

            ' 画像効果実行
            ' 時間計測開始
            stopwatch.Start()

            With Me.mainImageKit
            End With
            result = True
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".SetEffect", Logger.MessageType.Err, ex)

            MessageBox.Show("画像効果実行時にエラーが発生しました。" + Environment.NewLine + ex.Message, _
                            "画像効果実行エラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' データ復帰
            Me.RestoreHandle(tmpDataHandle)
            Me.Disp(Me._showMode, Me._zoomRatio, False, False)

        Finally
            Me.ClearHandle(tmpDataHandle)
            Utils.ReleaseComObject(oEffect)


            '処理時間計測終了
            stopwatch.Stop()
            Logger.LogWrite(Me.Name & ".SetEffect" _
                            & String.Format("-ElapsedMilliseconds {0}", stopwatch.ElapsedMilliseconds), _
                            Logger.MessageType.Debug, Nothing)
        End Try

        Return result
    End Function
#End Region

#Region " コンパス画像セット "
    ''' <summary>
    ''' コンパス画像セット
    ''' </summary>
    ''' <returns></returns>
    Protected Friend Function SetCompass() As Boolean
        Logger.LogWrite(Me.Name & ".SetCompass", Logger.MessageType.Debug, Nothing)
        Dim result As Boolean = False

        If CanProcessing() = False Then
            MessageBox.Show("編集可能な画像が読み込まれていません。", _
                            "コンパス画像セットエラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' 画像効果用オブジェクト取得
        Dim oEffect As IMAGEKIT7Lib.Effect = Nothing
        Dim tmpDataHandle As Int32 = 0

        Dim stopwatch As New Stopwatch()
        Try
            oEffect = Me.mainImageKit.Effect

            ' 画像効果実行
            ' 時間計測開始
            stopwatch.Start()

            With Me.mainImageKit
            End With
            result = True
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".SetCompass", Logger.MessageType.Err, ex)

            MessageBox.Show("コンパス画像セット時にエラーが発生しました。" + Environment.NewLine + ex.Message, _
                            "コンパス画像セットエラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' データ復帰
            Me.RestoreHandle(tmpDataHandle)
            Me.Disp(Me._showMode, Me._zoomRatio, False, False)

        Finally
            Me.ClearHandle(tmpDataHandle)
            Utils.ReleaseComObject(oEffect)

            '処理時間計測終了
            stopwatch.Stop()
            Logger.LogWrite(Me.Name & ".SetCompass" _
                            & String.Format("-ElapsedMilliseconds {0}", stopwatch.ElapsedMilliseconds), _
                            Logger.MessageType.Debug, Nothing)
        End Try

        Return result
    End Function
#End Region

#Region " QRコード画像セット "
    ''' <summary>
    ''' QRコード画像セット
    ''' </summary>
    ''' <returns></returns>
    Protected Friend Function SetQRCode() As Boolean
        Logger.LogWrite(Me.Name & ".SetQRCode", Logger.MessageType.Debug, Nothing)
        Dim result As Boolean = False

        If CanProcessing() = False Then
            MessageBox.Show("編集可能な画像が読み込まれていません。", _
                            "QRコード画像セットエラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        ' 画像効果用オブジェクト取得
        Dim oEffect As IMAGEKIT7Lib.Effect = Nothing
        Dim tmpDataHandle As Int32 = 0

        Dim stopwatch As New Stopwatch()
        Try
            oEffect = Me.mainImageKit.Effect

            ' 画像効果実行
            ' 時間計測開始
            stopwatch.Start()

            With Me.mainImageKit
            End With
            result = True
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".SetQRCode", Logger.MessageType.Err, ex)

            MessageBox.Show("QRコード画像セット時にエラーが発生しました。" + Environment.NewLine + ex.Message, _
                            "QRコード画像セットエラー", _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            ' データ復帰
            Me.RestoreHandle(tmpDataHandle)
            Me.Disp(Me._showMode, Me._zoomRatio, False, False)

        Finally
            Me.ClearHandle(tmpDataHandle)
            Utils.ReleaseComObject(oEffect)

            '処理時間計測終了
            stopwatch.Stop()
            Logger.LogWrite(Me.Name & ".SetQRCode" _
                            & String.Format("-ElapsedMilliseconds {0}", stopwatch.ElapsedMilliseconds), _
                            Logger.MessageType.Debug, Nothing)
        End Try

        Return result
    End Function
#End Region

#Region " イベント "

    ' 選択編集イベント
    Private Sub mainImagekit_SelEditFunc(ByVal sender As System.Object, _
                                         ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_SelEditFuncEvent) _
                                         Handles mainImageKit.SelEditFunc

        Select Case e.selFunction
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_MOVE

            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_NONE

            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_ENLARGE ' 拡大
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_REDUCE ' 縮小
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_SETMOVE
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_ARRANGE
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_PENCILDRAW
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_LINE
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_FRMFILLRECTANGLECOLOR
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_ROTATION

            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_FREEDRAW

            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_TEXT
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_MARKER
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_COLOR

            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_PARTDEL
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_PARTCOPY
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_PARTPASTE
            Case IMAGEKIT7Lib.SelEditFuncConstants.SELEDIT_OPENSELFILE


        End Select
    End Sub

    ' オブジェクト編集終了イベント
    Private Sub mainImagekit_SelEditObj(ByVal sender As System.Object, _
                                        ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_SelEditObjEvent) _
                                        Handles mainImageKit.SelEditObj

    End Sub

    ' ツールバー操作終了イベント
    Private Sub mainImagekit_EditToolBar(ByVal sender As System.Object, _
                                         ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_EditToolBarEvent) _
                                         Handles mainImageKit.EditToolBar

    End Sub

    ' 画像クリックイベント
    Private Sub mainImagekit_ClickEvent(ByVal sender As System.Object, _
                                        ByVal e As System.EventArgs) _
                                        Handles mainImageKit.ClickEvent

        ' 矩形選択中は現在の矩形データをスピンコントロールに反映
        With Me.mainImageKit
            ' Tool values follow the selection only while rectangle drawing is active; ordinary
            ' clicks change nothing.
            If .RectDraw = False Then Return

            ' 編集ツールの値を矩形選択にあわせる
            Select Case Me._processStatus
                    ' トリミング
                Case ImageDefine.ProcessStatusType.Trim

                    ' 矩形選択処理時は矩形選択の変更に追従するため
                    ' UpDownのイベントが起動するため発生を抑制
                    _rectDrawCancel = True
                    ' All four UpDown assignments happen while _rectDrawCancel is True. Each value
                    ' must fall within that UpDown's Minimum and Maximum, which NumericUpDown
                    ' enforces by throwing.
                    Me._trimTool.leftUpDown.Value = CType(.RectLeft, Decimal)
                    Me._trimTool.topUpDown.Value = CType(.RectTop, Decimal)
                    ' The right and bottom UpDowns hold distances from the image's far edge, not
                    ' coordinates. With ImageWidth 800 and RectRight 600 the right value becomes
                    ' 200. When RectRight is 0 the full width of 800 is kept, and the bottom value
                    ' is derived the same way from ImageHeight.
                    Me._trimTool.rightUpDown.Value = CType(.ImageWidth, Decimal)
                    If .RectRight > 0 Then
                        Me._trimTool.rightUpDown.Value = CType(Math.Abs(.RectRight - .ImageWidth), Decimal)
                    End If
                    Me._trimTool.bottomUpDown.Value = CType(.ImageHeight, Decimal)
                    If .RectBottom > 0 Then
                        Me._trimTool.bottomUpDown.Value = CType(Math.Abs(.RectBottom - .ImageHeight), Decimal)
                    End If

                    ' The flag is cleared before Apply, so Apply runs with the UpDowns' change
                    ' handling active again.
                    _rectDrawCancel = False

                    Me._trimTool.Apply()
                Case ImageDefine.ProcessStatusType.Secret

                    ' When the whole-screen region option is selected, the watermark size is not
                    ' taken from the rectangle selection at all.
                    If Me._secretTool.regionScreenRadioButton.Checked Then
                        Return
                    End If

                    ' 矩形選択処理時は矩形選択の変更に追従するため
                    ' UpDownのイベントが起動するため発生を抑制
                    _rectDrawCancel = True

                    ' The previous sizes are saved so that an empty or inverted selection cannot
                    ' leave a zero or negative size. For example, Left 50 and Right 50 gives width
                    ' 0, and the old width is put back.
                    Dim oldWidth As Int32 = Convert.ToInt32(Me._secretTool.widthUpDown.Value)
                    Dim oldHeight As Int32 = Convert.ToInt32(Me._secretTool.heightUpDown.Value)

                    Me._secretTool.widthUpDown.Value = CType(.RectRight - .RectLeft, Decimal)
                    Me._secretTool.heightUpDown.Value = CType(.RectBottom - .RectTop, Decimal)

                    ' Cleared before the fallback below, so any restoring assignment happens with
                    ' the flag already False.
                    _rectDrawCancel = False

                    ' 選択領域が無い場合は元の値に戻す
                    If Me._secretTool.widthUpDown.Value <= 0 Then
                        Me._secretTool.widthUpDown.Value = oldWidth
                    End If
                    If Me._secretTool.heightUpDown.Value <= 0 Then
                        Me._secretTool.heightUpDown.Value = oldHeight
                    End If

                    Me._secretTool.Apply()
            End Select

        End With

    End Sub

    ' 画像上でのキー操作
    Private Sub mainImageKit_KeyUpEvent(ByVal sender As System.Object, _
                                        ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_KeyUpEvent) _
                                        Handles mainImageKit.KeyUpEvent

        ' Shift and Ctrl are read from the live keyboard state as 1 or 0, and the AND of the two
        ' is nonzero only when both are held. keyCode 67 is the C key. The Exif text is shown only
        ' when the image is flagged as Exif and its parameter object exists.
        Dim Shift As Int32 = CType(IIf(My.Computer.Keyboard.ShiftKeyDown = True, 1, 0), Int32)
        'Ctrl
        If e.keyCode = 67 AndAlso (Shift And CType(IIf(My.Computer.Keyboard.CtrlKeyDown = True, 1, 0), Int32)) <> 0 Then
            'Shift + Ctrl + Cキーが押下された時
            If _isExif AndAlso _exifParam IsNot Nothing Then
                MessageBox.Show(_exifParam.GetInformation)
            End If

        End If
    End Sub

    Private Sub mainImagekit_ClickOnPanWindow(ByVal sender As System.Object, _
                                              ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_ClickOnPanWindowEvent) _
                                              Handles mainImageKit.ClickOnPanWindow

#If DEBUG Then
        ' Logged only in DEBUG builds; release builds compile this handler empty.
        Logger.LogWrite(Me.Name & ".ClickOnPanWindow", Logger.MessageType.Debug, Nothing)
#End If

    End Sub

    Private Sub mainImagekit_DblClick(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) _
                                      Handles mainImageKit.DblClick

    End Sub

#Region "表示処理開始イベント"

    Private Sub mainImagekit_StartDispImage(ByVal sender As System.Object, _
                                            ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_StartDispImageEvent) _
                                            Handles mainImageKit.StartDispImage

    End Sub

#End Region

#Region "表示処理終了イベント"

    ''' <summary>
    ''' Runs after every display pass, including the Disp calls made by the edit methods in this
    ''' file. Those calls pass _zoomRatio, so they reuse the scale the control last displayed with.
    ''' </summary>
    Private Sub mainImagekit_EndDispImage(ByVal sender As System.Object, _
                                          ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_EndDispImageEvent) _
                                          Handles mainImageKit.EndDispImage

        ' 変更された表示倍率を部品（推奨トリミングサイズUpDown）に反映
        Me.DispZoomStatus()
        ' 倍率チェンジイベントが起動するように
        Me._zoomRatio = Me.mainImageKit.DispScaleX


    End Sub

#End Region

#Region "スクロール処理イベント"

    Private Sub mainImagekit_ScrollDispImage(ByVal sender As System.Object, _
                                             ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_ScrollDispImageEvent) _
                                             Handles mainImageKit.ScrollDispImage

    End Sub

#End Region

#Region "画像ロードイベント"

    ' 開始イベント
    Private Sub mainImagekit_StartLoad(ByVal sender As System.Object, _
                                       ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_StartLoadEvent) _
                                       Handles mainImageKit.StartLoad

    End Sub

    ' 終了イベント
    Private Sub mainImagekit_EndLoad(ByVal sender As System.Object, _
                                     ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_EndLoadEvent) _
                                     Handles mainImageKit.EndLoad

    End Sub

    ' ポップアップメニュー表示開始イベント
    Private Sub mainImagekit_StartPopUpMenu(ByVal sender As System.Object, _
                                            ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_StartPopUpMenuEvent) _
                                            Handles mainImageKit.StartPopUpMenu

    End Sub

    ' ポップアップメニュー表示終了イベント
    Private Sub mainImagekit_EndPopUpMenu(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) _
                                          Handles mainImageKit.EndPopUpMenu

    End Sub

#End Region ' 画像ロードイベント

#Region "画像保存イベント"

    ' 開始イベント
    Private Sub mainImagekit_StartSave(ByVal sender As System.Object, _
                                       ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_StartSaveEvent) _
                                       Handles mainImageKit.StartSave

    End Sub

    ' 終了イベント
    Private Sub mainImagekit_EndSave(ByVal sender As System.Object, _
                                     ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_EndSaveEvent) _
                                     Handles mainImageKit.EndSave

    End Sub

#End Region ' 画像保存イベント

#Region "ドラッグ操作時のドロップ対象ファイル名決定時に発生するイベント"

    Private Sub mainImagekit_GetDragDropFileName(ByVal sender As System.Object, _
                                                 ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_GetDragDropFileNameEvent) _
                                                 Handles mainImageKit.GetDragDropFileName

        ' Only a form that is in neither LoadEditable nor LoadOnly mode opens the dropped file as
        ' a new image; in those two modes the drop is ignored here.
        If Me.ShowType = ImageDefine.ImageShowMode.LoadEditable Then

        ElseIf Me.ShowType = ImageDefine.ImageShowMode.LoadOnly Then
        Else
            ' 新規画像オープン
            Me.NewOpen(e.fileName)
        End If
    End Sub

#End Region

#Region "パンウィンドウ表示イベント"

    ''' <summary>
    ''' Reacts only when the control hides its pan window while panMenuItem is checked, so the
    ''' form's pan state follows the control. A hide while the item is already unchecked is ignored.
    ''' </summary>
    Private Sub mainImagekit_PanWindowEvent(ByVal sender As System.Object, _
                                            ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_PanWindowEvent) _
                                            Handles mainImageKit.PanWindowEvent

        ' パンウィンドウが閉じられた場合はフォーム表示を合わせてクローズする
        If e.show = False AndAlso Me.panMenuItem.Checked Then
            Me.ClosePanWindow(True)
        End If

    End Sub

#End Region

#Region "写真処理進捗イベント"

    Private Sub mainImagekit_Progress(ByVal sender As System.Object, _
                                      ByVal e As AxIMAGEKIT7Lib._IImageKitEvents_ProgressEvent) _
                                      Handles mainImageKit.Progress

        ' Select Case True takes the first listed condition that evaluates True. With the comma
        ' list, the meter runs when any one of the six tool panels is currently a child of
        ' toolPanel, and progress reports are dropped otherwise.
        Select Case True
            Case Me.toolPanel.Contains(Me._resizeTool), _
                 Me.toolPanel.Contains(Me._trimTool), _
                 Me.toolPanel.Contains(Me._rotateTool), _
                 Me.toolPanel.Contains(Me._secretTool), _
                 Me.toolPanel.Contains(Me._effectTool), _
                 Me.toolPanel.Contains(Me._compassTool)

                ' 進捗メーター表示
                Me.RunProgress(e.percent)
            Case Else
        End Select

    End Sub

#End Region

#Region " 間取り作成画面（撮影用） へ移動"


    Private Sub RoomDrawToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RoomDrawToolStripButton.Click

        ' 画面を消し、間取り作成へ

        Me.Opacity = 0
        ' Opacity 0 makes the form invisible before Close runs. The RoomDraw outcome is stored in
        ' _dialogResult first, so it is already set while the form is closing.
        Me._dialogResult = ImageDefine.ImageShowResult.RoomDraw
        Me.Close()

    End Sub

#Region " 間取り撮影かどうか "

    ''' <summary>
    ''' 間取り撮影かどうか
    ''' </summary>
    ''' <returns>true:し false:しない</returns>
    ''' <remarks></remarks>
    Private Function IsPlanDraw() As Boolean

        '間取り撮影　true 画像撮影 false
        '戻り値　間取りの状態　false:間取り無し true:間取り有り
        Return (Me.m_index = 1 Or Me.m_index = 2 Or _
                Me.m_index = 11 Or Me.m_index = 12) And _
                Me.PlanExists(Me.m_Number, Me.m_index, Me.m_Class, _
                              Me.m_Upload, Me.m_Member)

    End Function

#End Region

#End Region

#Region " プランの存在を見る "
    ''' <summary>        
    ''' プランの存在を見る
    ''' </summary>        
    ''' <returns>true:有り false:なし</returns>
    Public Function PlanExists(ByVal nNumber As Long, _
                               ByVal nIndex As Long, _
                               ByVal nClass As Long, _
                               ByVal bUpload As Boolean, _
                               ByVal nMember As Long) As Boolean

        ' Writes PlanPath and ImagePath into the shared DefineCommon.oPlanDraw object, so each
        ' call changes state seen by every other user of that object. IsPlanDraw combines its
        ' index test with a non-short-circuit And, so these paths are set even for an index
        ' outside 1, 2, 11 and 12.
        With DefineCommon.oPlanDraw
            ' 間取り図パスを設定
            .PlanPath = DefineCommon.gImageObj.PlanPath(nNumber, nIndex)
            ' イメージパスを設定
            .ImagePath = DefineCommon.gImageObj.ImagePath(nNumber, nIndex, nClass, bUpload, nMember)
            ' And evaluates both sides. Tag must be convertible to Boolean, and CBool of Nothing
            ' yields False, which makes the result False regardless of IsUsing.
            Return CBool(.Tag) And .IsUsing

        End With


    End Function
#End Region

#End Region

#End Region

    ''' <summary>
    ''' The field order, the IntPtr handle fields and the LPTStr string marshalling mirror the Win32
    ''' SHELLEXECUTEINFO layout read by ShellExecuteEx. cbSize must be set to Marshal.SizeOf of this
    ''' structure before use, and no field may be reordered, added or removed.
    ''' </summary>
    Private Structure SHELLEXECUTEINFO
        Public cbSize As Int32
        Public fMask As Int32
        Public hwnd As IntPtr
        <MarshalAs(UnmanagedType.LPTStr)> Public lpVerb As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpFile As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpParameters As String
        <MarshalAs(UnmanagedType.LPTStr)> Public lpDirectory As String
        Public nShow As Int32
        Public hInstApp As IntPtr
        Public lpIDList As IntPtr
        <MarshalAs(UnmanagedType.LPTStr)> Public lpClass As String
        Public hkeyClass As IntPtr
        Public dwHotKey As Int32
        Public hIcon As IntPtr
        Public hProcess As IntPtr
    End Structure

End Class

''' <summary>
''' ツールウィンドウユーザコントロール
''' </summary>
Public Class ImageSecretTool
    Implements IImageTool

    ''' <summary>
    ''' Backing store for FileIndex; nothing in this class reads or writes it except the property.
    ''' </summary>
    Private _fileIndex As Long = 0
    ''' <summary>イメージファイルIdを示すインデックス</summary>
    ''' <remarks>なにもしていません。ただ共有したいだけ</remarks>
    Protected Friend Property FileIndex() As Long
        Get
            Return _fileIndex
        End Get
        Set(ByVal value As Long)
            _fileIndex = value
        End Set
    End Property

    ''' <summary>ツール名称</summary>
    Protected Friend ReadOnly Property ToolName() As String Implements IImageTool.ToolName
        Get
            Return "電子透かし"
        End Get
    End Property

    ''' <summary>
    ''' Kept as the concrete form type so that Apply and the event handlers can reach members such
    ''' as mainImageKit, SetRectDrawEnable, Undo and SetWatermark. The OwnerForm property exposes it
    ''' only as Form.
    ''' </summary>
    Private _ownerForm As frmImageShow = Nothing
    ''' <summary>オーナーフォーム</summary>
    Protected Friend Property OwnerForm() As Form
        Get
            Return _ownerForm
        End Get
        Set(ByVal value As Form)
            ' The incoming Form is converted to frmImageShow on assignment, so the value must be
            ' that form type.
            _ownerForm = value
        End Set
    End Property

    ''' <summary>
    ''' Stays Nothing until Read builds it or the font dialog replaces it. Write and
    ''' executeButton_Click both use it, so Read must run before either of them.
    ''' </summary>
    Private _SecretFont As System.Drawing.Font = Nothing
	''' <summary>疑似ビットマップフォント設定</summary>
	Protected Friend Property SecretFont() As System.Drawing.Font
		Get
			Return _SecretFont
		End Get
		Set(ByVal value As System.Drawing.Font)
			_SecretFont = value
		End Set
	End Property

    ''' <summary>読込み</summary>
    Protected Friend Sub Read(ByVal profile As IniProfile) Implements IImageTool.Read
        Logger.LogWrite(Me.Name & ".Read", Logger.MessageType.Debug, Nothing)
        ' Failures are logged and then rethrown, so a bad profile value stops loading partway and
        ' the caller sees the exception.
        Try
            With profile
                ' The section is set before any KeyName or Get call, so every key below is read
                ' from the "ImageProperty" section.
                .ApplicationName = "ImageProperty"

                Dim FontName As String
                .KeyName = "FontName"
                FontName = .GetString("ＭＳ ゴシック")

                Dim FontSize As Integer
                .KeyName = "FontSize"
                FontSize = .GetInteger(9)

                ' The style starts as Regular, and each flag that is True adds its bit. For
                ' example, FontBold and FontItalic both True give Bold Or Italic.
                Dim FontStyle As System.Drawing.FontStyle = Drawing.FontStyle.Regular
                .KeyName = "FontBold"
                If .GetBoolean(False) = True Then
                    FontStyle = FontStyle Or System.Drawing.FontStyle.Bold
                End If
                .KeyName = "FontItalic"
                If .GetBoolean(False) = True Then
                    FontStyle = FontStyle Or System.Drawing.FontStyle.Italic
                End If
                .KeyName = "FontUnderline"
                If .GetBoolean(False) = True Then
                    FontStyle = FontStyle Or System.Drawing.FontStyle.Underline
                End If
                .KeyName = "FontStrikeOut"
                If .GetBoolean(False) = True Then
                    FontStyle = FontStyle Or System.Drawing.FontStyle.Strikeout
                End If
                ' The Integer size is widened to the Single em size of the Font constructor. With
                ' the defaults, this is a 9-point "ＭＳ ゴシック".
                SecretFont = New Font(FontName, FontSize, FontStyle)

                .KeyName = "SecretString"
                stringTextBox.Text = .GetString(String.Empty)
                .KeyName = "SecretOpacity"
                ' NumericUpDown.Value rejects values outside its Minimum and Maximum with
                ' ArgumentOutOfRangeException. A stored opacity out of range is therefore logged
                ' and rethrown by the Catch below.
                opacityUpDown.Value = .GetInteger(30)

                .KeyName = "SecretBorder"
                ' 0 maps to the dark radio button and 1 to the light one. Any other stored number
                ' leaves both buttons as they were.
                Select Case .GetInteger(0)
                    Case 0
                        darkRadioButton.Checked = True
                    Case 1
                        lightRadioButton.Checked = True
                End Select

                .KeyName = "SecretAlign"
                Select Case .GetInteger(0)
                    Case 0
                        regionScreenRadioButton.Checked = True
                    Case 1
                        regionAlignRadioButton.Checked = True
                End Select
                .KeyName = "SecretAlignPos"
                ' Positions 0 to 8 form a 3×3 grid, read row by row. As Apply shows, 0 is
                ' top-left, 4 is the center and 8 is bottom-right. Values outside 0 to 8 change
                ' nothing.
                Select Case .GetInteger(0)
                    Case 0
                        alignRadioButton0.Checked = True
                    Case 1
                        alignRadioButton1.Checked = True
                    Case 2
                        alignRadioButton2.Checked = True
                    Case 3
                        alignRadioButton3.Checked = True
                    Case 4
                        alignRadioButton4.Checked = True
                    Case 5
                        alignRadioButton5.Checked = True
                    Case 6
                        alignRadioButton6.Checked = True
                    Case 7
                        alignRadioButton7.Checked = True
                    Case 8
                        alignRadioButton8.Checked = True
                End Select
                .KeyName = "SecretAlignWidth"
                widthUpDown.Value = .GetInteger(100)
                .KeyName = "SecretAlignHeight"
                heightUpDown.Value = .GetInteger(100)
            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Read", Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>保存</summary>
    Protected Friend Sub Write(ByVal profile As IniProfile) Implements IImageTool.Write
        Logger.LogWrite(Me.Name & ".Write", Logger.MessageType.Debug, Nothing)
        Try
            With profile
                ' Write uses the same section and key names as Read, so a saved profile loads back
                ' into the same control states.
                .ApplicationName = "ImageProperty"

                .KeyName = "FontName"
                ' SecretFont must already be set here, normally by Read, or this line throws.
                .SetString(SecretFont.Name)
                .KeyName = "FontSize"
                ' CInt rounds a fractional size picked in the font dialog to the nearest integer,
                ' with halves going to even. For example, 10.5 is stored as 10 and 11.5 as 12.
                .SetInteger(CInt(SecretFont.Size))
                .KeyName = "FontBold"
                ' Each Boolean style flag is written as 1 or 0.
                .SetInteger(System.Convert.ToInt32(SecretFont.Bold))
                .KeyName = "FontItalic"
                .SetInteger(System.Convert.ToInt32(SecretFont.Italic))
                .KeyName = "FontUnderline"
                .SetInteger(System.Convert.ToInt32(SecretFont.Underline))
                .KeyName = "FontStrikeOut"
                .SetInteger(System.Convert.ToInt32(SecretFont.Strikeout))

                .KeyName = "SecretString"
                .SetString(stringTextBox.Text)
                .KeyName = "SecretOpacity"
                .SetInteger(System.Convert.ToInt32(opacityUpDown.Value))

                .KeyName = "SecretBorder"
                ' Select Case True writes the value of the first checked button. If neither button
                ' is checked, the key is not written at all.
                Select Case True
                    Case darkRadioButton.Checked
                        .SetInteger(0)
                    Case lightRadioButton.Checked
                        .SetInteger(1)
                End Select

                .KeyName = "SecretAlign"
                Select Case True
                    Case regionScreenRadioButton.Checked
                        .SetInteger(0)
                    Case regionAlignRadioButton.Checked
                        .SetInteger(1)
                End Select
                .KeyName = "SecretAlignPos"
                ' This uses the same 0 to 8 numbering that Read maps back onto alignRadioButton0
                ' to alignRadioButton8.
                Select Case True
                    Case alignRadioButton0.Checked
                        .SetInteger(0)
                    Case alignRadioButton1.Checked
                        .SetInteger(1)
                    Case alignRadioButton2.Checked
                        .SetInteger(2)
                    Case alignRadioButton3.Checked
                        .SetInteger(3)
                    Case alignRadioButton4.Checked
                        .SetInteger(4)
                    Case alignRadioButton5.Checked
                        .SetInteger(5)
                    Case alignRadioButton6.Checked
                        .SetInteger(6)
                    Case alignRadioButton7.Checked
                        .SetInteger(7)
                    Case alignRadioButton8.Checked
                        .SetInteger(8)
                End Select
                .KeyName = "SecretAlignWidth"
                .SetInteger(System.Convert.ToInt32(widthUpDown.Value))
                .KeyName = "SecretAlignHeight"
                .SetInteger(System.Convert.ToInt32(heightUpDown.Value))
            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Write", Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>プロパティの適用</summary>
    Protected Friend Sub Apply() Implements IImageTool.Apply
        Logger.LogWrite(Me.Name & ".Apply", Logger.MessageType.Debug, Nothing)
        Try
            ' The position buttons and size boxes only matter in fixed-placement mode, so they are
            ' enabled only when regionAlignRadioButton is checked.
            Dim enabled As Boolean = Me.regionAlignRadioButton.Checked
            Me.alignRadioButton0.Enabled = enabled
            Me.alignRadioButton1.Enabled = enabled
            Me.alignRadioButton2.Enabled = enabled
            Me.alignRadioButton3.Enabled = enabled
            Me.alignRadioButton4.Enabled = enabled
            Me.alignRadioButton5.Enabled = enabled
            Me.alignRadioButton6.Enabled = enabled
            Me.alignRadioButton7.Enabled = enabled
            Me.alignRadioButton8.Enabled = enabled
            Me.widthUpDown.Enabled = enabled
            Me.heightUpDown.Enabled = enabled

            ' The control enabling above still takes effect when there is no owner form or it
            ' cannot process. Only the rectangle update is skipped.
            If _ownerForm Is Nothing OrElse _ownerForm.CanProcessing = False Then Return

            Dim width As Integer
            Dim height As Integer

            ' While this flag is True, alignRadioButton_CheckedChanged and sizeUpDown_ValueChanged
            ' return early, so changes made during the update do not re-enter Apply.
            _ownerForm._rectDrawCancel = True
            With _ownerForm.mainImageKit
                Select Case True
                    Case regionScreenRadioButton.Checked
                        '画面中央
                        _ownerForm.SetRectDrawEnable(True, False)
                        ' In whole-image mode the rectangle spans from (0,0) to the full image
                        ' size.
                        .RectLeft = 0
                        .RectTop = 0
                        .RectRight = .ImageWidth
                        .RectBottom = .ImageHeight
                        _ownerForm.SetRectDrawEnable(True, True)

                    Case regionAlignRadioButton.Checked
                        '固定配置
                        _ownerForm.SetRectDrawEnable(True, False)
                        ' The requested size is clamped to the image. For example, a width of 100
                        ' on an 80-pixel-wide image gives a width of 80, which makes every
                        ' horizontal position start at 0.
                        width = System.Convert.ToInt32(widthUpDown.Value)
                        If .ImageWidth <= widthUpDown.Value Then width = .ImageWidth
                        height = System.Convert.ToInt32(heightUpDown.Value)
                        If .ImageHeight <= heightUpDown.Value Then height = .ImageHeight

                        ' Left and top use integer division to center, and the right or bottom
                        ' edge is pinned to the image edge. For example, on a 640×480 image with a
                        ' 100×100 region, position 4 gives (270,190)-(370,290) and position 8
                        ' gives (540,380)-(640,480).
                        Select Case True
                            Case alignRadioButton0.Checked
                                .RectLeft = 0
                                .RectTop = 0
                                .RectRight = .RectLeft + width
                                .RectBottom = .RectTop + height
                            Case alignRadioButton1.Checked
                                .RectLeft = (.ImageWidth - width) \ 2
                                .RectTop = 0
                                .RectRight = .RectLeft + width
                                .RectBottom = .RectTop + height
                            Case alignRadioButton2.Checked
                                .RectLeft = (.ImageWidth - width)
                                .RectTop = 0
                                .RectRight = .ImageWidth
                                .RectBottom = .RectTop + height
                            Case alignRadioButton3.Checked
                                .RectLeft = 0
                                .RectTop = (.ImageHeight - height) \ 2
                                .RectRight = .RectLeft + width
                                .RectBottom = .RectTop + height
                            Case alignRadioButton4.Checked
                                .RectLeft = (.ImageWidth - width) \ 2
                                .RectTop = (.ImageHeight - height) \ 2
                                .RectRight = .RectLeft + width
                                .RectBottom = .RectTop + height
                            Case alignRadioButton5.Checked
                                .RectLeft = (.ImageWidth - width)
                                .RectTop = (.ImageHeight - height) \ 2
                                .RectRight = .ImageWidth
                                .RectBottom = .RectTop + height
                            Case alignRadioButton6.Checked
                                .RectLeft = 0
                                .RectTop = (.ImageHeight - height)
                                .RectRight = .RectLeft + width
                                .RectBottom = .ImageHeight
                            Case alignRadioButton7.Checked
                                .RectLeft = (.ImageWidth - width) \ 2
                                .RectTop = (.ImageHeight - height)
                                .RectRight = .RectLeft + width
                                .RectBottom = .ImageHeight
                            Case alignRadioButton8.Checked
                                .RectLeft = (.ImageWidth - width)
                                .RectTop = (.ImageHeight - height)
                                .RectRight = .ImageWidth
                                .RectBottom = .ImageHeight
                        End Select
                End Select
            End With
            ' The flag is cleared only after all four Rect values are set.
            _ownerForm._rectDrawCancel = False

        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Apply", Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>電子透かしの強さを取得する</summary>
    Protected Friend Function GetLevel() As Integer
        Logger.LogWrite(Me.Name & ".GetLevel", Logger.MessageType.Debug, Nothing)

        ' The opacity percentage is scaled to a 0 to 20 range, and Convert.ToInt32 rounds halves
        ' to even. For example, 30 gives 6, 33 gives 6.6 which rounds to 7, and 100 gives 20.
        GetLevel = System.Convert.ToInt32(opacityUpDown.Value / 100D * 20D)
        ' A dark border makes the level negative, so 30% with the dark button checked gives -6.
        ' The sign is what tells SetWatermark which border was chosen.
        If darkRadioButton.Checked Then GetLevel *= -1
    End Function

    Public Sub New()
        InitializeComponent()
        ' These handlers are attached by hand instead of with Handles. Each one is detached again
        ' in ImageSecretTool_Disposed. Pointer entry over the tool strip runs the same focus
        ' handler as entry over the control itself.
        AddHandler Me.ToolStrip1.MouseEnter, AddressOf ImageSecretTool_MouseEnter

        AddHandler Me.regionScreenRadioButton.CheckedChanged, AddressOf regionRadioButton_CheckedChanged
        AddHandler Me.regionAlignRadioButton.CheckedChanged, AddressOf regionRadioButton_CheckedChanged
        AddHandler Me.alignRadioButton0.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        AddHandler Me.alignRadioButton1.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        AddHandler Me.alignRadioButton2.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        AddHandler Me.alignRadioButton3.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        AddHandler Me.alignRadioButton4.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        AddHandler Me.alignRadioButton5.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        AddHandler Me.alignRadioButton6.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        AddHandler Me.alignRadioButton7.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        AddHandler Me.alignRadioButton8.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        AddHandler Me.widthUpDown.ValueChanged, AddressOf sizeUpDown_ValueChanged
        AddHandler Me.heightUpDown.ValueChanged, AddressOf sizeUpDown_ValueChanged
    End Sub

    ''' <summary>
    ''' This removes every handler added in New, one for one.
    ''' </summary>
    Private Sub ImageSecretTool_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler Me.ToolStrip1.MouseEnter, AddressOf ImageSecretTool_MouseEnter

        RemoveHandler Me.regionScreenRadioButton.CheckedChanged, AddressOf regionRadioButton_CheckedChanged
        RemoveHandler Me.regionAlignRadioButton.CheckedChanged, AddressOf regionRadioButton_CheckedChanged
        RemoveHandler Me.alignRadioButton0.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        RemoveHandler Me.alignRadioButton1.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        RemoveHandler Me.alignRadioButton2.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        RemoveHandler Me.alignRadioButton3.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        RemoveHandler Me.alignRadioButton4.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        RemoveHandler Me.alignRadioButton5.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        RemoveHandler Me.alignRadioButton6.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        RemoveHandler Me.alignRadioButton7.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        RemoveHandler Me.alignRadioButton8.CheckedChanged, AddressOf alignRadioButton_CheckedChanged
        RemoveHandler Me.widthUpDown.ValueChanged, AddressOf sizeUpDown_ValueChanged
        RemoveHandler Me.heightUpDown.ValueChanged, AddressOf sizeUpDown_ValueChanged
    End Sub

    Private Sub ImageSecretTool_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' _ownerForm must already be assigned, because this dereferences it without a Nothing
        ' check.
        If _ownerForm.Enabled Then
            'メニューウィンドウ上でマウスポインタが動き、コントロール上に来た場合
            _ownerForm.Focus()
        End If
    End Sub

    Private Sub undoToolButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles undoToolButton.Click
        Logger.LogWrite(Me.Name & ".undoToolButton_Click", Logger.MessageType.Debug, Nothing)
        ' Undo and redo are delegated entirely to the owner form.
        _ownerForm.Undo()
    End Sub

    Private Sub redoToolButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles redoToolButton.Click
        Logger.LogWrite(Me.Name & ".redoToolButton_Click", Logger.MessageType.Debug, Nothing)
        _ownerForm.Redo()
    End Sub

    Private Sub fontToolButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fontToolButton.Click
        Logger.LogWrite(Me.Name & ".fontToolButton_Click", Logger.MessageType.Debug, Nothing)
        Try
            With Me.FontDialog1
                ' The dialog opens on the current SecretFont. The font is replaced only on OK, so
                ' Cancel keeps the previous font.
                .Font = Me.SecretFont
                .ShowColor = False
                ' FontDialog.ShowEffects = False hides the underline, strikeout and color choices
                ' in the dialog.
                .ShowEffects = False
                .FontMustExist = True
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Me.SecretFont = .Font
                End If
            End With

        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".fontToolButton_Click", Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    Private Sub regionRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Handlers can fire while the designer sets up controls or Read sets values, before the
        ' owner form is assigned. Those calls are ignored.
        If _ownerForm Is Nothing Then Return
        ' CheckedChanged fires for both the button that was unchecked and the one that was
        ' checked. Filtering on Checked makes Apply run once per switch.
        If DirectCast(sender, System.Windows.Forms.RadioButton).Checked = False Then Return
        Me.Apply()
    End Sub

    Private Sub alignRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _ownerForm Is Nothing Then Return
        ' Position buttons only affect the rectangle in fixed-placement mode.
        If regionAlignRadioButton.Checked = False Then Return
        ' This skips events raised while Apply itself is rewriting the rectangle.
        If _ownerForm._rectDrawCancel Then Return
        Me.Apply()
    End Sub

    Private Sub sizeUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _ownerForm Is Nothing Then Return
        ' A size change only affects the rectangle in fixed-placement mode.
        If regionAlignRadioButton.Checked = False Then Return
        If _ownerForm._rectDrawCancel Then Return
        Me.Apply()
    End Sub

    Private Sub executeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles executeButton.Click
        Logger.LogWrite(Me.Name & ".executeButton_Click", Logger.MessageType.Debug, Nothing)
        ' The stopwatch times the whole click so the Finally block can log the elapsed
        ' milliseconds.
        Dim sw As New Stopwatch
        Try
            ' A Return here still passes through Finally, which calls EndProgress and re-enables
            ' the button.
            If _ownerForm Is Nothing OrElse _ownerForm.CanProcessing = False Then Return
            ' The button is disabled while the watermark is applied, so repeated clicks cannot
            ' start a second run.
            executeButton.Enabled = False

            sw.Start()
            'プログレス表示開始
            _ownerForm.BeginProgress()
            ' Or (not OrElse) evaluates both sides, so SetWatermark always runs. _imageChanged
            ' stays True if the image was already changed, even when SetWatermark returns False.
            _ownerForm._imageChanged = _ownerForm.IsChanged Or _ownerForm.SetWatermark(stringTextBox.Text, Me.GetLevel, SecretFont)

        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".executeButton_Click", Logger.MessageType.Err, ex)
            Throw ex
        Finally
            sw.Stop()
            ' The elapsed time is appended to the method name in the debug log entry.
            Logger.LogWrite(Me.Name & ".executeButton_Click" & String.Format("-ElapsedMilliseconds {0}", sw.ElapsedMilliseconds), Logger.MessageType.Debug, Nothing)
            'プログレス表示終了
            If _ownerForm IsNot Nothing Then _ownerForm.EndProgress()
            ' The button is re-enabled on every path, including after an exception.
            executeButton.Enabled = True
        End Try
    End Sub
End Class

''' <summary>
''' Provides a resize panel that lets the user pick a target size and applies it to the image shown
''' in its owning frmImageShow. Read and Write move the settings between the controls and an
''' IniProfile section. Every control change calls Apply, which recomputes the source and
''' destination size labels through GetRegion. GetRegion derives the target size in one of three
''' modes (a fixed combo entry, an explicit width and height, or a ratio), and scales fixed or
''' explicit sizes through AdjustRegion when aspect fitting is selected. The execute button checks
''' CanResize first, then asks the owner form to resize to the GetRegion result and records whether
''' the image changed.
''' </summary>
Public Class ImageResizeTool
    Implements IImageTool

#Region "フィールド/プロパティ"

    ''' <summary>
    ''' Frame index of the file to resize; the property below stores and returns it without
    ''' validation.
    ''' </summary>
    Private _fileIndex As Long = 0
    ''' <summary>
    ''' リサイズを行うファイルのインデックス（フレーム）
    ''' </summary>
    Protected Friend Property FileIndex() As Long
        Get
            Return Me._fileIndex
        End Get
        Set(ByVal value As Long)
            Me._fileIndex = value
        End Set
    End Property

    ''' <summary>
    ''' ツール名
    ''' </summary>
    Protected Friend ReadOnly Property ToolName() As String Implements IImageTool.ToolName
        Get
            Return "リサイズ"
        End Get
    End Property

    ''' <summary>
    ''' Owning form, typed as frmImageShow so that its image kit, source size, undo/redo and resize
    ''' members can be reached; most methods and handlers return early while it is Nothing.
    ''' </summary>
    Private _ownerForm As frmImageShow = Nothing

    ''' <summary>
    ''' このコントロールを所有するフォーム
    ''' </summary>
    Protected Friend Property OwnerForm() As Form
        Get
            Return Me._ownerForm
        End Get
        Set(ByVal value As Form)
            ' CType to frmImageShow means that assigning any other kind of Form throws an
            ' InvalidCastException, while Nothing passes through and puts the panel back in its
            ' inactive state.
            Me._ownerForm = CType(value, frmImageShow)
        End Set
    End Property

#End Region

#Region "メソッド"

    ''' <summary>
    ''' 設定を読み込みます。
    ''' </summary>
    Protected Friend Sub Read(ByVal profile As IniProfile) Implements IImageTool.Read
        Logger.LogWrite(Me.Name & ".Read", Logger.MessageType.Debug, Nothing)
        Try
            Dim myProfile As IniProfile = profile

            With myProfile
                ' All keys below live in the ImageProperty section; each Get call applies to the
                ' KeyName set just before it, and its argument is the default value.
                .ApplicationName = "ImageProperty"

                .KeyName = "AspectResize"
                ' Stored values other than 0 or 1 leave both radio buttons in their designer
                ' state; the default 0 selects aspect fitting.
                Select Case .GetInteger(0)
                    Case 0
                        Me.aspectRadioButton.Checked = True
                    Case 1
                        Me.variantRadioButton.Checked = True
                End Select

                .KeyName = "NotResize"
                Me.notResizeCheckBox.Checked = .GetBoolean(True)

                .KeyName = "SelectResize"
                ' The default of 1 makes explicit width and height the initial mode; unknown
                ' values leave the designer's choice in place.
                Select Case .GetInteger(1)
                    Case 0
                        Me.fixedRadioButton.Checked = True
                    Case 1
                        Me.specRadioButton.Checked = True
                    Case 2
                        Me.ratioRadioButton.Checked = True
                End Select

                .KeyName = "FixedSize"
                ' A negative stored index falls back to the first combo entry; an index past the
                ' end of the list makes the SelectedIndex setter throw, which the Catch logs and
                ' rethrows.
                If .GetInteger(0) >= 0 Then
                    Me.fixedComboBox.SelectedIndex = .GetInteger(0)
                Else
                    Me.fixedComboBox.SelectedIndex = 0
                End If

                .KeyName = "SpecWidth"
                ' A stored value outside the NumericUpDown's Minimum and Maximum makes the Value
                ' setter throw, so saved numbers must fit the designer's range.
                Me.specWidthUpDown.Value = CType(.GetInteger(640), Decimal)

                .KeyName = "SpecHeight"
                Me.specHeightUpDown.Value = CType(.GetInteger(640), Decimal)

                .KeyName = "RatioSize"
                ' The ratio is kept as text and converted with CType, so parsing follows the
                ' current culture's decimal format.
                Me.ratioUpDown.Value = CType(.GetString("1.0"), Decimal)

                .KeyName = "SourceResize"
                Me.sourceCheckBox.Checked = .GetBoolean(True)
            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Read", Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 設定を書き込みます。
    ''' </summary>
    Protected Friend Sub Write(ByVal profile As IniProfile) Implements IImageTool.Write
        Logger.LogWrite(Me.Name & ".Write", Logger.MessageType.Debug, Nothing)
        Try
            Dim myProfile As IniProfile = profile

            With myProfile
                .ApplicationName = "ImageProperty"

                .KeyName = "AspectResize"
                ' Select Case True picks the first checked button; if neither is checked, nothing
                ' is written for this key.
                Select Case True
                    Case Me.aspectRadioButton.Checked
                        .SetInteger(0)
                    Case Me.variantRadioButton.Checked
                        .SetInteger(1)
                End Select

                .KeyName = "NotResize"
                ' Booleans are saved as integers: True becomes 1 and False becomes 0.
                .SetInteger(Convert.ToInt32(Me.notResizeCheckBox.Checked))

                .KeyName = "SelectResize"
                Select Case True
                    Case Me.fixedRadioButton.Checked
                        .SetInteger(0)
                    Case Me.specRadioButton.Checked
                        .SetInteger(1)
                    Case Me.ratioRadioButton.Checked
                        .SetInteger(2)
                End Select

                .KeyName = "FixedSize"
                ' SelectedIndex is -1 when nothing is selected, and that case is saved as 0,
                ' matching the fallback in Read.
                If Me.fixedComboBox.SelectedIndex >= 0 Then
                    .SetInteger(Me.fixedComboBox.SelectedIndex)
                Else
                    .SetInteger(0)
                End If

                .KeyName = "SpecWidth"
                .SetInteger(Convert.ToInt32(Me.specWidthUpDown.Value))

                .KeyName = "SpecHeight"
                .SetInteger(Convert.ToInt32(Me.specHeightUpDown.Value))

                .KeyName = "RatioSize"
                ' Decimal.ToString uses the current culture, matching the CType conversion in
                ' Read.
                .SetString(Me.ratioUpDown.Value.ToString())

                .KeyName = "SourceResize"
                .SetInteger(Convert.ToInt32(Me.sourceCheckBox.Checked))
            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Write", Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 情報を画面に設定します。
    ''' </summary>
    Protected Friend Sub Apply() Implements IImageTool.Apply
        Logger.LogWrite(Me.Name & ".Apply", Logger.MessageType.Debug, Nothing)
        Try
            ' Without an owner there is no image to measure, so the labels keep their previous
            ' text.
            If Me._ownerForm Is Nothing Then
                Return
            End If

            With Me._ownerForm.mainImageKit
                ' The source defaults to the image kit's current dimensions; with sourceCheckBox
                ' checked, the owner's _sourceSize is used instead, the same choice GetRegion and
                ' CanResize make.
                Dim sourceSize As New Size(.ImageWidth, .ImageHeight)
                If Me.sourceCheckBox.Checked Then
                    sourceSize = New Size(Me._ownerForm._sourceSize.Width, Me._ownerForm._sourceSize.Height)
                End If
                Me.sourceLabel.Text = sourceSize.Width.ToString() & " × " & sourceSize.Height.ToString()

                ' Passing True suppresses GetRegion's warning boxes, so an invalid size only shows
                ' as 0 × 0 here instead of raising a dialog on every change.
                Dim destSize As Size = Me.GetRegion(True)
                Me.destinateLabel.Text = destSize.Width.ToString() & " × " & destSize.Height.ToString()
            End With
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Apply", Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' リサイズ実行可能かを調べます。
    ''' </summary>
    ''' <param name="skipMessage">警告メッセージを表示するかを指定します。</param>
    ''' <returns>実行可能ならTrue</returns>
    Protected Friend Function CanResize(Optional ByVal skipMessage As Boolean = False) As Boolean
        Logger.LogWrite(Me.Name & ".CanResize", Logger.MessageType.Debug, Nothing)
        Try
            ' Returns False before any size check when there is no owner or the owner reports that
            ' it cannot process.
            If Me._ownerForm Is Nothing OrElse Me._ownerForm.CanProcessing() = False Then
                Return False
            End If

            '画像を収める場合に、元のサイズが指定されたサイズ以下ならリサイズをしない　かつ　チェック状態
            If Me.aspectRadioButton.Checked AndAlso Me.notResizeCheckBox.Checked Then
                '元のサイズを取得
                Dim sourceSize As New Size(0, 0)
                With Me._ownerForm.mainImageKit
                    sourceSize = New Size(.ImageWidth, .ImageHeight)
                    If Me.sourceCheckBox.Checked Then
                        sourceSize = New Size(Me._ownerForm._sourceSize.Width, Me._ownerForm._sourceSize.Height)
                    End If

                    ' Size.IsEmpty is only true when both width and height are 0, so a source with
                    ' a single zero side continues.
                    If sourceSize.IsEmpty Then
                        Return False
                    End If
                End With

                Dim specifiedWidth As Integer = 0
                Dim specifiedHeight As Integer = 0
                '指定サイズを取得
                Select Case True
                    Case Me.fixedRadioButton.Checked OrElse Me.specRadioButton.Checked
                        If Me.fixedRadioButton.Checked Then
                            ' Same parsing as in GetRegion: an index of -1 falls back to item 0,
                            ' and the item text must split on × into exactly two parts.
                            Dim sp As Integer = Me.fixedComboBox.SelectedIndex
                            If sp < 0 Then
                                sp = 0
                            End If
                            Dim spText() As String = Split(Me.fixedComboBox.Items(sp).ToString(), "×")
                            If spText.Count = 2 Then
                                ' One positive side is enough here; Val reads the leading number
                                ' of each part, so an item "1024×768" gives 1024 and 768.
                                If Val(spText(0)) > 0 OrElse Val(spText(1)) > 0 Then
                                    specifiedWidth = CInt(Val(spText(0)))
                                    specifiedHeight = CInt(Val(spText(1)))
                                Else
                                    Return False
                                End If
                            Else
                                Return False
                            End If
                        Else
                            If Me.specWidthUpDown.Value > 0 AndAlso Me.specHeightUpDown.Value > 0 Then
                                specifiedWidth = CInt(Me.specWidthUpDown.Value)
                                specifiedHeight = CInt(Me.specHeightUpDown.Value)
                            Else
                                Return False
                            End If
                        End If
                        Dim region As New Size(specifiedWidth, specifiedHeight)
                        If region.IsEmpty Then
                            Return False
                        End If
                        ' Worked case: a 600×400 source against 640×640 fits on both sides, so the
                        ' resize is skipped and, unless skipMessage is True, the user is told why;
                        ' an 800×400 source exceeds the width and continues.
                        If sourceSize.Width <= region.Width AndAlso sourceSize.Height <= region.Height Then
                            If skipMessage = False Then
                                MessageBox.Show("画像サイズが指定されたサイズと同じか小さい為、リサイズは行いません。", "画像サイズ確認", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                            Return False
                        End If
                    ' Ratio mode skips the size comparison, so CanResize returns True for any
                    ' ratio.
                    Case Else
                End Select
            End If
            Return True
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".CanResize", Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' リサイズする画像の領域のサイズを取得します。
    ''' </summary>
    Protected Friend Function GetRegion(Optional ByVal skipMessage As Boolean = False) As Size
        Logger.LogWrite(Me.Name & ".GetRegion", Logger.MessageType.Debug, Nothing)
        Try
            ' An empty Size signals that no target could be computed; Apply then shows 0 × 0.
            If Me._ownerForm Is Nothing OrElse Me._ownerForm.CanProcessing() = False Then
                Return New Size(0, 0)
            End If

            Dim sourceSize As New Size(0, 0)
            With Me._ownerForm.mainImageKit
                'リサイズ元のサイズ
                sourceSize = New Size(.ImageWidth, .ImageHeight)
                If Me.sourceCheckBox.Checked Then
                    sourceSize = New Size(Me._ownerForm._sourceSize.Width, Me._ownerForm._sourceSize.Height)
                End If
                ' From here on, each rejected size shows an exclamation box unless skipMessage is
                ' True, then returns an empty size.
                If sourceSize.IsEmpty Then
                    Return New Size(0, 0)
                End If
            End With

            Dim destWidth As Integer = 0
            Dim destHeight As Integer = 0
            Select Case True
                Case Me.fixedRadioButton.Checked OrElse Me.specRadioButton.Checked
                    If Me.fixedRadioButton.Checked Then
                        Dim sp As Integer = Me.fixedComboBox.SelectedIndex
                        If sp < 0 Then
                            sp = 0
                        End If
                        ' Items are expected as width×height text; text without exactly one ×
                        ' separator is rejected.
                        Dim spText() As String = Split(Me.fixedComboBox.Items(sp).ToString(), "×")
                        If spText.Count = 2 Then
                            If Val(spText(0)) > 0 OrElse Val(spText(1)) > 0 Then
                                destWidth = CInt(Val(spText(0)))
                                destHeight = CInt(Val(spText(1)))
                            Else
                                If skipMessage = False Then
                                    MessageBox.Show("指定サイズが不正です。", "リサイズエラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End If
                                Return New Size(0, 0)
                            End If
                        Else
                            If skipMessage = False Then
                                MessageBox.Show("指定サイズが不正です。", "リサイズエラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                            Return New Size(0, 0)
                        End If
                    Else
                        ' Both values must be positive, so a zero width or height rejects the
                        ' size.
                        If Me.specWidthUpDown.Value > 0 AndAlso Me.specHeightUpDown.Value > 0 Then
                            destWidth = CInt(Me.specWidthUpDown.Value)
                            destHeight = CInt(Me.specHeightUpDown.Value)
                        Else
                            If skipMessage = False Then
                                MessageBox.Show("指定サイズが不正です。", "リサイズエラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End If
                            Return New Size(0, 0)
                        End If
                    End If

                    Dim region As New Size(destWidth, destHeight)

                    ' Fixed and explicit sizes act as a bounding box: with aspect fitting, the
                    ' image is scaled to fit inside it; otherwise the box is used as it is.
                    Return Me.AdjustRegion(sourceSize, region, Me.aspectRadioButton.Checked)
                Case Me.ratioRadioButton.Checked
                    ' Multiplies Integer by Decimal and rounds with CInt, which rounds half to
                    ' even: 800×600 at 0.5 gives 400×300, and 801 at 0.5 gives 400.5, which
                    ' becomes 400. AdjustRegion is not applied, since one ratio on both axes
                    ' already keeps the proportions.
                    destWidth = CInt(sourceSize.Width * Me.ratioUpDown.Value)
                    destHeight = CInt(sourceSize.Height * Me.ratioUpDown.Value)
                    Dim region As New Size(destWidth, destHeight)
                    Return region
                ' If no mode button is checked, the function ends without a Return and yields the
                ' default empty Size.
                Case Else
            End Select
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".GetRegion", Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Scales source by the smaller of the two per-axis ratios so that the result fits inside
    ''' region; when aspect is False, region is returned unchanged and the image is stretched to it.
    ''' </summary>
    Private Function AdjustRegion(ByVal source As Size, ByVal region As Size, ByVal aspect As Boolean) As Size
        Logger.LogWrite(Me.Name & ".AdjustRegion", Logger.MessageType.Debug, Nothing)
        If aspect = False Then
            Return New Size(region.Width, region.Height)
        End If

        ' The / operator yields Double, so no integer truncation occurs; for example, a 1920×1080
        ' source into 640×640 gives rateW 0.333 and rateH 0.593.
        Dim rateW As Double = region.Width / source.Width
        Dim rateH As Double = region.Height / source.Height
        ' Applying the minimum ratio to both axes keeps the proportions: the example yields
        ' 640×360, which fills the region's width exactly.
        Dim nw As Double = source.Width * Math.Min(rateW, rateH)
        Dim nh As Double = source.Height * Math.Min(rateW, rateH)

        ' CInt rounds half to even, so a computed 360.5 would become 360.
        Return New Size(CInt(nw), CInt(nh))
    End Function

#End Region

#Region "コンストラクタ/デストラクタ"

    ''' <summary>
    ''' The shared CheckedChanged and ValueChanged handlers are attached here rather than through
    ''' Handles, and the Disposed handler detaches the same set.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        '初期化を行う場合はここに記述
        AddHandler Me.ToolStrip1.MouseEnter, AddressOf Me.ImageResizeTool_MouseEnter
        AddHandler Me.aspectRadioButton.CheckedChanged, AddressOf Me.resizeRadioButton_CheckedChanged
        AddHandler Me.variantRadioButton.CheckedChanged, AddressOf Me.resizeRadioButton_CheckedChanged
        AddHandler Me.fixedRadioButton.CheckedChanged, AddressOf Me.regionRadioButton_CheckedChanged
        AddHandler Me.specRadioButton.CheckedChanged, AddressOf Me.regionRadioButton_CheckedChanged
        AddHandler Me.ratioRadioButton.CheckedChanged, AddressOf Me.regionRadioButton_CheckedChanged
        AddHandler Me.specWidthUpDown.ValueChanged, AddressOf Me.specSizeUpDown_ValueChanged
        AddHandler Me.specHeightUpDown.ValueChanged, AddressOf Me.specSizeUpDown_ValueChanged
    End Sub

    ''' <summary>
    ''' Removes each handler added in the constructor, one for one.
    ''' </summary>
    Private Sub ImageSecretTool_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        '後処理を行う場合はここに記述
        RemoveHandler Me.ToolStrip1.MouseEnter, AddressOf Me.ImageResizeTool_MouseEnter
        RemoveHandler Me.aspectRadioButton.CheckedChanged, AddressOf Me.resizeRadioButton_CheckedChanged
        RemoveHandler Me.variantRadioButton.CheckedChanged, AddressOf Me.resizeRadioButton_CheckedChanged
        RemoveHandler Me.fixedRadioButton.CheckedChanged, AddressOf Me.regionRadioButton_CheckedChanged
        RemoveHandler Me.specRadioButton.CheckedChanged, AddressOf Me.regionRadioButton_CheckedChanged
        RemoveHandler Me.ratioRadioButton.CheckedChanged, AddressOf Me.regionRadioButton_CheckedChanged
        RemoveHandler Me.specWidthUpDown.ValueChanged, AddressOf Me.specSizeUpDown_ValueChanged
        RemoveHandler Me.specHeightUpDown.ValueChanged, AddressOf Me.specSizeUpDown_ValueChanged
    End Sub

#End Region


#Region "GUI"

    ''' <summary>
    ''' Wired both through Handles Me.MouseEnter and to ToolStrip1.MouseEnter, so hovering over the
    ''' panel or its tool strip moves focus to the owner form when it is enabled.
    ''' </summary>
    Private Sub ImageResizeTool_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        If Me._ownerForm.Enabled Then
            Me._ownerForm.Focus()
        End If
    End Sub

    Private Sub undoToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles undoToolButton.Click
        Logger.LogWrite(Me.Name & ".undoToolButton_Click", Logger.MessageType.Debug, Nothing)
        ' Undo and redo are left entirely to the owner form.
        Me._ownerForm.Undo()
    End Sub

    Private Sub redoToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles redoToolButton.Click
        Logger.LogWrite(Me.Name & ".redoToolButton_Click", Logger.MessageType.Debug, Nothing)
        Me._ownerForm.Redo()
    End Sub

    Private Sub resizeRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me._ownerForm Is Nothing Then
            Return
        End If
        ' CheckedChanged also fires for the button losing its check, so only the newly checked
        ' button triggers Apply.
        If DirectCast(sender, RadioButton).Checked Then
            Me.Apply()
        End If
    End Sub

    Private Sub regionRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me._ownerForm Is Nothing Then
            Return
        End If
        If DirectCast(sender, RadioButton).Checked Then
            ' Only the flag matching the sender becomes True, which enables only the input
            ' belonging to the selected mode and disables the other two.
            Dim fc As Boolean = False
            Dim sc As Boolean = False
            Dim rc As Boolean = False
            Select Case True
                Case DirectCast(sender, RadioButton) Is Me.fixedRadioButton
                    fc = True
                Case DirectCast(sender, RadioButton) Is Me.specRadioButton
                    sc = True
                Case DirectCast(sender, RadioButton) Is Me.ratioRadioButton
                    rc = True
            End Select
            Me.fixedComboBox.Enabled = fc
            Me.specWidthUpDown.Enabled = sc
            Me.specHeightUpDown.Enabled = sc
            Me.ratioUpDown.Enabled = rc

            Me.Apply()
        End If
    End Sub

    Private Sub fixedComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fixedComboBox.SelectedIndexChanged
        If Me._ownerForm Is Nothing Then
            Return
        End If
        Me.Apply()
    End Sub

    ''' <summary>
    ''' Shared by the width and height boxes through the constructor's AddHandler calls; each change
    ''' recomputes the labels.
    ''' </summary>
    Private Sub specSizeUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me._ownerForm Is Nothing Then
            Return
        End If
        Me.Apply()
    End Sub

    Private Sub ratioUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ratioUpDown.ValueChanged
        If Me._ownerForm Is Nothing Then
            Return
        End If
        Me.Apply()
    End Sub

    Private Sub sourceCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sourceCheckBox.CheckedChanged
        If Me._ownerForm Is Nothing Then
            Return
        End If
        Me.Apply()
    End Sub

    Private Sub executeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles executeButton.Click
        Logger.LogWrite(Me.Name & ".executeButton_Click", Logger.MessageType.Debug, Nothing)
        Dim sw As New Stopwatch()
        Try
            ' The Finally block still runs on this early return, so Apply and EndProgress run and
            ' the button is re-enabled.
            If Me._ownerForm Is Nothing OrElse Me._ownerForm.CanProcessing() = False Then
                Return
            End If

            ' The button stays disabled while the work runs, so a second click cannot start
            ' another resize in the meantime.
            Me.executeButton.Enabled = False
            sw.Start()
            Me._ownerForm.BeginProgress()

            ' CanResize is called without skipMessage, so its notice about a source that already
            ' fits can appear; GetRegion is then called with True, so its own invalid-size boxes
            ' stay hidden.
            If Me.CanResize() Then
                '変更後のサイズを取得
                Dim destSize As Size = Me.GetRegion(True)
                ' The sourceCheckBox state goes to Resizing as its third argument; the assignment
                ' below uses Or rather than OrElse, so Resizing runs even when IsChanged is
                ' already True.
                Dim resized As Boolean = Me.sourceCheckBox.Checked
                '変更が成功したかがOrされる（失敗してもTrue）
                Me._ownerForm._imageChanged = Me._ownerForm.IsChanged() Or Me._ownerForm.Resizing(destSize.Width, destSize.Height, resized)
            End If
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".executeButton_Click", Logger.MessageType.Err, ex)
            Throw ex
        Finally
            ' Logs the elapsed time, refreshes the labels from the possibly resized image, ends
            ' the progress display and re-enables the button, whether or not an exception was
            ' thrown.
            sw.Stop()
            Logger.LogWrite(Me.Name & ".executeButton_Click" & String.Format("-ElapsedMilliseconds {0}", sw.ElapsedMilliseconds), Logger.MessageType.Debug, Nothing)
            Me.Apply()
            If Me._ownerForm IsNot Nothing Then
                Me._ownerForm.EndProgress()
            End If
            Me.executeButton.Enabled = True
        End Try
    End Sub

#End Region

End Class

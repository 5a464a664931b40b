' A user control that rotates or flips the image shown in the owning form. Read and Write keep the
' background colour and two check-box options in the "ImageProperty" section of an IniProfile.
' Apply refreshes the RGB labels from the colour swatch. The execute button and four fixed
' rotate/flip buttons share one click handler, which hands the work to the owner form's Rotation
' between BeginProgress and EndProgress. The handler then merges the result into the form's change
' flag.
Option Strict On
Option Explicit On

''' <summary>
''' イメージの回転モードのUserControlクラス
''' </summary>
''' <remarks>IImageToolの実装</remarks>
Public Class ImageRotateTool
    Implements IImageTool

    ''' <summary>
    ''' Only the FileIndex property stores and returns this value; nothing else in this class reads
    ''' it.
    ''' </summary>
    Private _fileIndex As Long = 0
    ''' <summary>
    ''' Typed as frmImageShow so the handlers can reach Undo, Redo, Rotation and the progress calls.
    ''' </summary>
    Private _ownerForm As frmImageShow = Nothing


#Region " IImageTool の実装 "

    ''' <summary>
    ''' イメージのインデックス
    ''' </summary>
    Protected Friend Property FileIndex() As Long
        Get
            Return _fileIndex
        End Get
        Set(ByVal value As Long)
            _fileIndex = value
        End Set
    End Property

    ''' <summary>
    ''' このツールの名称
    ''' </summary>
    Protected Friend ReadOnly Property ToolName() As String Implements IImageTool.ToolName
        Get
            Return "回転・反転"
        End Get
    End Property

    ''' <summary>
    ''' このツールを所有するフォーム
    ''' </summary>
    Protected Friend Property OwnerForm() As System.Windows.Forms.Form
        Get
            Return _ownerForm
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            ' DirectCast throws InvalidCastException if the form passed in is not a frmImageShow;
            ' Nothing passes through and leaves the field empty.
            _ownerForm = DirectCast(value, frmImageShow)
        End Set
    End Property

    ''' <summary>
    ''' プロファイルからツールの各種設定を読み込みます
    ''' </summary>
    ''' <param name="profile">イメージ編集用プロファイル</param>
    Protected Friend Sub Read(ByVal profile As IniProfile) Implements IImageTool.Read
        Logger.LogWrite(Me.Name & ".Read", Logger.MessageType.Debug)

        Try
            With profile
                ' Each Get reads the key set just before it, so ApplicationName and KeyName must
                ' be set in this order before every call.
                .ApplicationName = "ImageProperty"
                .KeyName = "RotateBackColor"
                ' The colour is stored as an OLE integer (0x00BBGGRR), so alpha is dropped; white
                ' is 0xFFFFFF = 16777215.
                backgroundPictureBox.BackColor = ColorTranslator.FromOle(.GetInteger( _
                                                     ColorTranslator.ToOle(Color.White)))

                .KeyName = "CutRotate"
                cutRegionCheckBox.Checked = .GetBoolean(True)

                .KeyName = "SourceRotate"
                sourceCheckBox.Checked = .GetBoolean(True)
            End With

        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Read", Logger.MessageType.Err, ex)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' ツールの各種設定をプロファイルに保存します
    ''' </summary>
    ''' <param name="profile">イメージ編集用プロファイル</param>
    ''' <remarks>
    ''' イメージが切り替わる時、イメージをファイルとして出力する時、
    ''' イメージアプリケーションの終了時に呼び出されます。
    ''' </remarks>
    Protected Friend Sub Write(ByVal profile As IniProfile) Implements IImageTool.Write
        Logger.LogWrite(Me.Name & ".Write", Logger.MessageType.Debug)

        Try
            With profile
                .ApplicationName = "ImageProperty"
                .KeyName = "RotateBackColor"
                ' The keys match those in Read, so a saved profile brings back the same colour and
                ' check states.
                .SetInteger(ColorTranslator.ToOle(backgroundPictureBox.BackColor))
                .KeyName = "CutRotate"
                ' Convert.ToInt32 turns True into 1 and False into 0, so the flags are stored as
                ' integers beside the colour.
                .SetInteger(Convert.ToInt32(cutRegionCheckBox.Checked))
                .KeyName = "SourceRotate"
                .SetInteger(Convert.ToInt32(sourceCheckBox.Checked))
            End With

        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Write", Logger.MessageType.Err, ex)
            ' Logged and then rethrown, so the caller still gets the failure.
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' 背景色のRGB値の表示を更新します
    ''' </summary>
    Protected Friend Sub Apply() Implements IImageTool.Apply
        Logger.LogWrite(Me.Name & ".Apply", Logger.MessageType.Debug)

        Try
            ' RgbColor splits the swatch colour into the components shown on the three labels.
            With New Converter.RgbColor(backgroundPictureBox.BackColor)
                colorRedLabel.Text = "R = " & .Red.ToString
                colorGreenLabel.Text = "G = " & .Green.ToString
                colorBlueLabel.Text = "B = " & .Blue.ToString
            End With

        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Apply", Logger.MessageType.Err, ex)
            Throw ex
        End Try

    End Sub

#End Region


    ''' <summary>
    ''' The handlers are attached here rather than with Handles. The execute button and all four
    ''' rotate/flip buttons share one handler, which tells them apart by sender. Double-clicking the
    ''' colour swatch opens the same dialog as the colour button.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        AddHandler ToolStrip1.MouseEnter, AddressOf ImageRotateTool_MouseEnter
        AddHandler colorToolButton.Click, AddressOf colorToolButton_Click
        AddHandler backgroundPictureBox.MouseDoubleClick, AddressOf colorToolButton_Click
        AddHandler executeButton.Click, AddressOf executeButton_Click
        AddHandler rotateFlipButton1.Click, AddressOf executeButton_Click
        AddHandler rotateFlipButton2.Click, AddressOf executeButton_Click
        AddHandler rotateFlipButton3.Click, AddressOf executeButton_Click
        AddHandler rotateFlipButton4.Click, AddressOf executeButton_Click
    End Sub

    ''' <summary>
    ''' Removes each handler that New added, one for one, when the control is disposed.
    ''' </summary>
    Private Sub ImageSecretTool_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' ステータスバー用マウスイベントハンドラの除去
        RemoveHandler ToolStrip1.MouseEnter, AddressOf ImageRotateTool_MouseEnter
        RemoveHandler colorToolButton.Click, AddressOf colorToolButton_Click
        RemoveHandler backgroundPictureBox.MouseDoubleClick, AddressOf colorToolButton_Click
        RemoveHandler executeButton.Click, AddressOf executeButton_Click
        RemoveHandler rotateFlipButton1.Click, AddressOf executeButton_Click
        RemoveHandler rotateFlipButton2.Click, AddressOf executeButton_Click
        RemoveHandler rotateFlipButton3.Click, AddressOf executeButton_Click
        RemoveHandler rotateFlipButton4.Click, AddressOf executeButton_Click
    End Sub

    ''' <summary>
    ''' Both this control's MouseEnter and ToolStrip1's MouseEnter lead to this empty handler, so
    ''' entering either does nothing.
    ''' </summary>
    Private Sub ImageRotateTool_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
    End Sub

    Private Sub undoToolButton_Click(ByVal sender As Object, _
                                     ByVal e As System.EventArgs) Handles undoToolButton.Click
        Logger.LogWrite(Me.Name & ".undoToolButton_Click", Logger.MessageType.Debug)

        ' The undo and redo history is kept by the owner form; this control only forwards the
        ' request.
        _ownerForm.Undo()
    End Sub

    Private Sub redoToolButton_Click(ByVal sender As System.Object, _
                                     ByVal e As System.EventArgs) Handles redoToolButton.Click
        Logger.LogWrite(Me.Name & ".redoToolButton_Click", Logger.MessageType.Debug)

        _ownerForm.Redo()
    End Sub

    Private Sub colorToolButton_Click(ByVal sender As Object, _
                                      ByVal e As System.EventArgs)
        Logger.LogWrite(Me.Name & ".colorToolButton_Click", Logger.MessageType.Debug)

        Try
            With ColorDialog1
                ' The dialog opens on the current colour. Cancel leaves the swatch unchanged. The
                ' new colour reaches the profile only when Write is later called.
                .Color = backgroundPictureBox.BackColor
                If .ShowDialog() = DialogResult.OK Then
                    backgroundPictureBox.BackColor = .Color
                    Me.Apply()
                End If
            End With

        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".colorToolButton_Click", Logger.MessageType.Err, ex)
            Throw ex
        End Try

    End Sub

    Private Sub executeButton_Click(ByVal sender As Object, _
                                    ByVal e As System.EventArgs)
        Logger.LogWrite(Me.Name & ".executeButton_Click", Logger.MessageType.Debug)

        ' Created outside the Try so the Finally block can always stop it and log the time, even
        ' when the handler leaves early.
        Dim tim As New Stopwatch()

        Try
            ' ownerFormもしくはコンテロールソースが更新可能でない時は抜ける
            If _ownerForm Is Nothing OrElse Not _ownerForm.CanProcessing() Then
                ' Exit Try still runs the Finally block, so the time is logged, EndProgress is
                ' called if a form is set, and the button is enabled.
                Exit Try
            End If

            ' 処理が終わるまでボタンを使用不可に設定
            executeButton.Enabled = False

            ' 処理時間計測開始
            tim.Start()
            ' Only executeButton is disabled; the four rotate/flip buttons stay clickable while
            ' the work runs.
            _ownerForm.BeginProgress()

            ' 回転・反転実行
            If CType(sender, Button) Is executeButton Then
                Dim rotationType As ImageMaster.ImageDefine.RotationType = ImageMaster.ImageDefine.RotationType.RotateAngle
                ' The angle is passed in hundredths of a degree. For example, 45.5 becomes 4550.
                ' CInt rounds half to even, so 12.345 becomes 1234.5 and then 1234.
                Dim rotateAngle As Integer = CInt(Convert.ToDouble(angleUpDown.Value) * 100)
                Dim backgroundColor As New Converter.RgbColor(backgroundPictureBox.BackColor)
                Dim cutRegion As Boolean = cutRegionCheckBox.Checked
                Dim sourceRotate As Boolean = sourceCheckBox.Checked
                ' Or, not OrElse, so Rotation always runs even when IsChanged is already True.
                ' Once the flag is True, it stays True.
                _ownerForm._imageChanged = _ownerForm.IsChanged Or _
                                            _ownerForm.Rotation(rotationType, rotateAngle, backgroundColor, _
                                                              cutRegion, sourceRotate)
            Else
                Dim rotateType As ImageDefine.RotationType
                ' Select Case True takes the first Case whose comparison holds. If sender matches
                ' none of the buttons, rotateType keeps the enum's default value.
                Select Case True
                    Case CType(sender, Button) Is rotateFlipButton1
                        rotateType = ImageDefine.RotationType.Rotate90FlipNone
                    Case CType(sender, Button) Is rotateFlipButton2
                        rotateType = ImageDefine.RotationType.Rotate270FlipNone
                    Case CType(sender, Button) Is rotateFlipButton3
                        rotateType = ImageDefine.RotationType.RotateNoneFlipX
                    Case CType(sender, Button) Is rotateFlipButton4
                        rotateType = ImageDefine.RotationType.RotateNoneFlipY
                End Select
                ' Fixed rotations and flips pass angle 0, no background colour, and both options
                ' False, so the swatch and check boxes have no effect here.
                _ownerForm._imageChanged = _ownerForm.IsChanged Or _
                                            _ownerForm.Rotation(rotateType, 0, Nothing, False, False)
            End If

        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".executeButton_Click", Logger.MessageType.Err, ex)
            Throw ex
        Finally
            ' 処理時間の表示
            tim.Stop()
            Logger.LogWrite(Me.Name & ".executeButton_Click" & _
                      String.Format("-ElapsedMilliseconds {0}", _
                      tim.ElapsedMilliseconds), Logger.MessageType.Debug)

            ' 処理が終わればCriticalSectionを抜ける
            If Not _ownerForm Is Nothing Then _ownerForm.EndProgress()

            ' ボタンを使用可能に設定
            executeButton.Enabled = True
        End Try

    End Sub
End Class

''' <summary>
''' 画像スタンプツール
''' </summary>
Public Class ImageStampTool
    Implements IImageTool

    ''' <summary>イメージファイルのID. 0 . ファイルは閉じられている</summary>
    Private _fileIndex As Long = 0

    ''' <summary>
    ''' 画像ファイルのインデックス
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
    ''' ツール名
    ''' </summary>
    Protected Friend ReadOnly Property ToolName() As String Implements IImageTool.ToolName
        Get
            Return "スタンプ設定"
        End Get
    End Property

    ''' <summary>
    ''' このツールをホストするフォーム
    ''' </summary>
    Private _ownerForm As frmImageShow = Nothing

    ''' <summary>
    ''' このツールのホストフォームを取得または設定します
    ''' </summary>
    Protected Friend Property OwnerForm() As Form
        Get
            Return _ownerForm
        End Get
        Set(ByVal value As Form)
            ' The setter stores the value in a frmImageShow field, so it must be a frmImageShow or
            ' Nothing; Apply and both click handlers reach mainImageKit and toolPanel through this
            ' field.
            _ownerForm = value
        End Set
    End Property

    ''' <summary>
    ''' インストール情報をファイルから読み込みます
    ''' </summary>
    Protected Friend Sub Read(ByVal profile As IniProfile) Implements IImageTool.Read
        Logger.LogWrite(Me.Name & ".Read", Logger.MessageType.Debug)
        Throw New NotImplementedException(Me.Name & ".Read")
    End Sub

    ''' <summary>
    ''' インストール情報をファイルに保存します
    ''' </summary>
    Protected Friend Sub Write(ByVal profile As IniProfile) Implements IImageTool.Write
        Logger.LogWrite(Me.Name & ".Write", Logger.MessageType.Debug)
        Throw New NotImplementedException(Me.Name & ".Write")
    End Sub

    ''' <summary>
    ''' 設定内容を反映します
    ''' </summary>
    Protected Friend Sub Apply() Implements IImageTool.Apply
        Logger.LogWrite(Me.Name & ".Apply", Logger.MessageType.Debug)

        Dim edit As IMAGEKIT7Lib.Edit = Nothing

        Try
            ' Apply does nothing unless an owner form is set and this tool is currently inside the
            ' owner's toolPanel, so calls made while the tool is not hosted leave the controls
            ' untouched.
            If _ownerForm Is Nothing OrElse _ownerForm.toolPanel.Contains(Me) = False Then Exit Sub

            ' The transparent colour and the stamp bitmap path are stored on the main image kit's
            ' Edit object, not in this control, so the panel is always rebuilt from the kit's
            ' current values.
            edit = _ownerForm.mainImageKit.Edit
            Dim red As Short
            Dim green As Short
            Dim blue As Short
            ' The three Short components are combined with RGB and then FromOle for the swatch,
            ' e.g. (255, 0, 255) gives 255 + 255 * 65536 = 16711935, which shows as magenta.
            red = edit.StampTransRed
            green = edit.StampTransGreen
            blue = edit.StampTransBlue

            '画像背景色の設定
            transPictureBox.BackColor = ColorTranslator.FromOle(RGB(red, green, blue))

            colorRedLabel.Text = "R = " & red.ToString
            colorGreenLabel.Text = "G = " & green.ToString
            colorBlueLabel.Text = "B = " & blue.ToString

            ' The stamp preview is reloaded from the kit's stored path; Open skips loading when
            ' that path is empty or the file is missing.
            Open(edit.StampBmpFile)

        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Apply", Logger.MessageType.Err, ex)
            Throw ex
        Finally
            ' Finally releases the Edit wrapper on every exit, including the early Exit Sub, where
            ' edit is still Nothing.
            Utils.ReleaseComObject(edit)
        End Try

    End Sub

    ''' <summary>
    ''' ファイルのオープン
    ''' </summary>
    ''' <param name="fileName">ファイル名</param>
    Private Sub Open(ByVal fileName As String)
        Logger.LogWrite(Me.Name & ".Open", Logger.MessageType.Debug)

        Dim kitFile As IMAGEKIT7Lib.File = Nothing

        Try

            '指定されたファイルを表示
            If fileName <> String.Empty AndAlso System.IO.File.Exists(fileName) Then
                ' kitFile holds the kit's File object only so that Finally can release it; it
                ' stays Nothing when no file is loaded.
                kitFile = stampImageKit.File
                With stampImageKit
                    ' Selecting all layers before RESET clears any previously shown stamp before
                    ' the new bitmap is loaded.
                    .LayerNo = -1                                   '全レイヤー
                    .Display(IMAGEKIT7Lib.DispModeConstants.RESET) 'クリア

                    .File.FileName = fileName                               'ファイル名の設定
                    .File.LoadFile(IMAGEKIT7Lib.LoadFileConstants.BMP_FILE) 'ファイルを開く
                    ' A scale of 1 in both directions shows the bitmap at its actual pixel size.
                    .DispScaleX = 1 '拡大率（幅）を設定。
                    .DispScaleY = 1 '拡大率（高さ）を設定。
                    .Display(IMAGEKIT7Lib.DispModeConstants.LOADIMG) '現在のレイヤーに表示。
                End With
            End If

        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Open", Logger.MessageType.Err, ex)
            Throw ex
        Finally
            Utils.ReleaseComObject(kitFile)
        End Try

    End Sub

    ''' <summary>
    ''' スタンプ画像を開く
    ''' </summary>
    Protected Friend Sub OpenStamp()
        Logger.LogWrite(Me.Name & ".OpenStamp", Logger.MessageType.Debug)

        ' Clicking the button runs openToolButton_Click, so this follows the same dialog and Apply
        ' path as the toolbar button.
        openToolButton.PerformClick()
    End Sub

    Public Sub New()

        Me.InitializeComponent()

        ' Double-clicking the stamp preview acts like the open button, and double-clicking the
        ' colour swatch acts like the colour button.
        AddHandler ToolStrip1.MouseEnter, AddressOf ImageStampTool_MouseEnter
        AddHandler openToolButton.Click, AddressOf openToolButton_Click
        AddHandler stampImageKit.DblClick, AddressOf openToolButton_Click
        AddHandler colorToolButton.Click, AddressOf colorToolButton_Click
        AddHandler transPictureBox.MouseDoubleClick, AddressOf colorToolButton_Click

    End Sub

    ''' <summary>
    ''' Each of the five handlers attached in New is detached here with the same event and handler
    ''' pair.
    ''' </summary>
    Private Sub ImageTrimTool_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler Me.ToolStrip1.MouseEnter, AddressOf ImageStampTool_MouseEnter
        RemoveHandler openToolButton.Click, AddressOf openToolButton_Click
        RemoveHandler stampImageKit.DblClick, AddressOf openToolButton_Click
        RemoveHandler colorToolButton.Click, AddressOf colorToolButton_Click
        RemoveHandler Me.transPictureBox.MouseDoubleClick, AddressOf colorToolButton_Click
    End Sub

    Private Sub ImageStampTool_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        ' Moving the mouse over the tool or its toolbar hands focus back to the owner form, but
        ' only while that form is enabled.
        If _ownerForm.Enabled Then _ownerForm.Focus()
    End Sub


    Private Sub openToolButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Logger.LogWrite(Me.Name & ".openToolButton_Click", Logger.MessageType.Debug)

        Dim edit As IMAGEKIT7Lib.Edit = Nothing

        Try

            edit = _ownerForm.mainImageKit.Edit

            With OpenFileDialog1
                .Title = "スタンプする画像ファイルを選択して下さい"
                ' The dialog starts with the kit's current stamp path preselected.
                .FileName = edit.StampBmpFile
                .Filter = "bmpファイル(*.bmp)|*.bmp"
                .InitialDirectory = ""
                .RestoreDirectory = True

                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' The path is blanked and then set, so the assignment changes the value even
                    ' when the same file is chosen again.
                    edit.StampBmpFile = String.Empty
                    edit.StampBmpFile = .FileName
                    ' Apply then refreshes the swatch, labels and preview from the kit's new
                    ' values.
                    Me.Apply()
                End If
            End With

        Catch ex As System.Exception
            Logger.LogWrite(Me.Name & ".openToolButton_Click", Logger.MessageType.Err, ex)
            Throw ex
        Finally
            Utils.ReleaseComObject(edit)
        End Try

    End Sub

    Private Sub colorToolButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Logger.LogWrite(Me.Name & ".colorToolButton_Click", Logger.MessageType.Debug)

        Dim edit As IMAGEKIT7Lib.Edit = Nothing

        Try

            edit = _ownerForm.mainImageKit.Edit
            With ColorDialog1
                ' The dialog opens on the current transparent colour shown in the swatch.
                .Color = transPictureBox.BackColor

                '[色の設定]ダイアログを表示
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then

                    '選択した色に変更する（PictureBox.BackColor）
                    transPictureBox.BackColor = .Color

                    '透過色の保存
                    Dim transColor As New Converter.RgbColor(.Color)
                    ' RgbColor splits the chosen colour into components, which are stored on the
                    ' kit so that Apply reads them back.
                    edit.StampTransRed = transColor.Red
                    edit.StampTransGreen = transColor.Green
                    edit.StampTransBlue = transColor.Blue

                    ' The stamp path is blanked and rewritten unchanged, the same pair of writes
                    ' the open handler uses, after the transparent colour changes.
                    Dim sFileName As String = edit.StampBmpFile
                    edit.StampBmpFile = String.Empty
                    edit.StampBmpFile = sFileName   'ファイル名の設定

                    Me.Apply()
                End If
            End With

        Catch ex As System.Exception
            Logger.LogWrite(Me.Name & ".colorToolButton_Click", Logger.MessageType.Err, ex)
            Throw ex
        Finally
            ' The Edit wrapper is released whether the dialog was accepted, cancelled or failed.
            Utils.ReleaseComObject(edit)
        End Try

    End Sub

End Class

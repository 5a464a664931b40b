''' <summary>
''' Shows one page at a time of a possibly multi-page image file through the IMAGEKIT7 control, with
''' page, width, height and bit-count labels. ShowDlg opens the form modally, and its Load handler
''' calls Open for the page chosen by _pageNo. If that fails, the handler sets _loadFailed and
''' closes the form, so ShowDlg returns False. The previous and next handlers move _pageNo by one
''' within 0 to _maxPageNo - 1, call Open again and restore the old number if the new page fails.
''' FileName must be set before ShowDlg.
''' </summary>
Public Class frmMultiImage
    ''' <summary>
    ''' Taken from FileMaxPage each time Open identifies the file; nextToolButton_Click uses it as
    ''' the upper page bound.
    ''' </summary>
    Private _maxPageNo As Integer = 0  'ページ数
#Region "Public変数定義"
    'ファイル名
    Public Property FileName As String = String.Empty
    'ページ番号(複数イメージがある場合のページ番号)
    Public ReadOnly Property PageNo As Short
        Get
            Return _pageNo
        End Get
    End Property
    ''' <summary>
    ''' -1 means no page has been shown yet. Open loads page 0 for it and changes it to 0 only after
    ''' a successful load.
    ''' </summary>
    Private _pageNo As Short = -1
    'Errorコード
    Private _errorCode As Integer = 0
    ''' <summary>
    ''' Set by the Load handler when opening fails and cleared by ShowDlg before each showing.
    ''' </summary>
    Private _loadFailed As Boolean = False
    Public ReadOnly Property ErrorCode As Integer
        Get
            Return _errorCode
        End Get
    End Property
#End Region

#Region "Functionルーチン定義"
    ''' <summary>
    ''' ページを開く
    ''' </summary>
    ''' <returns>True:成功 False:失敗</returns>
    ''' <remarks></remarks>
    Private Function Open() As Boolean
        Logger.LogWrite(Me.Name & ".Open", Logger.MessageType.Debug)
        Dim file As IMAGEKIT7Lib.File = Nothing
        Dim effect As IMAGEKIT7Lib.Effect = Nothing

        Try
            ' A missing file puts the page number back to -1, and the navigation handlers then
            ' skip restoring their previous page number.
            If Me.FileName = String.Empty OrElse IO.File.Exists(Me.FileName) = False Then
                MessageBox.Show("ファイルが見つかりません。", "ファイルオープンエラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me._pageNo = -1
                Return False
            End If

            file = Me.pageImageKit.File
            effect = Me.pageImageKit.Effect

            With Me.pageImageKit
                'ページを開く
                .LayerNo = -1
                file.FileName = Me.FileName
                If file.GetImageFileType = False Then
                    ' Each failure path copies the control's ErrorStatus into ErrorCode for the
                    ' caller and leaves _pageNo unchanged.
                    Me._errorCode = .ErrorStatus
                    Return False
                End If
                Me._maxPageNo = file.FileMaxPage
                If Me._pageNo = -1 Then
                    file.LoadPage = 0
                Else
                    file.LoadPage = Me._pageNo
                End If
                If file.LoadFile() = False Then
                    Me._errorCode = .ErrorStatus
                    Return False
                End If
                If file.GetImageFileType = False Then
                    Me._errorCode = .ErrorStatus
                    Return False
                End If
                .Display(IMAGEKIT7Lib.DispModeConstants.AllPageScale)
                .Refresh()
                .ScrollBar = False
                .Display(IMAGEKIT7Lib.DispModeConstants.OriginalSize)

                Me.widthLabel.Text = file.FileWidth.ToString
                Me.heightLabel.Text = file.FileHeight.ToString
                Me.bitCountLabel.Text = file.FileBitCount.ToString
            End With
            If Me._pageNo = -1 Then
                Me._pageNo = 0
            End If
            ' Shows a one-based page position, for example _pageNo 2 of _maxPageNo 5 gives "3 /
            ' 5".
            Me.pageCountLabel.Text = String.Format("{0} / {1}", (Me._pageNo + 1).ToString, Me._maxPageNo.ToString)
            Return True
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".Open", Logger.MessageType.Err, ex)
            ' An exception from the Load handler's call is caught there and treated like a failed
            ' load.
            Throw ex
        Finally
            ' Runs on every exit, including the early Returns, releasing the File and Effect
            ' objects obtained from the control.
            Utils.ReleaseComObject(file)
            Utils.ReleaseComObject(effect)
        End Try
    End Function
    Public Function ShowDlg() As Boolean
        Me._loadFailed = False
        Me.ShowDialog()
        ' Any result other than None counts as success, so Cancel also returns True; a failed
        ' load returns False.
        If Me._loadFailed = False AndAlso Me.DialogResult <> Windows.Forms.DialogResult.None Then
            Return True
        End If
        Return False
    End Function
#End Region

#Region "イベントルーチン定義"
    Private Sub frmMultiImage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Logger.LogWrite(Me.Name & ".frmMultiImage_Load", Logger.MessageType.Debug)
        Try
            ' Starts on the first page, so previous is disabled. Next starts enabled even for a
            ' one-page file until a click reaches the last-page branch.
            Me.previousToolButton.Enabled = False
            Me.nextToolButton.Enabled = True
            If Me.Open() = False Then
                ' The flag tells ShowDlg that the file could not be opened, and zero opacity keeps the
                ' form from being seen before it closes.
                Me._loadFailed = True
                Me.DialogResult = Windows.Forms.DialogResult.None
                Me.Opacity = 0
                Me.Close()
                Exit Sub
            End If

            Me.TopMost = True
        Catch ex As Exception
            Logger.LogWrite(Me.Name & ".frmMultiImage_Load", Logger.MessageType.Err, ex)
            Me._loadFailed = True
            Me.DialogResult = Windows.Forms.DialogResult.None
            Me.Opacity = 0
            Me.Close()
        End Try
    End Sub
    Private Sub previousToolButton_Click(sender As Object, e As EventArgs) Handles previousToolButton.Click
        Logger.LogWrite(Me.Name & ".previousToolButton_Click", Logger.MessageType.Debug)
        ' Example: from page 3 it tries page 2 and goes back to 3 if Open fails, unless Open reset
        ' the number to -1. On page 0 it only reloads page 0.
        If Me._pageNo > 0 Then
            Me._pageNo -= 1
            If Me.Open() = False AndAlso Me._pageNo <> -1 Then
                Me._pageNo += 1
            End If
        ElseIf Me._pageNo = 0 Then
            Me.Open()
        End If

        Me.previousToolButton.Enabled = Not (_pageNo = 0) 'ページNo=0の場合は"戻る"表示しない
        Me.nextToolButton.Enabled = True
    End Sub
    Private Sub nextToolButton_Click(sender As Object, e As EventArgs) Handles nextToolButton.Click
        Logger.LogWrite(Me.Name & ".nextToolButton_Click", Logger.MessageType.Debug)

        ' Example: with five pages (0-4), a click on page 4 reloads page 4 and disables next. A
        ' one-page file behaves the same on page 0.
        If Me._pageNo < Me._maxPageNo - 1 Then
            Me._pageNo += 1
            If Me.Open() = False AndAlso Me._pageNo <> -1 Then
                Me._pageNo -= 1
            End If
        ElseIf Me._pageNo = Me._maxPageNo - 1 Then
            Me.Open()
        End If

        Me.previousToolButton.Enabled = True
        Me.nextToolButton.Enabled = Not (_pageNo = Me._maxPageNo - 1) 'ページNo=MAXの場合は"次"表示しない
    End Sub
    Private Sub okButton_Click(sender As Object, e As EventArgs) Handles okButton.Click
        Logger.LogWrite(Me.Name & ".okButton_Click", Logger.MessageType.Debug)
        ' Leaves PageNo at the page being shown for the caller to read.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub closeButton_Click(sender As Object, e As EventArgs) Handles closeButton.Click
        Logger.LogWrite(Me.Name & ".closeButton_Click", Logger.MessageType.Debug)
        ' Cancelling resets PageNo to 0, so the caller does not receive the page that was being
        ' browsed.
        Me._pageNo = 0
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
#End Region
End Class

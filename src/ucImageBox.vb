' User control that shows a thumbnail of an image file and carries metadata about it for its
' owner. The picImage Paint handler reloads the file named by ImagePath on every repaint, scales
' it to fit 160×160 with its aspect ratio kept and draws it centred. It never uses picImage.Image,
' which DisposeImage and the ImagePath setter clear separately. Mouse, click, validation and drag
' events of picImage are re-raised as this control's own events with the control as sender.
' ImageSelect switches Panel1's background between a selected and an unselected colour.
Imports System.Threading
Imports System.ComponentModel

Public Class ucImageBox

#Region "メンバー定数"
#End Region

#Region "メンバー変数"
    Private _ImageOnColor As Color = Color.RosyBrown '画像選択背景色（おフェロチック）
    Private _imageOffColor As Color = Color.Gray     '画像デフォルト背景色
    Private _ArbitraryImage As String = "任意画像"
    Private _ImageBoxPath As String
    ''' <summary>
    ''' An empty path means Paint draws nothing; the ImagePath setter never stores an empty value.
    ''' </summary>
    Private _ImagePath As String = String.Empty '初期化（空文字列）
    Public _OriginFilePath As String = String.Empty '初期化（空文字列）
	Private _BukkenNo As Integer = -1  '物件番号
    Private _ImageIndex As Long  '画像インデックス
    Private _ImageMemo As String  '画像メモ
    Private _ImageSelect As Boolean = False
#End Region

#Region "イベント"
    Event ImageClearEvent(ByVal sender As Object, ByVal e As EventArgs)
    Event ControlMouseDownEvent(ByVal sender As Object, ByVal e As MouseEventArgs)
    Event ControlMouseMoveEvent(ByVal sender As Object, ByVal e As MouseEventArgs)
    Event ControlMouseUpEvent(ByVal sender As Object, ByVal e As MouseEventArgs)
    Event ControlImageBoxClickEvent(ByVal sender As Object, ByVal e As MouseEventArgs)
    Event ControlImageBoxDblClickEvent(ByVal sender As Object, ByVal e As MouseEventArgs)
    Event ControlImageBoxValidating(ByVal sender As Object, ByVal e As CancelEventArgs)


    Event ControlImageBoxDragOver(ByVal sender As Object, ByVal e As DragEventArgs)
    Event ControlImageBoxDragDrop(ByVal sender As Object, ByVal e As DragEventArgs)
#End Region

#Region "プロパティ"
    Public ReadOnly Property ArbitraryImage() As String
        Get
            Return _ArbitraryImage
        End Get
    End Property

    Public Property ImageBoxPath() As String
        Get
            Return _ImageBoxPath
        End Get
        Set(ByVal value As String)
            _ImageBoxPath = value
        End Set
    End Property

	Public Shared Function dummy() As Boolean
		Return False
	End Function

    Public Property ImagePath() As String
        Get
            Return _ImagePath
        End Get
        Set(ByVal value As String)

            ' An empty value clears picImage.Image but leaves the stored path unchanged.
            If value <> String.Empty Then
                _ImagePath = value
            Else
                Me.picImage.Image = Nothing
            End If
        End Set
    End Property

    Public Property OriginFilePath() As String
        Get
            Return _OriginFilePath
        End Get
        Set(ByVal value As String)
            _OriginFilePath = value
        End Set
    End Property


	Public WriteOnly Property BukkenNo() As Integer
		Set(ByVal value As Integer)
			_BukkenNo = value
		End Set
	End Property

    Public Property ImageIndex() As Long
        Get
            Return _ImageIndex
        End Get
        Set(ByVal value As Long)
            _ImageIndex = value
        End Set
    End Property

    Public Property ImageMemo() As String
        Get
            Return _ImageMemo
        End Get
        Set(ByVal value As String)
            _ImageMemo = value
        End Set
    End Property

    Public Property ImageSelect() As Boolean
        Get
            Return _ImageSelect
        End Get
        Set(ByVal value As Boolean)
            _ImageSelect = value

            If value = True Then
                Me.Panel1.BackColor = _ImageOnColor
            Else
                Me.Panel1.BackColor = _imageOffColor
            End If

        End Set
    End Property

    Public WriteOnly Property ImageName() As String
        Set(ByVal value As String)
            Me.lblName.Text = value
        End Set
    End Property

#End Region

#Region "初期化と破棄"
    Public Sub New()

        InitializeComponent()
    End Sub

    Public Sub DisposeImage()
        ' Disposing before clearing the reference releases the image's GDI+ resources at once;
        ' with no image the call does nothing.
        If Me.picImage.Image IsNot Nothing Then
            Me.picImage.Image.Dispose()
            Me.picImage.Image = Nothing
        End If
    End Sub

    Private Sub DisposePicture()

        If Me.picImage.Image IsNot Nothing Then
            Me.picImage.Image.Dispose()
            Me.picImage.Image = Nothing

            System.Threading.Thread.Sleep(100)

        End If
    End Sub

#End Region

#Region "DragDrop処理"
    Public Sub PictureBox2_DragEnter(ByVal sender As System.Object, _
                                ByVal e As System.Windows.Forms.DragEventArgs) Handles picImage.DragEnter
        'ドラッグされているデータがファイルならコピーとする
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Any other data keeps the default effect, so only file drops show the copy cursor;
            ' the drop itself is passed on through ControlImageBoxDragDrop.
            e.Effect = DragDropEffects.Copy
        End If
    End Sub
#End Region

#Region "コントロールイベント"
    ''' <summary>
    ''' Copies the decoded image into a new Bitmap so the stream can be closed and the file is not
    ''' held open for the image's lifetime; the caller owns and must dispose the result, and a
    ''' decoding failure raises its exception after the stream is closed in Finally.
    ''' </summary>
    Public Shared Function CreateImage(ByVal filename As String) As Image
        Dim fs As New System.IO.FileStream( _
                 filename, _
                 System.IO.FileMode.Open, _
                 System.IO.FileAccess.Read)
        Dim img As Image
        Try
            Using src As Image = Image.FromStream(fs)
                img = New Bitmap(src)
            End Using
        Finally
            fs.Close()
        End Try


        Return img
    End Function

    ''' <summary>
    ''' This handler and those below pass picImage's arguments through unchanged and replace only
    ''' the sender, so subscribers see this user control rather than the inner PictureBox.
    ''' </summary>
    Private Sub Control_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picImage.MouseDown
        RaiseEvent ControlMouseDownEvent(Me, e)
    End Sub

    Private Sub Control_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picImage.MouseMove
        RaiseEvent ControlMouseMoveEvent(Me, e)
    End Sub

    Private Sub Control_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picImage.MouseUp
        RaiseEvent ControlMouseUpEvent(Me, e)
    End Sub

    Private Sub Control_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picImage.Click
        RaiseEvent ControlImageBoxClickEvent(Me, e)
    End Sub

    Private Sub Control_DblClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picImage.DoubleClick
        RaiseEvent ControlImageBoxDblClickEvent(Me, e)
    End Sub

    Private Sub Control_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles picImage.Validating

        RaiseEvent ControlImageBoxValidating(Me, e)

    End Sub
#End Region

    Private Sub Control_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picImage.DragOver
        RaiseEvent ControlImageBoxDragOver(Me, e)
    End Sub

    Private Sub Control_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picImage.DragDrop
        RaiseEvent ControlImageBoxDragDrop(Me, e)
    End Sub

    Private Sub picImage_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picImage.Paint

        Dim resizeImage As Image


        ' File.Exists is False for an empty or missing path, so nothing is drawn in either case.
        If IO.File.Exists(_ImagePath) Then
            If _ImagePath <> String.Empty Then

                ' The file is read and scaled again on each Paint, so a file changed on disk shows
                ' on the next repaint.
                resizeImage = FixedAspectRatioResizing(_ImagePath, 160, 160)

                ' Centres the thumbnail: a 200×180 box with a 160×120 thumbnail gives locX 20 and
                ' locY 30; CInt rounds a half to even, so 0.5 becomes 0.
                Dim locX As Integer = CInt((picImage.Size.Width - resizeImage.Width) / 2)
                Dim locY As Integer = CInt((picImage.Size.Height - resizeImage.Height) / 2)

                e.Graphics.DrawImage(resizeImage, locX, locY, resizeImage.Width, resizeImage.Height)

                ' The thumbnail is created per paint and owned here, so it is disposed right after
                ' drawing.
                resizeImage.Dispose()
                resizeImage = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Scales by the smaller of the width and height ratios so the result fits inside finalWidth ×
    ''' finalHeight with its aspect ratio kept, enlarging small images too. For 800×600 into 160×160
    ''' the ratios are 0.2 and about 0.267, so the rate is 0.2 and the result is 160×120; an 80×40
    ''' image gets rate 2 and becomes 160×80.
    ''' </summary>
    Private Function FixedAspectRatioResizing(ByVal imageFilePath As String,
    ByVal finalWidth As Integer,
    ByVal finalHeight As Integer) As Image

		Dim fs As New System.IO.FileStream(
	imageFilePath,
	System.IO.FileMode.Open,
	System.IO.FileAccess.Read)

		Try
			'使用するイメージ変数を宣言
			Dim img As Image = Image.FromStream(fs)

			Dim ImageMasterResizedImage As Bitmap

			Dim ResizeRateWidth As Single = CSng(finalWidth / img.Width)
			Dim ResizeRateHeight As Single = CSng(finalHeight / img.Height)
			Dim ResizeRate As Single = Math.Min(ResizeRateWidth, ResizeRateHeight)
			Dim ResizedSize As Size = New Size(CInt(ResizeRate * img.Width), CInt(ResizeRate * img.Height))


			ImageMasterResizedImage = New System.Drawing.Bitmap(ResizedSize.Width, ResizedSize.Height)
			Dim grDestImage As Graphics = Graphics.FromImage(ImageMasterResizedImage)
			' Drawing at the target size resamples the source into the new bitmap, so the returned
			' bitmap no longer depends on the stream or the source image.
			grDestImage.DrawImage(img, 0, 0, ResizedSize.Width, ResizedSize.Height)

			grDestImage.Dispose()

			img.Dispose()
			fs.Close()
			fs.Dispose()

			System.GC.Collect()

			Return ImageMasterResizedImage
		Finally
			' Runs even when decoding or scaling throws, so the file is released; disposing an
			' already closed stream has no further effect.
			fs.Dispose()
		End Try

	End Function

End Class

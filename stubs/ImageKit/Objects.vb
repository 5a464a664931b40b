' Stand-in for the IMAGEKIT7Lib imaging component (a Windows ActiveX/COM library that can't be had here),
' written from the project's calls. The sub-objects reached through ImageKit/AxImageKit; they work on
' their component's image with System.Drawing.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms

Namespace IMAGEKIT7Lib

    ' File I/O of the owning component (also its dialogs and the old Action/Execute API).
    Public Class File

        ' FileType codes (the old API compares with 4 = JPEG and 5 = progressive JPEG).
        Friend Const TypeUnknown As Integer = 0
        Friend Const TypeBmp As Integer = 1
        Friend Const TypeTiff As Integer = 2
        Friend Const TypeGif As Integer = 3
        Friend Const TypeJpeg As Integer = 4
        Friend Const TypeJpegProgressive As Integer = 5
        Friend Const TypePng As Integer = 6

        Private ReadOnly _kit As ImageKit
        Private ReadOnly _exif As Exif
        Private _fileWidth As Integer
        Private _fileHeight As Integer
        Private _fileBitCount As Integer
        Private _fileSize As Long
        Private _fileMaxPage As Integer
        Private _fileType As Integer
        Private _rawData As Integer
        Private _exifBigEndian As Boolean

        Friend Sub New(kit As ImageKit)
            _kit = kit
            _exif = New Exif()
        End Sub

        Public Property FileName As String = String.Empty
        ' 0-based page of a multi-page file that LoadFile loads.
        Public Property LoadPage As Integer
        Public Property JpegQuality As Short = 75
        Public Property JpegSubsamp As JpegSubsampConstants = JpegSubsampConstants.subsamp411
        ' Dialogs: first folder, and the extensions of the filter ("jpg;jpeg", "*" = all files).
        ' The standard dialogs have no preview or information pane and no extended form, so
        ' ExtendedDialog, Preview and Information are only kept.
        Public Property FilePath As String = String.Empty
        Public Property FileExt As String = String.Empty
        Public Property ExtendedDialog As Boolean
        Public Property Preview As Boolean
        Public Property Information As Boolean
        ' Old API: 0 = load FileName (page LoadPage), 10 = save it as JPEG; run by Execute.
        Public Property Action As Integer

        ' What GetImageFileType/LoadFile last read from a file's header.
        Public ReadOnly Property FileWidth As Integer
            Get
                Return _fileWidth
            End Get
        End Property

        Public ReadOnly Property FileHeight As Integer
            Get
                Return _fileHeight
            End Get
        End Property

        Public ReadOnly Property FileBitCount As Integer
            Get
                Return _fileBitCount
            End Get
        End Property

        Public ReadOnly Property FileSize As Long
            Get
                Return _fileSize
            End Get
        End Property

        Public ReadOnly Property FileMaxPage As Integer
            Get
                Return _fileMaxPage
            End Get
        End Property

        Friend ReadOnly Property FileType As Integer
            Get
                Return _fileType
            End Get
        End Property

        ' Exif data of the file LoadFile last loaded.
        Public ReadOnly Property Exif As Exif
            Get
                Return _exif
            End Get
        End Property

        ' Reads FileName and picks page LoadPage (page 0 for the header when LoadPage is not in the
        ' file and anyPage is set), recording the header values. Nothing (ErrorStatus set) when the
        ' file cannot be read or decoded.
        Private Function ReadFile(anyPage As Boolean) As Image
            Dim bytes As Byte()
            Try
                bytes = System.IO.File.ReadAllBytes(FileName)
            Catch ex As Exception
                _kit.Fail(ImageKit.ErrFile)
                Return Nothing
            End Try
            Dim img As Image
            Try
                ' GDI+ needs the stream for as long as the image lives; it goes with the image.
                img = Image.FromStream(New MemoryStream(bytes))
            Catch ex As Exception
                _kit.Fail(ImageKit.ErrFormat)
                Return Nothing
            End Try
            Dim pages As Integer = 1
            If img.FrameDimensionsList.Contains(FrameDimension.Page.Guid) Then pages = img.GetFrameCount(FrameDimension.Page)
            Dim page As Integer = LoadPage
            If page < 0 OrElse page >= pages Then
                If Not anyPage Then
                    img.Dispose()
                    _kit.Fail(ImageKit.ErrParameter)
                    Return Nothing
                End If
                page = 0
            End If
            If pages > 1 Then img.SelectActiveFrame(FrameDimension.Page, page)
            _fileWidth = img.Width
            _fileHeight = img.Height
            _fileBitCount = Image.GetPixelFormatSize(img.PixelFormat)
            _fileSize = bytes.Length
            _fileMaxPage = pages
            _fileType = FileTypeOf(img, bytes)
            ' The TIFF header of a JPEG's Exif block: "MM" is big-endian, "II" little-endian.
            _exifBigEndian = System.Text.Encoding.ASCII.GetString(bytes, 0, Math.Min(bytes.Length, 65536)).Contains("Exif" & ChrW(0) & ChrW(0) & "MM")
            Return img
        End Function

        Private Shared Function FileTypeOf(img As Image, bytes As Byte()) As Integer
            Dim format As Guid = img.RawFormat.Guid
            If format = ImageFormat.Bmp.Guid Then Return TypeBmp
            If format = ImageFormat.Tiff.Guid Then Return TypeTiff
            If format = ImageFormat.Gif.Guid Then Return TypeGif
            If format = ImageFormat.Png.Guid Then Return TypePng
            If format <> ImageFormat.Jpeg.Guid Then Return TypeUnknown
            ' Progressive JPEG has an SOF2 frame header: walk the marker segments up to the first SOF.
            Dim i As Integer = 2
            While i + 3 < bytes.Length AndAlso bytes(i) = &HFF
                Dim marker As Byte = bytes(i + 1)
                If marker = &HC2 Then Return TypeJpegProgressive
                If marker >= &HC0 AndAlso marker <= &HCF AndAlso marker <> &HC4 AndAlso marker <> &HC8 AndAlso marker <> &HCC Then Exit While
                i += 2 + (CInt(bytes(i + 2)) << 8 Or bytes(i + 3))
            End While
            Return TypeJpeg
        End Function

        ' Reads the header of FileName: FileWidth/FileHeight/FileBitCount (of page LoadPage),
        ' FileSize, FileMaxPage.
        Public Function GetImageFileType() As Boolean
            Dim img As Image = ReadFile(True)
            If img Is Nothing Then Return False
            img.Dispose()
            _kit.LastError = ImageKit.ErrNone
            Return True
        End Function

        ' Loads page LoadPage of FileName as the component's current image. The format is told by
        ' the file's content, so the mode (a format hint) is not needed.
        Public Function LoadFile(Optional mode As LoadFileConstants = LoadFileConstants.ikReadDefault) As Boolean
            _kit.Raise(KitNotice.StartLoad)
            _kit.Raise(KitNotice.Progress, 0)
            Try
                Dim img As Image = ReadFile(False)
                If img Is Nothing Then Return False
                Using img
                    ' libgdiplus reads a JPEG's Exif tags only from a file it opens itself (by a path with
                    ' the system's separators), not from a stream.
                    Try
                        Using tags As Image = Image.FromFile(FileName.Replace("\"c, Path.DirectorySeparatorChar))
                            _exif.Read(tags, _exifBigEndian)
                        End Using
                    Catch ex As Exception
                        _exif.Read(img, _exifBigEndian)
                    End Try
                    _kit.ReplaceImage(0, ImageKit.CopyBitmap(img))
                End Using
                _kit.LastError = ImageKit.ErrNone
                _kit.Raise(KitNotice.Progress, 100)
                Return True
            Finally
                _kit.Raise(KitNotice.EndLoad)
            End Try
        End Function

        ' The current image as JPEG at JpegQuality. GDI+ has no switches for chroma subsampling or
        ' progressive JPEG: JpegSubsamp and the progressive flag are kept, and the file is baseline
        ' JPEG with the encoder's own subsampling.
        Private Function EncodeJpeg() As Byte()
            Dim bmp As Bitmap = _kit.Current
            If bmp Is Nothing Then
                _kit.Fail(ImageKit.ErrNoImage)
                Return Nothing
            End If
            If JpegQuality < 0 OrElse JpegQuality > 100 Then
                _kit.Fail(ImageKit.ErrParameter)
                Return Nothing
            End If
            Dim codec As ImageCodecInfo = ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)
            Using params As New EncoderParameters(1), stream As New MemoryStream()
                params.Param(0) = New EncoderParameter(Encoder.Quality, CLng(JpegQuality))
                bmp.Save(stream, codec, params)
                Return stream.ToArray()
            End Using
        End Function

        ' Saves the current image to FileName as JPEG (the only format the project saves).
        Public Function SaveFile(flag As SaveFileConstants, Optional ext As SaveFileExtConstants = SaveFileExtConstants.ikSaveExtDefault) As Boolean
            _kit.Raise(KitNotice.StartSave)
            _kit.Raise(KitNotice.Progress, 0)
            Try
                Dim data As Byte() = EncodeJpeg()
                If data Is Nothing Then Return False
                Try
                    System.IO.File.WriteAllBytes(FileName, data)
                Catch ex As Exception
                    Return _kit.Fail(ImageKit.ErrFile)
                End Try
                _kit.LastError = ImageKit.ErrNone
                _kit.Raise(KitNotice.Progress, 100)
                Return True
            Finally
                _kit.Raise(KitNotice.EndSave)
            End Try
        End Function

        ' Encodes as SaveFile does, into a memory buffer (ImageHandleRawData, ImageHandleRawDataSize
        ' bytes); the previous buffer is freed.
        Public Function SaveFileMem(flag As SaveFileConstants, Optional ext As SaveFileExtConstants = SaveFileExtConstants.ikSaveExtDefault) As Boolean
            Dim data As Byte() = EncodeJpeg()
            If data Is Nothing Then Return False
            ImageStore.Free(_rawData)
            _rawData = ImageStore.Add(data)
            _kit.LastError = ImageKit.ErrNone
            Return True
        End Function

        Public Property ImageHandleRawData As Integer
            Get
                Return _rawData
            End Get
            Set(value As Integer)
                _rawData = value
            End Set
        End Property

        Public ReadOnly Property ImageHandleRawDataSize As Integer
            Get
                Dim data As Byte() = TryCast(ImageStore.Get(_rawData), Byte())
                Return If(data Is Nothing, 0, data.Length)
            End Get
        End Property

        Public Function OpenFileDialog() As Boolean
            Using dialog As New System.Windows.Forms.OpenFileDialog()
                Return ShowDialog(dialog)
            End Using
        End Function

        Public Function SaveFileDialog() As Boolean
            Using dialog As New System.Windows.Forms.SaveFileDialog()
                dialog.DefaultExt = Extensions().FirstOrDefault(Function(e) e <> "*")
                Return ShowDialog(dialog)
            End Using
        End Function

        Private Function Extensions() As String()
            Return (If(FileExt, "")).Split(";"c).Select(Function(e) e.Trim().TrimStart("*"c, "."c)).
                Select(Function(e) If(e = "", "*", e)).Distinct().ToArray()
        End Function

        ' The dialog starts in FilePath and lists the FileExt extensions; the chosen path goes to FileName.
        Private Function ShowDialog(dialog As FileDialog) As Boolean
            Dim patterns As String = String.Join(";", Extensions().Select(Function(e) "*." & e))
            dialog.Filter = "画像ファイル (" & patterns & ")|" & patterns
            If Directory.Exists(FilePath) Then dialog.InitialDirectory = FilePath
            If dialog.ShowDialog() <> DialogResult.OK Then Return False
            FileName = dialog.FileName
            Return True
        End Function

        ' Old API: runs Action.
        Public Function Execute() As Boolean
            Select Case Action
                Case 0
                    Return LoadFile()
                Case 10
                    Return SaveFile(SaveFileConstants.saveJpegStd)
                Case Else
                    Return _kit.Fail(ImageKit.ErrParameter)
            End Select
        End Function

        Public Sub FreeMemory(handle As Integer)
            _kit.FreeMemory(handle)
        End Sub

        Public ReadOnly Property imgHandle As Integer
            Get
                Return _kit.ImageHandle
            End Get
        End Property

    End Class

    ' Image processing on the owning component's current image (old API: on InImgHandle, giving a new
    ' OutImgHandle).
    Public Class Effect

        Private ReadOnly _kit As ImageKit
        Private _outImgHandle As Integer
        ' The last watermark: its arguments, a copy of the image it was set on, and the image it gave.
        Private _secretKey As String
        Private _secretBase As Bitmap
        Private _secretResult As Bitmap

        Friend Sub New(kit As ImageKit)
            _kit = kit
        End Sub

        ' The rectangle CutRectImage keeps; right and bottom are inclusive.
        Public Property RectLeft As Integer
        Public Property RectTop As Integer
        Public Property RectRight As Integer
        Public Property RectBottom As Integer
        Public Property InImgHandle As Integer

        Public ReadOnly Property OutImgHandle As Integer
            Get
                Return _outImgHandle
            End Get
        End Property

        Public ReadOnly Property imgHandle As Integer
            Get
                Return _kit.ImageHandle
            End Get
        End Property

        ' Runs one job on the image behind handle (0 = InImgHandle if set, else the current image):
        ' the new image replaces it, or with InImgHandle becomes OutImgHandle. A job returns Nothing
        ' for arguments it cannot work with.
        Private Function Run(work As Func(Of Bitmap, Bitmap), Optional handle As Integer = 0) As Boolean
            If handle = 0 Then handle = If(InImgHandle <> 0, InImgHandle, _kit.ImageHandle)
            Dim source As Bitmap = TryCast(ImageStore.Get(handle), Bitmap)
            If source Is Nothing Then Return _kit.Fail(ImageKit.ErrNoImage)
            _kit.Raise(KitNotice.Progress, 0)
            Dim result As Bitmap
            Try
                result = work(source)
            Catch ex As Exception
                result = Nothing
            End Try
            If result Is Nothing Then Return _kit.Fail(ImageKit.ErrParameter)
            If InImgHandle <> 0 Then
                _outImgHandle = ImageStore.Add(result)
            Else
                _kit.ReplaceImage(handle, result)
            End If
            _kit.LastError = ImageKit.ErrNone
            _kit.Raise(KitNotice.Progress, 100)
            Return True
        End Function

        ' An empty w×h image for a job's result: 24 bits (32 when the source has alpha), same resolution.
        Friend Shared Function NewImage(source As Image, width As Integer, height As Integer) As Bitmap
            Dim format As PixelFormat = If(Image.IsAlphaPixelFormat(source.PixelFormat), PixelFormat.Format32bppArgb, PixelFormat.Format24bppRgb)
            Dim bmp As New Bitmap(width, height, format)
            If source.HorizontalResolution > 0 AndAlso source.VerticalResolution > 0 Then
                bmp.SetResolution(source.HorizontalResolution, source.VerticalResolution)
            End If
            Return bmp
        End Function

        ' Converts to 24 bits per pixel (transparent parts become white). Dither, palette and threshold
        ' only matter for conversions to fewer colours, which the project does not ask for.
        Public Function ConvertColor(bitCount As Integer, dither As Boolean, palette As Boolean, threshold As Integer) As Boolean
            If bitCount <> 24 Then Return _kit.Fail(ImageKit.ErrParameter)
            Return Run(Function(source)
                           Dim bmp As New Bitmap(source.Width, source.Height, PixelFormat.Format24bppRgb)
                           If source.HorizontalResolution > 0 AndAlso source.VerticalResolution > 0 Then
                               bmp.SetResolution(source.HorizontalResolution, source.VerticalResolution)
                           End If
                           Using g As Graphics = Graphics.FromImage(bmp)
                               g.Clear(Color.White)
                               g.DrawImage(source, 0, 0, source.Width, source.Height)
                           End Using
                           Return bmp
                       End Function)
        End Function

        ' Resizes to width × height; smooth = bicubic, else nearest neighbour.
        Public Function Resize(width As Integer, height As Integer, smooth As Boolean) As Boolean
            If width <= 0 OrElse height <= 0 Then Return _kit.Fail(ImageKit.ErrParameter)
            Return Run(Function(source)
                           Dim bmp As Bitmap = NewImage(source, width, height)
                           Using g As Graphics = Graphics.FromImage(bmp), edges As New ImageAttributes()
                               g.InterpolationMode = If(smooth, InterpolationMode.HighQualityBicubic, InterpolationMode.NearestNeighbor)
                               g.PixelOffsetMode = PixelOffsetMode.HighQuality
                               edges.SetWrapMode(WrapMode.TileFlipXY)
                               g.DrawImage(source, New Rectangle(0, 0, width, height), 0, 0, source.Width, source.Height, GraphicsUnit.Pixel, edges)
                           End Using
                           Return bmp
                       End Function)
        End Function

        ' Turns by angle (hundredths of a degree, counter-clockwise: 9000 = left 90°, -9000 = right
        ' 90°), then mirrors left-right (flipX) and/or upside down (flipY). Quarter turns are exact;
        ' other angles enlarge the image to hold the turned picture, filling the corners with
        ' red/green/blue, smooth = bicubic. clip cuts the margins: the largest upright rectangle with
        ' no fill in it, from the centre.
        Public Function Rotation(angle As Integer, flipX As Boolean, flipY As Boolean, smooth As Boolean,
                                 red As Short, green As Short, blue As Short, clip As Boolean) As Boolean
            Return Run(Function(source)
                           Dim turn As Integer = ((angle Mod 36000) + 36000) Mod 36000
                           Dim bmp As Bitmap
                           If turn Mod 9000 = 0 Then
                               bmp = ImageKit.CopyBitmap(source)
                               ' GDI+ turns clockwise.
                               Dim quarter() As RotateFlipType = {RotateFlipType.RotateNoneFlipNone, RotateFlipType.Rotate270FlipNone,
                                                                  RotateFlipType.Rotate180FlipNone, RotateFlipType.Rotate90FlipNone}
                               bmp.RotateFlip(quarter(turn \ 9000))
                           Else
                               bmp = RotateFree(source, turn / 100.0, Color.FromArgb(red, green, blue), smooth, clip)
                           End If
                           If flipX Then bmp.RotateFlip(RotateFlipType.RotateNoneFlipX)
                           If flipY Then bmp.RotateFlip(RotateFlipType.RotateNoneFlipY)
                           Return bmp
                       End Function)
        End Function

        Private Shared Function RotateFree(source As Bitmap, degrees As Double, fill As Color, smooth As Boolean, clip As Boolean) As Bitmap
            Dim radians As Double = degrees * Math.PI / 180
            Dim sin As Double = Math.Abs(Math.Sin(radians)), cos As Double = Math.Abs(Math.Cos(radians))
            Dim w As Integer = source.Width, h As Integer = source.Height
            Dim bw As Integer = CInt(Math.Ceiling(w * cos + h * sin)), bh As Integer = CInt(Math.Ceiling(w * sin + h * cos))
            Dim bmp As New Bitmap(bw, bh, PixelFormat.Format24bppRgb)
            If source.HorizontalResolution > 0 AndAlso source.VerticalResolution > 0 Then
                bmp.SetResolution(source.HorizontalResolution, source.VerticalResolution)
            End If
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(fill)
                g.InterpolationMode = If(smooth, InterpolationMode.HighQualityBicubic, InterpolationMode.NearestNeighbor)
                g.TranslateTransform(bw / 2.0F, bh / 2.0F)
                g.RotateTransform(CSng(-degrees))   ' GDI+ turns clockwise on screen
                g.DrawImage(source, -w / 2.0F, -h / 2.0F, w, h)
            End Using
            If Not clip Then Return bmp
            ' Largest axis-aligned rectangle inside a w×h rectangle turned by the angle.
            Dim cw, ch As Double
            Dim longSide As Double = Math.Max(w, h), shortSide As Double = Math.Min(w, h)
            If shortSide <= 2 * sin * cos * longSide OrElse Math.Abs(sin - cos) < 0.0000000001 Then
                Dim x As Double = shortSide / 2
                If w >= h Then
                    cw = x / sin : ch = x / cos
                Else
                    cw = x / cos : ch = x / sin
                End If
            Else
                Dim cos2 As Double = cos * cos - sin * sin
                cw = (w * cos - h * sin) / cos2
                ch = (h * cos - w * sin) / cos2
            End If
            Dim cropW As Integer = Math.Max(1, Math.Min(bw, CInt(Math.Floor(cw)))), cropH As Integer = Math.Max(1, Math.Min(bh, CInt(Math.Floor(ch))))
            Using bmp
                Return ImageKit.CopyBitmap(bmp, New Rectangle((bw - cropW) \ 2, (bh - cropH) \ 2, cropW, cropH))
            End Using
        End Function

        ' Keeps RectLeft..RectRight × RectTop..RectBottom (inclusive).
        Public Function CutRectImage() As Boolean
            Return Run(Function(source)
                           Dim area As Rectangle = Rectangle.FromLTRB(Math.Min(RectLeft, RectRight), Math.Min(RectTop, RectBottom),
                                                                      Math.Max(RectLeft, RectRight) + 1, Math.Max(RectTop, RectBottom) + 1)
                           area.Intersect(New Rectangle(0, 0, source.Width, source.Height))
                           If area.Width <= 0 OrElse area.Height <= 0 Then Return Nothing
                           Return ImageKit.CopyBitmap(source, area)
                       End Function)
        End Function

        ' Watermark: draws text in the font into the rectangle left, top, right, bottom (right and
        ' bottom exclusive) of image hImage, centred and wrapped. level is the strength, -20..20:
        ' its size is the opacity in twentieths, its sign the tone (negative dark text, positive light
        ' text). The font size is in points as on a 96 dpi screen. mode and the two reserved arguments
        ' are 0 in every call the project makes.
        Public Function SetSecretImage(hImage As Integer, mode As Integer, text As String, fontName As String, fontSize As Short,
                                       bold As Boolean, italic As Boolean, underline As Boolean, strikeout As Boolean,
                                       reserved1 As Integer, reserved2 As Integer, level As Integer,
                                       left As Integer, top As Integer, right As Integer, bottom As Integer) As Boolean
            If String.IsNullOrEmpty(text) OrElse fontSize <= 0 OrElse right <= left OrElse bottom <= top Then Return _kit.Fail(ImageKit.ErrParameter)
            Dim key As String = String.Join(",", text, fontName, fontSize, bold, italic, underline, strikeout, level, left, top, right, bottom)
            Return Run(Function(source)
                           ' The same mark set again on the image it gave is set anew on the image
                           ' before it, so repeated passes keep the opacity of the level.
                           If key <> _secretKey OrElse source IsNot _secretResult Then
                               _secretBase?.Dispose()
                               _secretBase = ImageKit.CopyBitmap(source)
                               _secretKey = key
                           End If
                           source = _secretBase
                           Dim area As Rectangle = Rectangle.FromLTRB(left, top, right, bottom)
                           area.Intersect(New Rectangle(0, 0, source.Width, source.Height))
                           If area.Width <= 0 OrElse area.Height <= 0 Then Return Nothing
                           Dim style As FontStyle = If(bold, FontStyle.Bold, 0) Or If(italic, FontStyle.Italic, 0) Or
                                                    If(underline, FontStyle.Underline, 0) Or If(strikeout, FontStyle.Strikeout, 0)
                           Dim alpha As Integer = Math.Min(20, Math.Abs(level)) * 255 \ 20
                           Dim bmp As Bitmap = NewImage(source, source.Width, source.Height)
                           Using g As Graphics = Graphics.FromImage(bmp),
                                 font As New Font(fontName, fontSize * 96.0F / 72.0F, style, GraphicsUnit.Pixel),
                                 brush As New SolidBrush(Color.FromArgb(alpha, If(level < 0, Color.Black, Color.White))),
                                 format As New StringFormat()
                               g.DrawImage(source, 0, 0, source.Width, source.Height)
                               format.Alignment = StringAlignment.Center
                               format.LineAlignment = StringAlignment.Center
                               g.TextRenderingHint = TextRenderingHint.AntiAlias
                               g.SetClip(area)
                               g.DrawString(text, font, brush, area, format)
                           End Using
                           _secretResult = bmp
                           Return bmp
                       End Function, hImage)
        End Function

    End Class

    ' Annotation editing on the owning component: free-hand lines in ForeColor and stamps
    ' (StampBmpFile with the StampTrans* colour transparent) are kept as objects over the image until
    ' Modify burns them in. AxImageKit shows the edit tool bar and takes the mouse input.
    Public Class Edit

        ' A drawn object: a free-hand line (points in image pixels) or a stamp (at Points(0)).
        Friend Class Shape
            Friend Points As New List(Of Point)
            Friend LineColor As Color
            Friend LineWidth As Integer
            Friend Stamp As Bitmap
        End Class

        Private ReadOnly _kit As ImageKit
        Private _toolBarShown As Boolean
        Friend ReadOnly Shapes As New List(Of Shape)

        Friend Sub New(kit As ImageKit)
            _kit = kit
        End Sub

        Public Property EditEnable As Boolean
        Public Property ToolBarLeft As Integer
        Public Property ToolBarTop As Integer
        Public Property ToolBarCaption As String = String.Empty
        ' OLE colours (ColorTranslator.ToOle). ForeColor draws the lines; BackColor is kept.
        Public Property ForeColor As Integer
        Public Property BackColor As Integer = &HFFFFFF
        ' The text tool is not among the tool bar's functions, so the font is only kept.
        Public Property FontName As String = String.Empty
        Public Property FontSize As Integer = 9
        Public Property FontBold As Boolean
        Public Property FontItalic As Boolean
        Public Property FontStrikeOut As Boolean
        Public Property FontUnderline As Boolean
        Public Property StampTransRed As Short
        Public Property StampTransGreen As Short
        Public Property StampTransBlue As Short
        Public Property StampBmpFile As String = String.Empty

        ' The function chosen on the edit tool bar.
        Public Property Action As SelEditFuncConstants = SelEditFuncConstants.SELEDIT_NONE

        ' True while drawn objects are not yet burnt into the image.
        Public ReadOnly Property EditStatus As Boolean
            Get
                Return Shapes.Count > 0
            End Get
        End Property

        Friend ReadOnly Property ToolBarShown As Boolean
            Get
                Return _toolBarShown
            End Get
        End Property

        ' True when the mouse draws on the image (edit mode with the tool bar up).
        Friend ReadOnly Property Drawing As Boolean
            Get
                Return EditEnable AndAlso _toolBarShown
            End Get
        End Property

        Public Sub ShowToolBar(mode As EditToolBarModeConstants)
            _toolBarShown = (mode = EditToolBarModeConstants.EditToolBarShowConst)
            _kit.Raise(KitNotice.EditChanged)
        End Sub

        ' Starts a free-hand line at p (image pixels).
        Friend Sub BeginLine(p As Point)
            Dim line As New Shape With {.LineColor = ColorTranslator.FromOle(ForeColor), .LineWidth = 3}
            line.Points.Add(p)
            Shapes.Add(line)
            _kit.Raise(KitNotice.EditChanged)
        End Sub

        Friend Sub ExtendLine(p As Point)
            If Shapes.Count = 0 Then Return
            Shapes(Shapes.Count - 1).Points.Add(p)
            _kit.Raise(KitNotice.EditChanged)
        End Sub

        ' Places the stamp centred on p (image pixels); False when StampBmpFile cannot be read.
        Friend Function PlaceStamp(p As Point) As Boolean
            Dim stamp As Bitmap
            Try
                Using picture As Image = Image.FromStream(New MemoryStream(System.IO.File.ReadAllBytes(StampBmpFile)))
                    stamp = New Bitmap(picture.Width, picture.Height, PixelFormat.Format32bppArgb)
                    Using g As Graphics = Graphics.FromImage(stamp)
                        g.DrawImage(picture, 0, 0, picture.Width, picture.Height)
                    End Using
                End Using
            Catch ex As Exception
                Return _kit.Fail(ImageKit.ErrFile)
            End Try
            stamp.MakeTransparent(Color.FromArgb(StampTransRed, StampTransGreen, StampTransBlue))
            Dim shape As New Shape With {.Stamp = stamp}
            shape.Points.Add(New Point(p.X - stamp.Width \ 2, p.Y - stamp.Height \ 2))
            Shapes.Add(shape)
            _kit.Raise(KitNotice.EditChanged)
            Return True
        End Function

        ' Draws the objects with g set up in image pixels.
        Friend Sub DrawShapes(g As Graphics)
            For Each shape As Shape In Shapes
                If shape.Stamp IsNot Nothing Then
                    g.DrawImage(shape.Stamp, shape.Points(0).X, shape.Points(0).Y, shape.Stamp.Width, shape.Stamp.Height)
                ElseIf shape.Points.Count > 1 Then
                    Using pen As New Pen(shape.LineColor, shape.LineWidth) With {.StartCap = LineCap.Round, .EndCap = LineCap.Round, .LineJoin = LineJoin.Round}
                        g.DrawLines(pen, shape.Points.ToArray())
                    End Using
                Else
                    Using brush As New SolidBrush(shape.LineColor)
                        g.FillEllipse(brush, shape.Points(0).X - shape.LineWidth \ 2, shape.Points(0).Y - shape.LineWidth \ 2, shape.LineWidth, shape.LineWidth)
                    End Using
                End If
            Next
        End Sub

        ' Burns the drawn objects into the current image.
        Public Sub Modify()
            Dim source As Bitmap = _kit.Current
            If source Is Nothing Then
                _kit.Fail(ImageKit.ErrNoImage)
                Return
            End If
            If Shapes.Count = 0 Then Return
            Dim bmp As Bitmap = Effect.NewImage(source, source.Width, source.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.DrawImage(source, 0, 0, source.Width, source.Height)
                g.SmoothingMode = SmoothingMode.AntiAlias
                DrawShapes(g)
            End Using
            For Each shape As Shape In Shapes
                shape.Stamp?.Dispose()
            Next
            Shapes.Clear()
            _kit.ReplaceImage(0, bmp)
            _kit.LastError = ImageKit.ErrNone
        End Sub

    End Class

    ' Exif data of the loaded file (read-only), from the JPEG's property items.
    Public Class Exif

        Private _items As New Dictionary(Of Integer, PropertyItem)
        Private _isJpeg As Boolean
        Private _bigEndian As Boolean

        ' libgdiplus hands the tag values over in the byte order of the file's Exif block.
        Friend Sub Read(img As Image, bigEndian As Boolean)
            _isJpeg = img.RawFormat.Guid = ImageFormat.Jpeg.Guid
            _bigEndian = bigEndian
            _items = img.PropertyItems.ToDictionary(Function(p) p.Id)
        End Sub

        Private Function Bytes(id As Integer) As Byte()
            Dim item As PropertyItem = Nothing
            If _isJpeg AndAlso _items.TryGetValue(id, item) AndAlso item.Value IsNot Nothing Then Return item.Value
            Return New Byte() {}
        End Function

        Private Function Text(id As Integer) As String
            Return System.Text.Encoding.UTF8.GetString(Bytes(id)).TrimEnd(ChrW(0), " "c)
        End Function

        ' Numerator (part 0) or denominator (part 1) of the index-th rational of a tag.
        Private Function Rational(id As Integer, index As Integer, part As Integer) As Integer
            Dim value As Byte() = Bytes(id)
            Dim offset As Integer = index * 8 + part * 4
            Return If(value.Length >= offset + 4, CInt(Number(value, offset, 4)), 0)
        End Function

        ' The unsigned number of size bytes (2 or 4) at offset, in the file's byte order.
        Private Function Number(value As Byte(), offset As Integer, size As Integer) As Long
            Dim part As Byte() = value.Skip(offset).Take(size).ToArray()
            If _bigEndian Then Array.Reverse(part)
            Return If(size = 2, BitConverter.ToUInt16(part, 0), BitConverter.ToUInt32(part, 0))
        End Function

        ' "N 35/1 40/1 1234/100"
        Private Function Position(refId As Integer, id As Integer) As String
            If Bytes(id).Length < 24 Then Return String.Empty
            Return (Text(refId) & " " & String.Join(" ", Enumerable.Range(0, 3).Select(Function(i) Rational(id, i, 0) & "/" & Rational(id, i, 1)))).Trim()
        End Function

        ' The loaded file is a JPEG with Exif (or GPS) data.
        Public ReadOnly Property IsExif As Boolean
            Get
                Return _isJpeg AndAlso (_items.ContainsKey(&H9000) OrElse _items.ContainsKey(&H8769) OrElse
                                        _items.ContainsKey(&H8825) OrElse _items.ContainsKey(&H0))
            End Get
        End Property

        ' GPSVersionID, e.g. "2.2.0.0".
        Public ReadOnly Property GPSVersion As String
            Get
                Return String.Join(".", Bytes(&H0))
            End Get
        End Property

        Public ReadOnly Property ISOSpeedRatings As Integer
            Get
                Dim value As Byte() = Bytes(&H8827)
                Return If(value.Length >= 2, CInt(Number(value, 0, 2)), 0)
            End Get
        End Property

        Public ReadOnly Property Latitude As String
            Get
                Return Position(&H1, &H2)
            End Get
        End Property

        Public ReadOnly Property LatitudeD0 As Integer
            Get
                Return Rational(&H2, 0, 0)
            End Get
        End Property

        Public ReadOnly Property LatitudeD1 As Integer
            Get
                Return Rational(&H2, 0, 1)
            End Get
        End Property

        Public ReadOnly Property LatitudeM0 As Integer
            Get
                Return Rational(&H2, 1, 0)
            End Get
        End Property

        Public ReadOnly Property LatitudeM1 As Integer
            Get
                Return Rational(&H2, 1, 1)
            End Get
        End Property

        Public ReadOnly Property LatitudeS0 As Integer
            Get
                Return Rational(&H2, 2, 0)
            End Get
        End Property

        Public ReadOnly Property LatitudeS1 As Integer
            Get
                Return Rational(&H2, 2, 1)
            End Get
        End Property

        Public ReadOnly Property Longitude As String
            Get
                Return Position(&H3, &H4)
            End Get
        End Property

        Public ReadOnly Property LongitudeD0 As Integer
            Get
                Return Rational(&H4, 0, 0)
            End Get
        End Property

        Public ReadOnly Property LongitudeD1 As Integer
            Get
                Return Rational(&H4, 0, 1)
            End Get
        End Property

        Public ReadOnly Property LongitudeM0 As Integer
            Get
                Return Rational(&H4, 1, 0)
            End Get
        End Property

        Public ReadOnly Property LongitudeM1 As Integer
            Get
                Return Rational(&H4, 1, 1)
            End Get
        End Property

        Public ReadOnly Property LongitudeS0 As Integer
            Get
                Return Rational(&H4, 2, 0)
            End Get
        End Property

        Public ReadOnly Property LongitudeS1 As Integer
            Get
                Return Rational(&H4, 2, 1)
            End Get
        End Property

        Public ReadOnly Property MainArtist As String
            Get
                Return Text(&H13B)
            End Get
        End Property

        Public ReadOnly Property MainCopyright As String
            Get
                Return Text(&H8298)
            End Get
        End Property

        Public ReadOnly Property MainDateTime As String
            Get
                Return Text(&H132)
            End Get
        End Property

        Public ReadOnly Property MainImageDescription As String
            Get
                Return Text(&H10E)
            End Get
        End Property

        Public ReadOnly Property MainMake As String
            Get
                Return Text(&H10F)
            End Get
        End Property

        Public ReadOnly Property MainModel As String
            Get
                Return Text(&H110)
            End Get
        End Property

        Public ReadOnly Property MainSoftware As String
            Get
                Return Text(&H131)
            End Get
        End Property

        Public ReadOnly Property MakerNote As String
            Get
                Return Text(&H927C)
            End Get
        End Property

        Public ReadOnly Property MapDatum As String
            Get
                Return Text(&H12)
            End Get
        End Property

        ' ExifVersion, e.g. "0230".
        Public ReadOnly Property Version As String
            Get
                Return Text(&H9000)
            End Get
        End Property

        ' UserComment: an 8-byte character code ("ASCII", "UNICODE", "JIS") and the text.
        Public ReadOnly Property UserComment As String
            Get
                Dim value As Byte() = Bytes(&H9286)
                If value.Length <= 8 Then Return String.Empty
                Dim encoding As System.Text.Encoding = If(UserCommentID = "UNICODE", System.Text.Encoding.Unicode, System.Text.Encoding.UTF8)
                Return encoding.GetString(value, 8, value.Length - 8).TrimEnd(ChrW(0), " "c)
            End Get
        End Property

        Public ReadOnly Property UserCommentID As String
            Get
                Dim value As Byte() = Bytes(&H9286)
                Return System.Text.Encoding.ASCII.GetString(value, 0, Math.Min(8, value.Length)).TrimEnd(ChrW(0), " "c)
            End Get
        End Property

    End Class

    ' The overview (pan) window of AxImageKit: a small window with the whole image and a frame round the
    ' part in view. Clicking or dragging in it moves the view there; closing it raises PanWindowEvent.
    Public Class PanWindow

        Private ReadOnly _owner As AxIMAGEKIT7Lib.AxImageKit
        Private _window As Form
        Private _picture As PictureBox
        Private _left As Integer
        Private _top As Integer

        Friend Sub New(owner As AxIMAGEKIT7Lib.AxImageKit)
            _owner = owner
        End Sub

        Public Property CloseBox As Boolean = True
        ' Smooth (bilinear) rather than nearest-neighbour thumbnail.
        Public Property RefineImage As Boolean
        ' The longer side of the picture, in pixels.
        Public Property Size As Integer = 200
        Public Property Caption As String = String.Empty

        ' Screen position of the window.
        Public Property Left As Integer
            Get
                Return If(_window Is Nothing, _left, _window.Left)
            End Get
            Set(value As Integer)
                _left = value
                If _window IsNot Nothing Then _window.Left = value
            End Set
        End Property

        Public Property Top As Integer
            Get
                Return If(_window Is Nothing, _top, _window.Top)
            End Get
            Set(value As Integer)
                _top = value
                If _window IsNot Nothing Then _window.Top = value
            End Set
        End Property

        Public Sub Show(visible As Boolean)
            If Not visible Then
                Close(True)
                Return
            End If
            If _window Is Nothing Then
                _window = New Form() With {.FormBorderStyle = FormBorderStyle.FixedToolWindow, .ShowInTaskbar = False,
                                           .StartPosition = FormStartPosition.Manual, .Location = New Point(_left, _top)}
                _picture = New PictureBox() With {.Dock = DockStyle.Fill, .BackColor = SystemColors.AppWorkspace}
                AddHandler _picture.Paint, AddressOf Picture_Paint
                AddHandler _picture.MouseDown, AddressOf Picture_Mouse
                AddHandler _picture.MouseMove, AddressOf Picture_Mouse
                AddHandler _window.FormClosed, AddressOf Window_Closed
                _window.Controls.Add(_picture)
                _window.Show(_owner.FindForm())
                _owner.RaisePanWindow(True)
            End If
            _window.ControlBox = CloseBox
            _window.Text = Caption
            Dim bmp As Bitmap = _owner.Kit.Current
            Dim side As Integer = Math.Max(16, Size)
            If bmp Is Nothing Then
                _window.ClientSize = New Drawing.Size(side, side)
            ElseIf bmp.Width >= bmp.Height Then
                _window.ClientSize = New Drawing.Size(side, Math.Max(1, side * bmp.Height \ bmp.Width))
            Else
                _window.ClientSize = New Drawing.Size(Math.Max(1, side * bmp.Width \ bmp.Height), side)
            End If
            Redraw()
        End Sub

        ' Closes the window; raises PanWindowEvent(show = False) when raise is set.
        Friend Sub Close(raise As Boolean)
            If _window Is Nothing Then Return
            If Not raise Then RemoveHandler _window.FormClosed, AddressOf Window_Closed
            _window.Close()
            If Not raise Then ForgetWindow()
        End Sub

        Private Sub Window_Closed(sender As Object, e As FormClosedEventArgs)
            ForgetWindow()
            _owner.RaisePanWindow(False)
        End Sub

        Private Sub ForgetWindow()
            If _window Is Nothing Then Return
            _left = _window.Left
            _top = _window.Top
            _window.Dispose()
            _window = Nothing
            _picture = Nothing
        End Sub

        Friend Sub Redraw()
            _picture?.Invalidate()
        End Sub

        Private Sub Picture_Paint(sender As Object, e As PaintEventArgs)
            Dim bmp As Bitmap = _owner.Kit.Current
            If bmp Is Nothing Then Return
            Dim box As Drawing.Size = _picture.ClientSize
            e.Graphics.InterpolationMode = If(RefineImage, InterpolationMode.HighQualityBilinear, InterpolationMode.NearestNeighbor)
            e.Graphics.DrawImage(bmp, New Rectangle(Point.Empty, box), 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel)
            Dim area As RectangleF = _owner.VisibleArea()
            If area.IsEmpty Then Return
            Dim sx As Single = CSng(box.Width / bmp.Width), sy As Single = CSng(box.Height / bmp.Height)
            Using pen As New Pen(Color.Red, 2)
                e.Graphics.DrawRectangle(pen, area.X * sx, area.Y * sy, Math.Max(1, area.Width * sx - 1), Math.Max(1, area.Height * sy - 1))
            End Using
        End Sub

        Private Sub Picture_Mouse(sender As Object, e As MouseEventArgs)
            Dim bmp As Bitmap = _owner.Kit.Current
            If e.Button <> MouseButtons.Left OrElse bmp Is Nothing Then Return
            Dim box As Drawing.Size = _picture.ClientSize
            _owner.CenterOn(New PointF(e.X * bmp.Width / CSng(box.Width), e.Y * bmp.Height / CSng(box.Height)))
            _owner.RaiseClickOnPanWindow()
        End Sub

    End Class

    ' Stands for a printer: a page is an image (A4 at 150 dpi) that the calls draw into, its hDC the
    ' handle of that image. PrintEndPage writes the page as a PNG file in the temporary folder and
    ' PrintEndDoc says where. Being a file, the page needs no abort dialog (Caption, Message,
    ' ButtonName) and no PrintDlg flags (Options); they are kept. GDI+ draws in copy mode only (PenMode).
    Public Class PrintDraw

        Private Const PageWidth As Integer = 1240
        Private Const PageHeight As Integer = 1754
        Private Const PageDpi As Integer = 150

        Private ReadOnly _owner As AxIMAGEKIT7Lib.AxImageKit
        Private ReadOnly _files As New List(Of String)
        Private _hDC As Integer

        Friend Sub New(owner As AxIMAGEKIT7Lib.AxImageKit)
            _owner = owner
            ClearProperty()
        End Sub

        Public Property Options As Integer
        Public Property DocName As String
        Public Property Caption As String
        Public Property Message As String
        Public Property ButtonName As String
        Public Property PenMode As PenModeConstants
        Public Property PenWidth As Integer
        Public Property PenStyle As PenStyleConstants
        ' ARGB (Color.ToArgb) or, with no alpha byte, an OLE colour.
        Public Property PenColor As Integer

        Public ReadOnly Property hDC As Integer
            Get
                Return _hDC
            End Get
        End Property

        Public Sub ClearProperty()
            Options = 0
            DocName = String.Empty
            Caption = String.Empty
            Message = String.Empty
            ButtonName = String.Empty
            PenMode = PenModeConstants.ikPenCopy
            PenWidth = 1
            PenStyle = PenStyleConstants.ikPenSolid
            PenColor = Color.Black.ToArgb()
        End Sub

        ' There is no printer to choose: the dialog asks whether to make the page image.
        Public Function PrintDialog() As Boolean
            Return MessageBox.Show("プリンタの代わりに、印刷する頁を一時フォルダに画像ファイルとして作ります。",
                                   "印刷", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK
        End Function

        Public Function PrintStartDoc() As Boolean
            _files.Clear()
            _owner.Kit.LastError = ImageKit.ErrNone
            Return True
        End Function

        ' A new blank page.
        Public Sub PrintStartPage()
            Dim page As New Bitmap(PageWidth, PageHeight, PixelFormat.Format24bppRgb)
            page.SetResolution(PageDpi, PageDpi)
            Using g As Graphics = Graphics.FromImage(page)
                g.Clear(Color.White)
            End Using
            ImageStore.Free(_hDC)
            _hDC = ImageStore.Add(page)
        End Sub

        Private Function Page(hDC As Integer) As Bitmap
            Dim bmp As Bitmap = TryCast(ImageStore.Get(hDC), Bitmap)
            If bmp Is Nothing Then _owner.Kit.Fail(ImageKit.ErrParameter)
            Return bmp
        End Function

        ' The printable area of the page, in page pixels.
        Public Function GetPaperSize(hDC As Integer, ByRef left As Integer, ByRef top As Integer, ByRef width As Integer, ByRef height As Integer,
                                     reserved1 As Integer, reserved2 As Integer, unit As DeviceUnitModeConstants) As Boolean
            Dim bmp As Bitmap = Page(hDC)
            If bmp Is Nothing Then Return False
            left = 0
            top = 0
            width = bmp.Width
            height = bmp.Height
            Return True
        End Function

        ' A frame in the pen from left, top to right, bottom.
        Public Sub Rectangle(hDC As Integer, left As Integer, top As Integer, right As Integer, bottom As Integer,
                             mode As OutPutDeviceModeConstants)
            Dim bmp As Bitmap = Page(hDC)
            If bmp Is Nothing Then Return
            Dim color As Color = Drawing.Color.FromArgb(PenColor)
            If color.A = 0 Then color = ColorTranslator.FromOle(PenColor)
            Using g As Graphics = Graphics.FromImage(bmp),
                  pen As New Pen(color, PenWidth) With {.DashStyle = If(PenStyle = PenStyleConstants.ikPenSolid, DashStyle.Solid, DashStyle.Dash)}
                g.DrawRectangle(pen, Drawing.Rectangle.FromLTRB(left, top, right, bottom))
            End Using
        End Sub

        ' Draws image hImage into left, top, right, bottom: keepAspect keeps its proportions
        ' (centred); without stretch it is not enlarged beyond its own pixels.
        Public Sub ImageOut(hDC As Integer, hImage As Integer, left As Integer, top As Integer, right As Integer, bottom As Integer,
                            keepAspect As Boolean, stretch As Boolean, mode As OutPutDeviceModeConstants)
            Dim bmp As Bitmap = Page(hDC)
            Dim picture As Bitmap = TryCast(ImageStore.Get(hImage), Bitmap)
            If bmp Is Nothing OrElse picture Is Nothing Then
                _owner.Kit.Fail(ImageKit.ErrParameter)
                Return
            End If
            Dim area As Rectangle = Drawing.Rectangle.FromLTRB(left, top, right, bottom)
            If keepAspect Then
                Dim scale As Double = Math.Min(area.Width / picture.Width, area.Height / picture.Height)
                If Not stretch Then scale = Math.Min(scale, 1)
                Dim w As Integer = CInt(picture.Width * scale), h As Integer = CInt(picture.Height * scale)
                area = New Rectangle(area.X + (area.Width - w) \ 2, area.Y + (area.Height - h) \ 2, w, h)
            End If
            Using g As Graphics = Graphics.FromImage(bmp)
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.DrawImage(picture, area, 0, 0, picture.Width, picture.Height, GraphicsUnit.Pixel)
            End Using
        End Sub

        ' Writes the page to the temporary folder.
        Public Sub PrintEndPage()
            Dim bmp As Bitmap = Page(_hDC)
            If bmp Is Nothing Then Return
            Dim name As String = If(String.IsNullOrEmpty(DocName), "print", DocName)
            For Each c As Char In Path.GetInvalidFileNameChars()
                name = name.Replace(c, "_"c)
            Next
            Dim fileName As String = Path.Combine(Path.GetTempPath(), String.Format("{0}_{1}.png", name, _files.Count + 1))
            bmp.Save(fileName, ImageFormat.Png)
            _files.Add(fileName)
        End Sub

        ' Says where the pages were written.
        Public Sub PrintEndDoc()
            If _files.Count = 0 Then Return
            MessageBox.Show("印刷した頁を画像ファイルとして作りました：" & Environment.NewLine & String.Join(Environment.NewLine, _files),
                            If(String.IsNullOrEmpty(DocName), "印刷", DocName), MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        Public Sub PrintDeleteDC()
            ImageStore.Free(_hDC)
            _hDC = 0
        End Sub

    End Class

End Namespace

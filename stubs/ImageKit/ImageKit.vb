' Stand-in for the IMAGEKIT7Lib imaging component (a Windows ActiveX/COM library that can't be had here),
' written from the project's calls. The work is done on System.Drawing (libgdiplus under Mono).
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Imaging

Namespace IMAGEKIT7Lib

    ' The handles the component hands out: images (Bitmap) and encoded memory buffers (Byte()), in one
    ' table shared by every instance, so a handle from one instance is good in another. 0 means none.
    ' Numbers are never reused, so freeing a handle twice does nothing.
    Friend NotInheritable Class ImageStore

        Private Shared ReadOnly _items As New Dictionary(Of Integer, Object)
        Private Shared _last As Integer

        Friend Shared Function Add(item As Object) As Integer
            SyncLock _items
                _last += 1
                _items(_last) = item
                Return _last
            End SyncLock
        End Function

        Friend Shared Function [Get](handle As Integer) As Object
            SyncLock _items
                Dim item As Object = Nothing
                _items.TryGetValue(handle, item)
                Return item
            End SyncLock
        End Function

        Friend Shared Sub Replace(handle As Integer, item As Object)
            Dim old As Object = Nothing
            SyncLock _items
                _items.TryGetValue(handle, old)
                _items(handle) = item
            End SyncLock
            If old IsNot item Then TryCast(old, IDisposable)?.Dispose()
        End Sub

        Friend Shared Sub Free(handle As Integer)
            Dim item As Object = Nothing
            SyncLock _items
                If _items.TryGetValue(handle, item) Then _items.Remove(handle)
            End SyncLock
            TryCast(item, IDisposable)?.Dispose()
        End Sub

    End Class

    ' What the component tells the control that shows it.
    Friend Enum KitNotice
        ImageChanged
        StartLoad
        EndLoad
        StartSave
        EndSave
        Progress
        EditChanged
    End Enum

    ' The windowless component (ImageMaker.vb), plus the older Action/Execute-style members that
    ' ImageJpegConv.vb uses. Fields are typed ImageKit; instances are created as ImageKitClass.
    ' AxImageKit keeps one of these for its image, so the control and the windowless component share
    ' all the work.
    Public Class ImageKit

        ' Codes for ErrorStatus (0 = the last call succeeded).
        Friend Const ErrNone As Integer = 0
        Friend Const ErrNoImage As Integer = 1
        Friend Const ErrFile As Integer = 2
        Friend Const ErrFormat As Integer = 3
        Friend Const ErrParameter As Integer = 4

        Friend Event Notice(kind As KitNotice, percent As Integer)

        Private _current As Integer
        Private _xdpi As Integer
        Private _ydpi As Integer
        Private ReadOnly _file As File
        Private ReadOnly _effect As Effect
        Private ReadOnly _edit As Edit
        Friend LastError As Integer

        Public Sub New()
            _file = New File(Me)
            _effect = New Effect(Me)
            _edit = New Edit(Me)
        End Sub

        ' The COM component freed its image when released; this one does when it is collected.
        Protected Overrides Sub Finalize()
            ImageStore.Free(_current)
            ImageStore.Free(_file.ImageHandleRawData)
            MyBase.Finalize()
        End Sub

        ' The stand-in has one layer; -1 (top layer) and every other number select it.
        Public Property LayerNo As Integer = -1

        ' Display state. The windowless component has no window to show it in, so it only keeps
        ' these; AxImageKit shows the image by them.
        Friend Property DispMode As DispModeConstants = DispModeConstants.DisplayAllConst
        Public Property DispScaleX As Double = 1
        Public Property DispScaleY As Double = 1
        Public Property ScrollBar As Boolean
        Public Property RectDraw As Boolean
        Public Property RectDrawFix As Boolean
        Public Property MouseDragImage As Boolean

        ' The selection rectangle in image pixels; right and bottom are exclusive.
        Public Property RectLeft As Integer
        Public Property RectTop As Integer
        Public Property RectRight As Integer
        Public Property RectBottom As Integer

        Public ReadOnly Property File As File
            Get
                Return _file
            End Get
        End Property

        Public ReadOnly Property Effect As Effect
            Get
                Return _effect
            End Get
        End Property

        Public ReadOnly Property Edit As Edit
            Get
                Return _edit
            End Get
        End Property

        ' The current image, or Nothing.
        Friend ReadOnly Property Current As Bitmap
            Get
                Return TryCast(ImageStore.Get(_current), Bitmap)
            End Get
        End Property

        ' Puts bmp in the place of the image behind handle (the current image when handle is 0 or
        ' when there is none yet).
        Friend Sub ReplaceImage(handle As Integer, bmp As Bitmap)
            If handle = 0 OrElse handle = _current Then
                If Current Is Nothing Then
                    _current = ImageStore.Add(bmp)
                Else
                    ImageStore.Replace(_current, bmp)
                End If
                _xdpi = 0 : _ydpi = 0
                Raise(KitNotice.ImageChanged)
            Else
                ImageStore.Replace(handle, bmp)
            End If
        End Sub

        Friend Sub Raise(kind As KitNotice, Optional percent As Integer = 0)
            RaiseEvent Notice(kind, percent)
        End Sub

        Friend Function Fail(code As Integer) As Boolean
            LastError = code
            Return False
        End Function

        ' A copy of bmp with its own pixels, in the same pixel format and resolution.
        Friend Shared Function CopyBitmap(bmp As Image, Optional area As Rectangle = Nothing) As Bitmap
            If area.IsEmpty Then area = New Rectangle(0, 0, bmp.Width, bmp.Height)
            Dim copy As Bitmap = DirectCast(bmp, Bitmap).Clone(area, bmp.PixelFormat)
            If bmp.HorizontalResolution > 0 AndAlso bmp.VerticalResolution > 0 Then
                copy.SetResolution(bmp.HorizontalResolution, bmp.VerticalResolution)
            End If
            Return copy
        End Function

        ' Handle of the current image (0 = none). Setting it makes that image the current one; the
        ' component takes it over and frees the image it held before.
        Public Property ImageHandle As Integer
            Get
                Return If(Current Is Nothing, 0, _current)
            End Get
            Set(value As Integer)
                If value = _current Then Return
                Dim old As Integer = _current
                _current = If(TypeOf ImageStore.Get(value) Is Bitmap, value, 0)
                ImageStore.Free(old)
                _xdpi = 0 : _ydpi = 0
                Raise(KitNotice.ImageChanged)
            End Set
        End Property

        ' Every image the stand-in holds is a full-colour bitmap; BitCount tells its depth.
        Public ReadOnly Property ImageKind As ImageKindConstants
            Get
                Return If(Current Is Nothing, ImageKindConstants.kindEmpty, ImageKindConstants.kindTrueColor)
            End Get
        End Property

        Public ReadOnly Property BitCount As Integer
            Get
                Dim bmp As Bitmap = Current
                Return If(bmp Is Nothing, 0, Image.GetPixelFormatSize(bmp.PixelFormat))
            End Get
        End Property

        Public ReadOnly Property ImageWidth As Integer
            Get
                Dim bmp As Bitmap = Current
                Return If(bmp Is Nothing, 0, bmp.Width)
            End Get
        End Property

        Public ReadOnly Property ImageHeight As Integer
            Get
                Dim bmp As Bitmap = Current
                Return If(bmp Is Nothing, 0, bmp.Height)
            End Get
        End Property

        Public ReadOnly Property ErrorStatus As Integer
            Get
                Return LastError
            End Get
        End Property

        ' The resolution of the current image; a value set here is applied by SetDpi.
        Public Property Xdpi As Integer
            Get
                If _xdpi > 0 Then Return _xdpi
                Dim bmp As Bitmap = Current
                Return If(bmp Is Nothing, 0, CInt(Math.Round(bmp.HorizontalResolution)))
            End Get
            Set(value As Integer)
                _xdpi = value
            End Set
        End Property

        Public Property Ydpi As Integer
            Get
                If _ydpi > 0 Then Return _ydpi
                Dim bmp As Bitmap = Current
                Return If(bmp Is Nothing, 0, CInt(Math.Round(bmp.VerticalResolution)))
            End Get
            Set(value As Integer)
                _ydpi = value
            End Set
        End Property

        Public Sub SetDpi()
            Dim bmp As Bitmap = Current
            If bmp Is Nothing Then
                Fail(ErrNoImage)
            ElseIf Xdpi <= 0 OrElse Ydpi <= 0 Then
                Fail(ErrParameter)
            Else
                bmp.SetResolution(Xdpi, Ydpi)
                _xdpi = 0 : _ydpi = 0
                LastError = ErrNone
            End If
        End Sub

        ' A new handle holding a copy of the image behind handle (0 = the current image).
        Public Function CopyImage(handle As Integer) As Integer
            Dim bmp As Bitmap = If(handle = 0, Current, TryCast(ImageStore.Get(handle), Bitmap))
            If bmp Is Nothing Then
                Fail(ErrNoImage)
                Return 0
            End If
            LastError = ErrNone
            Return ImageStore.Add(CopyBitmap(bmp))
        End Function

        ' Frees an image or memory handle. Freeing the current image leaves the component empty.
        Public Sub FreeMemory(handle As Integer)
            If handle = 0 Then Return
            ImageStore.Free(handle)
            If handle = _current Then
                _current = 0
                Raise(KitNotice.ImageChanged)
            End If
            LastError = ErrNone
        End Sub

        Public Sub Display(mode As DispModeConstants)
            DispMode = mode
        End Sub

        ' Nothing to repaint: the windowless component has no window (AxImageKit repaints itself).
        Public Sub Refresh()
        End Sub

        ' Older Action/Execute-style API (ImageJpegConv.vb): the same work as File's members.
        Public Property FilePath As String
            Get
                Return _file.FilePath
            End Get
            Set(value As String)
                _file.FilePath = value
            End Set
        End Property

        Public Property FileExt As String
            Get
                Return _file.FileExt
            End Get
            Set(value As String)
                _file.FileExt = value
            End Set
        End Property

        Public Property Preview As Boolean
            Get
                Return _file.Preview
            End Get
            Set(value As Boolean)
                _file.Preview = value
            End Set
        End Property

        Public Property FileName As String
            Get
                Return _file.FileName
            End Get
            Set(value As String)
                _file.FileName = value
            End Set
        End Property

        Public Property LoadPage As Integer
            Get
                Return _file.LoadPage
            End Get
            Set(value As Integer)
                _file.LoadPage = value
            End Set
        End Property

        Public Property Action As Integer
            Get
                Return _file.Action
            End Get
            Set(value As Integer)
                _file.Action = value
            End Set
        End Property

        Public Property imgHandle As Integer
            Get
                Return ImageHandle
            End Get
            Set(value As Integer)
                ImageHandle = value
            End Set
        End Property

        Public Function OpenFileDlg() As Boolean
            Return _file.OpenFileDialog()
        End Function

        Public Function GetImagefileType() As Boolean
            Return _file.GetImageFileType()
        End Function

        Public Function Execute() As Boolean
            Return _file.Execute()
        End Function

        Public ReadOnly Property FileType As Integer
            Get
                Return _file.FileType
            End Get
        End Property

        Public ReadOnly Property FileMaxPage As Integer
            Get
                Return _file.FileMaxPage
            End Get
        End Property

        Public ReadOnly Property FileBitCount As Integer
            Get
                Return _file.FileBitCount
            End Get
        End Property

    End Class

    ' The creatable class (New IMAGEKIT7Lib.ImageKitClass()).
    Public Class ImageKitClass
        Inherits ImageKit
    End Class

End Namespace

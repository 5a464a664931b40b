' Stand-in for the IMAGEKIT7Lib imaging component (a Windows ActiveX/COM library that can't be had here),
' written from the project's calls. The ActiveX wrapper control placed on the forms: it holds a
' component (ImageKit) for its image and shows that image.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports IMAGEKIT7Lib

Namespace AxIMAGEKIT7Lib

    ' A plain Control (Mono's AxHost does not work) with the designer's OcxState and ISupportInitialize.
    ' Events whose names clash with Control's own carry the ActiveX wrapper's names (ClickEvent, KeyUpEvent, ...).
    ' It shows the image in the display mode (whole, width, height, zoom by DispScaleX/Y, off), with
    ' scroll bars when ScrollBar is set, scrolling by mouse drag when MouseDragImage is set, and a
    ' selection rectangle drawn by mouse when RectDraw is set (RectDrawFix: shown, not changed).
    Public Class AxImageKit
        Inherits Control
        Implements ISupportInitialize

        Public Event SelEditFunc(sender As Object, e As _IImageKitEvents_SelEditFuncEvent)
        Public Event SelEditObj(sender As Object, e As _IImageKitEvents_SelEditObjEvent)
        Public Event EditToolBar(sender As Object, e As _IImageKitEvents_EditToolBarEvent)
        Public Event ClickEvent As EventHandler
        Public Event KeyUpEvent(sender As Object, e As _IImageKitEvents_KeyUpEvent)
        Public Event ClickOnPanWindow(sender As Object, e As _IImageKitEvents_ClickOnPanWindowEvent)
        Public Event DblClick As EventHandler
        Public Event StartDispImage(sender As Object, e As _IImageKitEvents_StartDispImageEvent)
        Public Event EndDispImage(sender As Object, e As _IImageKitEvents_EndDispImageEvent)
        Public Event ScrollDispImage(sender As Object, e As _IImageKitEvents_ScrollDispImageEvent)
        Public Event StartLoad(sender As Object, e As _IImageKitEvents_StartLoadEvent)
        Public Event EndLoad(sender As Object, e As _IImageKitEvents_EndLoadEvent)
        ' The stand-in has no pop-up menu, so it never raises these two.
        Public Event StartPopUpMenu(sender As Object, e As _IImageKitEvents_StartPopUpMenuEvent)
        Public Event EndPopUpMenu As EventHandler
        Public Event StartSave(sender As Object, e As _IImageKitEvents_StartSaveEvent)
        Public Event EndSave(sender As Object, e As _IImageKitEvents_EndSaveEvent)
        Public Event GetDragDropFileName(sender As Object, e As _IImageKitEvents_GetDragDropFileNameEvent)
        Public Event PanWindowEvent(sender As Object, e As _IImageKitEvents_PanWindowEvent)
        Public Event Progress(sender As Object, e As _IImageKitEvents_ProgressEvent)

        Private ReadOnly _kit As New ImageKitClass()
        Private ReadOnly _printDraw As IMAGEKIT7Lib.PrintDraw
        Private ReadOnly _panWindow As IMAGEKIT7Lib.PanWindow
        Private ReadOnly _hBar As New HScrollBar()
        Private ReadOnly _vBar As New VScrollBar()
        Private ReadOnly _tip As New System.Windows.Forms.ToolTip()
        Private _tipText As String = String.Empty
        Private _editBar As Form
        Private _view As Rectangle          ' where the image is drawn, client pixels
        Private _room As Size               ' client area less the scroll bars
        Private _offset As Point            ' scroll position, display pixels
        Private _layingOut As Boolean
        Private _dragFrom As Point?         ' mouse-drag scrolling started here
        Private _dragOffset As Point
        Private _rectFrom As Point?         ' rectangle selection started here (image pixels)
        Private _drawingLine As Boolean     ' a free-hand line of edit mode is being drawn

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            DoubleBuffered = True
            BackColor = SystemColors.AppWorkspace
            AllowDrop = True
            _hBar.Visible = False
            _vBar.Visible = False
            Controls.Add(_hBar)
            Controls.Add(_vBar)
            AddHandler _hBar.ValueChanged, AddressOf Bar_ValueChanged
            AddHandler _vBar.ValueChanged, AddressOf Bar_ValueChanged
            AddHandler _kit.Notice, AddressOf Kit_Notice
            _printDraw = New IMAGEKIT7Lib.PrintDraw(Me)
            _panWindow = New IMAGEKIT7Lib.PanWindow(Me)
        End Sub

        ' Designer support: the saved ActiveX state (may be Nothing) is only kept.
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>
        ''' Does nothing here, whereas AxHost's EndInit has the parent, when there is one, create
        ''' its control so the hosted ActiveX control comes up after the designer has set its
        ''' properties.
        ''' </summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Friend ReadOnly Property Kit As ImageKit
            Get
                Return _kit
            End Get
        End Property

        ''' <summary>
        ''' Like every property here, this goes straight to the component and never fails. A wrapper
        ''' made by aximp instead throws AxHost.InvalidActiveXStateException when a property is read
        ''' or set before its ActiveX control has been created.
        ''' </summary>
        Public Property LayerNo As Integer
            Get
                Return _kit.LayerNo
            End Get
            Set(value As Integer)
                _kit.LayerNo = value
            End Set
        End Property

        ' Zoom of the zoom mode (1 = 100 %); in the other modes the scale the mode worked out.
        Public Property DispScaleX As Double
            Get
                Return _kit.DispScaleX
            End Get
            Set(value As Double)
                _kit.DispScaleX = value
                LayoutView()
            End Set
        End Property

        Public Property DispScaleY As Double
            Get
                Return _kit.DispScaleY
            End Get
            Set(value As Double)
                _kit.DispScaleY = value
                LayoutView()
            End Set
        End Property

        Public Property ScrollBar As Boolean
            Get
                Return _kit.ScrollBar
            End Get
            Set(value As Boolean)
                _kit.ScrollBar = value
                LayoutView()
            End Set
        End Property

        ' Ruler, grid (every GridSpace image pixels) and coordinate tool tip, in pixels or off.
        Private _grad As UnitConstants
        Private _grid As UnitConstants
        Private _gridSpace As Integer = 10
        Private _toolTip As UnitConstants

        Public Property Grad As UnitConstants
            Get
                Return _grad
            End Get
            Set(value As UnitConstants)
                _grad = value
                Invalidate()
            End Set
        End Property

        Public Property Grid As UnitConstants
            Get
                Return _grid
            End Get
            Set(value As UnitConstants)
                _grid = value
                Invalidate()
            End Set
        End Property

        Public Property GridSpace As Integer
            Get
                Return _gridSpace
            End Get
            Set(value As Integer)
                _gridSpace = value
                Invalidate()
            End Set
        End Property

        Public Property ToolTip As UnitConstants
            Get
                Return _toolTip
            End Get
            Set(value As UnitConstants)
                _toolTip = value
                If value = UnitConstants.UnitNoneConst Then HideCoordinates()
            End Set
        End Property

        Public Property RectDraw As Boolean
            Get
                Return _kit.RectDraw
            End Get
            Set(value As Boolean)
                _kit.RectDraw = value
                Invalidate()
            End Set
        End Property

        Public Property RectDrawFix As Boolean
            Get
                Return _kit.RectDrawFix
            End Get
            Set(value As Boolean)
                _kit.RectDrawFix = value
            End Set
        End Property

        Public Property MouseDragImage As Boolean
            Get
                Return _kit.MouseDragImage
            End Get
            Set(value As Boolean)
                _kit.MouseDragImage = value
            End Set
        End Property

        Public Property RectLeft As Integer
            Get
                Return _kit.RectLeft
            End Get
            Set(value As Integer)
                _kit.RectLeft = value
                Invalidate()
            End Set
        End Property

        Public Property RectTop As Integer
            Get
                Return _kit.RectTop
            End Get
            Set(value As Integer)
                _kit.RectTop = value
                Invalidate()
            End Set
        End Property

        Public Property RectRight As Integer
            Get
                Return _kit.RectRight
            End Get
            Set(value As Integer)
                _kit.RectRight = value
                Invalidate()
            End Set
        End Property

        Public Property RectBottom As Integer
            Get
                Return _kit.RectBottom
            End Get
            Set(value As Integer)
                _kit.RectBottom = value
                Invalidate()
            End Set
        End Property

        Public ReadOnly Property File As File
            Get
                Return _kit.File
            End Get
        End Property

        Public ReadOnly Property Effect As Effect
            Get
                Return _kit.Effect
            End Get
        End Property

        Public ReadOnly Property Edit As Edit
            Get
                Return _kit.Edit
            End Get
        End Property

        Public ReadOnly Property PrintDraw As PrintDraw
            Get
                Return _printDraw
            End Get
        End Property

        Public ReadOnly Property PanWindow As PanWindow
            Get
                Return _panWindow
            End Get
        End Property

        Public Property ImageHandle As Integer
            Get
                Return _kit.ImageHandle
            End Get
            Set(value As Integer)
                _kit.ImageHandle = value
            End Set
        End Property

        Public ReadOnly Property ImageKind As ImageKindConstants
            Get
                Return _kit.ImageKind
            End Get
        End Property

        Public ReadOnly Property BitCount As Integer
            Get
                Return _kit.BitCount
            End Get
        End Property

        Public ReadOnly Property ImageWidth As Integer
            Get
                Return _kit.ImageWidth
            End Get
        End Property

        Public ReadOnly Property ImageHeight As Integer
            Get
                Return _kit.ImageHeight
            End Get
        End Property

        Public ReadOnly Property ErrorStatus As Integer
            Get
                Return _kit.ErrorStatus
            End Get
        End Property

        Public Property Xdpi As Integer
            Get
                Return _kit.Xdpi
            End Get
            Set(value As Integer)
                _kit.Xdpi = value
            End Set
        End Property

        Public Property Ydpi As Integer
            Get
                Return _kit.Ydpi
            End Get
            Set(value As Integer)
                _kit.Ydpi = value
            End Set
        End Property

        Public Sub SetDpi()
            _kit.SetDpi()
        End Sub

        Public Function CopyImage(handle As Integer) As Integer
            Return _kit.CopyImage(handle)
        End Function

        Public Sub FreeMemory(handle As Integer)
            _kit.FreeMemory(handle)
        End Sub

        Public Sub Display(mode As DispModeConstants)
            RaiseEvent StartDispImage(Me, New _IImageKitEvents_StartDispImageEvent())
            _kit.Display(mode)
            LayoutView()
            RaiseEvent EndDispImage(Me, New _IImageKitEvents_EndDispImageEvent())
        End Sub

        Private Sub Kit_Notice(kind As KitNotice, percent As Integer)
            Select Case kind
                Case KitNotice.ImageChanged
                    LayoutView()
                Case KitNotice.EditChanged
                    ShowEditBar()
                    Invalidate()
                Case KitNotice.StartLoad
                    RaiseEvent StartLoad(Me, New _IImageKitEvents_StartLoadEvent())
                Case KitNotice.EndLoad
                    RaiseEvent EndLoad(Me, New _IImageKitEvents_EndLoadEvent())
                Case KitNotice.StartSave
                    RaiseEvent StartSave(Me, New _IImageKitEvents_StartSaveEvent())
                Case KitNotice.EndSave
                    RaiseEvent EndSave(Me, New _IImageKitEvents_EndSaveEvent())
                Case KitNotice.Progress
                    RaiseEvent Progress(Me, New _IImageKitEvents_ProgressEvent(percent))
            End Select
        End Sub

#Region "View"

        ' Works out the scale of the display mode, the scroll bars and where the image goes, then repaints.
        Private Sub LayoutView()
            If _layingOut Then Return
            _layingOut = True
            Try
                Dim bmp As Bitmap = _kit.Current
                Dim showH As Boolean = False, showV As Boolean = False
                _room = ClientSize
                If bmp Is Nothing OrElse _kit.DispMode = DispModeConstants.DisplayOffConst OrElse _room.Width <= 0 OrElse _room.Height <= 0 Then
                    _view = Rectangle.Empty
                Else
                    Dim fit As Double = 0
                    Select Case _kit.DispMode
                        Case DispModeConstants.DisplayAllConst
                            fit = Math.Min(_room.Width / bmp.Width, _room.Height / bmp.Height)
                        Case DispModeConstants.DisplayWidthConst
                            fit = _room.Width / bmp.Width
                        Case DispModeConstants.DisplayHeightConst
                            fit = _room.Height / bmp.Height
                    End Select
                    If fit > 0 Then
                        _kit.DispScaleX = fit
                        _kit.DispScaleY = fit
                    End If
                    Dim sx As Double = If(_kit.DispScaleX > 0, _kit.DispScaleX, 1), sy As Double = If(_kit.DispScaleY > 0, _kit.DispScaleY, 1)
                    Dim size As New Size(Math.Max(1, CInt(bmp.Width * sx)), Math.Max(1, CInt(bmp.Height * sy)))
                    If _kit.ScrollBar Then
                        showH = size.Width > _room.Width
                        showV = size.Height > _room.Height
                        If showH AndAlso Not showV Then showV = size.Height > _room.Height - _hBar.Height
                        If showV AndAlso Not showH Then showH = size.Width > _room.Width - _vBar.Width
                    End If
                    If showV Then _room.Width -= _vBar.Width
                    If showH Then _room.Height -= _hBar.Height
                    _offset = New Point(Math.Max(0, Math.Min(_offset.X, size.Width - _room.Width)),
                                        Math.Max(0, Math.Min(_offset.Y, size.Height - _room.Height)))
                    _view = New Rectangle(If(size.Width < _room.Width, (_room.Width - size.Width) \ 2, -_offset.X),
                                          If(size.Height < _room.Height, (_room.Height - size.Height) \ 2, -_offset.Y),
                                          size.Width, size.Height)
                    If showH Then SetBar(_hBar, size.Width, _room.Width, _offset.X)
                    If showV Then SetBar(_vBar, size.Height, _room.Height, _offset.Y)
                    _hBar.SetBounds(0, ClientSize.Height - _hBar.Height, _room.Width, _hBar.Height)
                    _vBar.SetBounds(ClientSize.Width - _vBar.Width, 0, _vBar.Width, _room.Height)
                End If
                _hBar.Visible = showH
                _vBar.Visible = showV
                Invalidate()
                _panWindow.Redraw()
            Finally
                _layingOut = False
            End Try
        End Sub

        Private Shared Sub SetBar(bar As System.Windows.Forms.ScrollBar, content As Integer, room As Integer, value As Integer)
            bar.Minimum = 0
            bar.Maximum = content - 1
            bar.LargeChange = Math.Max(1, room)
            bar.SmallChange = 16
            bar.Value = Math.Min(value, Math.Max(0, content - room))
        End Sub

        Private Sub Bar_ValueChanged(sender As Object, e As EventArgs)
            If _layingOut Then Return
            ScrollTo(New Point(If(sender Is _hBar, _hBar.Value, _offset.X), If(sender Is _vBar, _vBar.Value, _offset.Y)))
        End Sub

        Private Sub ScrollTo(offset As Point)
            _offset = offset
            LayoutView()
            RaiseEvent ScrollDispImage(Me, New _IImageKitEvents_ScrollDispImageEvent())
        End Sub

        ' The part of the image in view, in image pixels.
        Friend Function VisibleArea() As RectangleF
            Dim bmp As Bitmap = _kit.Current
            If bmp Is Nothing OrElse _view.IsEmpty Then Return RectangleF.Empty
            Dim shown As Rectangle = Rectangle.Intersect(_view, New Rectangle(Point.Empty, _room))
            Dim sx As Single = CSng(bmp.Width / _view.Width), sy As Single = CSng(bmp.Height / _view.Height)
            Return New RectangleF((shown.X - _view.X) * sx, (shown.Y - _view.Y) * sy, shown.Width * sx, shown.Height * sy)
        End Function

        ' Scrolls so that the image point p (image pixels) is in the middle of the view.
        Friend Sub CenterOn(p As PointF)
            Dim bmp As Bitmap = _kit.Current
            If bmp Is Nothing OrElse _view.IsEmpty Then Return
            ScrollTo(New Point(CInt(p.X * _view.Width / bmp.Width - _room.Width / 2), CInt(p.Y * _view.Height / bmp.Height - _room.Height / 2)))
        End Sub

        ' Image pixel under the client point p, kept inside the image (edges count as pixels, so
        ' the far edge is the image's width/height).
        Private Function ToImage(p As Point) As Point
            Dim bmp As Bitmap = _kit.Current
            Dim x As Integer = CInt(Math.Round((p.X - _view.X) * bmp.Width / _view.Width))
            Dim y As Integer = CInt(Math.Round((p.Y - _view.Y) * bmp.Height / _view.Height))
            Return New Point(Math.Max(0, Math.Min(bmp.Width, x)), Math.Max(0, Math.Min(bmp.Height, y)))
        End Function

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            LayoutView()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim bmp As Bitmap = _kit.Current
            If bmp Is Nothing OrElse _view.IsEmpty Then Return
            Dim g As Graphics = e.Graphics
            g.SetClip(New Rectangle(Point.Empty, _room))
            g.InterpolationMode = If(_view.Width < bmp.Width, InterpolationMode.HighQualityBilinear, InterpolationMode.NearestNeighbor)
            g.PixelOffsetMode = PixelOffsetMode.Half
            If _view.Size = bmp.Size Then
                ' Unscaled, libgdiplus draws nothing where the picture reaches the window's right or
                ' bottom edge (a larger picture, or a preview); a brush of the image paints it.
                Using brush As New TextureBrush(bmp)
                    brush.TranslateTransform(_view.X, _view.Y)
                    g.FillRectangle(brush, Rectangle.Intersect(_view, New Rectangle(Point.Empty, _room)))
                End Using
            Else
                g.DrawImage(bmp, _view, 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel)
            End If
            g.PixelOffsetMode = PixelOffsetMode.Default
            Dim sx As Single = CSng(_view.Width / bmp.Width), sy As Single = CSng(_view.Height / bmp.Height)

            ' Edit mode's drawn objects, not yet burnt into the image.
            If _kit.Edit.EditStatus Then
                Dim state As GraphicsState = g.Save()
                g.TranslateTransform(_view.X, _view.Y)
                g.ScaleTransform(sx, sy)
                g.SmoothingMode = SmoothingMode.AntiAlias
                _kit.Edit.DrawShapes(g)
                g.Restore(state)
            End If

            If _grid = UnitConstants.UnitPixelConst AndAlso _gridSpace > 0 AndAlso _gridSpace * Math.Min(sx, sy) >= 3 Then
                Using pen As New Pen(Color.FromArgb(160, Color.DeepSkyBlue)) With {.DashStyle = DashStyle.Dot}
                    For x As Integer = _gridSpace To bmp.Width - 1 Step _gridSpace
                        g.DrawLine(pen, _view.X + x * sx, _view.Top, _view.X + x * sx, _view.Bottom)
                    Next
                    For y As Integer = _gridSpace To bmp.Height - 1 Step _gridSpace
                        g.DrawLine(pen, _view.Left, _view.Y + y * sy, _view.Right, _view.Y + y * sy)
                    Next
                End Using
            End If

            If _kit.RectDraw AndAlso _kit.RectRight > _kit.RectLeft AndAlso _kit.RectBottom > _kit.RectTop Then
                Dim area As New RectangleF(_view.X + _kit.RectLeft * sx, _view.Y + _kit.RectTop * sy,
                                           (_kit.RectRight - _kit.RectLeft) * sx, (_kit.RectBottom - _kit.RectTop) * sy)
                Using solid As New Pen(Color.White), dashed As New Pen(Color.Black) With {.DashStyle = DashStyle.Dash}
                    g.DrawRectangle(solid, area.X, area.Y, area.Width, area.Height)
                    g.DrawRectangle(dashed, area.X, area.Y, area.Width, area.Height)
                End Using
            End If

            If _grad = UnitConstants.UnitPixelConst Then DrawRuler(g, bmp, sx)
        End Sub

        ' Rulers in image pixels along the top and left edges of the view.
        Private Sub DrawRuler(g As Graphics, bmp As Bitmap, scale As Single)
            Const band As Integer = 16
            Dim stepSize As Integer = 1000
            For Each size As Integer In {1, 2, 5, 10, 20, 50, 100, 200, 500}
                If size * scale >= 6 Then
                    stepSize = size
                    Exit For
                End If
            Next
            g.FillRectangle(Brushes.White, 0, 0, _room.Width, band)
            g.FillRectangle(Brushes.White, 0, 0, band, _room.Height)
            Using font As New Font(FontFamily.GenericSansSerif, 6.5F)
                For x As Integer = 0 To bmp.Width Step stepSize
                    Dim at As Single = _view.X + x * scale
                    Dim major As Boolean = x Mod (stepSize * 10) = 0
                    g.DrawLine(Pens.Black, at, If(major, 0, band \ 2), at, band)
                    If major Then g.DrawString(x.ToString(), font, Brushes.Black, at + 1, 0)
                Next
                For y As Integer = 0 To bmp.Height Step stepSize
                    Dim at As Single = _view.Y + y * scale
                    Dim major As Boolean = y Mod (stepSize * 10) = 0
                    g.DrawLine(Pens.Black, If(major, 0, band \ 2), at, band, at)
                    If major Then g.DrawString(y.ToString(), font, Brushes.Black, 0, at + 1)
                Next
            End Using
        End Sub

        Private Sub ShowCoordinates(location As Point)
            If _toolTip <> UnitConstants.UnitPixelConst OrElse _kit.Current Is Nothing OrElse Not _view.Contains(location) Then
                HideCoordinates()
                Return
            End If
            Dim p As Point = ToImage(location)
            Dim text As String = String.Format("X:{0} Y:{1}", p.X, p.Y)
            If text = _tipText Then Return
            _tipText = text
            _tip.Show(text, Me, location.X + 12, location.Y + 20)
        End Sub

        Private Sub HideCoordinates()
            If _tipText = String.Empty Then Return
            _tipText = String.Empty
            _tip.Hide(Me)
        End Sub

#End Region

#Region "Mouse, keyboard, drop"

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            If e.Button <> MouseButtons.Left OrElse _kit.Current Is Nothing OrElse _view.IsEmpty Then Return
            Dim p As Point = ToImage(e.Location)
            Dim editAction As SelEditFuncConstants = If(_kit.Edit.Drawing, _kit.Edit.Action, SelEditFuncConstants.SELEDIT_NONE)
            If editAction = SelEditFuncConstants.SELEDIT_FREEDRAW Then
                _kit.Edit.BeginLine(p)
                _drawingLine = True
            ElseIf editAction = SelEditFuncConstants.SelEditStampConst Then
                If _kit.Edit.PlaceStamp(p) Then RaiseEvent SelEditObj(Me, New _IImageKitEvents_SelEditObjEvent())
            ElseIf _kit.MouseDragImage Then
                _dragFrom = e.Location
                _dragOffset = _offset
            ElseIf _kit.RectDraw AndAlso Not _kit.RectDrawFix Then
                _rectFrom = p
                SetRect(p, p)
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _kit.Current IsNot Nothing AndAlso Not _view.IsEmpty Then
                If _drawingLine Then
                    _kit.Edit.ExtendLine(ToImage(e.Location))
                ElseIf _dragFrom.HasValue Then
                    ScrollTo(New Point(_dragOffset.X - (e.X - _dragFrom.Value.X), _dragOffset.Y - (e.Y - _dragFrom.Value.Y)))
                ElseIf _rectFrom.HasValue Then
                    SetRect(_rectFrom.Value, ToImage(e.Location))
                End If
            End If
            ShowCoordinates(e.Location)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If _rectFrom.HasValue AndAlso _kit.Current IsNot Nothing Then SetRect(_rectFrom.Value, ToImage(e.Location))
            If _drawingLine Then RaiseEvent SelEditObj(Me, New _IImageKitEvents_SelEditObjEvent())
            _drawingLine = False
            _dragFrom = Nothing
            _rectFrom = Nothing
            If e.Button = MouseButtons.Left Then RaiseEvent ClickEvent(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            HideCoordinates()
        End Sub

        Private Sub SetRect(a As Point, b As Point)
            _kit.RectLeft = Math.Min(a.X, b.X)
            _kit.RectTop = Math.Min(a.Y, b.Y)
            _kit.RectRight = Math.Max(a.X, b.X)
            _kit.RectBottom = Math.Max(a.Y, b.Y)
            Invalidate()
        End Sub

        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            RaiseEvent DblClick(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnKeyUp(e As KeyEventArgs)
            MyBase.OnKeyUp(e)
            ' The key's code alone: Mono's KeyValue also carries the modifier bits.
            RaiseEvent KeyUpEvent(Me, New _IImageKitEvents_KeyUpEvent(CShort(e.KeyCode)))
        End Sub

        Protected Overrides Sub OnDragEnter(e As DragEventArgs)
            MyBase.OnDragEnter(e)
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
        End Sub

        Protected Overrides Sub OnDragDrop(e As DragEventArgs)
            MyBase.OnDragDrop(e)
            Dim names As String() = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
            If names IsNot Nothing AndAlso names.Length > 0 Then
                RaiseEvent GetDragDropFileName(Me, New _IImageKitEvents_GetDragDropFileNameEvent(names(0)))
            End If
        End Sub

#End Region

#Region "Edit tool bar, pan window"

        ' The functions of the edit tool bar.
        Private Shared ReadOnly EditFunctions As (Caption As String, Func As SelEditFuncConstants)() = {
            ("選択", SelEditFuncConstants.SELEDIT_NONE),
            ("フリー描画", SelEditFuncConstants.SELEDIT_FREEDRAW),
            ("スタンプ", SelEditFuncConstants.SelEditStampConst)}

        ' Shows or hides the floating edit tool bar as Edit says (caption ToolBarCaption, at
        ' ToolBarLeft/ToolBarTop on the screen; moving it updates them).
        Private Sub ShowEditBar()
            Dim edit As Edit = _kit.Edit
            If edit.ToolBarShown AndAlso _editBar Is Nothing Then
                _editBar = New Form() With {.FormBorderStyle = FormBorderStyle.FixedToolWindow, .ControlBox = False,
                                            .ShowInTaskbar = False, .StartPosition = FormStartPosition.Manual,
                                            .Location = New Point(edit.ToolBarLeft, edit.ToolBarTop),
                                            .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
                Dim strip As New ToolStrip() With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.None, .AutoSize = True}
                For Each item In EditFunctions
                    Dim func As SelEditFuncConstants = item.Func
                    Dim button As New ToolStripButton(item.Caption) With {.Tag = func}
                    AddHandler button.Click, Sub() ChooseEditFunction(func)
                    strip.Items.Add(button)
                Next
                _editBar.Controls.Add(strip)
                AddHandler _editBar.LocationChanged, Sub(sender, e)
                                                         edit.ToolBarLeft = DirectCast(sender, Form).Left
                                                         edit.ToolBarTop = DirectCast(sender, Form).Top
                                                     End Sub
            ElseIf Not edit.ToolBarShown AndAlso _editBar IsNot Nothing Then
                _editBar.Dispose()
                _editBar = Nothing
            End If
            If _editBar IsNot Nothing Then
                _editBar.Text = edit.ToolBarCaption
                For Each button As ToolStripButton In DirectCast(_editBar.Controls(0), ToolStrip).Items
                    button.Checked = CType(button.Tag, SelEditFuncConstants) = edit.Action
                Next
                If Not _editBar.Visible Then _editBar.Show(FindForm())
            End If
        End Sub

        Private Sub ChooseEditFunction(func As SelEditFuncConstants)
            _kit.Edit.Action = func
            ShowEditBar()
            RaiseEvent SelEditFunc(Me, New _IImageKitEvents_SelEditFuncEvent(func))
            RaiseEvent EditToolBar(Me, New _IImageKitEvents_EditToolBarEvent())
        End Sub

        Friend Sub RaisePanWindow(show As Boolean)
            RaiseEvent PanWindowEvent(Me, New _IImageKitEvents_PanWindowEvent(show))
        End Sub

        Friend Sub RaiseClickOnPanWindow()
            RaiseEvent ClickOnPanWindow(Me, New _IImageKitEvents_ClickOnPanWindowEvent())
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                _editBar?.Dispose()
                _panWindow.Close(False)
                _tip.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

#End Region

    End Class

End Namespace

' Provides the image viewer's trimming panel. It keeps the crop rectangle held by the owner form's
' mainImageKit in step with four spin boxes and two size labels, and it runs the trim.
' SetTrimRegion pushes a rectangle into the kit and the spin boxes, and regionUpDown_ValueChanged
' pushes spin-box edits back. The owner's _rectDrawCancel flag, raised during SetTrimRegion, stops
' the two from feeding each other. The left and top boxes hold coordinates, while the right and
' bottom boxes hold the margin from the far edge. OwnerForm must be set before use, and the update
' methods return early without it.
Option Explicit On

Imports System.ComponentModel
Imports System.Diagnostics

Public Class ImageTrimTool
    Inherits System.Windows.Forms.UserControl
    Implements IImageTool

#Region "共通"
    Private _fileIndex As Long = 0

    ''' <summary>
    ''' 選択ファイル番号
    ''' </summary>
    Protected Friend Property FileIndex() As Long
        Get
            Return _fileIndex
        End Get
        Set(ByVal value As Long)
            _fileIndex = value
        End Set
    End Property

    Protected Friend ReadOnly Property ToolName() As String Implements IImageTool.ToolName
        Get
            Return "トリミング"
        End Get
    End Property

    Protected Friend Property OwnerForm() As System.Windows.Forms.Form
        Get
            Return _ownerForm
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            ' Only a frmImageShow is accepted. The cast throws InvalidCastException for any other
            ' form, and Nothing stays Nothing.
            _ownerForm = CType(value, frmImageShow)
        End Set
    End Property

    Protected Friend Sub Read(ByVal profile As IniProfile) Implements IImageTool.Read
        LogWrite(Me.Name & ".Read", MessageType.Debug)
        Throw New System.NotImplementedException(Me.Name & ".Read")
    End Sub

    Protected Friend Sub Write(ByVal profile As IniProfile) Implements IImageTool.Write
        LogWrite(Me.Name & ".Write", MessageType.Debug)
        Throw New System.NotImplementedException(Me.Name & ".Write")
    End Sub

    ''' <summary>
    ''' Shows the full image size in sourceLabel and the crop size in destinateLabel, reading both
    ''' from the kit each time, so it can be called after any change.
    ''' </summary>
    Protected Friend Sub Apply() Implements IImageTool.Apply
        LogWrite(Me.Name & ".Apply", MessageType.Debug)
        Try
            If _ownerForm Is Nothing Then
                Exit Sub
            End If

            With _ownerForm.mainImageKit
                sourceLabel.Text = .ImageWidth.ToString & " × " & .ImageHeight.ToString
                ' Width is RectRight minus RectLeft, so left 100 and right 700 give 600.
                Dim rectWidth As Integer = .RectRight - .RectLeft
                Dim rectHeight As Integer = .RectBottom - .RectTop
                destinateLabel.Text = rectWidth.ToString & " × " & rectHeight.ToString

            End With
        Catch ex As System.Exception
            LogWrite(Me.Name & ".Apply", MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' トリミング領域を設定します。
    ''' </summary>
    Protected Friend Sub SetTrimRegion(ByVal rc As Rectangle)
        LogWrite(Me.Name & ".SetTrimRegion", MessageType.Debug)
        Try
            If _ownerForm Is Nothing Then
                Exit Sub
            End If

            ' Nothing is changed while the owner's CanProcessing is False.
            If _ownerForm.CanProcessing = False Then
                Exit Sub
            End If
            '変更中のフラグを立てる
            _ownerForm._rectDrawCancel = True
            ' The raised flag makes regionUpDown_ValueChanged ignore the ValueChanged events fired
            ' below, so the spin boxes do not write back into the rectangle being set. Finally
            ' lowers the flag even on an exception; otherwise every later spin-box edit would be
            ' ignored.
            Try

                With _ownerForm.mainImageKit
                    ' Rectangle.Right and Bottom are Left plus Width and Top plus Height. For
                    ' example, (50, 20, 600, 400) stores right 650 and bottom 420.
                    .RectLeft = rc.Left
                    .RectTop = rc.Top
                    .RectRight = rc.Right
                    .RectBottom = rc.Bottom

                    '上下左右のフィールドのセット
                    leftUpDown.Maximum = .ImageWidth
                    ' Maximum is set before Value because NumericUpDown throws
                    ' ArgumentOutOfRangeException for a value above its Maximum.
                    leftUpDown.Value = .RectLeft
                    topUpDown.Maximum = .ImageHeight
                    topUpDown.Value = .RectTop
                    rightUpDown.Maximum = .ImageWidth
                    ' The right box shows the margin to the image's right edge, so an 800-wide
                    ' image with right 650 shows 150. A right edge of 0 or less shows the full
                    ' width, which the reverse formula in regionUpDown_ValueChanged turns back
                    ' into 0.
                    If .RectRight > 0 Then
                        rightUpDown.Value = Math.Abs(.RectRight - .ImageWidth)
                    Else
                        rightUpDown.Value = .ImageWidth
                    End If
                    bottomUpDown.Maximum = .ImageHeight
                    ' The same margin rule applies vertically: a height of 600 with bottom 420
                    ' shows 180.
                    If .RectBottom > 0 Then
                        bottomUpDown.Value = Math.Abs(.RectBottom - .ImageHeight)
                    Else
                        bottomUpDown.Value = .ImageHeight
                    End If

                    ' Redraws the kit and updates the labels while the flag is still raised.
                    .Refresh()
                    Me.Apply()

                End With
            Finally
                '変更中のフラグを降ろす
                _ownerForm._rectDrawCancel = False
            End Try

        Catch ex As System.Exception
            LogWrite(Me.Name & ".SetTrimRegion", MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

#End Region

#Region "ローカル"
    Private _ownerForm As frmImageShow = Nothing

    ''' <summary>
    ''' Wires handlers at run time instead of with Handles, and ImageTrimTool_Disposed removes
    ''' exactly these.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '非アクティブでもマウスホイールイベントを発生させる
        AddHandler Me.ToolStrip1.MouseEnter, AddressOf Me.ImageTrimTool_MouseEnter

        ' Both mouse-mode buttons share one pair of handlers, which tell them apart by sender.
        AddHandler dragToolButton.Click, AddressOf Me.mouseToolButton_Click
        AddHandler dragToolButton.CheckedChanged, AddressOf Me.mouseToolButton_CheckedChanged
        AddHandler rectToolButton.Click, AddressOf Me.mouseToolButton_Click
        AddHandler rectToolButton.CheckedChanged, AddressOf Me.mouseToolButton_CheckedChanged

        AddHandler leftUpDown.ValueChanged, AddressOf regionUpDown_ValueChanged
        AddHandler topUpDown.ValueChanged, AddressOf regionUpDown_ValueChanged
        AddHandler rightUpDown.ValueChanged, AddressOf regionUpDown_ValueChanged
        AddHandler bottomUpDown.ValueChanged, AddressOf regionUpDown_ValueChanged

    End Sub

    Private Sub ImageTrimTool_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler Me.ToolStrip1.MouseEnter, AddressOf Me.ImageTrimTool_MouseEnter
        RemoveHandler dragToolButton.Click, AddressOf Me.mouseToolButton_Click
        RemoveHandler dragToolButton.CheckedChanged, AddressOf Me.mouseToolButton_CheckedChanged
        RemoveHandler rectToolButton.Click, AddressOf Me.mouseToolButton_Click
        RemoveHandler rectToolButton.CheckedChanged, AddressOf Me.mouseToolButton_CheckedChanged

        RemoveHandler leftUpDown.ValueChanged, AddressOf regionUpDown_ValueChanged
        RemoveHandler topUpDown.ValueChanged, AddressOf regionUpDown_ValueChanged
        RemoveHandler rightUpDown.ValueChanged, AddressOf regionUpDown_ValueChanged
        RemoveHandler bottomUpDown.ValueChanged, AddressOf regionUpDown_ValueChanged
    End Sub

    ''' <summary>
    ''' Hands focus to the owner form when the pointer enters this control or its tool strip, but
    ''' only if that form is enabled.
    ''' </summary>
    Private Sub ImageTrimTool_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        If _ownerForm.Enabled Then
            _ownerForm.Focus()
        End If
    End Sub

    ''' <summary>
    ''' 元に戻す
    ''' </summary>
    Private Sub undoToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles undoToolButton.Click
        LogWrite(Me.Name & ".undoToolButton_Click", MessageType.Debug)
        ' Undo and redo are delegated to the owner form, and this control keeps no history.
        _ownerForm.Undo()
    End Sub

    ''' <summary>
    ''' やり直し
    ''' </summary>
    Private Sub redoToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles redoToolButton.Click
        LogWrite(Me.Name & ".redoToolButton_Click", MessageType.Debug)
        _ownerForm.Redo()
    End Sub

    ''' <summary>
    ''' マウス操作ボタン
    ''' </summary>
    Private Sub mouseToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LogWrite(Me.Name & ".mouseToolButton_Click", MessageType.Debug)
        Dim isDrag As Boolean = False
        Dim isRect As Boolean = False

        ' The button matching the sender ends up checked and the other unchecked. A
        ' ToolStripButton that is neither leaves both False and turns dragging off.
        Select Case True
            Case CType(sender, ToolStripButton) Is dragToolButton
                isDrag = True
                isRect = False
            Case CType(sender, ToolStripButton) Is rectToolButton
                isDrag = False
                isRect = True
        End Select

        dragToolButton.Checked = isDrag
        rectToolButton.Checked = isRect

        ' Only the drag flag is passed to the kit, so choosing rectToolButton sets it False.
        _ownerForm.mainImageKit.MouseDragImage = isDrag

    End Sub

    ''' <summary>
    ''' マウス操作ボタンチェンジイベント
    ''' </summary>
    Private Sub mouseToolButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        LogWrite(Me.Name & ".mouseToolButton_CheckedChanged", MessageType.Debug)
        ' Runs the click logic whenever a button becomes checked, by any means. The Checked
        ' assignments there raise this event again, but the second pass assigns the same values,
        ' so no further event fires and the recursion stops.
        If CType(sender, ToolStripButton).Checked Then
            Call mouseToolButton_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' 領域変更
    ''' </summary>
    Private Sub regionUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Writes the edited spin box back into the kit's rectangle, then refreshes the labels
        ' through Apply. The edit is ignored with no owner, while CanProcessing is False, or while
        ' SetTrimRegion holds _rectDrawCancel.
        If _ownerForm IsNot Nothing Then
            If _ownerForm.CanProcessing = False Then
                Exit Sub
            End If
            ''変更中ならキャンセル中
            If _ownerForm._rectDrawCancel Then
                Exit Sub
            End If

            With _ownerForm.mainImageKit
                Select Case True
                    Case CType(sender, NumericUpDown) Is leftUpDown
                        .RectLeft = CInt(leftUpDown.Value)
                        ' A right edge of 0 or less is replaced by the full image width, so moving
                        ' only the left edge still yields a region.
                        If .RectRight <= 0 Then
                            .RectRight = .ImageWidth
                        End If
                    Case CType(sender, NumericUpDown) Is topUpDown
                        .RectTop = CInt(topUpDown.Value)
                        If .RectBottom <= 0 Then
                            .RectBottom = .ImageHeight
                        End If
                    Case CType(sender, NumericUpDown) Is rightUpDown
                        ' Converts the margin back to a coordinate, so width 800 with margin 150
                        ' gives right 650. Math.Abs keeps the result non-negative.
                        .RectRight = Math.Abs(.ImageWidth - CInt(rightUpDown.Value))
                    Case CType(sender, NumericUpDown) Is bottomUpDown
                        ' The same conversion applies vertically: height 600 with margin 180 gives
                        ' bottom 420.
                        .RectBottom = Math.Abs(.ImageHeight - CInt(bottomUpDown.Value))
                End Select

            End With

            Call Apply()

        End If
    End Sub

    ''' <summary>
    ''' 実行ボタンとともに、トリミング処理のエントリーポイント
    ''' </summary>
    Private Sub executeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles executeButton.Click
        LogWrite(Me.Name & ".executeButton_Click", MessageType.Debug)

        Dim sw As Stopwatch = New Stopwatch

        Try
            _ownerForm = _ownerForm

            If _ownerForm Is Nothing Then
                Exit Sub
            End If

            If _ownerForm.CanProcessing = False Then
                Exit Sub
            End If

            ' The button stays disabled during the trim. Finally re-enables it, stops the
            ' stopwatch, logs the elapsed milliseconds and refreshes the labels, whether or not
            ' the trim threw.
            executeButton.Enabled = False

            ' After the clock starts, the owner's progress display begins and Trimming runs. The
            ' non-short-circuit Or evaluates Trimming even when IsChanged is already True, and the
            ' change flag stays set once any change has happened.
            sw.Start()

            'プログレス開始
            _ownerForm.BeginProgress()

            'トリミングを行い、変更フラグをセットする
            _ownerForm._imageChanged = _ownerForm.IsChanged Or _ownerForm.Trimming

        Catch ex As Exception
            LogWrite(Me.Name & ".executeButton_Click", MessageType.Err, ex)
            Throw ex
        Finally
            sw.Stop()
            LogWrite(Me.Name & ".executeButton_Click" & String.Format("-ElapsedMilliseconds {0}", sw.ElapsedMilliseconds), MessageType.Debug)

            Call Apply()

            ' Finally also runs after the early exits, so the owner is checked before EndProgress.
            If _ownerForm IsNot Nothing Then
                'プログレス終了
                _ownerForm.EndProgress()
            End If
            executeButton.Enabled = True
        End Try
    End Sub

#End Region

End Class

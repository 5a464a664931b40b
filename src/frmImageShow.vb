Imports System
Imports System.Threading
Imports System.Security
Imports System.Diagnostics
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Imports Microsoft.Win32
Imports IMAGEKIT7Lib
Imports IKM = IMAGEKIT7Lib

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmImageShow
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form still releases its window handle even if disposing
        ' a component throws.
        Try
            ' Components are released only on an explicit Dispose. On the finalizer path disposing
            ' is False, and other managed objects must not be touched there.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so tick handlers can use the image control
    ''' and the strips without Invoke. A slow handler, however, holds up painting and input for the
    ''' whole form.
    ''' </summary>
    Friend WithEvents editableTimer As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents spanToolLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents zoomToolButton As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents effectMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents compassMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents progressToolBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents selFunctionTimer As System.Windows.Forms.Timer
    Friend WithEvents panMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents qrcodeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents fileNameLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents fileSizeLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tooltipTimer As System.Windows.Forms.Timer
    Friend WithEvents imageSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents commentMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents commentSettingMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents imageSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents resizeSettingMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents secretSettingMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RoomDrawToolStripButton As System.Windows.Forms.ToolStripButton

#Region " Constructor "

#Region " Field Define Constants "

    ' Define commands
    Const SW_SHOW As Short = 5
    ''' <summary>
    ''' These are bit flags for the fMask field and are combined with Or. INVOKEIDLIST lets the verb
    ''' name a shell context-menu entry, and FLAG_NO_UI suppresses the shell's own error dialogs.
    ''' NOCLOSEPROCESS asks for a process handle in hProcess, which the caller then owns and must
    ''' close.
    ''' </summary>
    Const SEE_MASK_INVOKEIDLIST As Short = 12
    Const SEE_MASK_FLAG_NO_UI As Short = &H400
    Const SEE_MASK_NOCLOSEPROCESS As Short = &H40

    ''' <summary>
    ''' ByRef lets ShellExecuteEx write its results, such as the process handle, back into the
    ''' caller's structure. SetLastError keeps the failure code so that Marshal.GetLastWin32Error
    ''' can read it after a False return. CharSet.Auto selects the Unicode entry point on Windows
    ''' NT, so the structure's string fields must be marshaled with the same character set.
    ''' </summary>
    <DllImport("Shell32", EntryPoint:="ShellExecuteEx", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function ShellExecuteEx(ByRef lpExecInfo As SHELLEXECUTEINFO) As Boolean
    End Function

#End Region

    ' Define "properties" and methods
    Friend spanToolUpDown As ToolStripNumericUpDown

    ' Comnon Variables for Image Edit
    Protected Friend _originalFile As String
    Protected Friend _originalHandle As Integer
    Protected Friend _originalSize As Size
    ''' <summary>元データハンドル</summary>
    Protected Friend _sourceHandle As Integer
    Protected Friend _sourceSize As Size
    ''' <summary>アンドゥバッファハンドル</summary>
    Protected Friend _undoHandle As Integer
    ''' <summary>リドゥバッファハンドル</summary>
    Protected Friend _redoHandle As Integer
    Protected Friend _escapeEditHandle As Integer
    ''' <summary>表示モード</summary>
    Protected Friend _showMode As IKM.DispModeConstants
    ''' <summary>表示倍率</summary>
    Protected Friend _zoomRatio As Double
    Protected Friend _zoomCount As Integer
    ''' <summary>処理状態</summary>
    Protected Friend _processStatus As ImageDefine.ProcessStatusType
    Protected Friend _selectedPage As Short
    Protected Friend _imageNewOpend As Boolean
    Protected Friend _imageChanged As Boolean
    Protected Friend _loadedExif As Boolean
    ''' <summary>矩形選択キャンセルフラグ</summary>
    Protected Friend _rectDrawCancel As Boolean
    Protected Friend _closeCancel As Boolean
    Protected Friend _openExt As String
    Protected Friend _saveExt As String
    Protected Friend _systemDataFile As String
    Protected Friend _temporaryFile As String
    Protected Friend _showTooltip As Boolean
    Protected Friend _panLocation As Point
    Protected Friend _panSize As Integer
    Protected Friend _onPanWindow As Boolean
    '------------------------------
    '凌駕の転用用変数
    '------------------------------------------------------------------------------
    ''' <summary>拡大画像表示ポインター = m_index</summary>
    Public m_index As Long
    Public m_symbol As Long
    ''' <summary>表示する区画Noを代入 = m_Number</summary>
    Public m_Number As Long
    ''' <summary> 写真のカテゴリを代入 = m_Class </summary>
    Public m_Class As Long
    ''' <summary>物件の場所 uploadfolder/training_staff/member</summary>
    Public m_Member As Long

    '------------------------------------------------------------------------------
    '                <!-- ***** Constructor & Destructor ***** -->
    '------------------------------------------------------------------------------

    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        ' 表示モード(デザイナでチェック済みの 100% に合わせる)
        _showMode = IKM.DispModeConstants.imgShowZoom
        _zoomRatio = 1
        _zoomCount = 8
        _openExt = "jpg;jpeg;bmp;png;pcx;fpx;tif;tiff;gif"
        _saveExt = "jpg"
        ' Exif の GPS 情報は既定で読む(ImageMaker と同じ。Shift+Ctrl+C で表示)
        AllowExif = True
        ' グリッド間隔(ツールバーのラベルの後ろに置く)
        spanToolUpDown = New ToolStripNumericUpDown With {.Name = "spanToolUpDown", .Minimum = 1, .Maximum = 4096}
        ' The tool strip sizes the box to its control's least width, which is that of the spin buttons under Mono.
        spanToolUpDown.NumericUpDown.MinimumSize = New Size(60, 0)
        ToolStrip1.Items.Add(spanToolUpDown)
        ' 画像編集ツール(表示時に ImageToolVisible が toolPanel へ載せる)
        _compassTool = New ImageCompassTool With {.OwnerForm = Me}
        _effectTool = New ImageEffectTool With {.OwnerForm = Me}
        _qrcodeTool = New ImageQRCodeTool With {.OwnerForm = Me}
        _resizeTool = New ImageResizeTool With {.OwnerForm = Me}
        _resizeSettingTool = New ImageResizeSettingTool With {.OwnerForm = Me}
        _rotateTool = New ImageRotateTool With {.OwnerForm = Me}
        _saveOptionTool = New ImageSaveOptionTool With {.OwnerForm = Me}
        _secretTool = New ImageSecretTool With {.OwnerForm = Me}
        _secretSettingTool = New ImageSecretSettingTool With {.OwnerForm = Me}
        _stampTool = New ImageStampTool With {.OwnerForm = Me}
        _trimTool = New ImageTrimTool With {.OwnerForm = Me}
        _commentTool = New ImageCommentTool With {.OwnerForm = Me}
        _commentSettingTool = New ImageCommentSettingTool With {.OwnerForm = Me}
        ' イベントハンドラーの追加
        AddHandler Me.Load, AddressOf Me.frmImageShow_Load
        AddHandler Me.Resize, AddressOf Me.frmImageShow_Resize
        AddHandler Me.FormClosing, AddressOf Me.frmImageShow_FormClosing
        AddHandler Me.FormClosed, AddressOf Me.frmImageShow_FormClosed
        AddHandler Me.Disposed, AddressOf Me.frmImageShow_Disposed
        Me.AddEventHandler()
    End Sub

    ' 起動モード
    ' 呼び出し元への結果渡し
    ''' <summary>
    ''' Set to RoomDraw just before the floor-plan button closes the form.
    ''' </summary>
    Private _dialogResult As ImageDefine.ImageShowResult
    ' ファイル名
    ' EXIF Use
    ''' <summary>
    ''' Together with _exifParam, gates the Shift+Ctrl+C location display.
    ''' </summary>
    Private _isExif As Boolean
    Private _exifParam As ExifGpsParam
    ' 状態保持用パス

    ' Image Class Constructor (Compass)
    Private _compassTool As ImageCompassTool

    ' Image Class Constructor (Effect)
    ''' <summary>
    ''' The progress handler tests each tool for membership in toolPanel. The trim and watermark
    ''' tools also receive the mouse selection.
    ''' </summary>
    Private _effectTool As ImageEffectTool

    ' Image Class Constructor (QRcode)
    Private _qrcodeTool As ImageQRCodeTool

    ' Image Class Constructor (Resize)
    Private _resizeTool As ImageResizeTool
    ' Image Class Constructor (resizeSetting)
    Private _resizeSettingTool As ImageResizeSettingTool

    ' Image Class Constructor (Rotate)
    Private _rotateTool As ImageRotateTool

    ' Image Class Constructor (SaveOption)
    Private _saveOptionTool As ImageSaveOptionTool

    ' Image Class Constructor (Secret)
    Private _secretTool As ImageSecretTool
    Private _secretSettingTool As ImageSecretSettingTool

    ' Image Class Constructor (Stamp)
    Private _stampTool As ImageStampTool

    ' Image Class Constructor (Trim)
    Private _trimTool As ImageTrimTool

    ' Image Class Constructor (Comment)
    Private _commentTool As ImageCommentTool
    Private _commentSettingTool As ImageCommentSettingTool

#End Region

End Class

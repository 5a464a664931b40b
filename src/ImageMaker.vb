''' <summary>
''' Turns dropped image files into JPEG attachments for the current property, and keeps the
''' attachment files on disk and their DB rows in step when attachments are deleted, swapped,
''' re-flagged or recorded. Callers set the public properties first (DropFilePath, ChangeNumber,
''' ImageTorokuMode, the flags and the comments), then call one public operation. DropImageWrite and
''' SelectMoveImageMake read the ini settings through ImageIniSettings, then for each file create a
''' fresh ImageKit instance, Open it, optionally correct dpi, resize and watermark it, and save it
''' through DoSaveExtend and DoSave. Those steps share the current ImageKit instance and the fields
''' m_SourceHandle, m_SafeHandle, m_DestinateFile and m_temporaryFile, so a file must be opened
''' before any edit or save runs. Swaps and flag changes move a file by stashing it under a GUID
''' name in the temp move folder, clearing the target, then moving the stashed copy in.
''' </summary>
Public Class ImageMaker
    Implements IDisposable

    ''' <summary>
    ''' Marks that Dispose(Boolean) has already run, so the guarded block inside it is entered at
    ''' most once.
    ''' </summary>
    Private disposedValue As Boolean
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Disposal has already been done by the call above, so the runtime is told not to run a
        ' finalizer for this object.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' Slot index read by PictureMaker, DropImageWrite and ImageRecordWrite to look up the group,
    ''' order, paths and per-slot settings. DropImageWrite overwrites it for each file it writes.
    ''' </summary>
    Private _index As Long
    Public Property ImageIndex() As Long
        Get
            Return _index
        End Get
        Set(ByVal value As Long)
            _index = value
        End Set
    End Property

    ''' <summary>
    ''' Full paths of the dropped files. Its length is the file count N that ImageMoveNumber uses
    ''' for shifting and that both conversion loops use for progress, so it must be set before those
    ''' methods run.
    ''' </summary>
    Private _DropFilePath() As String
    Public Property DropFilePath() As String()
        Get
            Return _DropFilePath
        End Get
        Set(ByVal value() As String)
            _DropFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' When True, DropImageWrite first shifts the existing images with ImageMove and then writes
    ''' the new files from slot number 1; when False, it starts at the number returned by
    ''' GetMaxImageNumber.
    ''' </summary>
    Private _ImageTorokuMode As Boolean
    Public Property ImageTorokuMode() As Boolean
        Get
            Return _ImageTorokuMode
        End Get
        Set(ByVal value As Boolean)
            _ImageTorokuMode = value
        End Set
    End Property

    ''' <summary>
    ''' Visibility flag applied by ChangeImageDatas and ImageRecordWrite; it is stored in the DB as
    ''' 1 for True and 0 for False and also picks the folder the file is moved to.
    ''' </summary>
    Private _ImageHpOpen As Boolean
    Public Property ImageHpOpen() As Boolean
        Get
            Return _ImageHpOpen
        End Get
        Set(ByVal value As Boolean)
            _ImageHpOpen = value
        End Set
    End Property

    ''' <summary>
    ''' Member flag written to the DB as given; together with ImageHpOpen it selects the target path
    ''' when ChangeImageDatas moves a file.
    ''' </summary>
    Private _ImageMember As Integer
    Public Property ImageMember() As Integer
        Get
            Return _ImageMember
        End Get
        Set(ByVal value As Integer)
            _ImageMember = value
        End Set
    End Property

    ''' <summary>
    ''' Comment text written by ImageRecordWrite, and by ChangeImageDatas unless AllSelect is set.
    ''' </summary>
    Private _Comment As String
    Public Property Comment() As String
        Get
            Return _Comment
        End Get
        Set(ByVal value As String)
            _Comment = value
        End Set
    End Property

    ''' <summary>
    ''' Short caption written like Comment; when ImageRecordWrite adds a new row with alladdflg
    ''' True, the ini default caption is used instead.
    ''' </summary>
    Private _EasyComment As String
    Public Property EasyComment() As String
        Get
            Return _EasyComment
        End Get
        Set(ByVal value As String)
            _EasyComment = value
        End Set
    End Property

    ''' <summary>
    ''' When True, ChangeImageDatas leaves each row's comment and caption as stored and changes only
    ''' the visibility and member flags.
    ''' </summary>
    Private _AllSelect As Boolean
    Public Property AllSelect() As Boolean
        Get
            Return _AllSelect
        End Get
        Set(ByVal value As Boolean)
            _AllSelect = value
        End Set
    End Property

    ''' <summary>
    ''' Slot indexes held as strings and converted with CLng. Nothing makes SelectImageDelete,
    ''' ChangeImageDatas and ImageRecordDelete return False at once; ImageRecordDelete reads only
    ''' the first entry.
    ''' </summary>
    Private _ChangeNumber() As String
    Public Property ChangeNumber() As String()
        Get
            Return _ChangeNumber
        End Get
        Set(ByVal value() As String)
            _ChangeNumber = value
        End Set
    End Property

    ''' <summary>
    ''' JPEG保存パラメータ
    ''' </summary>
    Private m_saveParams As New Collection()
    ''' <summary>
    ''' 0 means the aspect ratio is locked.
    ''' </summary>
    Private m_AspectResize As Integer
    ''' <summary>
    ''' Read from the NotResize key (default 1, so True). Together with an AspectResize of 0 it
    ''' makes CanResizeRegion compare the image with the limit; with any other combination
    ''' CanResizeRegion allows the resize without comparing.
    ''' </summary>
    Private m_NotResize As Boolean

    ''' <summary>
    ''' 0 takes the size from a FixedSize preset, 1 from SpecWidth by SpecHeight, and 2 scales by
    ''' RatioSize. Any other value leaves the computed size at 0, which DoResize then refuses
    ''' without a message.
    ''' </summary>
    Private m_SelectResize As Integer

    ''' <summary>
    ''' Read from the FixedSize key with a default of 0, which picks the 320 by 240 preset.
    ''' </summary>
    Private m_FixedSize As Integer
    ''' <summary>
    ''' m_FixedSize 0 to 6 picks one of these presets, which are split on "×" and read with Val.
    ''' </summary>
    Private Const FixedSize_1 As String = "320 × 240"
    Private Const FixedSize_2 As String = "640 × 480"
    Private Const FixedSize_3 As String = "800 × 600"
    Private Const FixedSize_4 As String = "1024 × 768"
    Private Const FixedSize_5 As String = "1152 × 864"
    Private Const FixedSize_6 As String = "1280 × 1024"
    ''' <summary>
    ''' The largest preset, 1600 by 1200, stays under the 4096 pixel limit that DoResize and
    ''' Resizeing enforce.
    ''' </summary>
    Private Const FixedSize_7 As String = "1600 × 1200"

    ''' <summary>
    ''' Limits used when SelectResize is 1; a value of 0 in either makes GetResizeRegion and
    ''' CanResizeRegion stop before resizing.
    ''' </summary>
    Private m_SpecWidth As Long
    Private m_SpecHeight As Long
    ''' <summary>
    ''' Scale factor used when SelectResize is 2, parsed from text with a default of 1.0, which
    ''' keeps the image at its current size.
    ''' </summary>
    Private m_RatioSize As Double
    ''' <summary>
    ''' A non-zero value resizes from m_SourceHandle instead of the current image.
    ''' </summary>
    Private m_SourceResize As Integer

    Private m_FontName As String
    Private m_FontSize As Integer
    ''' <summary>
    ''' Built by secretOptionRead from the font keys; DoSecret passes its name, size and style flags
    ''' to SetSecretImage.
    ''' </summary>
    Private m_SecretFont As System.Drawing.Font
    ''' <summary>
    ''' Watermark text; blank or whitespace-only text makes DoSecret show a message and return
    ''' False.
    ''' </summary>
    Private m_SecretString As String
    ''' <summary>
    ''' Percent value with a default of 30; DoSecret scales it onto the range 0 to 20 before use.
    ''' </summary>
    Private m_SecretOpacity As Integer
    ''' <summary>
    ''' A value of 0 makes DoSecret pass the opacity negated; any other value passes it as computed.
    ''' </summary>
    Private m_SecretBorder As Integer
    ''' <summary>
    ''' 0 places the watermark box over the whole image; any other value uses SecretAlignPos with
    ''' the box width and height below.
    ''' </summary>
    Private m_SecretAlign As Integer

    ''' <summary>
    ''' Box position 0 to 8 in reading order: 0 to 2 is the top row left to right, 3 to 5 the middle
    ''' row, 6 to 8 the bottom row. Other values leave the rectangle as it already was on the
    ''' ImageKit.
    ''' </summary>
    Private m_SecretAlignPos As Integer
    ''' <summary>
    ''' Requested box size, clamped to the image size in SetSecretAlign; both default to 100.
    ''' </summary>
    Private m_SecretAlignWidth As Integer
    Private m_SecretAlignHeight As Integer

    ''' <summary>
    ''' CommentParam sets keyed "SYUBETU" plus the property kind value, filled by ImageCommentRead
    ''' and read by DropImageWrite and ImageRecordWrite.
    ''' </summary>
    Private m_CommentParams As New Collection()

    ''' <summary>
    ''' Indexed by slot; a value of 1 turns resize or watermarking on for that slot.
    ''' </summary>
    Private m_ResizeMode() As Integer
    ''' <summary>
    ''' Filled by SecredModeRead from the SecretSet section; PictureMaker runs SecretExec only for
    ''' entries equal to 1, and skipped slots hold 0 once a later slot has grown the array past
    ''' them.
    ''' </summary>
    Private m_SecretMode() As Integer

    ''' <summary>
    ''' The ImageKit instance that every image method works on. MultiImageMake and DropImageWrite
    ''' create a new one for each file and set it to Nothing afterwards, so it must be created
    ''' before Open is called.
    ''' </summary>
    Private mainImageKit As IMAGEKIT7Lib.ImageKit
    ''' <summary>
    ''' Name of the file Open last loaded, as reported by the ImageKit after the load.
    ''' </summary>
    Private m_SourceFile As String
    ''' <summary>
    ''' Output path for the file being processed, set by SelectMoveImageMake and DropImageWrite
    ''' before conversion and read by MultiImageMake and PictureMaker when saving.
    ''' </summary>
    Private m_DestinateFile As String

    ''' <summary>
    ''' Folder of the current target path; it is created when missing before a file is moved or
    ''' written into it.
    ''' </summary>
    Private m_MakeFolderPath As String

    ''' <summary>
    ''' A fresh GUID-named .jpg path under the temp directory for each file. DoSaveExtend passes it
    ''' to GetBestJpegQuality as the file name for its trial encodes, and it is deleted after saving
    ''' when it exists.
    ''' </summary>
    Private m_temporaryFile As String

    ''' <summary>
    ''' Backup copy of the image taken before an edit, so a failed resize or watermark can be put
    ''' back through RestoreHandle; ClearHandle frees it and sets it to 0.
    ''' </summary>
    Private m_SafeHandle As Long
    ''' <summary>
    ''' Size of the image as opened, refreshed after dpi correction; GetResizeRegion and
    ''' CanResizeRegion use it instead of the current size when SourceResize is non-zero.
    ''' </summary>
    Private m_SourceWidth As Long
    Private m_SourceHeight As Long
    ''' <summary>
    ''' Page number passed to Open, or -1 when the file had one page and no page was asked for.
    ''' </summary>
    Private m_SelectedPage As Long

    ''' <summary>
    ''' Reset to False by Open and set by ResizeExec and SecretExec through IsImageChanged once an
    ''' edit succeeds or is pending.
    ''' </summary>
    Private m_ImageChanged As Boolean
    ''' <summary>
    ''' Last mode passed to Disp; every redraw after an edit reuses it together with m_ZoomRatio.
    ''' </summary>
    Private m_ShowMode As IMAGEKIT7Lib.DispModeConstants
    ''' <summary>
    ''' Folder of the last opened file; it is updated only when the folder found is not empty.
    ''' </summary>
    Private m_initDirectory As String
    ''' <summary>
    ''' Unedited copy of the opened image taken by Open, replaced after dpi correction and freed by
    ''' PictureMaker once the file is saved.
    ''' </summary>
    Private m_SourceHandle As Long
    Private m_tempDirectory As String
    ''' <summary>
    ''' Zoom used by Disp; it changes only when Disp runs in physical display mode.
    ''' </summary>
    Private m_ZoomRatio As Double

    Private _isExif As Boolean = False
    ''' <summary>
    ''' GPS data of the last opened file, or Nothing when the file had no EXIF data or AllowExif was
    ''' off.
    ''' </summary>
    Private _exifParam As ExifGpsParam = Nothing
    ''' <summary>
    ''' When False, OpenFromFile still records that an EXIF file was seen but does not read its GPS
    ''' data.
    ''' </summary>
    Private _AllowExif As Boolean
    ''' <summary>
    ''' Set once any opened file is EXIF, and never reset afterwards.
    ''' </summary>
    Protected Friend _loadedExif As Boolean

    ''' <summary>
    ''' Shared helper whose VBStripPath, VBRenameExtension and VBFindPathName calls take file names,
    ''' extensions and folders from paths; one instance serves every ImageMaker object.
    ''' </summary>
    Private Shared m_shlw As New SystemControl

    Public Sub New()
        ' EXIF GPS reading is on by default.
        Me.AllowExif = True
        ' Only OpenFromFile sets this, and only from False to True.
        _loadedExif = False
    End Sub

    ''' <summary>
    ''' 一時展開先ディレクトリパスを設定します
    ''' </summary>
    Public Property TempDirectory() As String
        Get
            Return m_tempDirectory
        End Get
        Set(ByVal value As String)
            ' File names are appended to this value directly, so it must end with a folder
            ' separator for temp files to land inside the folder.
            m_tempDirectory = value
        End Set
    End Property

    Public ReadOnly Property IsExif() As Boolean
        Get
            ' True only when the last OpenFromFile found usable GPS data; it is reset at each
            ' open.
            Return _isExif
        End Get
    End Property

    Public ReadOnly Property ExifParam() As ExifGpsParam
        Get
            ' Filled by GetExifGpsInfo through its ByRef argument; reset to Nothing at each open.
            Return _exifParam
        End Get
    End Property

    Public Property AllowExif() As Boolean
        Get
            ' Read by OpenFromFile on each open, so a change takes effect from the next file.
            Return _AllowExif
        End Get
        Set(ByVal value As Boolean)
            _AllowExif = value
        End Set
    End Property

    ''' <summary>
    ''' blnMode is True during SelectMoveImageMake conversion and False during DropImageWrite.
    ''' </summary>
    Public Event ProgressConverting(ByVal sender As Object, ByVal e As System.EventArgs, _
                ByVal percentage As Integer, ByVal totalCount As Long, ByVal count As Long, ByVal blnMode As Boolean)

    ''' <summary>
    ''' 選択されている添付画像の削除をします。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectImageDelete() As Boolean
        ' Returns True only after every listed slot has been handled; any exception propagates
        ' after Finally has closed and disposed the DB object.
        Dim RetFlg As Boolean = False

        ' Nothing means no selection. An empty array runs no iterations and still returns True.
        If _ChangeNumber Is Nothing Then
            Return False
        End If

        Dim dbMImage As New DBImage
        Dim dtData As New DataTable
        Dim delNumber As Long = 0
        Dim HPOpen As Boolean = False
        Dim iMember As Integer = 0

        Try
            ' Each slot is handled on its own: its files are removed before its row, so a failure
            ' part way leaves the earlier slots fully deleted.
            For delcount As Integer = 0 To _ChangeNumber.Length - 1
                Dim dmi As New MstImageInfo()

                ' ChangeNumber holds slot indexes as strings, and Photo_OrderNumber turns a
                ' slot into its DB order.
                delNumber = DefineCommon.gImageObj.Photo_OrderNumber(CLng(_ChangeNumber(delcount)))

                ' Fetches the row for the current select mode and order. InfoBoxWrite copies it
                ' into dmi, and an empty table leaves dmi as newly created, so only a found row
                ' leads to deletes.
                dtData = dbMImage.GetSelectImageData(DefineCommon._ImageSelectMode, delNumber)
                InfoBoxWrite(dtData, dmi)

                Dim FilePath As String = String.Empty
                Dim PlanFilePath As String = String.Empty

                With dmi
                    ' Paths are built only for slots that have a row, and from that row's own
                    ' visibility and member flags, because those flags decide the folder the file
                    ' was saved in.
                    If .ImageEOF = 1 Then
                        If .ImageMastHpOpen = 0 Then
                            HPOpen = False
                        Else
                            HPOpen = True
                        End If
                        iMember = .ImageMastMember

                        ' The slot index, not the DB order, goes into the path, so the file path
                        ' follows the slot shown in the list.
                        FilePath = DefineCommon.gImageObj.ImagePath(CLng(DefineCommon._DreamBukkenNo), CLng(_ChangeNumber(delcount)), DefineCommon._DreamBukkenClass, HPOpen, iMember)

                        If DefineCommon._ImageSelectMode = DefineCommon.SELECT_MODE.MADORI_ID Then
                            PlanFilePath = DefineCommon.gImageObj.PlanPath(CLng(DefineCommon._DreamBukkenNo), CLng(_ChangeNumber(delcount)))
                        End If
                    End If
                End With

                ' An empty path means the slot had no row. A missing file is skipped without
                ' error, so a row whose file is already gone still gets its row deleted.
                If FilePath <> "" Then
                    If IO.File.Exists(FilePath) = True Then
                        IO.File.Delete(FilePath)
                    End If
                End If

                ' Floor plan mode also keeps a plan file per slot, whose path depends only on the
                ' property number and slot.
                If DefineCommon._ImageSelectMode = DefineCommon.SELECT_MODE.MADORI_ID Then
                    If PlanFilePath <> "" Then
                        If IO.File.Exists(PlanFilePath) = True Then
                            IO.File.Delete(PlanFilePath)
                        End If
                    End If
                End If

                ' The row is deleted after its files, so a failed file delete leaves the row in
                ' place.
                If dmi.ImageEOF = 1 Then
                    dbMImage.DeleteImageData(dmi)
                End If

            Next delcount

            RetFlg = True

        Catch ex As Exception
            Throw ex
        Finally
            ' DBMImageのCloseとDispose
            dbMImage.DBClose()
            dbMImage.Dispose()
            dbMImage = Nothing
        End Try

        Return RetFlg
    End Function

    ''' <summary>
    ''' 選択されている添付画像の移動をします。
    ''' </summary>
    ''' <param name="_beforeIndex"></param>
    ''' <param name="_afterIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectImageMove(ByVal _beforeIndex As Long, ByVal _afterIndex As Long) As Boolean
        ' Swaps the images in slot _beforeIndex (A) and slot _afterIndex (B), both files and DB
        ' orders. Both files are stashed in the temp move folder under GUID names, both targets
        ' are cleared, then each stashed file is moved into the other slot.
        Dim RetFlg As Boolean = False

        'フォルダがない場合, フォルダを作成します
        If System.IO.Directory.Exists(DefineCommon._ImageTempDirectory & DefineCommon.PREVIEW_FOLDER) = False Then
            System.IO.Directory.CreateDirectory(DefineCommon._ImageTempDirectory & DefineCommon.PREVIEW_FOLDER)
        End If

        'フォルダがない場合, フォルダを作成します
        If System.IO.Directory.Exists(DefineCommon._ImageTempDirectory & DefineCommon.MOVE_FOLDER) = False Then
            System.IO.Directory.CreateDirectory(DefineCommon._ImageTempDirectory & DefineCommon.MOVE_FOLDER)
        End If

        ' The plan move folder is created in every mode, though only floor plan mode writes to it.
        If System.IO.Directory.Exists(DefineCommon._ImageTempDirectory & DefineCommon.PLANMOVE_FOLDER) = False Then
            System.IO.Directory.CreateDirectory(DefineCommon._ImageTempDirectory & DefineCommon.PLANMOVE_FOLDER)
        End If

        Dim dbMImage As New DBImage
        Dim dtData As New DataTable
        Dim orderNumber As Long = 0
        Dim HPOpen As Boolean = False
        Dim iMember As Integer = 0

        Dim iBeforeOrder As Integer = 0
        Dim iAfterOrder As Integer = 0

        Try
            'A.移動元情報のDB取得
            Dim beforedmi As New MstImageInfo()

            ' Photo_OrderNumber maps the slot to its DB order; the row for that order describes
            ' image A.
            orderNumber = DefineCommon.gImageObj.Photo_OrderNumber(_beforeIndex)
            ' Both order numbers are captured before anything changes, because the DB update
            ' at the end writes each image's old order onto the other row.
            iBeforeOrder = CInt(orderNumber)

            dtData = dbMImage.GetSelectImageData(DefineCommon._ImageSelectMode, orderNumber)
            InfoBoxWrite(dtData, beforedmi)

            dtData = Nothing

            'B.移動先情報のDB取得
            Dim afterdmi As New MstImageInfo()

            ' Image B is whatever currently sits in the target slot; it may have no row, in which
            ' case only A moves.
            orderNumber = DefineCommon.gImageObj.Photo_OrderNumber(_afterIndex)
            iAfterOrder = CInt(orderNumber)

            dtData = dbMImage.GetSelectImageData(DefineCommon._ImageSelectMode, orderNumber)
            InfoBoxWrite(dtData, afterdmi)

            dtData = Nothing

            ' Every path starts empty. A path left empty because its slot has no row makes each
            ' later step for that path do nothing.
            Dim MoveBeforeFilePath As String = String.Empty
            Dim PlanMoveBeforeFilePath As String = String.Empty
            Dim MoveBeforeDeleteFilePath As String = String.Empty
            Dim PlanMoveBeforeDeleteFilePath As String = String.Empty
            Dim strDeleFile As String = String.Empty
            Dim MoveDelaFilePath As String = String.Empty
            Dim MoveDelaDeleteFilePath As String = String.Empty
            Dim PlanMoveDelaFilePath As String = String.Empty
            Dim PlanMoveDelaDeleteFilePath As String = String.Empty
            Dim strDelaFile As String = String.Empty
            Dim strDeleFilePath As String = String.Empty
            Dim MoveAfterFilePath As String = String.Empty
            Dim MoveDelaAfterFilePath As String = String.Empty
            Dim PlanMoveAfterFilePath As String = String.Empty
            Dim PlanMoveDelaAfterFilePath As String = String.Empty
            Dim MoveAfterDeleteFolderPath As String = String.Empty
            Dim MoveDelaAfterFolderPath As String = String.Empty
            Dim PlanMoveAfterDeleteFolderPath As String = String.Empty
            Dim PlanMoveDelaAfterFolderPath As String = String.Empty

            Dim guid1 As System.Guid

            ' A's paths reuse A's own visibility and member flags, so A lands in the folder
            ' matching its flags under the new slot.
            With beforedmi
                If .ImageEOF = 1 Then
                    If .ImageMastHpOpen = 0 Then
                        HPOpen = False
                    Else
                        HPOpen = True
                    End If
                    iMember = .ImageMastMember

                    '移動元データの退避先を決定
                    MoveBeforeFilePath = DefineCommon.gImageObj.ImagePath(CLng(DefineCommon._DreamBukkenNo), _beforeIndex, DefineCommon._DreamBukkenClass, HPOpen, iMember)
                    ' Keeps only the file name, which is appended after the GUID when building the
                    ' stash path.
                    strDeleFilePath = m_shlw.VBStripPath(MoveBeforeFilePath)

                    ' The GUID prefix keeps the two stashed copies apart even when both source
                    ' files have the same file name.
                    guid1 = System.Guid.NewGuid()

                    strDeleFile = guid1.ToString

                    ' Example: GUID g and file name f give temp directory + MOVE_FOLDER + g + f,
                    ' with no separator between g and f.
                    MoveBeforeDeleteFilePath = DefineCommon._ImageTempDirectory & DefineCommon.MOVE_FOLDER & strDeleFile & strDeleFilePath 'フルパス

                    '移動元データの移動先を決定
                    MoveAfterFilePath = DefineCommon.gImageObj.ImagePath(CLng(DefineCommon._DreamBukkenNo), _afterIndex, DefineCommon._DreamBukkenClass, HPOpen, iMember)
                    ' The target folder is kept so it can be created before the stashed file is
                    ' moved in.
                    MoveAfterDeleteFolderPath = DefineCommon.gImageObj.PhotoFolderPath(CLng(DefineCommon._DreamBukkenNo), _afterIndex, DefineCommon._DreamBukkenClass, HPOpen, iMember)

                    If DefineCommon._ImageSelectMode = DefineCommon.SELECT_MODE.MADORI_ID Then
                        ' Plan paths take only the property number and slot, so they do not change
                        ' with the visibility flags.
                        PlanMoveBeforeFilePath = DefineCommon.gImageObj.PlanPath(CLng(DefineCommon._DreamBukkenNo), _beforeIndex)
                        strDeleFilePath = m_shlw.VBStripPath(PlanMoveBeforeFilePath)
                        'フルパスにする
                        PlanMoveBeforeDeleteFilePath = DefineCommon._ImageTempDirectory & DefineCommon.PLANMOVE_FOLDER & strDeleFile & strDeleFilePath

                        PlanMoveAfterFilePath = DefineCommon.gImageObj.PlanPath(CLng(DefineCommon._DreamBukkenNo), _afterIndex)
                        strDeleFilePath = m_shlw.VBStripPath(PlanMoveAfterFilePath)
                        PlanMoveAfterDeleteFolderPath = DefineCommon.gImageObj.PlanFolderPath(CLng(DefineCommon._DreamBukkenNo), _afterIndex)
                    End If
                End If
            End With

            ' HPOpen and iMember are overwritten here with B's flags, so A's paths must be built
            ' before this block.
            With afterdmi
                If .ImageEOF = 1 Then
                    If .ImageMastHpOpen = 0 Then
                        HPOpen = False
                    Else
                        HPOpen = True
                    End If
                    iMember = .ImageMastMember

                    '移動先データの退避先を決定
                    MoveDelaFilePath = DefineCommon.gImageObj.ImagePath(CLng(DefineCommon._DreamBukkenNo), _afterIndex, DefineCommon._DreamBukkenClass, HPOpen, iMember)
                    strDeleFilePath = m_shlw.VBStripPath(MoveDelaFilePath)

                    ' A second GUID keeps B's stash apart from A's even when both files share a
                    ' name.
                    guid1 = System.Guid.NewGuid()

                    strDelaFile = guid1.ToString

                    MoveDelaDeleteFilePath = DefineCommon._ImageTempDirectory & DefineCommon.MOVE_FOLDER & strDelaFile & strDeleFilePath 'フルパス

                    '移動先データの移動先を決定
                    MoveDelaAfterFilePath = DefineCommon.gImageObj.ImagePath(CLng(DefineCommon._DreamBukkenNo), _beforeIndex, DefineCommon._DreamBukkenClass, HPOpen, iMember)
                    MoveDelaAfterFolderPath = DefineCommon.gImageObj.PhotoFolderPath(CLng(DefineCommon._DreamBukkenNo), _beforeIndex, DefineCommon._DreamBukkenClass, HPOpen, iMember)

                    If DefineCommon._ImageSelectMode = DefineCommon.SELECT_MODE.MADORI_ID Then
                        PlanMoveDelaFilePath = DefineCommon.gImageObj.PlanPath(CLng(DefineCommon._DreamBukkenNo), _afterIndex)
                        strDeleFilePath = m_shlw.VBStripPath(PlanMoveDelaFilePath)
                        'フルパスにする
                        PlanMoveDelaDeleteFilePath = DefineCommon._ImageTempDirectory & DefineCommon.PLANMOVE_FOLDER & strDelaFile & strDeleFilePath

                        PlanMoveDelaAfterFilePath = DefineCommon.gImageObj.PlanPath(CLng(DefineCommon._DreamBukkenNo), _beforeIndex)
                        strDeleFilePath = m_shlw.VBStripPath(PlanMoveDelaAfterFilePath)
                        PlanMoveDelaAfterFolderPath = DefineCommon.gImageObj.PlanFolderPath(CLng(DefineCommon._DreamBukkenNo), _beforeIndex)
                    End If
                End If
            End With

            'Aの退避
            If MoveBeforeFilePath <> "" Then
                If IO.File.Exists(MoveBeforeFilePath) = True Then
                    ' The copy runs before the delete, so if the copy throws the original stays
                    ' where it was.
                    IO.File.Copy(MoveBeforeFilePath, MoveBeforeDeleteFilePath)
                    IO.File.Delete(MoveBeforeFilePath)
                End If
            End If

            'Bの退避
            If MoveDelaFilePath <> "" Then
                If IO.File.Exists(MoveDelaFilePath) = True Then
                    ' B is stashed only after A, so by this point A's slot is already empty.
                    IO.File.Copy(MoveDelaFilePath, MoveDelaDeleteFilePath)
                    IO.File.Delete(MoveDelaFilePath)
                End If
            End If

            'Aの移動先を空ける
            If MoveAfterFilePath <> "" Then
                ' A target path built with one image's flags can differ from the other image's
                ' stashed path, so any file already there is removed before the move.
                If IO.File.Exists(MoveAfterFilePath) = True Then
                    IO.File.Delete(MoveAfterFilePath)
                End If
            End If

            'Bの移動先を空ける
            If MoveDelaAfterFilePath <> "" Then
                ' Both targets are cleared before either move, because File.Move throws when the
                ' destination exists.
                If IO.File.Exists(MoveDelaAfterFilePath) = True Then
                    IO.File.Delete(MoveDelaAfterFilePath)
                End If
            End If

            'Aの移動先へ作成
            If MoveBeforeDeleteFilePath <> "" Then
                ' The target folder may not exist yet for this slot and flag combination, so it is
                ' created first.
                If IO.Directory.Exists(MoveAfterDeleteFolderPath) = False Then
                    IO.Directory.CreateDirectory(MoveAfterDeleteFolderPath)
                End If
                ' If A had no file, nothing is moved in, and B's old slot stays empty.
                If IO.File.Exists(MoveBeforeDeleteFilePath) = True Then
                    IO.File.Move(MoveBeforeDeleteFilePath, MoveAfterFilePath)
                    ' File.Move keeps the file's old write time, so it is set to now after the
                    ' move.
                    IO.File.SetLastWriteTime(MoveAfterFilePath, Date.Now)
                End If
            End If

            'Bの移動先へ作成
            If MoveDelaDeleteFilePath <> "" Then
                ' Same as for A, with B's folder under A's old slot.
                If IO.Directory.Exists(MoveDelaAfterFolderPath) = False Then
                    IO.Directory.CreateDirectory(MoveDelaAfterFolderPath)
                End If
                If IO.File.Exists(MoveDelaDeleteFilePath) = True Then
                    IO.File.Move(MoveDelaDeleteFilePath, MoveDelaAfterFilePath)
                    IO.File.SetLastWriteTime(MoveDelaAfterFilePath, Date.Now)
                End If
            End If

            ' In the floor plan mode the plan files follow the same stash, clear and move
            ' order, after the image files are done.
            If DefineCommon._ImageSelectMode = DefineCommon.SELECT_MODE.MADORI_ID Then
                'Aの退避
                If PlanMoveBeforeFilePath <> "" Then
                    ' Plan stashes use the same GUIDs as the image stashes, in their own PLANMOVE
                    ' folder.
                    If IO.File.Exists(PlanMoveBeforeFilePath) = True Then
                        IO.File.Copy(PlanMoveBeforeFilePath, PlanMoveBeforeDeleteFilePath)
                        IO.File.Delete(PlanMoveBeforeFilePath)
                    End If
                End If

                'Bの退避
                If PlanMoveDelaFilePath <> "" Then
                    If IO.File.Exists(PlanMoveDelaFilePath) = True Then
                        IO.File.Copy(PlanMoveDelaFilePath, PlanMoveDelaDeleteFilePath)
                        IO.File.Delete(PlanMoveDelaFilePath)
                    End If
                End If

                'Aの移動先を空ける
                If PlanMoveAfterFilePath <> "" Then
                    If IO.File.Exists(PlanMoveAfterFilePath) = True Then
                        IO.File.Delete(PlanMoveAfterFilePath)
                    End If
                End If

                'Bの移動先を空ける
                If PlanMoveDelaAfterFilePath <> "" Then
                    If IO.File.Exists(PlanMoveDelaAfterFilePath) = True Then
                        IO.File.Delete(PlanMoveDelaAfterFilePath)
                    End If
                End If

                'Aの移動先へ作成
                If PlanMoveBeforeDeleteFilePath <> "" Then
                    If IO.Directory.Exists(PlanMoveAfterDeleteFolderPath) = False Then
                        IO.Directory.CreateDirectory(PlanMoveAfterDeleteFolderPath)
                    End If
                    If IO.File.Exists(PlanMoveBeforeDeleteFilePath) = True Then
                        IO.File.Move(PlanMoveBeforeDeleteFilePath, PlanMoveAfterFilePath)
                        IO.File.SetLastWriteTime(PlanMoveAfterFilePath, Date.Now)
                    End If
                End If

                'Bの移動先へ作成
                If PlanMoveDelaDeleteFilePath <> "" Then
                    If IO.Directory.Exists(PlanMoveDelaAfterFolderPath) = False Then
                        IO.Directory.CreateDirectory(PlanMoveDelaAfterFolderPath)
                    End If
                    If IO.File.Exists(PlanMoveDelaDeleteFilePath) = True Then
                        IO.File.Move(PlanMoveDelaDeleteFilePath, PlanMoveDelaAfterFilePath)
                        IO.File.SetLastWriteTime(PlanMoveDelaAfterFilePath, Date.Now)
                    End If
                End If

            End If

            ' The order swap runs only for slots that had a row. A move onto an empty slot
            ' updates just the one row, and that row takes the empty slot's order.
            If beforedmi.ImageEOF = 1 Then
                ' Each row takes the order captured for the other slot. Example: A at order 3 and
                ' B at order 7 end with A at 7 and B at 3.
                dbMImage.UpdateImageOrderData(beforedmi, iAfterOrder)
            End If

            If afterdmi.ImageEOF = 1 Then
                dbMImage.UpdateImageOrderData(afterdmi, iBeforeOrder)
            End If

            ' The DB object stays open until Finally, so both order updates go through the same
            ' connection.
            beforedmi = Nothing
            afterdmi = Nothing

            RetFlg = True

        Catch ex As Exception
            Throw ex
        Finally
            ' DBMImageのCloseとDispose
            dbMImage.DBClose()
            dbMImage.Dispose()
            dbMImage = Nothing
        End Try

        Return RetFlg
    End Function

    ''' <summary>
    ''' A Nothing table marks info as not found, with ID -1 and ImageEOF 0. An empty table
    ''' leaves info untouched, and with several rows the last one wins. Any non-zero 公開 becomes
    ''' 1.
    ''' </summary>
    Private Sub InfoBoxWrite(ByVal dt As DataTable, ByVal info As MstImageInfo)
        ' A Nothing table comes back when no data was found, so the caller sees ID -1 and ImageEOF
        ' 0 and builds no paths.
        If dt Is Nothing = True Then
            With info
                .ImageMastID = -1
                .ImageMastBukkenNo = CLng(DefineCommon._DreamBukkenNo)
                .ImageEOF = 0
            End With
            Exit Sub
        End If

        '取得件数がない場合は処理を行わない
        If dt.Rows.Count = 0 Then
            ' An empty table returns before any field is touched, so dmi keeps its initial values.
            Exit Sub
        End If

        For Each row As DataRow In dt.Rows

            With info
                ' Each column is read as text and converted with CLng, so every numeric column
                ' must hold a number.
                .ImageMastID = CLng(row("ID").ToString)
                .ImageMastBukkenNo = CLng(DefineCommon._DreamBukkenNo)
                ' 種類 goes through CLng and is then narrowed to Integer.
                .ImageMastSyurui = CInt(CLng(row("種類").ToString))
                .ImageMastOrder = CLng(row("表示順").ToString)
                ' Only 0 counts as not public; any other stored value is normalised to 1.
                If CLng(row("公開").ToString) = 0 Then
                    .ImageMastHpOpen = 0
                Else
                    .ImageMastHpOpen = 1
                End If
                .ImageMastMember = CInt(CLng(row("画像公開").ToString))
                .ImageMastComment = row("コメント").ToString
                .ImageMastEasyComment = row("簡易コメント").ToString
                ' ImageEOF 1 is the flag every caller checks before building paths or writing to
                ' the DB.
                .ImageEOF = 1
            End With
        Next
    End Sub

    ''' <summary>
    ''' Returns how far existing images must shift so that slots 1 to N are free for N dropped
    ''' files. Example: with a lowest order of 3 and 5 files dropped, 5 - 3 + 1 = 3, so order 3
    ''' becomes 6 and the new files take 1 to 5. With 2 files and a lowest order of 5, nothing
    ''' shifts.
    ''' </summary>
    Private Function ImageMoveNumber() As Long

        ' The number of dropped files; _DropFilePath must be set before this runs.
        Dim FolderCount As Long = _DropFilePath.Length
        Dim dtData As New System.Data.DataTable

        ' 次のデータの場所を探し挿入するため、現在登録されているデータを
        ' 昇順で取得する。
        '
        Dim dbMImage As New DBImage
        Dim lMaxOrder As Long = 0
        Dim MoveCount As Long = 0

        Try

            ' Rows come sorted by display order ascending, so the first row holds the lowest
            ' order.
            dtData = dbMImage.GetImageMst(DefineCommon._ImageSelectMode, "ASC")

            ' No registered images means nothing needs to shift.
            If dtData.Rows.Count = 0 Then
                Return 0
            End If

            ' UIに表示されている表示順の値を越えている場合
            ' 挿入処理時の考慮を行う。
            For Each row As DataRow In dtData.Rows

                ' lMaxOrder holds the smallest display order, because rows come in ascending
                ' order and only the first one is read.
                lMaxOrder = CLng(row("表示順").ToString)
                Exit For

            Next

            If lMaxOrder <> 0 Then
                ' 追加件数が先頭の表示順以上である場合
                If FolderCount >= lMaxOrder Then

                    ' Example: lowest order 3 and 5 dropped files give 3, as the summary above
                    ' shows; with 3 files and lowest order 3, the shift is 1.
                    MoveCount = (FolderCount - lMaxOrder) + 1

                End If
            Else
                ' A smallest order of 0 shifts by the full count; for example, 4 files move
                ' order 0 to 4.
                MoveCount = FolderCount
            End If

        Catch ex As Exception
            Throw ex

        Finally
            ' The DB object is closed in Finally, so it is released even when the query throws.
            dbMImage.DBClose()
            dbMImage.Dispose()
            dbMImage = Nothing

        End Try

        ' 0 tells ImageMove that the dropped files already fit below the lowest order.
        Return MoveCount

    End Function

    ''' <summary>
    ''' 新たにサムネイル追加後に階層の移動を行います。
    ''' </summary>
    Private Function ImageMove() As Boolean
        Dim MoveCount As Long = 0
        Dim RetFlg As Boolean = False

        ' The shift count is computed from the current DB rows before anything moves.
        MoveCount = ImageMoveNumber()

        ' Nothing to shift, so the caller can go straight to writing the new files.
        If MoveCount = 0 Then
            Return True
        End If

        Dim dbMImage As New DBImage
        Dim dtData As New DataTable
        Dim MoveFrom As String = ""
        Dim MoveFromPlan As String = ""
        Dim MoveTo As String = ""
        Dim MoveToPlan As String = ""

        Dim bPublic As Boolean = True
        Dim iMember As Long = 0 ' 特定会員公開
        Dim lOrder As Long = 0

        Try
            ' Rows come highest order first, so each file moves into a slot that has already
            ' been vacated. Moving in ascending order would put a file onto one not yet moved.
            dtData = dbMImage.GetImageMst(DefineCommon._ImageSelectMode, "DESC")

            ' No rows means no files to move and no orders to update.
            If dtData.Rows.Count = 0 Then
                Return True
            End If

            ' DB中の全データに対して移動処理を行う
            For Each row As DataRow In dtData.Rows

                ' 元の階層を求める
                Dim iOrgFolder As Long = DefineCommon.gImageObj.SrchPictureFolder(CInt(row("種類").ToString), _
                                                    CLng(row("表示順").ToString))

                ' 公開かどうか
                If CInt(row("公開").ToString) = 0 Then
                    bPublic = False
                Else
                    bPublic = True
                End If
                ' 公開対象
                iMember = CInt(row("画像公開").ToString)

                ' The source and target paths use the same visibility and member flags, so
                ' only the slot changes.
                MoveFrom = DefineCommon.gImageObj.ImagePath(CLng(DefineCommon._DreamBukkenNo), iOrgFolder, DefineCommon._DreamBukkenClass, bPublic, iMember)
                If DefineCommon._ImageSelectMode = DefineCommon.SELECT_MODE.MADORI_ID Then
                    MoveFromPlan = DefineCommon.gImageObj.PlanPath(CLng(DefineCommon._DreamBukkenNo), iOrgFolder)
                End If

                ' 移動後の順番を求める
                lOrder = CLng(row("表示順").ToString) + MoveCount
                ' 移動先の階層を求める
                Dim iNewFolder As Long = DefineCommon.gImageObj.SrchPictureFolder(CInt(row("種類").ToString), lOrder)

                MoveTo = DefineCommon.gImageObj.ImagePath(CLng(DefineCommon._DreamBukkenNo), iNewFolder, DefineCommon._DreamBukkenClass, bPublic, iMember)
                If DefineCommon._ImageSelectMode = DefineCommon.SELECT_MODE.MADORI_ID Then
                    MoveToPlan = DefineCommon.gImageObj.PlanPath(CLng(DefineCommon._DreamBukkenNo), iNewFolder)
                End If

                ' The target folder depends on the new slot and the row's flags, so it is computed
                ' for each row.
                m_MakeFolderPath = DefineCommon.gImageObj.PhotoFolderPath(CLng(DefineCommon._DreamBukkenNo), iNewFolder, DefineCommon._DreamBukkenClass, bPublic, iMember)

                If IO.Directory.Exists(m_MakeFolderPath) = False Then
                    IO.Directory.CreateDirectory(m_MakeFolderPath)
                End If

                ' 移動処理
                ' 画像ファイル
                If IO.File.Exists(MoveFrom) = True Then
                    ' File.Move throws when the destination exists, so an existing target is
                    ' deleted first.
                    If IO.File.Exists(MoveTo) = False Then
                        IO.File.Move(MoveFrom, MoveTo)
                    Else
                        IO.File.Delete(MoveTo)
                        IO.File.Move(MoveFrom, MoveTo)
                    End If
                    ' The move keeps the old write time, so it is set to now for the moved image.
                    IO.File.SetLastWriteTime(MoveTo, Date.Now)
                    ' The 10 ms pause per moved file adds about one second for every 100 files
                    ' shifted.
                    System.Threading.Thread.Sleep(10) '0.01秒（10ミリ秒）待機
                End If
                ' 間取り形態ならば間取りファイルも移動する
                If DefineCommon._ImageSelectMode = DefineCommon.SELECT_MODE.MADORI_ID Then
                    ' Plan files get no timestamp update, and any plan already at the target
                    ' is deleted first.
                    If (IO.File.Exists(MoveFromPlan) = True) Then
                        If IO.File.Exists(MoveToPlan) = True Then
                            IO.File.Delete(MoveToPlan)
                        End If
                        IO.File.Move(MoveFromPlan, MoveToPlan)
                        System.Threading.Thread.Sleep(10) '0.01秒（10ミリ秒）待機
                    End If
                End If

            Next

            ' Orders are shifted in the DB only after every file has moved. An exception in
            ' the loop leaves the files already moved at their new slots and all orders
            ' unchanged.
            RetFlg = dbMImage.UpdateImageOrder(MoveCount, DefineCommon._ImageSelectMode)

        Catch ex As Exception
            Throw ex

        Finally

            dbMImage.DBClose()
            dbMImage.Dispose()
            dbMImage = Nothing

        End Try

        Return RetFlg

    End Function

    ''' <summary>
    ''' ドラッグされたPathより複数作成の処理を行います
    ''' </summary>
    ''' <param name="sDirectory"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SelectMoveImageMake(ByVal sDirectory As String) As String()
        ' Converts each dropped PCX, FPX or TIF file to a JPEG in sDirectory, passes other files
        ' through unchanged, and returns the paths whose images measure 1 to 4096 pixels on each
        ' side.
        Dim blnRet As Boolean
        Dim strExt As String
        Dim strFiles As String = String.Empty
        Dim strReturn As String = String.Empty
        Dim sMovDirectory As String = String.Empty

        ' Loads the JPEG, resize, watermark, comment and mode settings into fields; m_saveParams
        ' must be filled before it is read below.
        ImageIniSettings()

        'フォルダがない場合, フォルダを作成します
        If System.IO.Directory.Exists(DefineCommon._ImageTempDirectory & DefineCommon.PREVIEW_FOLDER) = False Then
            System.IO.Directory.CreateDirectory(DefineCommon._ImageTempDirectory & DefineCommon.PREVIEW_FOLDER)
        End If

        ' The directory is joined to the file name directly, so it must end with a folder
        ' separator.
        sMovDirectory = sDirectory
        blnRet = False
        ' Floor plan mode uses the madori JPEG settings, photo mode the photo settings, and any
        ' other mode the master settings.
        Dim eNo As DefineCommon.PICTMAST_GROUP
        If DefineCommon._ImageSelectMode = DefineCommon.SELECT_MODE.MADORI_ID Then
            eNo = DefineCommon.PICTMAST_GROUP.pictMadori
        ElseIf DefineCommon._ImageSelectMode = DefineCommon.SELECT_MODE.PHOTO_ID Then
            eNo = DefineCommon.PICTMAST_GROUP.pictPhoto
        Else
            eNo = DefineCommon.PICTMAST_GROUP.pictMaster
        End If
        Dim par As JpegParam
        If eNo <> DefineCommon.PICTMAST_GROUP.pictZumen And eNo <> DefineCommon.PICTMAST_GROUP.pictMovie Then
            ' The key is built the same way as in SaveOptionRead, so both use the same text form
            ' of the group value.
            par = CType(m_saveParams("PARAMS" & eNo), JpegParam)
        Else
            par = CType(m_saveParams("MASTER"), JpegParam)
        End If

        ' The pattern is unanchored and case-sensitive, so "a.tif" and "a.tiff" match but
        ' "A.TIF" does not.
        strExt = "\.(pcx|fpx|tif)"
        ' Every dropped file is handled, whatever its extension; only matching files are
        ' converted.
        For i As Integer = 0 To _DropFilePath.Length - 1
            ' Progress is reported before each file, so for 3 files the values are 0, 33 and
            ' 66, never 100.
            Dim Per As Integer = CInt(DefineCommon.ToRoundDown(i / _DropFilePath.Length * 100, 2))                '小数点2位で切り捨て
            ' The fourth argument is the zero-based index and the fifth the number of files.
            RaiseEvent ProgressConverting(Me, New System.EventArgs(), Per, i, _DropFilePath.Length, True)

            '作成処理開始
            If System.Text.RegularExpressions.Regex.IsMatch(_DropFilePath(i).ToString(), strExt) = True Then

                ' Example: a dropped scan.tif becomes scan.jpg inside sDirectory.
                strFiles = m_shlw.VBStripPath(_DropFilePath(i).ToString())      '名前を取得
                strFiles = m_shlw.VBRenameExtension(strFiles, "jpg")            '拡張子を変える

                m_DestinateFile = sMovDirectory & strFiles
                ' Each file gets its own GUID temp path, so trial encodes of two files never share
                ' a name.
                m_temporaryFile = m_tempDirectory & System.Guid.NewGuid().ToString & ".jpg"

                ' MultiImageMake saves to m_DestinateFile, so that field must be set first.
                blnRet = MultiImageMake(_DropFilePath(i).ToString(), par)
            Else

                ' Other files are not copied; their own path is checked and returned as they are.
                m_DestinateFile = _DropFilePath(i).ToString()
                blnRet = True

            End If

            If blnRet = True Then
                ' A file that failed to convert, or whose output is missing, is left out of the
                ' result.
                If IO.File.Exists(m_DestinateFile) Then
                    'jpegの解像度を取得する
                    Dim Size_W, Size_H As Integer
                    ' The stream is opened read-only, and both it and the image are disposed
                    ' before the next file, so the file is not held open.
                    Using fs As System.IO.FileStream = New System.IO.FileStream(m_DestinateFile, System.IO.FileMode.Open, System.IO.FileAccess.Read),
                          img As System.Drawing.Image = System.Drawing.Image.FromStream(fs)
                        Size_W = img.Width
                        Size_H = img.Height
                    End Using
                    'ファイル読み込み画像サイズ制限
                    If Size_W > 0 AndAlso Size_H > 0 AndAlso _
                        Size_W <= 4096 AndAlso Size_H <= 4096 Then
                        ' Paths are joined with commas and split again on return.
                        If strReturn = String.Empty Then
                            strReturn = m_DestinateFile
                        Else
                            strReturn = strReturn & "," & m_DestinateFile
                        End If
                    End If
                End If
            End If

        Next i
        par = Nothing
        Me.m_saveParams = Nothing

        GC.Collect()

        ' With no accepted file, the string is empty and Split returns one empty element rather
        ' than an empty array.
        Return Split(strReturn, ",")

    End Function


    '複数処理分を生成します（写真追加とは異なります)
    'IN:fileName , 生成するファイルパス
    '   par ,保存パラメータ
    'OUT:True 生成成功  False 生成失敗
    Public Function MultiImageMake(ByVal fileName As String, ByVal par As JpegParam) As Boolean
        ' Each call uses a new ImageKit instance, which is set to Nothing at the end.
        Dim RetFlg As Boolean = False
        Me.mainImageKit = New IMAGEKIT7Lib.ImageKitClass()
        Try
            ' Open returns False for unreadable files, for images that are not true colour, and
            ' for a cancelled page choice.
            If Not Open(fileName) Then
                Return False
            End If
            ' Saves to the path the caller set in m_DestinateFile, with the JPEG settings passed
            ' in.
            DoSaveExtend(Me.m_DestinateFile, par, SaveImageDevice.savFile)
            ' The temp file holds only trial encodes, so it is removed once the final file is
            ' written.
            If IO.File.Exists(m_temporaryFile) Then
                IO.File.Delete(m_temporaryFile)
            End If

            RetFlg = True
        Catch ex As Exception
            Throw ex
        End Try
        mainImageKit = Nothing

        Return RetFlg
    End Function

    ''' <summary>
    ''' ドラッグドロップ画像を添付フォルダーに反映するメソッド
    ''' </summary>
    Public Function DropImageWrite() As Boolean
        Dim blnGazoFlg As Boolean = False
        Dim dbMImage As DBImage
        Dim RetFlg As Boolean = False

        ' Register mode shifts the existing images up first, so the new files can take the slots
        ' from 1 upwards.
        If _ImageTorokuMode = True Then

            ' 画像が追加されたら挿入される位置に未使用の
            ' フォルダがある場合、データ移動を行う
            '
            blnGazoFlg = ImageMove()
            ' A failed shift stops the method before any file is written.
            If blnGazoFlg = False Then
                ' False is returned only when the DB order update fails; exceptions from the shift
                ' propagate.
                Return False
            End If

        End If

        ' Settings are read after the shift and before the loop, because PictureMaker and the
        ' caption lookup need them.
        ImageIniSettings()

        Dim bPublic As Boolean
        Dim i As Integer
        Dim lMaxImageNumber As Long = 0
        dbMImage = New DBImage
        Dim iGazouUnit As Long
        Dim iPublicMember As Integer
        Dim sFilePath As String
        Dim sTempFilePath As String
        Dim MakePathOpen As String
        Dim MakePath As String
        Dim strCodeNum As String

        ' Register mode starts at number 1, the range ImageMove freed; otherwise numbering
        ' continues from the value GetMaxImageNumber returns.
        If _ImageTorokuMode = True Then
            lMaxImageNumber = 1
        Else
            Try
                lMaxImageNumber = dbMImage.GetMaxImageNumber(DefineCommon._ImageSelectMode)
            Catch ex As Exception
                Throw ex
            End Try
        End If

        sTempFilePath = String.Empty
        sFilePath = String.Empty
        MakePathOpen = String.Empty
        MakePath = String.Empty

        bPublic = True
        iPublicMember = 0

        strCodeNum = String.Empty

        iGazouUnit = 0
        i = 0

        ' 公開設定を取得
        DefineCommon.gImageObj.ReadDefaultOpen(DefineCommon._SystemDataFile, DefineCommon._ImageSelectMode, MakePathOpen, MakePath)

        ' ドラッグドロップされた内容を1つずつ画像に作成し
        ' 添付フォルダに保存処理する
        If lMaxImageNumber >= 1 Then

            For i = 0 To _DropFilePath.Length - 1

                ' A fresh ImageKit per file, so no image state carries over from the previous
                ' file.
                Me.mainImageKit = New IMAGEKIT7Lib.ImageKitClass()

                Dim Per As Integer = CInt(DefineCommon.ToRoundDown(i / _DropFilePath.Length * 100, 2))                '小数点2位で切り捨て
                RaiseEvent ProgressConverting(Me, New System.EventArgs(), Per, i, _DropFilePath.Length, False)

                ' 挿入する階層を調べる
                iGazouUnit = DefineCommon.gImageObj.SrchPictureFolder(CInt(DefineCommon._ImageSelectMode), lMaxImageNumber)

                ' _index must be set before PictureMaker runs, because PictureMaker reads it
                ' to pick the resize, watermark and JPEG settings.
                _index = iGazouUnit

                sTempFilePath = _DropFilePath(i)

                ' 公開か
                strCodeNum = DefineCommon.gImageObj.ReturnCodeNum(MakePathOpen, iGazouUnit)
                ' Code "1" means public; any other code means not public.
                If strCodeNum = "1" Then
                    bPublic = True
                Else
                    bPublic = False
                End If

                ' 特定会員公開か
                strCodeNum = DefineCommon.gImageObj.ReturnCodeNum(MakePath, iGazouUnit)
                If strCodeNum = "1" Then
                    iPublicMember = 1 ' 特定会員公開の場合は 1
                Else
                    iPublicMember = 0
                End If

                ' The property option overrides the ini defaults. Option 2 sets the member
                ' flag and keeps the public flag from the ini. Option 3 forces non-public with
                ' no member flag.
                If DefineCommon._DreamBukkenOption = 2 Then
                    iPublicMember = 1 ' 特定会員公開の場合は 1
                Else
                    ' 業者限定
                    If DefineCommon._DreamBukkenOption = 3 Then
                        bPublic = False
                        iPublicMember = 0
                    End If
                End If

                ' iGazouUnit を元データの階層とする
                '
                sFilePath = DefineCommon.gImageObj.ImagePath(CLng(DefineCommon._DreamBukkenNo), iGazouUnit, DefineCommon._DreamBukkenClass, bPublic, iPublicMember)
                m_DestinateFile = sFilePath
                ' _index equals iGazouUnit here, so this is the folder of sFilePath.
                m_MakeFolderPath = DefineCommon.gImageObj.PhotoFolderPath(CLng(DefineCommon._DreamBukkenNo), _index, DefineCommon._DreamBukkenClass, bPublic, iPublicMember)
                If IO.Directory.Exists(m_MakeFolderPath) = False Then
                    IO.Directory.CreateDirectory(m_MakeFolderPath)
                End If

                ' A new temp path for each file, used by the file size search and deleted by
                ' PictureMaker.
                m_temporaryFile = m_tempDirectory & System.Guid.NewGuid().ToString & ".jpg"

                ' 画像ファイル作成処理
                blnGazoFlg = PictureMaker(sTempFilePath)

                If blnGazoFlg = True Then

                    Dim madori As MstImageInfo = New MstImageInfo()

                    ' The row is built only after the file was written, so no row points at a
                    ' missing file.
                    madori.ImageMastBukkenNo = CLng(DefineCommon._DreamBukkenNo)

                    ' 選択された物件の時の写真用
                    madori.ImageMastSyurui = DefineCommon.gImageObj.Photo_GroupGet(_index)
                    ' 選択された物件の時の写真用
                    madori.ImageMastOrder = DefineCommon.gImageObj.Photo_OrderNumber(_index)
                    If bPublic = True Then
                        madori.ImageMastHpOpen = 1
                    Else
                        madori.ImageMastHpOpen = 0
                    End If

                    madori.ImageMastMember = iPublicMember
                    madori.ImageMastComment = String.Empty

                    Dim CmPar As New CommentParam()
                    ' The default caption comes from the set for the current property kind,
                    ' keyed "SYUBETU" plus the kind value.
                    CmPar = CType(m_CommentParams("SYUBETU" & CStr(DefineCommon._DreamBukkenSyubetu)), CommentParam)

                    ' The caption comes from the ini defaults for this slot; the comment stays
                    ' empty.
                    madori.ImageMastEasyComment = Me.GetCommentData(_index, CmPar)

                    ' Each file is added as its own row, through the same DB object for the whole
                    ' loop.
                    dbMImage.AddImageMst(madori)
                    madori = Nothing

                    CmPar.Dispose()

                End If

                ' The slot advances even when conversion fails, so a failed file leaves its
                ' slot empty.
                lMaxImageNumber = lMaxImageNumber + 1 ' 添付挿入順

                ' Each file gets its own ImageKit instance, which is dropped and collected
                ' after use.
                Me.mainImageKit = Nothing
                GC.Collect()
            Next

        End If

        ' DBMImageのCloseとDispose
        dbMImage.DBClose()
        dbMImage.Dispose()
        dbMImage = Nothing

        ' Settings collections are released once all files are done.
        CreateImageProfile()

        ' Files that failed conversion do not change the result.
        RetFlg = True
        Return RetFlg
    End Function

    ''' <summary>
    ''' JPEG画像作成用の一時用クラスを破棄する
    ''' </summary>
    Private Sub CreateImageProfile()

        ' Both collections are filled again by ImageCommentRead and SaveOptionRead, which
        ' ImageIniSettings runs.
        Me.m_saveParams = Nothing
        Me.m_CommentParams = Nothing

    End Sub

    'ドラッグドロップされたファイルパスから画像生成を行う
    'OUT:なし
    'return True成功 False失敗
    Private Function PictureMaker(ByVal sPath As String) As Boolean
        ' Returns the result of the save; an open failure returns False before any edit.
        Dim RetFlg As Boolean = False

        ' Open loads sPath into the current ImageKit and keeps an unedited copy in m_SourceHandle.
        If Not Open(sPath) Then
            Return RetFlg
        End If

        ' Dpi correction runs before the resize, so the resize limits apply to the corrected size.
        OpenAdjustDpi()

        Dim iMode As Integer = 0

        ' Slots above 27 share the settings entry at ControlImageCount.
        If _index > 27 Then
            ' Example: slot 30 uses the entry at ControlImageCount, while slot 12 uses entry 12.
            iMode = CInt(DefineCommon.gImageObj.ControlImageCount)
        Else
            iMode = CInt(_index)
        End If

        ' The resize runs before the watermark, so the watermark box is placed on the resized
        ' image.
        If m_ResizeMode(iMode) = 1 Then
            Me.ResizeExec()
        End If
        If m_SecretMode(iMode) = 1 Then
            Me.SecretExec()
        End If

        Dim bolRet As Boolean = False

        Dim eNo As DefineCommon.PICTMAST_GROUP
        ' The group decides which JPEG settings entry is used for this slot.
        eNo = CType(DefineCommon.gImageObj.Photo_GroupGet(_index), DefineCommon.PICTMAST_GROUP)

        Dim par As JpegParam
        ' The floor drawing and movie groups have no JPEG entry of their own and use MASTER.
        If eNo <> DefineCommon.PICTMAST_GROUP.pictZumen And eNo <> DefineCommon.PICTMAST_GROUP.pictMovie Then
            par = CType(m_saveParams("PARAMS" & eNo), JpegParam)
        Else
            par = CType(m_saveParams("MASTER"), JpegParam)
        End If

        bolRet = Me.DoSaveExtend(m_DestinateFile, par, SaveImageDevice.savFile)
        If bolRet Then
            ' The write time is set only after a successful save.
            IO.File.SetLastWriteTime(m_DestinateFile, Date.Now)
        End If
        ' The temp file is deleted whether or not the save succeeded.
        If IO.File.Exists(m_temporaryFile) Then
            IO.File.Delete(m_temporaryFile)
        End If

        ' Frees the unedited copy; the current image stays in mainImageKit until the caller drops
        ' the instance.
        ClearHandle(m_SourceHandle)
        par.Dispose()
        eNo = DefineCommon.PICTMAST_GROUP.pictGenshi
        RetFlg = bolRet

        Return RetFlg
    End Function

    ''' <summary>
    '''画像ファイルを開く
    ''' </summary>
    ''' <param name="fileName">開くファイルの名前</param>
    ''' <param name="selectedPage">
    ''' 開こうとしているファイルが多ページファイルであった場合に開くべきページ番号(0基底)
    ''' -1を指定した場合、ページ選択画面を表示してページを選択
    ''' </param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Private Function Open(ByVal fileName As String, Optional ByVal selectedPage As Short = -1) As Boolean
        Dim effect As IMAGEKIT7Lib.Effect = Nothing
        Dim file As IMAGEKIT7Lib.File = Nothing
        Dim dir As String

        ' Starts as False, so every Exit Function below returns failure.
        Open = False

        Try
            file = Me.mainImageKit.File
            effect = Me.mainImageKit.Effect

            With Me.mainImageKit
                ' Every image method sets LayerNo to -1 before working on the image.
                .LayerNo = -1
                ' The first load always reads page 0; a different page is loaded afterwards if
                ' needed.
                .File.LoadPage = 0
                .File.FileName = fileName
                dir = m_shlw.VBFindPathName(fileName, True)

                ' Copies whatever image is loaded before the new file replaces it; CopyHandle
                ' returns 0 when no image is loaded.
                m_SafeHandle = CopyHandle(.ImageHandle)

                If OpenFromFile() Then

                    ' A multi-page file with no page given asks the user to choose, and
                    ' cancelling returns False.
                    If .File.FileMaxPage > 1 And selectedPage = -1 Then
                        selectedPage = SelectMultiPage(fileName)
                        If selectedPage < 0 Then Return False
                        If Not OpenFromFile(selectedPage) Then Exit Function
                    ' A page given by the caller is loaded directly; for single-page files the
                    ' page argument has no effect.
                    ElseIf .File.FileMaxPage > 1 And selectedPage >= 0 Then
                        If Not OpenFromFile(selectedPage) Then Exit Function
                    End If
                Else
                    Exit Function
                End If


                ' Only true-colour images are accepted, and they are brought to 24 bits, the
                ' form DoSave writes. Other image kinds return False.
                If .ImageKind = IMAGEKIT7Lib.ImageKindConstants.kindTrueColor Then
                    If .BitCount <> 24 Then
                        If Not .Effect.ConvertColor(24, False, False, 128) Then Exit Function
                    End If
                Else
                    Exit Function
                End If

                ' Source size and page are recorded only after the colour check, from the image as
                ' converted.
                m_SourceFile = .File.FileName
                m_SourceWidth = .ImageWidth
                m_SourceHeight = .ImageHeight
                m_SelectedPage = selectedPage

                If dir <> "" Then m_initDirectory = dir
                m_ImageChanged = False
                ' The earlier unedited copy is freed before a new one replaces it.
                ClearHandle(m_SourceHandle)
                ' m_SourceHandle keeps an unedited copy. When m_SourceResize is non-zero,
                ' resizes start from this copy instead of the current image.
                m_SourceHandle = CopyHandle(.ImageHandle)
                ' The image is drawn with the last display mode and zoom.
                Disp(m_ShowMode, m_ZoomRatio)
            End With
            ' An exception skips this line, so Open returns False; the COM objects are released in
            ' Finally either way.
            Open = True
        Catch ex As Exception

        Finally
            ' The File and Effect objects are released after each open, on success and on failure.
            Utils.ReleaseComObject(file)
            Utils.ReleaseComObject(effect)
            file = Nothing : effect = Nothing
        End Try
    End Function

    ''' <summary>
    '''処理できる画像があるかどうか
    ''' </summary>
    Protected Friend Function CanProcessing() As Boolean
        ' True when either a handle is set or the image kind is not empty; Resizeing checks it
        ' before editing.
        With Me.mainImageKit
            If .ImageHandle <> 0 OrElse .ImageKind <> IMAGEKIT7Lib.ImageKindConstants.kindEmpty Then
                Return True
            End If
        End With
        Return False
    End Function

    ''' <summary>
    ''' 画像ハンドルをコピーする。
    ''' </summary>
    ''' <param name="handle">コピーする元のビットマップ</param>
    ''' <returns>ビットマップコピーしたハンドル</returns>
    ''' <remarks></remarks>
    Protected Friend Function CopyHandle(Optional ByVal handle As Integer = 0) As Integer
        With Me.mainImageKit
            ' Returns 0 when no image is loaded, whatever handle is passed; the argument is the
            ' handle to copy, not always the current image.
            If .ImageHandle <> 0 Then
                Return .CopyImage(handle)
            End If
        End With
        Return 0
    End Function

    ''' <summary>
    '''ファイルを開く(すでに各プロパティが設定されている前提)
    ''' </summary>
    ''' <param name="pageNo">開くページのインデックス番号</param>
    ''' <returns>成否</returns>
    ''' <remarks></remarks>
    Private Function OpenFromFile(Optional ByVal pageNo As Short = 0, Optional ByVal exifOpenOnly As Boolean = False) As Boolean
        Dim exif As IMAGEKIT7Lib.Exif = Nothing
        Dim file As IMAGEKIT7Lib.File = Nothing

        Try
            ' Both COM objects are fetched from the current ImageKit and released in Finally.
            file = Me.mainImageKit.File
            exif = Me.mainImageKit.File.Exif

            With Me.mainImageKit
                .LayerNo = -1
                file.LoadPage = pageNo
                ' The page to read is set just before the load.
                If file.LoadFile() Then

                    ' A failed type check is reported with the ImageKit error status, like a
                    ' failed load.
                    If file.GetImageFileType() = False Then
                        MessageBox.Show("ファイルオープン時にエラーが発生しました。" & vbCrLf & "エラーコード：" & .ErrorStatus.ToString(), "ファイルオープンエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If

                    ' A GPS-only read skips the size checks, since it needs only the EXIF data.
                    If exifOpenOnly = False Then

                        ' Sizes are checked on the file before any edit, with each side limited to
                        ' 1 to 4096 pixels.
                        If file.FileWidth <= 0 OrElse file.FileHeight <= 0 Then
                            MessageBox.Show("画像サイズの大きさが1ピクセルよりも小さい画像は取得できません。", "ファイルオープンエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Return False
                        End If

                        If file.FileWidth > 4096 OrElse file.FileHeight > 4096 Then
                            MessageBox.Show("画像サイズの大きさが4096ピクセルを超える画像は取得できません。", "ファイルオープンエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Return False
                        End If

                    End If

                    ' The EXIF state is reset on every open, so GPS data from a previous file
                    ' never carries over.
                    Me._isExif = False
                    Me._exifParam = Nothing

                    If exifOpenOnly = False Then

                        If exif.IsExif Then
                            ' _loadedExif only moves from False to True.
                            If Me._loadedExif = False Then
                                Me._loadedExif = True
                            End If
                            If Me.AllowExif Then
                                ' GetExifGpsInfo may create _exifParam through its ByRef argument.
                                Me._isExif = Me.GetExifGpsInfo(Me._exifParam)
                            End If
                        End If
                    Else

                        ' A GPS-only read fails with a message when the file has no EXIF data or
                        ' no GPS data.
                        If exif.IsExif Then
                            ' GPS取得
                            Me._isExif = Me.GetExifGpsInfo(Me._exifParam)
                            If Me._isExif = False Then
                                MessageBox.Show("このファイルにはGPS位置情報が存在しません。", "画像読み込み", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Return False
                            End If
                        Else
                            MessageBox.Show("このファイルはExif(付属情報付きJpeg)ではないため、GPS位置情報を取得できません。", "画像読み込み", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Return False
                        End If

                    End If

                    ' Reached only when the load and the checks for the chosen mode all passed.
                    OpenFromFile = True

                Else
                    MessageBox.Show("ファイルオープン時にエラーが発生しました。" & vbCrLf & "エラーコード：" & .ErrorStatus.ToString(), "ファイルオープンエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    OpenFromFile = False
                End If
            End With
        Catch ex As Exception
            Throw ex
        Finally
            Utils.ReleaseComObject(file)
            Utils.ReleaseComObject(exif)
            file = Nothing : exif = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns False for non-EXIF files and leaves info untouched.
    ''' </summary>
    Private Function GetExifGpsInfo(ByRef info As ExifGpsParam) As Boolean
        Dim exif As IMAGEKIT7Lib.Exif = Nothing

        ' Starts as False, so a non-EXIF file returns False.
        GetExifGpsInfo = False

        Try
            exif = Me.mainImageKit.File.Exif

            With exif
                '1. Exifであれば、情報をクリアして、
                If .IsExif Then
                    ' A Nothing argument gets a new object, which reaches the caller through
                    ' ByRef.
                    If info Is Nothing Then
                        info = New ExifGpsParam()
                    End If
                    ' Values from an earlier file are cleared before the new ones are copied in.
                    info.Clear()

                    ' Every field is copied, whether or not GPS data turns out to be present.
                    info.GpsVersion = .GPSVersion

                    '2. Exifからデータを読み出し。
                    info.ISOSpeedRatings = .ISOSpeedRatings

                    info.Latitude = .Latitude
                    info.LatitudeD0 = .LatitudeD0
                    info.LatitudeD1 = .LatitudeD1
                    info.LatitudeM0 = .LatitudeM0
                    info.LatitudeM1 = .LatitudeM1
                    info.LatitudeS0 = .LatitudeS0
                    info.LatitudeS1 = .LatitudeS1
                    info.Longitude = .Longitude
                    info.LongitudeD0 = .LongitudeD0
                    info.LongitudeD1 = .LongitudeD1
                    info.LongitudeM0 = .LongitudeM0
                    info.LongitudeM1 = .LongitudeM1
                    info.LongitudeS0 = .LongitudeS0
                    info.LongitudeS1 = .LongitudeS1

                    info.MainArtist = .MainArtist
                    info.MainCopyright = .MainCopyright
                    info.MainDatetime = .MainDateTime
                    info.MainImageDescription = .MainImageDescription
                    info.MainMake = .MainMake
                    info.MainModel = .MainModel
                    info.MainSoftware = .MainSoftware

                    info.MakerNote = .MakerNote

                    info.MapDatumString = .MapDatum
                    info.Version = .Version

                    info.UserComment = .UserComment
                    info.UserCommentID = .UserCommentID

                    '3. 取得したデータが意味のあるデータであればTrue
                    If .GPSVersion <> String.Empty AndAlso _
                        .MapDatum <> String.Empty Then

                        ' GPS counts as present when the version and map datum are both set,
                        ' or else when both degree numerators are non-zero. A position at
                        ' exactly 0 degrees latitude or longitude, with no version or datum,
                        ' reads as absent.
                        Return True
                    ElseIf .LatitudeD0 <> 0 AndAlso .LongitudeD0 <> 0 Then

                        Return True
                    Else

                        Return False
                    End If
                End If
            End With
        Catch ex As Exception
            Throw ex
        Finally
            ' The Exif object is released in Finally, after the Return statements above.
            Utils.ReleaseComObject(exif)
        End Try
    End Function

    'マルチページシート選択画面を表示
    'IN:ファイル名
    'return:0始まりのページ番号
    Private Function SelectMultiPage(ByVal fileName As String) As Short
        Try
            Using multiImageForm As New frmMultiImage()
                multiImageForm.FileName = fileName

                ' Cancel and a negative page both return -1, which Open treats as failure; an
                ' error code is shown only when it is non-zero.
                multiImageForm.ShowDlg()
                If multiImageForm.DialogResult = DialogResult.Cancel Then

                    If multiImageForm.ErrorCode <> 0 Then
                        MessageBox.Show("ファイルオープン時にエラーが発生しました。" & vbCrLf & "エラーコード：" & multiImageForm.ErrorCode, "ファイルオープンエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                    Return -1
                End If

                If multiImageForm.PageNo < 0 Then

                    If multiImageForm.ErrorCode <> 0 Then
                        MessageBox.Show("ファイルオープン時にエラーが発生しました。" & vbCrLf & "エラーコード：" & multiImageForm.ErrorCode, "ファイルオープンエラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If

                    Return -1
                End If

                ' A zero-based page number, which Open passes to OpenFromFile.
                Return multiImageForm.PageNo
            End Using
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Installs a copy of handle as the current image and frees the original, so handle is 0
    ''' afterwards.
    ''' </summary>
    Protected Friend Sub RestoreHandle(ByRef handle As Integer)
        With Me.mainImageKit
            ' A handle of 0 leaves the current image as it is.
            If handle <> 0 Then
                .ImageHandle = .CopyImage(handle)

                ClearHandle(handle)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Zeroes the caller's variable, so a second call on the same variable does nothing.
    ''' </summary>
    Protected Friend Sub ClearHandle(ByRef handle As Integer)
        If handle <> 0 Then
            ' The ImageKit frees the memory behind the handle, so the handle must come from this
            ' instance.
            Me.mainImageKit.FreeMemory(handle)
            handle = 0
        End If
    End Sub

    ''' <summary>
    ''' Errors are swallowed. Physical mode applies and remembers the zoom ratio, while other
    ''' modes turn the scroll bars off and keep the last ratio.
    ''' </summary>
    Private Sub Disp(ByVal showMode As IMAGEKIT7Lib.DispModeConstants, ByVal zoomRatio As Double, Optional ByVal updateCancel As Boolean = False, Optional ByVal forceClaer As Boolean = False)
        Dim format As String = "-showMode {0}, zoomRatio {1}, updateCancel {2},forceClaer {3}"

        Dim trace As String = String.Format(format, showMode, zoomRatio, updateCancel, forceClaer)

        Try
            With Me.mainImageKit
                '強制クリアは曲線編集中再設定時のため
                If forceClaer Then .Display(IMAGEKIT7Lib.DispModeConstants.dispModeNone)
                ' The ImageKit is refreshed and then redrawn in the requested mode.
                .Refresh()
                .Display(showMode)

                ' Only physical mode uses the zoom ratio and scroll bars.
                If showMode = IMAGEKIT7Lib.DispModeConstants.dispModePhysical Then
                    .DispScaleX = zoomRatio
                    .DispScaleY = zoomRatio
                    .ScrollBar = True
                    Me.m_ZoomRatio = zoomRatio
                Else
                    .ScrollBar = False
                End If
                ' The mode is remembered in every case, so later redraws reuse it.
                Me.m_ShowMode = showMode
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    '''縦横の解像度が異なる画像を同じ解像度に補正する
    ''' </summary>
    ''' <remarks>読み出しはファイルオープン時に行う</remarks>
    Private Sub OpenAdjustDpi()
        With Me.mainImageKit
            .LayerNo = -1
            ' Equal dpi, or a dpi of 0 on either axis, leaves the image unchanged.
            If .Xdpi = .Ydpi Or .Xdpi = 0 Or .Ydpi = 0 Then Exit Sub

            ' Example: 300 by 150 dpi on a 1000×800 image gives 1000×1600 at 300 dpi.
            Dim w As Long = .ImageWidth, h As Long = .ImageHeight
            Dim dpi As Integer = AdjustDpiSize(.Xdpi, .Ydpi, w, h)

            ' With source False, the resize works on the current image. m_SourceHandle is then
            ' refreshed so that later source-based resizes start from the corrected image.
            If Resizeing(w, h, False) Then
                ' Both axes now have the same dpi, the higher of the two.
                .Xdpi = dpi : .Ydpi = dpi : .SetDpi()
                Me.m_SourceWidth = .ImageWidth
                Me.m_SourceHeight = .ImageHeight
                ClearHandle(Me.m_SourceHandle)
                Me.m_SourceHandle = Me.CopyHandle(.ImageHandle)
            End If
        End With
    End Sub

    ''' <summary>
    '''縦横の解像度をそろえた寸法(w, h に返す)と、そろえた解像度(高い方)
    ''' </summary>
    ''' <remarks>ImageMaker と frmImageShow の OpenAdjustDpi が使う</remarks>
    Friend Shared Function AdjustDpiSize(ByVal xdpi As Integer, ByVal ydpi As Integer, ByRef w As Long, ByRef h As Long) As Integer
        Dim dpi As Integer, ratio As Double

        ' The axis with the lower dpi is stretched by the dpi ratio; when that passes 4096 it is
        ' capped at 4096 and the other side is reduced.
        If xdpi > ydpi Then
            dpi = xdpi
            ratio = xdpi / ydpi
            h = CInt(h * ratio)
            If h > 4096 Then
                w = CInt(w * (w / h))
                h = 4096
            End If
        Else
            dpi = ydpi
            ratio = ydpi / xdpi
            w = CInt(w * ratio)
            If w > 4096 Then
                h = CInt(h * (h / w))
                w = 4096
            End If
        End If
        Return dpi
    End Function

    ''' <summary>
    '''リサイズ実行
    ''' </summary>
    ''' <param name="Width">制限寸法(幅)</param>
    ''' <param name="Height">制限寸法(高さ)</param>
    ''' <param name="source">元画像からリサイズするならばTrue</param>
    ''' <returns>実施:True 非実施:False</returns>
    ''' <remarks></remarks>
    Private Function Resizeing(ByVal Width As Long, ByVal Height As Long, ByVal source As Boolean) As Boolean
        Dim trace As String = String.Format("-width {0}, height {1}, source {2}", Width, Height, source)

        Resizeing = False

        ' A missing image shows a message and returns False.
        If Me.CanProcessing() = False Then
            MessageBox.Show("編集可能な画像が読み込まれていません。", "リサイズ実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Function
        End If

        Dim effect As IMAGEKIT7Lib.Effect = Nothing
        Dim replaceHandle As Integer = 0

        Dim sw As New Stopwatch

        Try
            effect = Me.mainImageKit.Effect
            sw.Start()

            With Me.mainImageKit
                .LayerNo = -1
                ' The size limits are checked here, before any backup copy is taken.
                If Width <= 0 OrElse Height <= 0 Then
                    MessageBox.Show("1ピクセルを下回るリサイズは実行できません。", "リサイズ実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Function
                End If

                If Width > 4096 OrElse Height > 4096 Then
                    MessageBox.Show("4096ピクセルを超えるリサイズは実行できません。", "リサイズ実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Function
                End If

                ' A backup of the current image; Finally frees it whether or not the resize
                ' succeeded.
                replaceHandle = Me.CopyHandle(.ImageHandle)

                ' With source True, the resize starts from the unedited copy instead of the
                ' current image.
                If source Then .ImageHandle = Me.CopyHandle(CInt(Me.m_SourceHandle))

                If Not effect.Resize(CInt(Width), CInt(Height), True) Then
                    MessageBox.Show("リサイズ実行時にエラーが発生しました。" & vbCrLf & "エラーコード:" & .ErrorStatus.ToString(), "リサイズ実行エラー", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' A failed resize puts the backup back and redraws.
                    Me.RestoreHandle(replaceHandle)
                    Disp(Me.m_ShowMode, Me.m_ZoomRatio)
                    Exit Function
                End If

                Disp(Me.m_ShowMode, Me.m_ZoomRatio)

            End With

            Resizeing = True
        Catch ex As Exception
            ' An exception also puts the backup back, so the image is left as it was before the
            ' call.
            Me.RestoreHandle(replaceHandle)
            Disp(Me.m_ShowMode, Me.m_ZoomRatio)
        Finally
            Me.ClearHandle(replaceHandle)
            Utils.ReleaseComObject(effect)
            sw.Stop()
        End Try
    End Function

    ''' <summary>
    '''リサイズ実行
    ''' </summary>
    Private Sub ResizeExec()
        Dim ResizeWidth As Long, ResizeHeight As Long

        'リサイズ範囲計算
        GetResizeRegion(ResizeWidth, ResizeHeight, True)

        ' Images already within the limit are skipped, with no message since msgSkip is True.
        If CanResizeRegion(True) Then
            'リサイズ実行
            m_ImageChanged = IsImageChanged() Or DoResize(ResizeWidth, ResizeHeight, (m_SourceResize <> 0))
        End If

    End Sub

    ''' <summary>
    ''' Sizes outside 1 to 4096 return False without a message.
    ''' </summary>
    Private Function DoResize(ByVal Width As Long, ByVal Height As Long, ByVal source As Boolean) As Boolean

        DoResize = False

        'リサイズ可能サイズかチェック
        Try

            With Me.mainImageKit
                .LayerNo = -1

                ' These checks come before the backup is taken, so a refused size changes nothing.
                If Width <= 0 Or Height <= 0 Then Exit Function
                If Width > 4096 Or Height > 4096 Then Exit Function

                ' The backup lets a failed resize be put back.
                Me.m_SafeHandle = CopyHandle(.ImageHandle)

                ' With source True, the resize starts from the unedited copy kept by Open.
                If source Then .ImageHandle = CopyHandle(CInt(Me.m_SourceHandle))

                If Not .Effect.Resize(CInt(Width), CInt(Height), True) Then
                    MsgBox("リサイズ実行時にエラーが発生しました。" & vbCrLf & "エラーコード：" & .ErrorStatus, vbCritical, "リサイズ実行エラー")
                    RestoreHandle(Me.m_SafeHandle)
                    Disp(Me.m_ShowMode, Me.m_ZoomRatio)
                    Exit Function
                End If

                DoResize = True
                Disp(Me.m_ShowMode, Me.m_ZoomRatio)
            End With

        Catch ex As Exception
            If Err.Number <> 0 Then
                MsgBox("リサイズ実行時にエラーが発生しました。" & vbCrLf & Err.Number & vbCrLf & Err.Description, vbCritical, "リサイズ実行エラー")
                RestoreHandle(Me.m_SafeHandle)
                Disp(Me.m_ShowMode, Me.m_ZoomRatio)
            End If
            ClearHandle(m_SafeHandle)
        End Try

    End Function

    ''' <summary>
    ''' 画像が変化しているかを判定する
    ''' </summary>
    ''' <returns>変化している場合True</returns>
    ''' <remarks></remarks>
    Private Function IsImageChanged() As Boolean
        ' True when the flag is set or the ImageKit reports a pending edit; IIf only turns
        ' EditStatus into a Boolean.
        IsImageChanged = Me.m_ImageChanged Or IIf(Not Me.mainImageKit.Edit.EditStatus, False, True)
    End Function

    ''' <summary>
    ''' リサイズ範囲が表示範囲を下回っていないかどうか
    ''' </summary>
    ''' <param name="msgSkip"></param>
    ''' <returns>True:リサイズ可能 False:リサイズ不可</returns>
    ''' <remarks></remarks>
    Private Function CanResizeRegion(Optional ByVal msgSkip As Boolean = False) As Boolean
        CanResizeRegion = False

        With Me.mainImageKit
            .LayerNo = -1

            '制限寸法
            Dim ResizeWidth As Long, ResizeHeight As Long
            Dim FixedSize As String

            Dim SourceWidth As Long, SourceHeight As Long
            Dim arr() As String
            Dim Index As Integer

            ' The size check runs only when the aspect is locked and NotResize is set; in every
            ' other case the resize is allowed.
            If Me.m_AspectResize = 0 And Me.m_NotResize Then
                ' Source size follows the same rule as in GetResizeRegion.
                SourceWidth = CLng(IIf(Me.m_SourceResize = 0, .ImageWidth, Me.m_SourceWidth))
                SourceHeight = CLng(IIf(Me.m_SourceResize = 0, .ImageHeight, Me.m_SourceHeight))

                ' Ratio mode has no limit to compare with, so it is always allowed here.
                If Me.m_SelectResize = 0 Or Me.m_SelectResize = 1 Then
                    If Me.m_SelectResize = 0 Then
                        'サイズの取得
                        arr = Nothing

                        Index = Me.m_FixedSize

                        If Index <= 0 Then
                            Index = 0
                        End If

                        FixedSize = ""

                        Select Case Index
                            Case 0
                                FixedSize = FixedSize_1
                            Case 1
                                FixedSize = FixedSize_2
                            Case 2
                                FixedSize = FixedSize_3
                            Case 3
                                FixedSize = FixedSize_4
                            Case 4
                                FixedSize = FixedSize_5
                            Case 5
                                FixedSize = FixedSize_6
                            Case 6
                                FixedSize = FixedSize_7
                        End Select

                        arr = Split(FixedSize, "×")

                        If arr Is Nothing Then Exit Function

                        If Val(arr(0)) = 0 Or Val(arr(1)) = 0 Then
                            Exit Function
                        End If

                        ResizeWidth = CLng(Val(arr(0)))
                        ResizeHeight = CLng(Val(arr(1)))

                        arr = Nothing
                    Else
                        If Me.m_SpecWidth = 0 Or Me.m_SpecHeight = 0 Then Exit Function

                        ResizeWidth = Me.m_SpecWidth
                        ResizeHeight = Me.m_SpecHeight
                    End If

                    ' Example: a 640×480 image with the 800×600 preset is within both limits, so
                    ' no resize runs; a 1024×480 image exceeds the width and is resized.
                    If SourceWidth <= ResizeWidth And SourceHeight <= ResizeHeight Then
                        If msgSkip Then Exit Function
                        MsgBox("画像サイズが指定されたサイズより小さい為、リサイズは行いません。", _
                               vbCritical, "画像サイズ確認")
                        Exit Function
                    End If
                End If
            End If
        End With

        CanResizeRegion = True
    End Function

    ''' <summary>
    ''' リサイズ範囲を指定された制限寸法に縮小した場合の幅・高さ
    ''' </summary>
    ''' <param name="Width">リサイズ範囲の幅</param>
    ''' <param name="Height">リサイズ範囲の高さ</param>
    ''' <param name="msgSkip"></param>
    ''' <remarks></remarks>
    Private Sub GetResizeRegion(ByRef Width As Long, ByRef Height As Long, Optional ByVal msgSkip As Boolean = False)
        Dim FixedSize As String

        Dim SourceWidth As Long, SourceHeight As Long
        Dim ResizeWidth As Long, ResizeHeight As Long
        Dim AspectLock As Boolean
        Dim arr() As String
        Dim Index As Integer

        With Me.mainImageKit
            ' With SourceResize non-zero, the size stored by Open is used instead of the current
            ' one.
            SourceWidth = CLng(IIf(Me.m_SourceResize = 0, .ImageWidth, Me.m_SourceWidth))
            SourceHeight = CLng(IIf(Me.m_SourceResize = 0, .ImageHeight, Me.m_SourceHeight))
        End With

        '縦横比を固定する？
        AspectLock = CBool(IIf(Me.m_AspectResize = 0, True, False))

        ' A zero size leaves Width and Height unchanged.
        If SourceWidth <= 0 Or SourceHeight <= 0 Then Exit Sub

        Select Case m_SelectResize
            Case 0, 1 '制限寸法
                If Me.m_SelectResize = 0 Then
                    'サイズの取得
                    arr = Nothing

                    ' Negative preset indexes fall back to 320 × 240.
                    Index = Me.m_FixedSize

                    If Index <= 0 Then
                        Index = 0
                    End If

                    FixedSize = ""

                    Select Case Index
                        Case 0
                            FixedSize = FixedSize_1
                        Case 1
                            FixedSize = FixedSize_2
                        Case 2
                            FixedSize = FixedSize_3
                        Case 3
                            FixedSize = FixedSize_4
                        Case 4
                            FixedSize = FixedSize_5
                        Case 5
                            FixedSize = FixedSize_6
                        Case 6
                            FixedSize = FixedSize_7
                    End Select

                    arr = Split(FixedSize, "×")

                    If arr Is Nothing Then
                        If msgSkip Then Exit Sub
                        MsgBox("指定サイズが不正です。", vbCritical, "リサイズエラー")
                        Exit Sub
                    End If

                    ' Val reads the leading number and skips the spaces around the ×, so "800 ×
                    ' 600" gives 800 and 600.
                    If Val(arr(0)) = 0 Or Val(arr(1)) = 0 Then
                        If msgSkip Then Exit Sub
                        MsgBox("指定サイズが不正です。", vbCritical, "リサイズエラー")
                        Exit Sub
                    End If

                    ResizeWidth = CLng(Val(arr(0)))
                    ResizeHeight = CLng(Val(arr(1)))

                    arr = Nothing
                Else
                    If Me.m_SpecWidth = 0 Or Me.m_SpecHeight = 0 Then
                        If msgSkip Then Exit Sub
                        MsgBox("指定サイズが不正です。", vbCritical, "リサイズエラー")
                        Exit Sub
                    End If

                    ResizeWidth = Me.m_SpecWidth
                    ResizeHeight = Me.m_SpecHeight
                End If

                ' Example: 1600×1200 into 800×600 with the aspect locked gives min(0.5, 0.5) =
                ' 0.5, so 800×600; 1200×1600 gives min(0.667, 0.375) = 0.375, so 450×600.
                EnlargeSizeAdjust(SourceWidth, SourceHeight, ResizeWidth, ResizeHeight, Width, Height, AspectLock)
            Case 2 '割合
                ' Example: a ratio of 0.5 on 1600×1200 gives 800×600.
                Width = CLng(SourceWidth * Me.m_RatioSize)
                Height = CLng(SourceHeight * Me.m_RatioSize)
        End Select

    End Sub

    ''' <summary>
    ''' 拡大・縮小するサイズを計算する
    ''' </summary>
    ''' <param name="originWidth">元画像の幅</param>
    ''' <param name="originHeight">元画像の高さ</param>
    ''' <param name="regionWidth">領域の幅</param>
    ''' <param name="regionHeight">領域の高さ</param>
    ''' <param name="enlargeWidth">変更後の幅</param>
    ''' <param name="enlargeHeight">変更後の高さ</param>
    ''' <param name="AspectLock">アスペクト比を維持するならばTrue</param>
    ''' <remarks></remarks>
    Public Sub EnlargeSizeAdjust(ByVal originWidth As Long, ByVal originHeight As Long, _
                                   ByVal regionWidth As Long, ByVal regionHeight As Long, _
                                   ByRef enlargeWidth As Long, ByRef enlargeHeight As Long, _
                                   ByVal AspectLock As Boolean)
        'アスペクト比を残すのであれば
        If AspectLock Then
            Dim scaleWidth As Double, scaleHeight As Double, ratio As Double
            '領域とサイズの比を計算する
            scaleWidth = CDbl(regionWidth / originWidth)
            scaleHeight = CDbl(regionHeight / originHeight)
            '領域に収まるよう小さい方の比率を採用する
            ratio = Math.Min(scaleWidth, scaleHeight)
            ' CLng rounds to the nearest whole number, with halves going to the even number.
            enlargeWidth = CLng(ratio * originWidth)
            enlargeHeight = CLng(ratio * originHeight)
        Else '残さない場合は領域のサイズを返す
            enlargeWidth = regionWidth
            enlargeHeight = regionHeight
        End If
    End Sub

    ''' <summary>
    ''' 透かし実行
    ''' </summary>
    Private Sub SecretExec()
        ' The box is placed on the image as it is now, after any resize.
        Me.SetSecretAlign()

        ' Or does not short-circuit in VB, so DoSecret runs even when IsImageChanged is already
        ' True.
        Me.m_ImageChanged = Me.IsImageChanged() Or Me.DoSecret()

        ' Rectangle drawing is turned off again, which turns mouse dragging back on.
        Me.SetRectDrawEnabled(False)
    End Sub

    ''' <summary>
    ''' 透かし範囲をセットする
    ''' </summary>
    Private Sub SetSecretAlign()
        Dim Width As Long, Height As Long

        With Me.mainImageKit
            If Me.m_SecretAlign = 0 Then
                Me.SetRectDrawEnabled(True)

                ' The box covers the whole image.
                .RectLeft = 0 : .RectTop = 0 : .RectRight = .ImageWidth : .RectBottom = .ImageHeight

                ' RectDrawFix is turned on only for the whole-image box.
                Me.SetRectDrawEnabled(True, True)
            Else
                Me.SetRectDrawEnabled(True)

                ' Example: a 100×100 box on an 80×300 image becomes 80×100.
                Width = CLng(IIf(.ImageWidth > Me.m_SecretAlignWidth, Me.m_SecretAlignWidth, .ImageWidth))
                Height = CLng(IIf(.ImageHeight > Me.m_SecretAlignHeight, Me.m_SecretAlignHeight, .ImageHeight))

                Select Case Me.m_SecretAlignPos
                    Case 0
                        .RectLeft = 0 : .RectTop = 0
                        .RectRight = CInt(.RectLeft + Width) : .RectBottom = CInt(.RectTop + Height)
                    Case 1
                        ' Example: an image 1000 wide with a box 100 wide gives left 450 and right
                        ' 550.
                        .RectLeft = CInt((.ImageWidth - Width) / 2) : .RectTop = 0
                        .RectRight = CInt(.RectLeft + Width) : .RectBottom = CInt(.RectTop + Height)
                    Case 2
                        .RectLeft = CInt(.ImageWidth - Width) : .RectTop = 0
                        .RectRight = .ImageWidth : .RectBottom = CInt(.RectTop + Height)
                    Case 3
                        .RectLeft = 0 : .RectTop = CInt((.ImageHeight - Height) / 2)
                        .RectRight = CInt(.RectLeft + Width) : .RectBottom = CInt(.RectTop + Height)
                    Case 4
                        .RectLeft = CInt((.ImageWidth - Width) / 2) : .RectTop = CInt((.ImageHeight - Height) / 2)
                        .RectRight = CInt(.RectLeft + Width) : .RectBottom = CInt(.RectTop + Height)
                    Case 5
                        .RectLeft = CInt(.ImageWidth - Width) : .RectTop = CInt((.ImageHeight - Height) / 2)
                        .RectRight = .ImageWidth
                        .RectBottom = CInt(.RectTop + Height)
                    Case 6
                        ' Bottom row: the box ends at the image bottom edge.
                        .RectLeft = 0 : .RectTop = CInt(.ImageHeight - Height)
                        .RectRight = CInt(.RectLeft + Width) : .RectBottom = .ImageHeight
                    Case 7
                        .RectLeft = CInt((.ImageWidth - Width) / 2) : .RectTop = CInt(.ImageHeight - Height)
                        .RectRight = CInt(.RectLeft + Width) : .RectBottom = .ImageHeight
                    Case 8
                        .RectLeft = CInt(.ImageWidth - Width) : .RectTop = CInt(.ImageHeight - Height)
                        .RectRight = .ImageWidth : .RectBottom = .ImageHeight
                End Select
            End If
        End With
    End Sub

    ''' <summary>
    ''' While rectangle drawing is on, mouse dragging of the image is off, and the reverse.
    ''' </summary>
    Private Sub SetRectDrawEnabled(ByVal flg As Boolean, Optional ByVal flg2 As Boolean = False)
        With Me.mainImageKit
            ' RectDrawFix is set on every call, so it returns to False unless flg2 is passed.
            .RectDraw = flg
            .RectDrawFix = flg2
            .MouseDragImage = Not flg
        End With
    End Sub
    ''' <summary>
    '''透かし実行
    ''' </summary>
    Private Function DoSecret() As Boolean
        DoSecret = False
        Try

            With Me.mainImageKit
                .LayerNo = -1

                ' A zero right or bottom edge means no box was set.
                If .RectRight = 0 Or .RectBottom = 0 Then
                    MsgBox("電子透かしを実行する為の領域が選択されていません。", vbCritical, "電子透かし実行エラー")
                    Exit Function
                End If

                ' Zero width or zero height also counts as no box.
                If .RectLeft - .RectRight = 0 Or .RectTop - .RectBottom = 0 Then
                    MsgBox("電子透かしを実行する為の領域が選択されていません。", vbCritical, "電子透かし実行エラー")
                    Exit Function
                End If

                If Trim(m_SecretString) = "" Then
                    MsgBox("透かし文字を入力してください。", vbCritical, "電子透かし実行エラー")
                    Exit Function
                End If

                Dim Result As Boolean, SecretString As String
                Dim SecretOpacity As Long, SecretRatio As Integer
                Dim fnt As System.Drawing.Font

                ' The backup lets a failed pass put the image back as it was before the first
                ' pass.
                Me.m_SafeHandle = CopyHandle(.ImageHandle)

                SecretString = Me.m_SecretString

                ' The opacity percent maps onto 0 to 20 with truncation: 30 gives 6 and 99
                ' gives 19.
                SecretOpacity = CLng(Fix(Me.m_SecretOpacity / 100 * 20))

                ' Border 0 passes the opacity value negated.
                If Me.m_SecretBorder = 0 Then SecretOpacity = -1 * SecretOpacity

                fnt = m_SecretFont

                ' The same call runs twelve times. A failure in any pass restores the image
                ' from before the first pass.
                For SecretRatio = 1 To 12
                    ' The font size is passed as a Short, so a fractional size is rounded.
                    Result = .Effect.SetSecretImage(.ImageHandle, 0, SecretString, _
                                 fnt.Name, CShort(fnt.Size), fnt.Bold, fnt.Italic, _
                                 fnt.Underline, fnt.Strikeout, 0, 0, CInt(SecretOpacity), .RectLeft, .RectTop, .RectRight, .RectBottom)

                    If Not Result Then
                        MsgBox("電子透かし実行時にエラーが発生しました。" & vbCrLf & _
                               "エラーコード：" & .ErrorStatus, vbCritical, "電子透かし実行エラー")
                        Call RestoreHandle(Me.m_SafeHandle)
                        Disp(Me.m_ShowMode, Me.m_ZoomRatio)
                        Exit Function
                    End If
                Next

                ' Reached only after all twelve passes succeed.
                DoSecret = True
                Disp(Me.m_ShowMode, Me.m_ZoomRatio)

            End With

        Catch ex As Exception
            If Err.Number <> 0 Then
                Call RestoreHandle(Me.m_SafeHandle)
                Disp(Me.m_ShowMode, Me.m_ZoomRatio)
            End If
        Finally
            ' The backup is freed on every path, including success.
            Call ClearHandle(Me.m_SafeHandle)
        End Try

    End Function

    ''' <summary>
    ''' 指定されたパラメータで画像を保存して拡張処理を行う
    ''' </summary>
    ''' <param name="FileName">保存するファイルの名前</param>
    ''' <param name="param">保存に適用するパラメータ</param>
    ''' <param name="SaveType">処理されたJpeg画像の保存先(savFileならばFileに保存、savRawDataならばImageHandleRawDataに保存)</param>
    ''' <returns>Bool 成否</returns>
    ''' <remarks></remarks>
    Private Function DoSaveExtend(ByVal FileName As String, ByRef param As JpegParam, _
                                  Optional ByVal SaveType As SaveImageDevice = SaveImageDevice.savFile) As Boolean
        Dim JpegQuality As Integer

        DoSaveExtend = False

        With Me.mainImageKit
            .LayerNo = -1

            ' An empty file name with savFile returns False in both branches.
            If FileName = "" And SaveType = SaveImageDevice.savFile Then
                If .ImageHandle = 0 Or .ImageKind = IMAGEKIT7Lib.ImageKindConstants.kindEmpty Then
                    Exit Function
                Else
                    If FileName = "" Then Exit Function
                End If
            End If
        End With

        ' Quality priority saves once with the configured quality.
        If param.Priority = JpegParam.SavePriority.Quality Then
            '画質優先ならばJpeg品質は固定
            If Not DoSave(FileName, param.JpegQuantum, param.JpegSubsamp, param.JpegProgressive, SaveType) Then Exit Function
        Else
            'ファイルサイズ優先ならばファイルサイズの上限に収まる
            'できるだけ品質のいい値を求めて下記の処理で保存
            JpegQuality = Me.GetBestJpegQuality(Me.m_temporaryFile, param.JpegFileSize, param.JpegSubsamp, param.JpegProgressive)

            ' 0 means even quality 1 is too large, or an encode failed.
            If JpegQuality > 0 Then
                If Not Me.DoSave(FileName, JpegQuality, param.JpegSubsamp, param.JpegProgressive) Then
                    Exit Function
                End If
            Else
                MsgBox("指定のファイルサイズに保存できません。" & vbCrLf & "画質を指定して保存するか、画像サイズを小さくしてください。", vbCritical, "ファイルセーブエラー")
                Exit Function
            End If

        End If

        DoSaveExtend = True

    End Function

    ''' <summary>
    ''' 指定されたパラメータで画像を保存する
    ''' </summary>
    ''' <param name="FileName">保存するファイルの名前</param>
    ''' <param name="JpegQuality">JPEG画質(Jpeg Quantum)</param>
    ''' <param name="JpegSubsamp">圧縮方法</param>
    ''' <param name="JpegProgressive">プログレッシブ方式で保存</param>
    ''' <param name="SaveType">処理されたJpeg画像の保存先(savFileならばFileに保存、savRawDataならばImageHandleRawDataに保存)</param>
    ''' <returns>Bool 成否</returns>
    ''' <remarks></remarks>
    Private Function DoSave(ByVal FileName As String, ByVal JpegQuality As Integer, _
                                ByVal JpegSubsamp As Integer, ByVal JpegProgressive As Integer, _
                                Optional ByVal SaveType As SaveImageDevice = SaveImageDevice.savFile) As Boolean
        Dim SaveFileOption As IMAGEKIT7Lib.SaveFileConstants

        DoSave = False

        With Me.mainImageKit
            .LayerNo = -1
            ' No image means nothing to save.
            If .ImageHandle = 0 Or .ImageKind = IMAGEKIT7Lib.ImageKindConstants.kindEmpty Then Exit Function
            ' Only true-colour images are saved; other kinds return False.
            If .ImageKind = IMAGEKIT7Lib.ImageKindConstants.kindTrueColor Then
                If .BitCount <> 24 Then
                    If Not .Effect.ConvertColor(24, False, False, 128) Then Exit Function
                End If

                .File.FileName = FileName
                ' The quality is narrowed to a Short for the ImageKit.
                .File.JpegQuality = CShort(JpegQuality)

                ' Values other than 0, 1 and 2 keep the subsampling already set on the file
                ' object.
                If JpegSubsamp = 0 Then
                    .File.JpegSubsamp = IMAGEKIT7Lib.JpegSubsampConstants.subsamp411
                ElseIf JpegSubsamp = 1 Then
                    .File.JpegSubsamp = IMAGEKIT7Lib.JpegSubsampConstants.subsamp422
                ElseIf JpegSubsamp = 2 Then
                    .File.JpegSubsamp = IMAGEKIT7Lib.JpegSubsampConstants.subsamp444
                End If

                ' 0 saves baseline JPEG; any other value saves progressive.
                SaveFileOption = CInt(IIf(JpegProgressive = 0, IMAGEKIT7Lib.SaveFileConstants.saveJpegStd, IMAGEKIT7Lib.SaveFileConstants.saveJpegProgressive))

                If SaveType = SaveImageDevice.savFile Then
                    ' savFile writes to FileName; any other value encodes into the memory buffer
                    ' that GetBestJpegQuality reads.
                    If Not .File.SaveFile(SaveFileOption) Then Exit Function
                Else
                    If Not .File.SaveFileMem(SaveFileOption) Then Exit Function
                End If
                SaveFileOption = IMAGEKIT7Lib.SaveFileConstants.saveImageKit

                DoSave = True

            End If
        End With
    End Function

    ''' <summary>
    ''' Tries quality 100 down to 1, encoding to memory each time, and returns the first quality
    ''' that fits within FileSize × 1000 bytes. For example, a limit of 100 allows 100,000
    ''' bytes. Returns 0 when nothing fits or an encode fails. The worst case is 100 encodes.
    ''' </summary>
    Private Function GetBestJpegQuality(ByVal FileName As String, ByVal FileSize As Long, ByVal JpegSubsamp As Integer, ByVal JpegProgressive As Integer) As Integer
        Dim bestQuality As Integer

        GetBestJpegQuality = 0

        With Me.mainImageKit
            .LayerNo = -1
            If .ImageHandle = 0 Or .ImageKind = IMAGEKIT7Lib.ImageKindConstants.kindEmpty Then Exit Function
            ' Quality 100 is tried first, so the highest quality that fits wins.
            For bestQuality = 100 To 1 Step -1
                ' The previous trial's memory buffer is freed before each encode.
                Me.ClearHandle(.File.ImageHandleRawData)

                If Not Me.DoSave(FileName, bestQuality, JpegSubsamp, JpegProgressive, SaveImageDevice.savRawData) Then
                    Exit Function
                End If

                ' The comparison is at or below, so an encode of exactly FileSize × 1000 bytes is
                ' accepted.
                If .File.ImageHandleRawDataSize <= (FileSize * 1000) Then
                    GetBestJpegQuality = bestQuality
                    Exit For
                End If
            Next bestQuality
        End With
    End Function

    ''' <summary>
    ''' Slots 1, 2, 11 and 12 are floor plans, and slots 4 to 8 and 13 to 27 are photos. Every
    ''' other slot, including 3, 9 and 10, gets Photo21Comment.
    ''' </summary>
    Private Function GetCommentData(ByVal index As Long, ByVal par As CommentParam) As String
        ' The slot numbers match the ini key suffixes read by ImageCommentRead, so slot 4 gets the
        ' value from key _4 and the fallback reads key _28.
        Select Case index
            Case 1
                Return par.Madori1Comment
            Case 2
                Return par.Madori2Comment

            Case 11
                Return par.Madori3Comment
            Case 12
                Return par.Madori4Comment

            Case 4
                Return par.Photo1Comment
            Case 5
                Return par.Photo2Comment
            Case 6
                Return par.Photo3Comment
            Case 7
                Return par.Photo4Comment
            Case 8
                Return par.Photo5Comment
            Case 13
                Return par.Photo6Comment
            Case 14
                Return par.Photo7Comment
            Case 15
                Return par.Photo8Comment
            Case 16
                Return par.Photo9Comment
            Case 17
                Return par.Photo10Comment
            Case 18
                Return par.Photo11Comment
            Case 19
                Return par.Photo12Comment
            Case 20
                Return par.Photo13Comment
            Case 21
                Return par.Photo14Comment
            Case 22
                Return par.Photo15Comment
            Case 23
                Return par.Photo16Comment
            Case 24
                Return par.Photo17Comment
            Case 25
                Return par.Photo18Comment
            Case 26
                Return par.Photo19Comment
            Case 27
                Return par.Photo20Comment
            Case Else
                Return par.Photo21Comment
        End Select
    End Function

    ''' <summary>
    ''' 保存設定データの取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ImageIniSettings()
        ' One IniProfile serves all six readers and is disposed at the end; the readers add to
        ' m_saveParams and m_CommentParams and fill the mode arrays.
        Using winfo As New IniProfile(DefineCommon._SystemDataFile)
            ''画像の挿入・リネーム・再生成を行う場合の処理設定読み込み処理 start
            'jpegオプションデータのロードしクラス化（格納)
            SaveOptionRead(winfo)
            'リサイズデータのロードしクラス化（格納)
            ResizeRead(winfo)
            '透かしデータのロードしクラス化（格納)
            secretOptionRead(winfo)
            '自動挿入時コメントの取得
            ImageCommentRead(winfo)
            'リサイズモード情報を取得 (取得順：管理名Index)
            ResizeModeRead(winfo)
            '透かしモードの情報を取得(取得順：管理名Index)
            SecredModeRead(winfo)

            ''画像の挿入・リネーム・再生成を行う場合の処理設定読み込み処理 end
        End Using

    End Sub

    ''' <summary>
    ''' jpegオプションデータのロード
    ''' </summary>
    ''' <param name="profile"></param>
    ''' <remarks></remarks>
    Private Sub SaveOptionRead(ByVal profile As IniProfile)
        Dim ePictMast As DefineCommon.PICTMAST_GROUP
        Dim par As JpegParam
        Dim AppName As String = String.Empty

        Try

            With profile
                'jpegデータを読み込む
                .ApplicationName = "ImageProperty"
                ' The loop runs from pictMaster up to and including pictFloor.
                ePictMast = DefineCommon.PICTMAST_GROUP.pictMaster
                Do
                    par = New JpegParam
                    ' The master entry is stored under the fixed key MASTER.
                    If ePictMast = DefineCommon.PICTMAST_GROUP.pictMaster Then
                        par.Key = "MASTER"
                        par.Name = ""
                    ElseIf ePictMast = DefineCommon.PICTMAST_GROUP.pictZumen Or ePictMast = DefineCommon.PICTMAST_GROUP.pictMovie Then
                        par = Nothing
                    Else
                        par.Key = "PARAMS" & ePictMast
                        par.Name = CStr(ePictMast)
                        .KeyName = "JpegParamsApplied" & ePictMast
                        ' JpegParamsApplied 0 leaves AppName empty; any other value sets it to the
                        ' group name.
                        If .GetInteger(0) = 0 Then
                            AppName = ""
                        Else
                            AppName = par.Name
                        End If
                    End If
                    If Not par Is Nothing Then
                        ' ApplicationName stays ImageProperty for every group, so all groups read
                        ' the same key names and get the same values.
                        .KeyName = "SavePriority"
                        ' Defaults: priority 1, quality 75, size limit 100 (in units of 1000
                        ' bytes), progressive off, subsampling 2.
                        par.Priority = CType(.GetInteger(1), JpegParam.SavePriority)
                        .KeyName = "JpegQuantum"
                        par.JpegQuantum = .GetInteger(75)
                        .KeyName = "JpegFileSize"
                        par.JpegFileSize = .GetInteger(100)
                        .KeyName = "JpegFileSizeUpperLimit"
                        par.JpegFileSizeUpperLimit = .GetBoolean(False)
                        .KeyName = "JpegProgressive"
                        par.JpegProgressive = .GetBoolean(False)
                        .KeyName = "JpegSubsamp"
                        par.JpegSubsamp = CType(.GetInteger(2), IMAGEKIT7Lib.JpegSubsampConstants)
                        ' Subsampling is always forced to 4:4:4, whatever the ini says.
                        If par.JpegSubsamp <> IMAGEKIT7Lib.JpegSubsampConstants.subsamp444 Then
                            par.JpegSubsamp = IMAGEKIT7Lib.JpegSubsampConstants.subsamp444
                        End If
                        ' Collection.Add throws when the key is already present, so each group is
                        ' stored only once per read.
                        m_saveParams.Add(par, par.Key)

                        ' Writes JpegParamsApplied = 1 back to the ini for each group value
                        ' above -1.
                        If ePictMast > -1 Then
                            .KeyName = "JpegParamsApplied" & ePictMast
                            .SetString("1")
                        End If

                    End If
                    ' The group value steps up by one each pass.
                    ePictMast = ePictMast + 1
                Loop While ePictMast <= DefineCommon.PICTMAST_GROUP.pictFloor
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' リサイズデータのロード
    ''' </summary>
    ''' <param name="profile"></param>
    ''' <remarks></remarks>
    Private Sub ResizeRead(ByVal profile As IniProfile)
        Dim iNotResize As Integer = 0

        Try
            With profile
                'ImageResizeを読み込む
                .ApplicationName = "ImageProperty"
                .KeyName = "AspectResize"
                'アスペクト固定
                m_AspectResize = .GetInteger(0)
                .KeyName = "NotResize"
                ' The default of 1 sets m_NotResize to True.
                iNotResize = .GetInteger(1)
                If iNotResize = 0 Then
                    m_NotResize = False
                Else
                    m_NotResize = True
                End If
                'サイズ固定
                .KeyName = "SelectResize"
                ' The default of 1 selects the width and height limits, which default to 640 by
                ' 640.
                m_SelectResize = .GetInteger(1)
                '固定
                .KeyName = "FixedSize"
                m_FixedSize = .GetInteger(0)
                '数値
                .KeyName = "SpecWidth"
                m_SpecWidth = .GetInteger(640)
                .KeyName = "SpecHeight"
                m_SpecHeight = .GetInteger(640)
                .KeyName = "RatioSize"
                ' CDec parses the text with the current culture, so the ini value must use that
                ' culture's decimal mark.
                m_RatioSize = CDec(.GetString("1.0"))
                .KeyName = "SourceResize"
                ' The default of 1 makes resizes start from the unedited copy.
                m_SourceResize = .GetInteger(1)
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 透かしデータのロード
    ''' </summary>
    ''' <param name="profile"></param>
    ''' <remarks></remarks>
    Private Sub secretOptionRead(ByVal profile As IniProfile)
        Try
            With profile
                'ImageSecretを読み込む
                .ApplicationName = "ImageProperty"
                .KeyName = "FontName"
                Dim FontName As String = .GetString("ＭＳ ゴシック")
                .KeyName = "FontSize"
                Dim FontSize As Integer = .GetInteger(9)
                Dim style As FontStyle = FontStyle.Regular
                .KeyName = "FontBold"
                ' Each style key that reads True adds its flag to the style.
                If .GetBoolean(False) Then style = style Or FontStyle.Bold
                .KeyName = "FontItalic"
                If .GetBoolean(False) Then style = style Or FontStyle.Italic
                .KeyName = "FontUnderline"
                If .GetBoolean(False) Then style = style Or FontStyle.Underline
                .KeyName = "FontStrikeOut"
                If .GetBoolean(False) Then style = style Or FontStyle.Strikeout

                ' A new font is built each time the settings are read.
                m_SecretFont = New Font(FontName, FontSize, style)
                .KeyName = "SecretString"
                m_SecretString = .GetString(String.Empty)
                .KeyName = "SecretOpacity"
                ' Defaults: opacity 30, border 0, whole-image box, position 0, box 100 by 100.
                m_SecretOpacity = .GetInteger(30)
                .KeyName = "SecretBorder"
                m_SecretBorder = .GetInteger(0)
                .KeyName = "SecretAlign"
                m_SecretAlign = .GetInteger(0)
                .KeyName = "SecretAlignPos"
                m_SecretAlignPos = .GetInteger(0)
                .KeyName = "SecretAlignWidth"
                m_SecretAlignWidth = .GetInteger(100)
                .KeyName = "SecretAlignHeight"
                m_SecretAlignHeight = .GetInteger(100)
            End With
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 個々のコメントを取得する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ImageCommentRead(ByVal profile As IniProfile)
        Dim CmPar As CommentParam
        Dim strOptionName As String = String.Empty
        Dim syurui As DefineCommon.MEMBER_GROUP

        With profile
            ' All caption keys are read from the DefaultEasyComment section.
            .ApplicationName = "DefaultEasyComment"

            For syurui = DefineCommon.MEMBER_GROUP.Member_Kodate To DefineCommon.MEMBER_GROUP.Member_Tateichi

                Select Case syurui
                    Case DefineCommon.MEMBER_GROUP.Member_Kodate
                        strOptionName = "_" & DefineCommon._ID_SYUBETU_KODATE '戸建て
                    Case DefineCommon.MEMBER_GROUP.Member_Mansyon
                        strOptionName = "_" & DefineCommon._ID_SYUBETU_MANSYON 'マンション
                    Case DefineCommon.MEMBER_GROUP.Member_Tochi
                        strOptionName = "_" & DefineCommon._ID_SYUBETU_TOCHI '土地
                    Case DefineCommon.MEMBER_GROUP.Member_Tatezen
                        strOptionName = "_" & DefineCommon._ID_SYUBETU_TATEZEN
                    Case DefineCommon.MEMBER_GROUP.Member_Tateichi
                        strOptionName = "_" & DefineCommon._ID_SYUBETU_TATEICHI
                End Select

                CmPar = New CommentParam()
                ' The key matches the one DropImageWrite and ImageRecordWrite build from the
                ' property kind.
                CmPar.Key = "SYUBETU" & syurui
                CmPar.Name = CStr(syurui)

                ' Key names are ImageDef, the kind suffix and the slot number; for example, slot 4
                ' reads ImageDef + "_" + the kind ID + "_4".
                .KeyName = "ImageDef" & strOptionName & "_1"
                CmPar.Madori1Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_2"
                CmPar.Madori2Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_11"
                CmPar.Madori3Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_12"
                CmPar.Madori4Comment = .GetString("")


                .KeyName = "ImageDef" & strOptionName & "_4"
                CmPar.Photo1Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_5"
                CmPar.Photo2Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_6"
                CmPar.Photo3Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_7"
                CmPar.Photo4Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_8"
                CmPar.Photo5Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_13"
                CmPar.Photo6Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_14"
                CmPar.Photo7Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_15"
                CmPar.Photo8Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_16"
                CmPar.Photo9Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_17"
                CmPar.Photo10Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_18"
                CmPar.Photo11Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_19"
                CmPar.Photo12Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_20"
                CmPar.Photo13Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_21"
                CmPar.Photo14Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_22"
                CmPar.Photo15Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_23"
                CmPar.Photo16Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_24"
                CmPar.Photo17Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_25"
                CmPar.Photo18Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_26"
                CmPar.Photo19Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_27"
                CmPar.Photo20Comment = .GetString("")

                .KeyName = "ImageDef" & strOptionName & "_28"
                CmPar.Photo21Comment = .GetString("")


                ' Collection keys must be unique, so each kind is stored once per read.
                m_CommentParams.Add(CmPar, CmPar.Key)

            Next

        End With

    End Sub

    ''' <summary>
    ''' リサイズモード情報読み込み処理
    ''' </summary>
    ''' <param name="profile"></param>
    ''' <remarks></remarks>
    Private Sub ResizeModeRead(ByVal profile As IniProfile)
        Dim i As Integer = 0
        Dim iP As Integer = 0

        With profile
            .ApplicationName = "ResizeSet"
            ' Slots 0 to ControlImageCount are read, which covers every index PictureMaker can
            ' use.
            For i = 0 To CInt(DefineCommon.gImageObj.ControlImageCount)
                iP = DefineCommon.gImageObj.Photo_GroupGet(i)
                ' Slots whose group is 3 or 5 are skipped and get no entry of their own.
                If iP <> 3 And iP <> 5 Then
                    .KeyName = "ResSet" & i
                    ' ReDim Preserve grows the array to index i and keeps the earlier values.
                    ReDim Preserve m_ResizeMode(i)
                    ' The default of 0 leaves resizing off for the slot.
                    m_ResizeMode(i) = .GetInteger(0)
                End If
            Next i
        End With
    End Sub

    ''' <summary>
    ''' 透かしモードの情報を取得
    ''' </summary>
    ''' <param name="profile"></param>
    ''' <remarks></remarks>
    Private Sub SecredModeRead(ByVal profile As IniProfile)
        Dim i As Integer = 0
        Dim iP As Integer = 0

        With profile
            .ApplicationName = "SecretSet"
            For i = 0 To CInt(DefineCommon.gImageObj.ControlImageCount)
                iP = DefineCommon.gImageObj.Photo_GroupGet(i)
                ' The same skip rule as ResizeModeRead, so both arrays cover the same slots.
                If iP <> 3 And iP <> 5 Then
                    .KeyName = "Set" & i
                    ReDim Preserve m_SecretMode(i)
                    ' The default of 0 leaves the watermark off for the slot.
                    m_SecretMode(i) = .GetInteger(0)
                End If
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Applies the edited visibility and member flag to every slot in ChangeNumber. Captions
    ''' are applied as well unless AllSelect is set. A file moves to the folder for the new
    ''' flags only when its path changes.
    ''' </summary>
    Public Function ChangeImageDatas() As Boolean
        Dim RetFlg As Boolean = False

        If _ChangeNumber Is Nothing Then
            Return False
        End If

        Dim dbMImage As New DBImage
        Dim dtData As New DataTable
        Dim updateNumber As Long = 0
        Dim HPOpen As Boolean = False
        Dim iMember As Integer = 0
        Dim strFolderPath As String = String.Empty

        Try
            'フォルダがない場合, フォルダを作成します
            If System.IO.Directory.Exists(DefineCommon._ImageTempDirectory & DefineCommon.PREVIEW_FOLDER) = False Then
                System.IO.Directory.CreateDirectory(DefineCommon._ImageTempDirectory & DefineCommon.PREVIEW_FOLDER)
            End If

            'フォルダがない場合, フォルダを作成します
            If System.IO.Directory.Exists(DefineCommon._ImageTempDirectory & DefineCommon.MOVE_FOLDER) = False Then
                System.IO.Directory.CreateDirectory(DefineCommon._ImageTempDirectory & DefineCommon.MOVE_FOLDER)
            End If

            If System.IO.Directory.Exists(DefineCommon._ImageTempDirectory & DefineCommon.PLANMOVE_FOLDER) = False Then
                System.IO.Directory.CreateDirectory(DefineCommon._ImageTempDirectory & DefineCommon.PLANMOVE_FOLDER)
            End If

            ' Each slot is handled on its own, so a failure part way leaves the earlier slots
            ' changed.
            For ecount As Integer = 0 To _ChangeNumber.Length - 1
                Dim dmi As New MstImageInfo()

                ' The slot is mapped to its DB order to find the row.
                updateNumber = DefineCommon.gImageObj.Photo_OrderNumber(CLng(_ChangeNumber(ecount)))

                dtData = dbMImage.GetSelectImageData(DefineCommon._ImageSelectMode, updateNumber)
                InfoBoxWrite(dtData, dmi)

                '変更前の情報
                Dim MoveBeforeFilePath As String = String.Empty
                Dim MovebeforeGuidPath As String = String.Empty
                Dim strGuidFilename As String = String.Empty
                '変更後の情報
                Dim MoveAfterFilePath As String = String.Empty
                Dim strDeleFilePath As String = String.Empty

                With dmi
                    ' The current path comes from the flags stored in the row, which mark where
                    ' the file sits now.
                    If .ImageEOF = 1 Then
                        If .ImageMastHpOpen = 0 Then
                            HPOpen = False
                        Else
                            HPOpen = True
                        End If
                        iMember = .ImageMastMember

                        MoveBeforeFilePath = DefineCommon.gImageObj.ImagePath(CLng(DefineCommon._DreamBukkenNo), CLng(_ChangeNumber(ecount)), DefineCommon._DreamBukkenClass, HPOpen, iMember)
                        strDeleFilePath = m_shlw.VBStripPath(MoveBeforeFilePath)
                        strGuidFilename = System.Guid.NewGuid().ToString()
                        ' A GUID prefix keeps the stash apart from other stashed files with the
                        ' same name.
                        MovebeforeGuidPath = DefineCommon._ImageTempDirectory & DefineCommon.MOVE_FOLDER & strGuidFilename & strDeleFilePath
                    End If
                End With

                '変更後の公開設定で保存先を決定
                If _ImageHpOpen = False Then
                    HPOpen = False
                Else
                    HPOpen = True
                End If
                iMember = _ImageMember

                ' Only the flags change, so the slot in the path stays the same.
                MoveAfterFilePath = DefineCommon.gImageObj.ImagePath(CLng(DefineCommon._DreamBukkenNo), CLng(_ChangeNumber(ecount)), DefineCommon._DreamBukkenClass, HPOpen, iMember)
                strFolderPath = DefineCommon.gImageObj.PhotoFolderPath(CLng(DefineCommon._DreamBukkenNo), CLng(_ChangeNumber(ecount)), DefineCommon._DreamBukkenClass, HPOpen, iMember)
                strDeleFilePath = m_shlw.VBStripPath(MoveAfterFilePath)

                ' Uses the same stash, clear and move order as the swap. The target path may
                ' already hold a file, and that file is removed before the stashed copy is
                ' moved in.
                If Not MoveBeforeFilePath Like MoveAfterFilePath Then
                    '退避
                    If MoveBeforeFilePath <> "" Then
                        If IO.File.Exists(MoveBeforeFilePath) = True Then
                            ' The copy runs before the delete, so if the copy throws the original
                            ' stays where it was.
                            IO.File.Copy(MoveBeforeFilePath, MovebeforeGuidPath)
                            IO.File.Delete(MoveBeforeFilePath)
                        End If
                    End If

                    '移動先を空ける
                    If MoveAfterFilePath <> "" Then
                        If IO.File.Exists(MoveAfterFilePath) = True Then
                            IO.File.Delete(MoveAfterFilePath)
                        End If
                    End If

                    '移動先へ作成
                    If MovebeforeGuidPath <> "" Then
                        If IO.Directory.Exists(strFolderPath) = False Then
                            IO.Directory.CreateDirectory(strFolderPath)
                        End If
                        If IO.File.Exists(MovebeforeGuidPath) = True Then
                            IO.File.Move(MovebeforeGuidPath, MoveAfterFilePath)
                            ' File.Move keeps the old write time, so it is set to now.
                            IO.File.SetLastWriteTime(MoveAfterFilePath, Date.Now)
                        End If
                    End If
                End If

                'DB更新処理
                If dmi.ImageEOF = 1 Then
                    updateNumber = DefineCommon.gImageObj.Photo_OrderNumber(CLng(_ChangeNumber(ecount)))
                    'コメントの変更がある場合
                    If _AllSelect = False Then
                        dmi.ImageMastComment = _Comment
                        dmi.ImageMastEasyComment = _EasyComment
                    End If
                    If _ImageHpOpen = True Then
                        dmi.ImageMastHpOpen = 1
                    Else
                        dmi.ImageMastHpOpen = 0
                    End If
                    dmi.ImageMastMember = _ImageMember
                    ' Updates the row read at the start of this iteration, with the edited values.
                    dbMImage.UpdateImageData(dmi)
                End If

            Next ecount

            RetFlg = True

        Catch ex As Exception
            Throw ex

        Finally

            dbMImage.DBClose()
            dbMImage.Dispose()
            dbMImage = Nothing

        End Try

        Return RetFlg
    End Function

    ''' <summary>
    ''' 画像ファイル編集時に登録する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ImageRecordWrite(Optional ByVal alladdflg As Boolean = False)
        'コメント設定の読み込み
        Using winfo As New IniProfile(DefineCommon._SystemDataFile)
            ' Captions are read here because a new row may need the ini default caption.
            Me.ImageCommentRead(winfo)
        End Using
        '処理のインスタンスを生成
        Dim dbMImage As New DBImage
        Dim dtData As New DataTable

        Dim gazouid As Long = 0
        Dim gazouorder As Long = 0
        ' The slot gives the group and the order that identify the row.
        gazouid = DefineCommon.gImageObj.Photo_GroupGet(_index)
        gazouorder = DefineCommon.gImageObj.Photo_OrderNumber(_index)
        Try
            '添付情報データの取得
            dtData = dbMImage.GetSelectImageData(gazouid, gazouorder)

            Dim madori As MstImageInfo = New MstImageInfo()

            With madori
                ' With several rows, the ID of the last row is used.
                If dtData.Rows.Count <> 0 Then
                    For Each Row As DataRow In dtData.Rows
                        .ImageMastID = CLng(Row("ID").ToString())
                        .ImageMastBukkenNo = CLng(DefineCommon._DreamBukkenNo)
                        .ImageMastSyurui = CInt(gazouid)
                        .ImageMastOrder = gazouorder
                        If _ImageHpOpen = True Then
                            .ImageMastHpOpen = 1
                        Else
                            .ImageMastHpOpen = 0
                        End If
                        .ImageMastMember = _ImageMember
                        .ImageMastComment = _Comment
                        .ImageMastEasyComment = _EasyComment
                    Next
                    ' An existing row is updated with all edited fields.
                    dbMImage.UpdateImageData(madori)
                Else
                    ' -1 marks a new row, matching the not-found value InfoBoxWrite uses.
                    .ImageMastID = -1
                    .ImageMastBukkenNo = CLng(DefineCommon._DreamBukkenNo)
                    .ImageMastSyurui = CInt(gazouid)
                    .ImageMastOrder = gazouorder
                    If _ImageHpOpen = True Then
                        .ImageMastHpOpen = 1
                    Else
                        .ImageMastHpOpen = 0
                    End If
                    .ImageMastMember = _ImageMember
                    .ImageMastComment = _Comment
                    ' With alladdflg True, a new row takes the ini default caption for this slot
                    ' instead of EasyComment.
                    If alladdflg = True Then
                        Dim Cmpar As CommentParam = New CommentParam()
                        Cmpar = CType(m_CommentParams("SYUBETU" & DefineCommon._DreamBukkenSyubetu), CommentParam)
                        .ImageMastEasyComment = GetCommentData(_index, Cmpar)
                    Else
                        .ImageMastEasyComment = _EasyComment
                    End If
                    ' Adds the row with the values set above.
                    dbMImage.AddImageMst(madori)
                End If

            End With

        Catch ex As Exception
            Throw ex
        Finally
            'DBMImageのCloseとDispose
            dbMImage.DBClose()
            dbMImage.Dispose()
            dbMImage = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' 画像データの削除をします。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ImageRecordDelete() As Boolean
        Dim RetFlg As Boolean = False

        If _ChangeNumber Is Nothing Then
            Return False
        End If

        Dim dbMImage As New DBImage
        Dim dtData As New DataTable
        Dim delNumber As Long = 0

        Try

            Dim dmi As New MstImageInfo()

            ' Only the first entry of ChangeNumber is used.
            delNumber = DefineCommon.gImageObj.Photo_OrderNumber(CLng(_ChangeNumber(0)))

            dtData = dbMImage.GetSelectImageData(DefineCommon._ImageSelectMode, delNumber)
            InfoBoxWrite(dtData, dmi)

            ' Only the DB row is deleted; no file is touched.
            If dmi.ImageEOF = 1 Then
                dbMImage.DeleteImageData(dmi)
            End If

            dmi = Nothing

            RetFlg = True

        Catch ex As Exception
            RetFlg = False
            Throw ex
        Finally
            ' DBMImageのCloseとDispose
            dbMImage.DBClose()
            dbMImage.Dispose()
            dbMImage = Nothing
        End Try

        Return RetFlg
    End Function

    ''' <summary>
    ''' Selects where DoSave writes: the file named by FileName, or the ImageKit's memory buffer.
    ''' </summary>
    Public Enum SaveImageDevice As Integer
        savFile = 0
        savRawData = 1
    End Enum

End Class

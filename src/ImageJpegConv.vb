''' <summary>
''' Produces a JPEG copy of an image file at a destination path through the ImageKit component,
''' returning the source path on success and an empty string otherwise. ConvertFromFile picks the
''' source, opening a preview dialog when none is given, and checks its type. Sources whose FileType
''' matches either JPEG type value are copied byte for byte. Other images are loaded, with a page
''' chosen through frmMultiImage for multi-page files, raised to 24-bit colour if needed, and handed
''' to ConvJPEG. Both methods work through the one mainImageKit instance, so FileName and imgHandle
''' set by one step are what the next step reads.
''' </summary>
Public Class ImageJpegConv

    ''' <summary>
    ''' An empty srcFileName asks the user for a file. The result is "" on cancel, on read or
    ''' conversion failure, and on any exception; messages appear only when m_DispErr is True.
    ''' </summary>
    Public Function ConvertFromFile(ByVal dstFileName As String, Optional ByVal srcFileName As String = "", Optional ByVal bAntiAlias As Boolean = False) As String
        Dim oEffect As IMAGEKIT7Lib.Effect = Nothing
        ConvertFromFile = ""
        Try
            ' Taken before any work so the Finally block can release the Effect's handles on every
            ' exit path.
            oEffect = mainImageKit.Effect
            With mainImageKit
                If srcFileName = "" Then
                    .filePath = m_InitPath
                    .FileExt = m_OpenExt
                    .Preview = True
                    If .OpenFileDlg = False Then
                        .FreeMemory(.imgHandle)
                        Exit Function
                    End If
                    srcFileName = .FileName
                    .FreeMemory(.imgHandle)
                End If


                '-- カレントディレクトリの設定
                System.IO.Directory.SetCurrentDirectory(System.Windows.Forms.Application.StartupPath)
                ' Relative srcFileName and dstFileName resolve against the startup folder set just
                ' above.
                .FileName = srcFileName

                ' This check must succeed before FileType is compared below.
                If .GetImagefileType = False Then
                    If m_DispErr = True Then MsgBox("画像の読み取りに失敗しました", MsgBoxStyle.Critical)
                    .FreeMemory(.imgHandle)
                    Exit Function
                End If
                If .FileType = typ_JPEG_DCT Or .FileType = typ_JPEG_PDCT Then
                    ' File.Copy without an overwrite flag throws if dstFileName exists, which
                    ' lands in the Catch and returns "". The timestamp is reset so a copied file
                    ' carries the same fresh write time as a converted one.
                    System.IO.File.Copy(srcFileName, dstFileName)
                    System.IO.File.SetLastWriteTime(dstFileName, DateTime.Now)
                Else
                    ' A cancelled dialog and a negative PageNo both become -1. An error box
                    ' appears only when ErrorCode is nonzero, and -1 aborts with "".
                    If .FileMaxPage > 1 Then
                        Dim nPageNo As Integer
                        Using f As New frmMultiImage
                            f.FileName = .FileName
                            With f
                                If .ShowDialog() = DialogResult.Cancel Then
                                    If f.ErrorCode <> 0 Then
                                        MessageBox.Show("ファイルオープン時にエラーが発生しました。" & Chr(13) & Chr(10) & "エラーコード：" & f.ErrorCode, "ファイルオープンエラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    End If
                                    nPageNo = -1
                                Else
                                    If .PageNo < 0 Then
                                        If f.ErrorCode <> 0 Then
                                            MessageBox.Show("ファイルオープン時にエラーが発生しました。" & Chr(13) & Chr(10) & "エラーコード：" & f.ErrorCode, "ファイルオープンエラー", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        End If
                                        nPageNo = -1
                                    Else
                                        nPageNo = .PageNo
                                    End If
                                End If
                            End With
                        End Using
                        If nPageNo = -1 Then
                            .FreeMemory(.imgHandle)
                            Exit Function
                        End If
                        .LoadPage = nPageNo
                    Else
                        .LoadPage = 0
                    End If

                    .Action = 0

                    If .Execute = False Then
                        If m_DispErr = True Then MsgBox("画像の読み取りに失敗しました", MsgBoxStyle.Critical)
                        .FreeMemory(.imgHandle)
                        Exit Function
                    End If

                    'RL3のためJPEGはBMPにしない
                    If .GetImagefileType = False Then
                        If m_DispErr = True Then MsgBox("画像の読み取りに失敗しました", MsgBoxStyle.Critical)
                        .FreeMemory(.imgHandle)
                        Exit Function
                    End If
                    ' For example, an 8-bit image goes through ConvertColor. On success the output
                    ' handle replaces imgHandle and the input is freed. On failure the image keeps
                    ' its original depth and is still passed to ConvJPEG.
                    If .FileBitCount <> 24 Then
                        oEffect.InImgHandle = .imgHandle
                        If oEffect.ConvertColor(24, False, False, 128) = True Then
                            .imgHandle = oEffect.OutImgHandle
                            .FreeMemory(oEffect.InImgHandle)
                        End If
                    End If

                    ' ConvJPEG returns True on failure, so this branch is the error path.
                    If ConvJPEG(dstFileName) Then
                        If m_DispErr = True Then MsgBox("画像の変換に失敗しました" & vbCrLf & vbCrLf & "FileType=" & .FileType & "／FileBitCount=" & .FileBitCount, MsgBoxStyle.Critical)
                        .FreeMemory(oEffect.imgHandle)
                        .FreeMemory(oEffect.InImgHandle)
                        .FreeMemory(oEffect.OutImgHandle)
                        Exit Function
                    End If
                End If
            End With

            ' Keeps the folder with its trailing backslash for the next dialog. For example,
            ' "C:\img\a.png" gives "C:\img\". With no backslash, InStrRev returns 0 and the path
            ' becomes "".
            m_InitPath = Left(srcFileName, InStrRev(srcFileName, "\"))

            ConvertFromFile = srcFileName
        Catch ex As Exception
            If m_DispErr Then
                MsgBox("Error : " & Err.Number & vbCrLf & Err.Description, MsgBoxStyle.Critical)
            End If
        Finally
            mainImageKit.FreeMemory(oEffect.imgHandle)
            mainImageKit.FreeMemory(oEffect.InImgHandle)
            mainImageKit.FreeMemory(oEffect.OutImgHandle)
            oEffect = Nothing
        End Try

    End Function

    ''' <summary>
    ''' The result starts as True and becomes False only after Execute succeeds and the write time
    ''' is set. A swallowed exception therefore reports failure.
    ''' </summary>
    Private Function ConvJPEG(ByVal sFileName As String) As Boolean

        Dim oFile As IMAGEKIT7Lib.File = Nothing
        ConvJPEG = True
        Try
            oFile = mainImageKit.File
            With oFile
                .FileName = sFileName
                .Action = 10
                .JpegQuality = 100
                .JpegSubsamp = IMAGEKIT7Lib.JpegSubsampConstants.imkJpeg411
                If .Execute = False Then
                    .FreeMemory(.imgHandle)
                    Exit Function
                End If
                '--ファイルの変換を行うのと同時に更新日時を書き換える
                System.IO.File.SetLastWriteTime(sFileName, DateTime.Now)
            End With
            ConvJPEG = False
        Catch ex As Exception

        Finally
            oFile = Nothing
        End Try

    End Function

    ' メンバ変数
    Private m_InitPath As String
    ''' <summary>
    ''' These hold file-type values, set in the constructor, that are compared with FileType to
    ''' detect sources that need only copying.
    ''' </summary>
    Private typ_JPEG_DCT As Object
    Private typ_JPEG_PDCT As Object
    Private m_OpenExt As String
    Private m_DispErr As Boolean
    ''' <summary>
    ''' A single instance shared by both methods; its FileName and imgHandle carry state between
    ''' them.
    ''' </summary>
    Private mainImageKit As IMAGEKIT7Lib.ImageKit = New IMAGEKIT7Lib.ImageKitClass()

    ' コンストラクタ
    Public Sub New()
        m_InitPath = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        ' A semicolon-separated extension list for the open dialog.
        m_OpenExt = "jpg;jpeg;bmp;png;pcx;fpx;tif;tiff;gif"
        m_DispErr = False
        typ_JPEG_DCT = 4
        typ_JPEG_PDCT = 5
    End Sub

End Class

' Provides a panel of JPEG save settings that are kept separately for each picture group, with a
' live preview of the saved size and image. Read loads one JpegParam per group from the
' "ImageProperty" section of an IniProfile into m_saveParams, and Write stores them back.
' GetSaveJpegParams picks a group's entry and falls back to "MASTER". Stock copies the panel's
' controls into the selected group's entry, and Preset copies an entry back into the controls;
' Apply, Write and both parameter properties call Stock before reading the collection, so edits
' still only in the controls are kept. Apply compresses the owner form's image in memory to
' compare sizes, then Open writes the temporary file and shows it in testImageKit, while
' _saveEventCancel and _processCancel stop control events from starting an overlapping Apply.
Imports IMAGEKIT7Lib

Public Class ImageSaveOptionTool
    Implements IImageTool

    ''' <summary>
    ''' True only while Preset fills the controls; Apply returns at once while it is set, so control
    ''' changes made by code do not trigger a recompression.
    ''' </summary>
    Private _saveEventCancel As Boolean = False
    ''' <summary>
    ''' Reentrancy guard: set at the start of Apply's work and cleared in its Finally block, so an
    ''' Apply raised by a control event during processing returns immediately.
    ''' </summary>
    Private _processCancel As Boolean = False
    ''' <summary>
    ''' Keyed "MASTER" for the master group and "PARAMS" plus the group value for the others; filled
    ''' by Read, so Read must run before any lookup, Stock, Preset or Write.
    ''' </summary>
    Private m_saveParams As New Collection
    ''' <summary>
    ''' Passed to Photo_GroupGet to learn the group of the image being edited; it must be set before
    ''' Read, which picks the initial group from it.
    ''' </summary>
    Private _fileIndex As Long = 0
    Private _ownerForm As frmImageShow = Nothing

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
            Return "保存設定"
        End Get
    End Property

    Protected Friend Property OwnerForm() As System.Windows.Forms.Form
        Get
            Return _ownerForm
        End Get
        Set(ByVal value As System.Windows.Forms.Form)
            ' The field is typed frmImageShow, so the assigned form must be of that type or the
            ' implicit narrowing fails at run time; most handlers below do nothing while it is
            ' Nothing.
            _ownerForm = value
        End Set
    End Property

    '**********************************************************************
    '機能：画面上に表示された保存情報を返す
    '
    '返り：JpegParam
    '**********************************************************************
    Protected Friend ReadOnly Property SaveParam() As JpegParam
        Get
            ' Stocks first so the returned entry includes edits still held only in the controls.
            Stock(_SelectSyubetu)

            ' Looks up by the current file's group, not by _SelectSyubetu, so after the user
            ' switches group buttons this can return a different entry than SyubetuParam.
            Return GetSaveJpegParams(CType(DefineCommon.gImageObj.Photo_GroupGet(_fileIndex), PICTMAST_GROUP))
        End Get
    End Property

    Protected Friend ReadOnly Property SyubetuParam() As JpegParam
        Get
            ' Returns the entry of the group chosen with the group buttons, after saving the
            ' controls into it.
            Stock(_SelectSyubetu)

            Return GetSaveJpegParams(_SelectSyubetu)
        End Get
    End Property


#Region "性能追加2022"
    ''' <summary>
    ''' Group whose settings the controls currently show; Stock writes into it and Preset reads from
    ''' it.
    ''' </summary>
    Private Property _SelectSyubetu As PICTMAST_GROUP

    ''' <summary>
    ''' True while Read checks a group button itself, so rbMode1_CheckedChanged only recolours the
    ''' buttons and does not stock or preset.
    ''' </summary>
    Private Property _chkEventSyubetuFlg As Boolean
#End Region


    '***************************************************************************
    '機能：種別毎の保存情報を返す
    '
    '返り：JpegParam
    '***************************************************************************
    Private Function GetSaveJpegParams(Optional ByVal pict As PICTMAST_GROUP = PICTMAST_GROUP.pictMaster) As JpegParam

        Dim rc As JpegParam = Nothing
        ' Works on the integer value so the special value -1 and the numeric checks below can be
        ' applied.
        Dim pictGroup As Integer = pict

        '動画、図面は保存無効
        If pictGroup = -1 Then
            ' -1 means "use the current file's group", resolved through _fileIndex.
            pictGroup = DefineCommon.gImageObj.Photo_GroupGet(_fileIndex)
        End If

        ' Groups 3 and 5 skip their own lookup; any other group reads its own entry, e.g. group 2
        ' reads key "PARAMS2".
        If pictGroup <> 3 And pictGroup <> 5 Then
            rc = DirectCast(m_saveParams("PARAMS" & pictGroup), JpegParam)
        End If

        ' Falls back to the master entry when no per-group entry was taken, as for groups 3 and 5.
        If rc Is Nothing Then
            rc = DirectCast(m_saveParams("MASTER"), JpegParam)
        End If

        Return rc
    End Function

    '*********************************************************************
    '機能：写真の種類毎の作業状態を、jiffファイルから読み込む
    '
    '返り：なし
    '
    '引数：profile　　jiffファイル
    '*********************************************************************
    Protected Friend Sub Read(ByVal profile As IniProfile)
        Logger.LogWrite(Me.Name + ".Read", Logger.MessageType.Debug, Nothing)
        Dim dateString As String = String.Empty
        Dim itemString As String = String.Empty

        Try
            With profile
                ' Every key read below lives in the ImageProperty section.
                .ApplicationName = "ImageProperty"

                ' Walks each group value from pictMaster up to 5, building one entry per group
                ' except the drawing and movie kinds; the keys built here must match those used by
                ' GetSaveJpegParams and Write.
                Dim pDefineCommon As PICTMAST_GROUP = PICTMAST_GROUP.pictMaster

                Do Until pDefineCommon > 5
                    Dim param As JpegParam = New JpegParam
                    ' The master is handled on the first pass, while itemString is still empty, so
                    ' it always reads the unsuffixed keys.
                    If pDefineCommon = PICTMAST_GROUP.pictMaster Then
                        param.Key = "MASTER"
                        param.Name = ""
                    ElseIf pDefineCommon = PICTMAST_GROUP.pictZumen Or pDefineCommon = PICTMAST_GROUP.pictMovie Then
                        param = Nothing
                    Else
                        param.Key = "PARAMS" & pDefineCommon
                        param.Name = pDefineCommon
                        .KeyName = "JpegParamsApplied" & pDefineCommon
                        ' A JpegParamsApplied flag of 0 (also the default when absent) makes the
                        ' group start from the unsuffixed master values; otherwise its keys carry
                        ' the group's Name as a suffix, e.g. "JpegQuantum" followed by that Name.
                        If .GetInteger(0) = 0 Then
                            itemString = ""
                        Else
                            itemString = param.Name
                        End If
                    End If

                    ' Defaults when a key is missing: priority 1, quality 75, size 100, both flags
                    ' off and subsampling 2.
                    If Not param Is Nothing Then
                        .KeyName = "SavePriority" & itemString
                        param.Priority = .GetInteger(1)
                        .KeyName = "JpegQuantum" & itemString
                        param.JpegQuantum = .GetInteger(75)
                        .KeyName = "JpegFileSize" & itemString
                        param.JpegFileSize = .GetInteger(100)
                        .KeyName = "JpegFileSizeUpperLimit" & itemString
                        param.JpegFileSizeUpperLimit = .GetBoolean(False)
                        .KeyName = "JpegProgressive" & itemString
                        param.JpegProgressive = .GetBoolean(False)
                        .KeyName = "JpegSubsamp" & itemString
                        param.JpegSubsamp = .GetInteger(2)
                        ' Whatever subsampling was stored is replaced by 2; the subsampling box is
                        ' hidden in the Load handler, so the user cannot choose another value.
                        If param.JpegSubsamp <> CType(2, IMAGEKIT7Lib.JpegSubsampConstants) Then
                            param.JpegSubsamp = CType(2, IMAGEKIT7Lib.JpegSubsampConstants)
                        End If

                        ' Collection.Add throws for a key already present, so the collection can
                        ' be filled only once per instance.
                        m_saveParams.Add(param, param.Key)
                        ' Marks the group as having its own keys, so the next Write stores, and
                        ' later Reads load, suffixed values instead of the master defaults.
                        If pDefineCommon > PICTMAST_GROUP.pictMaster Then
                            .KeyName = "JpegParamsApplied" & pDefineCommon
                            .SetString("1")
                        End If
                    End If
                    pDefineCommon = pDefineCommon + 1
                Loop
            End With

            ' The initial group is the current file's; the flag stops the button check below from
            ' stocking the not yet filled controls into a group.
            _SelectSyubetu = CType(DefineCommon.gImageObj.Photo_GroupGet(_fileIndex), PICTMAST_GROUP)
            _chkEventSyubetuFlg = True
            Select Case _SelectSyubetu
                Case PICTMAST_GROUP.pictGenshi : Me.rbMode1.Checked = True
                Case PICTMAST_GROUP.pictMadori : Me.rbMode2.Checked = True
                Case PICTMAST_GROUP.pictPhoto : Me.rbMode3.Checked = True
                Case PICTMAST_GROUP.pictMap : Me.rbMode4.Checked = True
            End Select
            _chkEventSyubetuFlg = False

            ' Fills the controls for the initial group; Apply is blocked meanwhile by
            ' _saveEventCancel.
            Preset(_SelectSyubetu)
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".Read", Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    Private Sub IImageTool_Read(ByVal profile As IniProfile) Implements IImageTool.Read
        Me.Read(profile)
    End Sub

    '****************************************************************************
    '機能：写真の種類毎の作業状態を、jiffファイルに書き込む
    '
    '返り：なし
    '
    '引数：profile　　jiffファイル
    '***************************************************************************
    Protected Friend Sub Write(ByVal profile As IniProfile)
        Logger.LogWrite(Me.Name + ".Write", Logger.MessageType.Debug, Nothing)

        Try
            ' Stocks first so the controls' current values reach the collection before it is
            ' written.
            Stock(_SelectSyubetu)
            If Not m_saveParams Is Nothing Then
                Dim param As JpegParam
                Dim itemString As String = String.Empty
                itemString = ""
                With profile
                    .ApplicationName = "ImageProperty"

                    Dim pDefineCommon As PICTMAST_GROUP = PICTMAST_GROUP.pictMaster

                    Do Until pDefineCommon > 5
                        param = New JpegParam
                        If pDefineCommon = PICTMAST_GROUP.pictMaster Then
                            ' Entries are read straight from the collection, so Write relies on
                            ' Read having filled it.
                            param = DirectCast(m_saveParams("MASTER"), JpegParam)
                        ElseIf pDefineCommon = PICTMAST_GROUP.pictZumen Or pDefineCommon = PICTMAST_GROUP.pictMovie Then
                            param = Nothing
                        Else
                            param = DirectCast(m_saveParams("PARAMS" & pDefineCommon), JpegParam)
                            .KeyName = "JpegParamsApplied" & pDefineCommon
                            ' Same flag test as Read; since Read sets the flag to 1 for each
                            ' group, groups are normally written under suffixed keys, while the
                            ' master always uses plain keys.
                            If .GetInteger(0) = 0 Then
                                itemString = ""
                            Else
                                itemString = param.Name
                            End If
                        End If

                        If Not param Is Nothing Then
                            .KeyName = "SavePriority" & itemString
                            .SetInteger(param.Priority)
                            .KeyName = "JpegQuantum" & itemString
                            .SetInteger(param.JpegQuantum)
                            .KeyName = "JpegFileSize" & itemString
                            .SetInteger(param.JpegFileSize)
                            .KeyName = "JpegFileSizeUpperLimit" & itemString
                            ' Booleans are stored as integers, True as 1 and False as 0.
                            .SetInteger(Convert.ToInt32(param.JpegFileSizeUpperLimit))
                            .KeyName = "JpegProgressive" & itemString
                            .SetInteger(Convert.ToInt32(param.JpegProgressive))
                            .KeyName = "JpegSubsamp" & itemString
                            .SetInteger(param.JpegSubsamp)
                        End If

                        param = Nothing
                        pDefineCommon = pDefineCommon + 1
                    Loop
                End With
            End If
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".Write", Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    Private Sub IImageTool_Write(ByVal profile As IniProfile) Implements IImageTool.Write
        Me.Write(profile)
    End Sub

    '*****************************************************************
    '機能：保存後のファイルサイズをユーザに表示する
    '
    '返り：無し
    '
    '引数:なし
    '
    '機能説明：保存後のファイルサイズを、ユーザが変更可能な項目の
    '値ににから随時表示する
    '******************************************************************
    Protected Friend Sub Apply()
        Logger.LogWrite(Me.Name + ".Apply", Logger.MessageType.Debug, Nothing)
        ' Preset is filling the controls, so this change came from code rather than the user.
        If _saveEventCancel = True Then
            Exit Sub
        End If

        ' Another Apply is still running.
        If _processCancel = True Then
            Exit Sub
        End If

        Dim f As IMAGEKIT7Lib.File = Nothing
        Dim beforeSize As Long = 0
        Dim afterSize As Long = 0
        Dim s As IMAGEKIT7Lib.JpegSubsampConstants = CType(2, IMAGEKIT7Lib.JpegSubsampConstants)
        Dim e As Boolean = False

        Dim t As New Stopwatch
        Try
            Stock(_SelectSyubetu)
            _processCancel = True
            Me.SuspendLayout()
            Me.upperLimitLabel.Visible = False
            Me.ErrorProvider1.Clear()
            ' Both size labels are reset to 0 first, so a stale size does not remain when an early
            ' exit below skips the update.
            Me.saveBeforeLabel.Text = String.Format("{0:#,0} ﾊﾞｲﾄ ({1})", beforeSize, Converter.ToUnitByte(beforeSize))
            Me.saveAfterLabel.Text = String.Format("{0:#,0} ﾊﾞｲﾄ ({1})", afterSize, Converter.ToUnitByte(afterSize))
            ' A preview is made only while the tool is shown in the owner's panel and the owner
            ' allows processing; the Finally block still runs on these exits.
            If Not _ownerForm Is Nothing Then
                If _ownerForm.toolPanel.Contains(Me) = False Then
                    Exit Sub
                End If

                If _ownerForm.CanProcessing = False Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
            f = _ownerForm.mainImageKit.File
            t.Start()
            _ownerForm.BeginProgress()

            beforeSize = f.FileSize
            Me.saveBeforeLabel.Text = String.Format("{0:#,0} ﾊﾞｲﾄ ({1})", beforeSize, Converter.ToUnitByte(beforeSize))


            ' The raw-data buffer is cleared before saving, so the size read after Save comes from
            ' this compression alone.
            _ownerForm.ClearHandle(f.ImageHandleRawData)
            Dim param As JpegParam = GetSaveJpegParams(_SelectSyubetu)
            Dim s1 As Long = param.JpegFileSize
            Dim q As Integer = 0


            s = param.JpegSubsamp
            e = param.JpegProgressive

            ' Quality priority uses the stored quality directly; size priority searches for a
            ' quality that meets the target size.
            If param.Priority = JpegParam.SavePriority.Quality Then
                q = param.JpegQuantum
            Else
                If SyubetuParam.JpegFileSizeUpperLimit Then
                    ' With the upper-limit option the target is replaced by the owner's adjusted
                    ' value, which the label shows in KB.
                    s1 = _ownerForm.AdjustUpperFileSize(s1)
                    Me.upperLimitLabel.Visible = True
                    Me.upperLimitLabel.Text = String.Format("上限変動：{0} KB", s1)
                End If
                q = _ownerForm.GetBestJpegQuality(_ownerForm._temporaryFile, s1, s, e)
                Me.quantumAutoLabel.Text = q.ToString
                ' A quality of 0 or less means no quality reaches the target, so an error asking
                ' for a larger size is shown and the preview stops.
                If q <= 0 Then
                    Me.ErrorProvider1.SetIconAlignment(Me.quantumAutoLabel, ErrorIconAlignment.MiddleLeft)
                    Me.ErrorProvider1.SetError(Me.quantumAutoLabel, "ファイルサイズを大きくしてください")
                    Exit Sub
                End If
            End If

            ' Compresses into memory to measure; a failed save or an empty buffer ends the preview
            ' with the after size still shown as 0.
            If _ownerForm.Save(_ownerForm._temporaryFile, q, s, e, ImageDefine.SaveDeviceType.RawData) Then
                If f.ImageHandleRawDataSize = 0 Then
                    Exit Sub
                End If
                afterSize = f.ImageHandleRawDataSize

            Else
                Exit Sub
            End If
            Me.saveAfterLabel.Text = String.Format("{0:#,0} ﾊﾞｲﾄ ({1})", afterSize, Converter.ToUnitByte(afterSize))
            ' The larger size fills its bar and the other is scaled to it, e.g. 200,000 before and
            ' 50,000 after gives 100 and 25, while 50,000 before and 200,000 after gives 25 and
            ' 100; afterSize is nonzero here, so neither division is by zero.
            If beforeSize >= afterSize Then
                Me.saveBeforeProgressBar.Value = 100
                Me.saveAfterProgressBar.Value = CInt(afterSize / beforeSize * 100)
            Else
                Me.saveBeforeProgressBar.Value = CInt(beforeSize / afterSize * 100)
                Me.saveAfterProgressBar.Value = 100
            End If

            ' Saves with the same quality, subsampling and progressive settings to the temporary
            ' file and shows the result.
            Open(_ownerForm._temporaryFile, q, s, e)
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".Apply", Logger.MessageType.Err, ex)
            Throw ex
        Finally
            ' The Finally block runs on every exit, including the early Exit Sub lines, so the COM
            ' file is released, layout resumed and _processCancel cleared each time.
            Utils.ReleaseComObject(f)
            Me.ResumeLayout()
            t.Stop()
            Logger.LogWrite(Me.Name + ".Apply" & String.Format("-ElapsedMilliseconds {0}", t.ElapsedMilliseconds), Logger.MessageType.Debug, Nothing)
            _processCancel = False
            If Not (_ownerForm Is Nothing) Then
                _ownerForm.EndProgress()
            End If
        End Try
    End Sub

    Private Sub IImageTool_Apply() Implements IImageTool.Apply
        Me.Apply()
    End Sub

    Private Sub Open(ByVal fileName As String, ByVal jpegQuality As Integer, ByVal jpegSubsamp As JpegSubsampConstants, ByVal jpegProgressive As Boolean)
        Logger.LogWrite(Me.Name + ".Open", Logger.MessageType.Debug, Nothing)
        Dim f As IMAGEKIT7Lib.File = Nothing
        Dim t As New Stopwatch
        Try
            ' Does nothing unless the tool is in the owner's panel or when no file name is given.
            If _ownerForm.toolPanel.Contains(Me) = False Then
                Exit Sub
            End If
            If fileName = String.Empty Then
                Exit Sub
            Else
                f = Me.testImageKit.File
                t.Start()
                ' Writes to disk this time, then reloads that same file into the preview kit, so
                ' the preview shows the actual compressed result at a 1:1 scale.
                If _ownerForm.Save(fileName, jpegQuality, jpegSubsamp, jpegProgressive, ImageDefine.SaveDeviceType.File) Then
                    '画像表示
                    With Me.testImageKit
                        .LayerNo = -1
                        .Display(CType(0, DispModeConstants))
                        f.FileName = fileName
                        f.LoadFile(CType(2, LoadFileConstants))
                        .DispScaleX = 1
                        .DispScaleY = 1
                        .Display(CType(3, DispModeConstants))
                    End With
                End If
            End If


        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".Open", Logger.MessageType.Err, ex)
            Throw ex
        Finally
            Utils.ReleaseComObject(f)
            t.Stop()
            Logger.LogWrite(Me.Name + ".Open" & String.Format("-ElapsedMilliseconds {0}", t.ElapsedMilliseconds), Logger.MessageType.Debug, Nothing)
        End Try

    End Sub

    Private Sub Preset(Optional ByVal pict As PICTMAST_GROUP = PICTMAST_GROUP.pictMaster)
        Dim param As JpegParam = GetSaveJpegParams(pict)
        Logger.LogWrite(Me.Name + ".Preset", Logger.MessageType.Debug, Nothing)
        ' Raised control events reach Apply while this flag is set and return at once, so filling
        ' the controls does not recompress.
        _saveEventCancel = True
        If Not param Is Nothing Then
            Select Case param.Priority
                Case JpegParam.SavePriority.Quality
                    Me.quantumRadioButton.Checked = True
                Case JpegParam.SavePriority.FileSize
                    Me.filesizeRadioButton.Checked = True
            End Select

            ' TrackBar and NumericUpDown throw if a value lies outside their Minimum and Maximum,
            ' so the stored quality and size must fit the controls' ranges.
            Me.quantumTrackBar.Value = param.JpegQuantum
            Me.filesizeUpDown.Value = param.JpegFileSize
            Me.progressiveCheckBox.Checked = param.JpegProgressive
            Select Case param.JpegSubsamp
                Case CType(0, IMAGEKIT7Lib.JpegSubsampConstants)
                    Me.subsampRadioButton0.Checked = True
                Case CType(1, IMAGEKIT7Lib.JpegSubsampConstants)
                    Me.subsampRadioButton1.Checked = True
                Case CType(2, IMAGEKIT7Lib.JpegSubsampConstants)
                    Me.subsampRadioButton2.Checked = True
            End Select
        End If
        _saveEventCancel = False
    End Sub

    '***************************************************************************
    '機能：種別毎の保存情報を保持する
    '
    '返り：なし
    '***************************************************************************
    Private Sub Stock(ByVal pict As PICTMAST_GROUP)
        ' JpegParam is a reference type, so setting fields on param changes the entry held in
        ' m_saveParams; for groups 3 and 5 this writes into the master entry.
        Dim param As JpegParam = GetSaveJpegParams(pict)
        Logger.LogWrite(Me.Name + ".Stock", Logger.MessageType.Debug, Nothing)
        If Not param Is Nothing Then
            ' If neither priority button is checked, the stored priority is kept.
            Select Case True
                Case Me.quantumRadioButton.Checked
                    param.Priority = JpegParam.SavePriority.Quality
                Case Me.filesizeRadioButton.Checked
                    param.Priority = JpegParam.SavePriority.FileSize
            End Select

            param.JpegQuantum = Me.quantumTrackBar.Value
            ' The up-down's Decimal value is converted to Int64 for the stored size.
            param.JpegFileSize = Convert.ToInt64(Me.filesizeUpDown.Value)
            param.JpegProgressive = Me.progressiveCheckBox.Checked

            Select Case True
                Case Me.subsampRadioButton0.Checked
                    param.JpegSubsamp = CType(0, IMAGEKIT7Lib.JpegSubsampConstants)
                Case Me.subsampRadioButton1.Checked
                    param.JpegSubsamp = CType(1, IMAGEKIT7Lib.JpegSubsampConstants)
                Case Me.subsampRadioButton2.Checked
                    param.JpegSubsamp = CType(2, IMAGEKIT7Lib.JpegSubsampConstants)
            End Select
        End If
    End Sub

    '*************************************************************************
    '機能；前回保存または初期化時と違う状態の時にTrueを返す
    '
    '返り:True  =状態がかわった
    '    False =かわらない
    '**************************************************************************
    Private Function HasChange() As Boolean
        Logger.LogWrite(Me.Name + ".HasChange", Logger.MessageType.Debug, Nothing)
        Dim rc As Boolean = False
        Dim pictType As PICTMAST_GROUP

        ' The group is chosen from rbMode1's Tag text, not from the checked button.
        Select Case rbMode1.Tag

            Case "原紙"
                pictType = PICTMAST_GROUP.pictGenshi
            Case "間取"
                pictType = PICTMAST_GROUP.pictMadori
            Case "写真"
                pictType = PICTMAST_GROUP.pictPhoto
            Case "地図"
                pictType = PICTMAST_GROUP.pictMap
        End Select

        Dim param As JpegParam = GetSaveJpegParams(pictType)

        ' Returns True at the first control that differs from the stored entry; rc stays False
        ' when all match.
        Select Case True
            Case Me.quantumRadioButton.Checked
                If param.Priority <> JpegParam.SavePriority.Quality Then
                    Return True
                End If
            Case Me.filesizeRadioButton.Checked
                If param.Priority <> JpegParam.SavePriority.FileSize Then
                    Return True
                End If
        End Select

        If Me.quantumTrackBar.Value <> param.JpegQuantum Then
            Return True
        End If
        If Me.filesizeUpDown.Value <> param.JpegFileSize Then
            Return True
        End If
        If Me.progressiveCheckBox.Checked <> param.JpegProgressive Then
            Return True
        End If
        Select Case True
            Case Me.subsampRadioButton0.Checked
                If param.JpegSubsamp <> CType(0, IMAGEKIT7Lib.JpegSubsampConstants) Then
                    Return True
                End If
            Case Me.subsampRadioButton1.Checked
                If param.JpegSubsamp <> CType(1, IMAGEKIT7Lib.JpegSubsampConstants) Then
                    Return True
                End If
            Case Me.subsampRadioButton2.Checked
                If param.JpegSubsamp <> CType(2, IMAGEKIT7Lib.JpegSubsampConstants) Then
                    Return True
                End If
        End Select

        Return rc
    End Function

#Region "イベント"


    Public Sub New()

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        AddHandler quantumRadioButton.CheckedChanged, AddressOf qualityRadioButton_CheckedChanged
        ' Both priority buttons share one handler, and the three subsampling buttons share
        ' another; they are attached here and detached in the Disposed handler.
        AddHandler filesizeRadioButton.CheckedChanged, AddressOf qualityRadioButton_CheckedChanged
        AddHandler subsampRadioButton0.CheckedChanged, AddressOf subsampRadioButton_CheckedChanged
        AddHandler subsampRadioButton1.CheckedChanged, AddressOf subsampRadioButton_CheckedChanged
        AddHandler subsampRadioButton2.CheckedChanged, AddressOf subsampRadioButton_CheckedChanged
    End Sub

    '******************************************************
    '機能:破棄
    '
    '引数:sender           発生元
    '     e                イベントデータ
    '
    '備考:なし
    '******************************************************
    Private Sub ImageTrimTool_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Detaches the handlers added in the constructor, then drops the collection.
        RemoveHandler quantumRadioButton.CheckedChanged, AddressOf qualityRadioButton_CheckedChanged
        RemoveHandler filesizeRadioButton.CheckedChanged, AddressOf qualityRadioButton_CheckedChanged
        RemoveHandler subsampRadioButton0.CheckedChanged, AddressOf subsampRadioButton_CheckedChanged
        RemoveHandler subsampRadioButton1.CheckedChanged, AddressOf subsampRadioButton_CheckedChanged
        RemoveHandler subsampRadioButton2.CheckedChanged, AddressOf subsampRadioButton_CheckedChanged

        'その他リソースを解放
        m_saveParams = Nothing

    End Sub

    '********************************************************************
    '機能：読み込み時に実行
    '
    'パラメタ；sender                  発生元
    '          e                       EventArgs
    '*******************************************************************
    Private Sub ImageSaveOptionTool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Subsampling cannot be changed by the user, so the value forced to 2 in Read is the one
        ' Stock picks up.
        Me.subsampGroupBox.Visible = False
    End Sub
    Private Sub ImageSaveOptionTool_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        ' Gives the owner form focus when the pointer enters the panel, if the owner is enabled.
        If _ownerForm.Enabled = True Then
            _ownerForm.Focus()
        End If
    End Sub
    Private Sub qualityRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If _ownerForm Is Nothing Then
            Exit Sub
        End If

        ' CheckedChanged fires for the button being unchecked as well; only the newly checked one
        ' enables its input and starts a preview.
        If CType(sender, System.Windows.Forms.RadioButton).Checked = True Then
            Dim q As Boolean = False
            Dim f As Boolean = False
            Select Case True
                Case CType(sender, System.Windows.Forms.RadioButton) Is Me.quantumRadioButton
                    Me.filesizeRadioButton.Checked = False
                    q = True
                Case CType(sender, System.Windows.Forms.RadioButton) Is Me.filesizeRadioButton
                    Me.quantumRadioButton.Checked = False
                    f = True
            End Select
            Me.quantumTrackBar.Enabled = q
            Me.filesizeUpDown.Enabled = f
            ' Returns at once when the check came from Preset, because _saveEventCancel is set.
            Apply()
        End If

    End Sub

    Private Sub quantumTrackBar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles quantumTrackBar.MouseUp
        ' Recompresses only when the left button is released, while ValueChanged only updates the
        ' number, so dragging does not recompress at each step.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Apply()
        End If
    End Sub

    Private Sub quantumTrackBar_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles quantumTrackBar.ValueChanged
        If _ownerForm Is Nothing Then
            Exit Sub
        End If


        Me.quantumLabel.Text = Me.quantumTrackBar.Value.ToString

    End Sub


    Private Sub filesizeUpDown_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles filesizeUpDown.MouseUp
        Dim c As Cursor = Cursor.Current
        ' An I-beam cursor means the click was in the text part, where typing is completed with
        ' Enter in the KeyUp handler instead.
        If c.Equals(Cursors.IBeam) Then
            Exit Sub
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Apply()
        End If
    End Sub

    Private Sub filesizeUpDown_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles filesizeUpDown.KeyUp
        If e.KeyCode = Keys.Enter Then
            Apply()
        End If

    End Sub

    Private Sub progressiveCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles progressiveCheckBox.CheckedChanged
        If _ownerForm Is Nothing Then
            Exit Sub
        End If


        Apply()
    End Sub

    Private Sub subsampRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If _ownerForm Is Nothing Then
            Exit Sub
        End If


        Apply()
    End Sub


    Private Sub testImageKit_DblClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles testImageKit.DblClick
        Logger.LogWrite(Me.Name + ".testImageKit_DblClick", Logger.MessageType.Debug, Nothing)
        Try
            If _ownerForm.toolPanel.Contains(Me) = False Then
                Exit Sub
            End If
            ' Opens the temporary file in its associated program; errors are logged and not
            ' rethrown, so a double-click never raises.
            Utils.OpenWithAssociatedProgram(_ownerForm._temporaryFile)
        Catch ex As Exception
            Logger.LogWrite(Me.Name + ".testImageKit_DblClick", Logger.MessageType.Err, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Handles all four group buttons.
    ''' </summary>
    Private Sub rbMode1_CheckedChanged(sender As Object, e As EventArgs) Handles rbMode4.CheckedChanged, rbMode3.CheckedChanged, rbMode2.CheckedChanged, rbMode1.CheckedChanged
        Dim rb As System.Windows.Forms.RadioButton = DirectCast(sender, System.Windows.Forms.RadioButton)
        Dim pCommon As PICTMAST_GROUP
        ' Unchecking also raises the event; only the newly checked button proceeds.
        If rb.Checked = False Then
            Exit Sub
        End If
        ' Controls named rbMode1 to rbMode4 must exist in Panel1; all are reset to the default
        ' colour and then the checked one is highlighted.
        For i As Integer = 0 To 3
            Panel1.Controls("rbMode" & i + 1).BackColor = Color.FromKnownColor(KnownColor.Control)
        Next
        rb.BackColor = ColorTranslator.FromWin32(&HC0FFFF)

        ' During Read only the highlight changes, and the group settings stay untouched.
        If _chkEventSyubetuFlg Then Return
        Me.Enabled = False
        ' Stock must run before _SelectSyubetu changes, so the controls' values are saved into the
        ' group being left, not into the one being entered.
        Stock(_SelectSyubetu)
        ' The button text decides the group; any other text leaves pCommon at its default value.
        Select Case rb.Text
            Case "原紙" : pCommon = PICTMAST_GROUP.pictGenshi
            Case "間取" : pCommon = PICTMAST_GROUP.pictMadori
            Case "写真" : pCommon = PICTMAST_GROUP.pictPhoto
            Case "地図" : pCommon = PICTMAST_GROUP.pictMap
        End Select
        _SelectSyubetu = pCommon
        ' Shows the new group's settings; no Apply runs here, so the preview is not recomputed
        ' until another control changes.
        Preset(_SelectSyubetu)
        Me.Enabled = True
    End Sub
#End Region
End Class

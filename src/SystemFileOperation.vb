''' <summary>
''' Loads integer settings from INI files into shared fields of DefineCommon. Each method opens an
''' IniProfile on a file named in DefineCommon and sets the section through ApplicationName, then
''' the key through KeyName, before each GetInteger. The profile is disposed when its Using block
''' ends. SysDatRead and SysDatImageRead read the same two values from the same file.
''' </summary>
Public Class SystemFileOperation

    ''' <summary>
    ''' システム環境設定ファイル読込
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SysCfgRead()
        Dim intValue As Integer
        Using ip As IniProfile = New IniProfile(DefineCommon._SystemConfigFile)
            With ip
                .ApplicationName = "Option"
                ' ピクチャー台帳フォルダ登録フォーム表示
                .KeyName = "FolderRegMode"
                intValue = .GetInteger(0)
                DefineCommon._FolderRegMode = intValue
            End With
        End Using
    End Sub
    ''' <summary>
    ''' システム現場依存ファイル読込
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SysDatRead()
        Dim intValue As Integer
        Using ip As IniProfile = New IniProfile(DefineCommon._SystemDataFile)
            With ip
                .ApplicationName = "Plan"
                ' プランルームドローとの連携時の待機時間
                .KeyName = "Delay"
                ' 1000 is passed to GetInteger for Delay, and 0 for AllFiles below.
                intValue = .GetInteger(1000)
                DefineCommon._PlanDelay = intValue
                ' The section changes before the next KeyName, so AllFiles is read from
                ' ImageExtension rather than Plan.
                .ApplicationName = "ImageExtension"
                ' 全てのファイルを表示
                .KeyName = "AllFiles"
                intValue = .GetInteger(0)
                DefineCommon._AllFiles = intValue
            End With
        End Using
    End Sub

    ''' <summary>
    ''' システム現場依存ファイル読込
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SysDatImageRead()
        Dim intValue As Integer

        Using ip As IniProfile = New IniProfile(DefineCommon._SystemDataFile)
            With ip
                .ApplicationName = "Plan"
                ' プランルームドローとの連携時の待機時間
                .KeyName = "Delay"
                intValue = .GetInteger(1000)
                DefineCommon._PlanDelay = intValue
                .ApplicationName = "ImageExtension"
                ' 全てのファイルを表示
                .KeyName = "AllFiles"
                intValue = .GetInteger(0)
                DefineCommon._AllFiles = intValue
            End With
        End Using

    End Sub

End Class

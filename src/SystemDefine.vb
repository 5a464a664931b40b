''' <summary>
''' Collects fixed names for the program's data: relative folder and file paths, INI and XML file
''' names, and numeric flags for the two kinds of image-comment trace.
''' </summary>
Public Class SystemDefine
    Public Const DATABASE_PASSWORD As String = "<DATABASE_PASSWORD>"
    Public Const DATASOURCE As String = "B_db\B8ProDB.mdb"
    Public Const SYSTEM_DIR As String = "B_system"
    Public Const MAP_DIR As String = "B_Jpeg\9"
    Public Const INFO_IMG_DIR As String = "B_Html\9"
    Public Const INFO_ICON_DIR As String = "B_Html\option"
    Public Const MAP_ICON_DIR As String = "B_Icon"
    Public Const TEMP_DIR As String = "B_Temp"
    Public Const DAT_INI As String = "B_SysDat@SelectNumber@.ini" '現場選択画面で現場選択する時・Iniファイル名
    Public Const ENV_INI As String = "B_SysEnv.ini" '現場選択画面から現場選択時・Iniファイル名
    ' 地図表示ファイル定数
    Public Const MAP_CONFIG_XML As String = "ImageMasterConfig.xml"
    Public Const WINDOW_XML As String = "ImageMasterWindow.xml"
    ' 画像コメントトレースファイルフラグ定数
    Public Const IMAGECOMMENT_NUMBER As Long = 1  '画像コメント
    Public Const IMAGEEAZYCOMMENT_NUMBER As Long = 2  '画像イージーコメント
End Class

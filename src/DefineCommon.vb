''' <summary>
''' Holds program-wide settings as constants and shared members, so callers share one copy without
''' creating an instance. The file and folder names are plain strings that become paths only when
''' joined to a folder. The shared properties carry the current state between callers, such as the
''' selected record, the edit mode and the image modes. ToRoundDown is the one method, a helper that
''' truncates positive numbers to a given number of decimal places.
''' </summary>
Public Class DefineCommon
    'ｼｽﾃﾑ依存定数定義（ＶＥＲ．2.0より定数変更）
    Public Const _SystemEnv As String = "\B_SysEnv.ini"
    ''' <summary>
    ''' Names that start with a backslash go after a folder path that has no trailing separator,
    ''' while the folder names further down carry their own trailing one.
    ''' </summary>
    Public Const _SysDat As String = "\B_SysDat.ini"
    Public Const _SystemFolder As String = "B_System"
    Public Const _DBFolder As String = "\B_db"
    Public Const _DreamDB As String = "\B7ProDB.mdb"
    Public Const _DreamDBPass As String = "YOUR_DB_PASSWORD"
    Public Const SysFilePath As String = "B_system\"
    Public Const SysCfgFile As String = "B_SysCfg"          'ﾕｰｻﾞｰ情報ファイル
    Public Const SysHpFile As String = "B_SysHp"          'ﾕｰｻﾞｰ情報ファイル
    Public Const SysDatFile As String = "B_SysDat"          'ﾕｰｻﾞｰ情報ファイル
    Public Const SysColFile As String = "B_SysCol.ini"       '環境設定ファイル
    Public Const SysInfFile As String = "B_SysInf.ini"       '物件共有情報
    Public Const SysMailFile As String = "B_SysMail.ini"      'メール環境設定
    Public Const SysEggFile As String = "B_SysEgg.ini"       'メール管理システムへの命令書情報
    Public Const SysEnvFile As String = "B_SysEnv.ini"       'システム全体の情報
    Public Const SysImageWinFile As String = "SystemImageWinDat.xml" '画像ウィンドウの保存値

    Public Const UpdFile As String = "imgupd.txt"              '画像最新化Vupアップサーバーファイル


    'システムパス情報
    Public Shared Property Twip As Integer       'RL3.0用TWIP定数

    ''' <summary>
    ''' Each shared property holds whatever a caller last assigned for the life of the process, and
    ''' starts as Nothing, 0 or False.
    ''' </summary>
    Public Shared Property _SystemConfigFile As String
    Public Shared Property _SystemDataFile As String
    Public Shared Property _SystemWinDatFile As String
    Public Shared Property _SystemEnvironFile As String
    Public Shared Property _ImageTempDirectory As String
    Public Shared Property _EstUpdateFile As String

    Public Shared Property _db As DBImage
    Public Shared Property _UserName As String
    ''' <summary>
    ''' Read once when the class is first touched, so it holds the folder of the running executable.
    ''' </summary>
    Public Shared Property _StartUpPath As String = System.Windows.Forms.Application.StartupPath

    Public Shared Property _DreamBukkenNo As String
    Public Shared Property _DreamBukkenClass As Integer
    Public Shared Property _DreamBukkenOption As Integer
    Public Shared Property _DreamBukkenHpOpen As Boolean
    Public Shared Property _DreamBukkenSyubetu As Integer
    Public Shared Property _DreamUserNumber As String
    Public Shared Property _DreamEditMode As Integer
    Public Shared Property _DreamUnName As String

    ''' <summary>
    ''' Its default is 0, which matches no SELECT_MODE member because that enum starts at 1, so an
    ''' unassigned value differs from both MADORI_ID and PHOTO_ID.
    ''' </summary>
    Public Shared Property _ImageSelectMode As SELECT_MODE

    Public Shared Property _EstMastUpdate As Boolean

    Public Shared Property _ImageMasterTrokuMode As IMAGE_TORKUMODE

    ''' <summary>
    ''' These are shared fields rather than constants, so their codes can be reassigned at run time;
    ''' their order k, m, t, z, i follows MEMBER_GROUP's member order.
    ''' </summary>
    Public Shared _ID_SYUBETU_KODATE As String = "k"       '建物区分
    Public Shared _ID_SYUBETU_MANSYON As String = "m"
    Public Shared _ID_SYUBETU_TOCHI As String = "t"        '土地区分
    Public Shared _ID_SYUBETU_TATEZEN As String = "z"
    Public Shared _ID_SYUBETU_TATEICHI As String = "i"
    Public Shared gImageObj As ImageObject   'Winオブジェクト格納クラスデータ
    Public Shared oPlanDraw As PlanRoomDraw 'Planオブジェクト格納クラスデータ



    '社員選択メニュー定数定義
    Public Enum MEMBER_GROUP
        ''' <summary>
        ''' Members count up from 0, so Member_Kodate through Member_Tateichi are 0 to 4.
        ''' </summary>
        Member_Kodate = 0
        Member_Mansyon
        Member_Tochi
        Member_Tatezen
        Member_Tateichi
    End Enum

    '画像登録
    Public Shared Property _FolderRegMode As Integer
    Public Shared Property _ImageGraphic As Integer
    Public Shared Property _PlanDelay As Long
    Public Shared Property _AllFiles As Integer

    Public Enum IMAGESELECT_GROUP
        NoSelect = -1

        All = 0
        Reverse
    End Enum

    Public Enum PICTMAST_GROUP
        pictMaster = -1

        pictGenshi = 0
        pictMadori = 1
        pictPhoto = 2
        pictZumen = 3
        pictMap = 4
        pictMovie = 5
        pictFloor = 5
    End Enum

    '環境設定　画像処理用定数
    Public Shared Property PATH_MEMBERS As String = "kaiin"

    Public Shared Property PREVIEW_FOLDER As String = "pict_preview\"
    Public Shared Property IKKATU_FOLDER As String = "select\"
    Public Shared Property MOVE_FOLDER As String = "pict_preview\move\"
    Public Shared Property PLANMOVE_FOLDER As String = "pict_preview\plan\"

    Public Shared Property DrawFilePath As String = "B_Draw\"
    Public Shared Property HtmlFilePath As String = "B_Html\"
    Public Shared Property IconFilePath As String = "B_Icon\"
    Public Shared Property MovieFilePath As String = "a\"
    Public Shared Property JpegFilePath As String = "B_Jpeg\"
    Public Shared Property OutFilePath As String = "B_Output\"
    Public Shared Property ReinsFilePath As String = "B_Reins\"
    Public Shared Property TempFilePath As String = "B_Temp\"
    Public Shared Property PlanFilePath As String = "B_plan\"

    Public Enum IMAGE_TORKUMODE
        TOROKU_ID = 0
        MOVE_ID
    End Enum

    Public Enum SELECT_MODE
        MADORI_ID = 1
        PHOTO_ID
    End Enum

    Public Shared Function ToRoundDown(ByVal dValue As Double, _
                                        ByVal iDigits As Integer) As Double
        ' dCoef shifts the wanted digits left of the point: iDigits 2 gives 100, and iDigits -1
        ' gives 0.1, which truncates to tens.
        Dim dCoef As Double = System.Math.Pow(10, iDigits)

        Dim db As Double = dValue

        Try
            If dValue > 0 Then
                ' Flooring and then scaling back truncates the value: 3.14159 with 2 digits
                ' becomes Floor(314.159) = 314, then 3.14.
                ToRoundDown = System.Math.Floor(db * dCoef) / dCoef
            Else
                ' Zero and negative inputs are not truncated but return 0, so -3.7 gives 0.
                ToRoundDown = 0
            End If
        Catch ex As Exception
            ToRoundDown = 0
        End Try
    End Function
End Class

''' <summary>
''' Image毎に定義する
''' </summary>
''' <remarks></remarks>
Public Class ImageDefine
    ''' <summary>
    ''' 画像選択時の表示モード
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ImageShowMode As Integer
        ''' <summary>
        ''' 新規に開く
        ''' </summary>
        ''' <remarks></remarks>
        NewOpen = 0
        ''' <summary>
        ''' 編集可能な状態でロードする（データを持った状態）
        ''' </summary>
        ''' <remarks></remarks>
        LoadEditable = 1
        ''' <summary>
        ''' 閲覧（参照）のみのロード
        ''' </summary>
        ''' <remarks></remarks>
        LoadOnly = 2
        ''' <summary>
        ''' Exif情報、もしくはイメージデータを取得する
        ''' </summary>
        ''' <remarks></remarks>
        GetExif = 3
    End Enum

    ''' <summary>
    ''' 画面終了時の結果
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ImageShowResult As Integer
        ''' <summary>
        ''' 未決定
        ''' </summary>
        ''' <remarks></remarks>
        None = 0
        ''' <summary>
        ''' データを保存
        ''' </summary>
        ''' <remarks></remarks>
        Save = 1
        ''' <summary>
        ''' データを破棄
        ''' </summary>
        ''' <remarks></remarks>
        Delete = 2
        ''' <summary>
        ''' 図面上に配置する
        ''' </summary>
        ''' <remarks></remarks>
        RoomDraw = 3
        ''' <summary>
        ''' エラーの為終了
        ''' </summary>
        ''' <remarks></remarks>
        [Error] = 4
    End Enum

    ''' <summary>
    ''' 画像処理（編集）状態管理
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ProcessStatusType As Integer
        ''' <summary>
        ''' 表示のみ
        ''' </summary>
        ''' <remarks></remarks>
        DispOnly = 0
        ''' <summary>
        ''' 編集可能（但し、編集中かどうかはわからない）
        ''' </summary>
        ''' <remarks></remarks>
        Editable = 1
        ''' <summary>
        ''' リサイズ完了時点にて編集中
        ''' </summary>
        ''' <remarks></remarks>
        Resize = 2
        ''' <summary>
        ''' トリミング完了時点にて編集中
        ''' </summary>
        ''' <remarks></remarks>
        Trim = 3
        ''' <summary>
        ''' 回転完了時点にて編集中
        ''' </summary>
        ''' <remarks></remarks>
        Rotate = 4 ' 編集完了時点に回転処理実行
        ''' <summary>
        ''' 秘匿設定完了時点にて編集中
        ''' </summary>
        ''' <remarks></remarks>
        Secret = 5
        ''' <summary>
        ''' コメント完了時点にて編集中
        ''' </summary>
        ''' <remarks></remarks>
        Comment = 6   ' コメント押下時に編集中状態に変更
        ''' <summary>
        ''' コメント編集中
        ''' </summary>
        ''' <remarks></remarks>
        CommentSetting = 7   ' コメント押下時に編集中状態に変更
        ''' <summary>
        ''' リサイズ設定中
        ''' </summary>
        ''' <remarks></remarks>
        ResizeSetting = 8   ' 編集ボタン押下時に編集
        ''' <summary>
        ''' 秘匿マスク設定中
        ''' </summary>
        ''' <remarks></remarks>
        SecretSetting = 9   ' 秘匿ボタン押下時に編集
        ''' <summary>
        ''' コンパス設定中
        ''' </summary>
        ''' <remarks></remarks>
        Compass = 10   ' コンパスボタン押下時
        ''' <summary>
        ''' ホワイトボード設定中
        ''' </summary>
        ''' <remarks></remarks>
        Effect = 11   ' ホワイトボードボタン押下時
    End Enum

    ''' <summary>
    ''' 回転タイプ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum RotationType As Integer
        ''' <summary>
        ''' 右９０度
        ''' </summary>
        ''' <remarks></remarks>
        Rotate90FlipNone = 0
        ''' <summary>
        ''' 左９０度
        ''' </summary>
        ''' <remarks></remarks>
        Rotate270FlipNone = 1
        ''' <summary>
        ''' 上下反転
        ''' </summary>
        ''' <remarks></remarks>
        RotateNoneFlipX = 2
        ''' <summary>
        ''' 左右反転
        ''' </summary>
        ''' <remarks></remarks>
        RotateNoneFlipY = 3
        ''' <summary>
        ''' 角度を元に回転
        ''' </summary>
        ''' <remarks></remarks>
        RotateAngle = 4
    End Enum

    ''' <summary>
    ''' File and RawData are the two save targets. The numbers are kept fixed at 0 and 1, like the
    ''' other enums in this class, so a value stored or passed as an Integer maps back to the same
    ''' target.
    ''' </summary>
    Public Enum SaveDeviceType As Integer
        ''' <summary>ファイルに書き込む</summary>
        File = 0
        ''' <summary>データに書き込む</summary>
        RawData = 1
    End Enum

End Class

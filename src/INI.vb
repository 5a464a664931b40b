' Wraps the Windows private-profile functions so INI files can be read and written through one
' object. The caller sets FileName, ApplicationName (the section) and KeyName, then calls a Get or
' Set method; each method first checks that the fields it needs are non-empty and throws
' ArgumentOutOfRangeException if not. StringLength sizes the read buffers and caps the length of
' written strings, so one setting governs both directions. The section methods move whole sections
' as null-separated key=value strings, and JpegParam is a separate holder of JPEG save settings
' whose Dispose, like IniProfile's, only records that it ran.
Imports System.Runtime.InteropServices

''' <summary>
''' INIファイルを読み込み、書き込みを行う
''' </summary>
Public Class IniProfile : Implements IDisposable

#Region " 内部コレクション "


#End Region

#Region " Win32 APIの宣言 "


#Region " INIファイル操作"
    ''' <summary>
    ''' プロファイルから文字列を取得する
    ''' </summary>
    ''' <param name="lpApplicationName">PrivateProfile文字列のセクション</param>
    ''' <param name="lpKeyName">PrivateProfile文字列のキー</param>
    ''' <param name="lpDefault">lpApplicationName、またはlpKeyNameがNULLのときに初期値に使われる文字列</param>
    ''' <param name="lpReturnedString">受け取るバッファ</param>
    ''' <param name="nSize">受け取るバッファのサイズ</param>
    ''' <param name="lpFileName">Profile文字列の存在するファイル</param>
    ''' <returns>取得された文字列の長さ</returns>
    <System.Security.SuppressUnmanagedCodeSecurity()> _
    Private Declare Auto Function GetPrivateProfileString _
        Lib "KERNEL32.DLL" Alias "GetPrivateProfileString" ( _
            ByVal lpApplicationName As String, _
            ByVal lpKeyName As String, _
            ByVal lpDefault As String, _
            ByVal lpReturnedString As System.Text.StringBuilder, _
            ByVal nSize As Integer, _
            ByVal lpFileName As String) _
        As Integer

    ''' <summary>
    ''' プロファイルから整数を取得する
    ''' </summary>
    ''' <param name="lpApplicationName">PrivateProfile文字列のセクション</param>
    ''' <param name="lpKeyName">PrivateProfile文字列のキー</param>
    ''' <param name="nDefault">lpApplicationName、またはlpKeyNameがNULLのときに初期値に使われる整数</param>
    ''' <param name="lpFileName">Profile文字列の存在するファイル</param>
    ''' <returns>取得された整数(符号なし)</returns>
    <System.Security.SuppressUnmanagedCodeSecurity()> _
    Private Declare Auto Function GetPrivateProfileInt _
        Lib "KERNEL32.DLL" Alias "GetPrivateProfileInt" ( _
            ByVal lpApplicationName As String, _
            ByVal lpKeyName As String, _
            ByVal nDefault As Integer, _
            ByVal lpFileName As String) _
        As Integer

    ''' <summary>
    ''' プロファイルに文字列を書き込む
    ''' </summary>
    ''' <param name="lpApplicationName">PrivateProfile文字列のセクション</param>
    ''' <param name="lpKeyName">PrivateProfile文字列のキー</param>
    ''' <param name="lpString">lpKeyNameに追加する文字列</param>
    ''' <param name="lpFileName">PrivateProfile文字列のセクション</param>
    ''' <returns>書き込みに成功した場合、0(ゼロ)ではない整数</returns>
    <System.Security.SuppressUnmanagedCodeSecurity()> _
    Private Declare Auto Function WritePrivateProfileString _
        Lib "KERNEL32.DLL" Alias "WritePrivateProfileString" ( _
            ByVal lpApplicationName As String, _
            <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, _
            <MarshalAs(UnmanagedType.LPTStr)> ByVal lpString As String, _
            ByVal lpFileName As String) _
        As Integer

    ''' <summary>
    ''' プロファイルからセクション内のすべてのキーと値を取得する
    ''' </summary>
    ''' <param name="lpApplicationName">PrivateProfile文字列のセクション</param>
    ''' <param name="lpReturnedString">受け取るバッファ</param>
    ''' <param name="nSize">受け取るバッファのサイズ</param>
    ''' <param name="lpFileName">Profile文字列の存在するファイル</param>
    <DllImport("KERNEL32", EntryPoint:="GetPrivateProfileSectionA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    <System.Security.SuppressUnmanagedCodeSecurity()> _
    Private Shared Function GetPrivateProfileSection( _
        ByVal lpApplicationName As String, _
            ByVal lpReturnedString As Byte(), _
            ByVal nSize As Integer, _
            ByVal lpFileName As String) _
        As Integer
    End Function

    ''' <summary>
    ''' プロファイルにセクション内のキーと値を書き込む
    ''' </summary>
    ''' <param name="lpApplicationName">PrivateProfile文字列のセクション</param>
    ''' <param name="lpString">追加するキーと値</param>
    ''' <param name="lpFileName">PrivateProfile文字列のセクション</param>
    <DllImport("KERNEL32", EntryPoint:="WritePrivateProfileSectionA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
        Private Shared Function WritePrivateProfileSection( _
             ByVal lpApplicationName As String, _
             ByVal lpString As String, _
             ByVal lpFileName As String) _
        As Integer
    End Function
#End Region


#End Region

#Region " コンストラクタ "

#Region " 初期化 "
    ''' <summary>
    ''' オブジェクトを初期化する
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' オブジェクトを初期化する
    ''' </summary>
    ''' <param name="fileName">ファイル名</param>
    ''' <remarks>フィールドにpathをセット</remarks>
    Public Sub New(ByVal FileName As String)
        ' Only stores the path; the file is not opened or checked until a Get or Set passes it to
        ' the Windows calls. After the parameterless constructor the path is empty, so FileName
        ' must be set before any method, or the checks throw.
        Me._filePath = FileName
    End Sub

    ''' <summary>リソースを開放する</summary>
    ''' <remarks>GC.SuppressFinalize()を呼び子クラスから継承されているならば、バックエンドオブジェクトのリソースを開放する</remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Me.disposedValue = False Then

        End If
        ' Nothing is released; the method only marks the object disposed, so a second Dispose has
        ' no further effect.
        Me.disposedValue = True
    End Sub
#End Region

#Region "INI read"
    Public Sub SysCfgRead()

    End Sub
#End Region
#Region "Dispose関数"

    Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

    ' このコードは、破棄可能なパターンを実行できるようにするために、Visual Basic によって追加されました。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップコードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

#Region " プロパティ "
    ''' <summary>
    ''' FileName and the constructor share _filePath, so setting either one replaces the path used
    ''' by every later call.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return Me._filePath
        End Get
        Set(ByVal str As String)
            Me._filePath = str
        End Set
    End Property
    Public Property ApplicationName() As String
        Get
            Return Me._applicationName
        End Get
        Set(ByVal str As String)
            Me._applicationName = str
        End Set
    End Property
    Public Property KeyName() As String
        Get
            Return Me._keyName
        End Get
        Set(ByVal str As String)
            Me._keyName = str
        End Set
    End Property
    ''' <summary>
    ''' Negative values are ignored and the previous length is kept. Zero is accepted: GetString
    ''' then reads into a one-character buffer and always returns empty, and SetString accepts only
    ''' empty strings.
    ''' </summary>
    Public Property StringLength() As Integer
        Get
            Return Me._stringLength
        End Get
        Set(ByVal len As Integer)
            '０以上
            If len >= 0 Then
                Me._stringLength = len
            End If
        End Set
    End Property
#End Region

#Region " フィールド "
    Protected _filePath As String = String.Empty          ' INIファイルのパス
    Protected _applicationName As String = String.Empty     ' セクション名
    Protected _keyName As String = String.Empty             ' キー名
    ''' <summary>
    ''' The default gives GetString a 1025-character buffer and GetSectionValues a 1025-byte one,
    ''' one more than the length to leave room for the terminating null.
    ''' </summary>
    Protected _stringLength As Integer = 1024       ' 読み込み文字列の長さ

#End Region
#Region " メソッド "

    ''' <summary>
    ''' 文字列値を取得する
    ''' </summary>
    ''' <param name="DefaultValue">指定したキーが存在しない場合に返される規定値</param>
    ''' <returns>指定されたキーの文字列値</returns>
    Public Function GetString(ByVal DefaultValue As String) As String
        '必須のパラメータのチェック
        If _filePath.Length <= 0 OrElse _
            _applicationName.Length <= 0 OrElse _
            _keyName.Length <= 0 Then
            ' Only emptiness is checked; the fields start as String.Empty, but if Nothing is
            ' assigned through a property, .Length throws NullReferenceException here instead.
            Throw New ArgumentOutOfRangeException("パラメータが不正です。")
        End If

        '値を取得する
        Dim builder As New System.Text.StringBuilder(_stringLength + 1)
        ' Capacity is passed as nSize, so a value longer than StringLength characters comes back
        ' cut to StringLength, and a missing key or section yields DefaultValue. The returned
        ' length is not used.
        GetPrivateProfileString(Me._applicationName, Me._keyName, DefaultValue, builder, builder.Capacity, Me._filePath)
        Return builder.ToString()
    End Function

    ''' <summary>
    ''' 整数値を取得する
    ''' </summary>
    ''' <param name="DefaultValue">指定したキーが存在しない場合に返される規定値</param>
    ''' <returns>指定されたキーの整数値</returns>
    Public Function GetInteger(ByVal DefaultValue As Integer) As Integer
        'パラメータのチェック
        If _filePath.Length <= 0 OrElse _
            _applicationName.Length <= 0 OrElse _
            _keyName.Length <= 0 Then
            Throw New ArgumentOutOfRangeException("パラメータが不正です。")
        End If

        ' A missing key returns DefaultValue; the Windows call parses the stored text itself, so
        ' no buffer or length is needed.
        Return GetPrivateProfileInt(Me._applicationName, Me._keyName, DefaultValue, Me._filePath)
    End Function

    ''' <summary>
    ''' 真偽値を取得する
    ''' </summary>
    ''' <param name="DefaultValue">指定したキーが存在しない場合に返される規定値</param>
    ''' <returns>指定されたキーの真偽値</returns>
    Public Function GetBoolean(ByVal DefaultValue As Boolean) As Boolean
        'パラメータのチェック
        If _filePath.Length <= 0 OrElse _
            _applicationName.Length <= 0 OrElse _
            _keyName.Length <= 0 Then
            Throw New ArgumentOutOfRangeException("パラメータが不正です。")
        End If

        '値を取得する
        Dim builder As New System.Text.StringBuilder(_stringLength + 1)
        Dim defaultValueString As String

        ' The default is turned into text so that the missing-key case passes through the same
        ' comparison below: DefaultValue True becomes "TRUE" and returns True.
        defaultValueString = CStr(IIf(DefaultValue = True, "TRUE", "FALSE"))

        GetPrivateProfileString(Me._applicationName, Me._keyName, defaultValueString, builder, builder.Capacity, Me._filePath)

        defaultValueString = builder.ToString().ToUpper()

        ' Upper-casing makes the match case-insensitive. "yes", "True" and "1" give True, while
        ' "on", "2", "0" and a key that exists with an empty value give False, the last even when
        ' DefaultValue is True.
        Select Case defaultValueString
            Case "TRUE", "1", "YES"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' 文字列値を書き込む
    ''' </summary>
    ''' <param name="Value">書き込む文字列</param>
    Public Sub SetString(ByVal Value As String)
        'パラメータのチェック
        If _filePath.Length <= 0 OrElse _
            _applicationName.Length <= 0 OrElse _
            _keyName.Length <= 0 Then
            Throw New ArgumentOutOfRangeException("パラメータが不正です。")
        End If

        ' Rejecting more than StringLength characters keeps every written value readable in full
        ' by GetString with the same StringLength. With 1024, for example, a 1025-character string
        ' throws ApplicationException and nothing is written.
        If Value.Length > _stringLength Then
            Throw New ApplicationException(String.Concat("文字数が多すぎます。文字数は", StringLength.ToString(), "までです。"))
        End If

        ' The Windows call creates the file, section or key as needed and replaces an existing
        ' value. Its success result is discarded, so a failed write raises nothing.
        WritePrivateProfileString(Me._applicationName, Me._keyName, Value, Me._filePath)
    End Sub

    ''' <summary>
    ''' 整数値を書き込む
    ''' </summary>
    ''' <param name="Value">書き込む整数</param>
    Public Sub SetInteger(ByVal Value As Integer)
        'パラメータのチェック
        If _filePath.Length <= 0 OrElse _
            _applicationName.Length <= 0 OrElse _
            _keyName.Length <= 0 Then
            Throw New ArgumentOutOfRangeException("パラメータが不正です。")
        End If

        Dim writeValue As String
        ' No length check is needed, because an Integer's text is at most 11 characters, as in
        ' "-2147483648".
        writeValue = CStr(Value)
        WritePrivateProfileString(Me._applicationName, Me._keyName, writeValue, Me._filePath)
    End Sub
    ''' <summary>
    ''' 指定したセクション内のすべてのキーと値を削除する
    ''' </summary>
    Public Sub DeleteSectionName()
        'パラメータのチェック
        If _filePath.Length <= 0 OrElse _
            _applicationName.Length <= 0 Then
            Throw New ArgumentOutOfRangeException("パラメータが不正です。")
        End If

        ' Passing Nothing as the key makes the Windows call remove the whole section with all its
        ' keys; KeyName is neither checked nor used.
        WritePrivateProfileString(Me._applicationName, Nothing, Nothing, Me._filePath)
    End Sub

    ''' <summary>
    ''' 指定したキーを削除する
    ''' </summary>
    Public Sub DeleteKeyName()
        'パラメータのチェック
        If _filePath.Length <= 0 OrElse _
            _applicationName.Length <= 0 OrElse _
            _keyName.Length <= 0 Then
            Throw New ArgumentOutOfRangeException("パラメータが不正です。")
        End If

        ' Nothing as the value removes only this key and leaves the rest of the section.
        WritePrivateProfileString(Me._applicationName, Me._keyName, Nothing, Me._filePath)
    End Sub

    ''' <summary>
    ''' 指定したセクション内のすべてのキーと値を取得する
    ''' </summary>
    ''' <returns>キーと値の入った文字列配列</returns>
    Public Function GetSectionValues() As String()
        'パラメータのチェック
        If _filePath.Length <= 0 OrElse _
            _applicationName.Length <= 0 Then
            Throw New ArgumentOutOfRangeException("パラメータが不正です。")
        End If

        '値を取得する
        Dim buffer(_stringLength) As Byte
        Dim result As String() = Nothing
        Dim length As Integer

        ' The section calls use the ANSI entry points, so buffer.Length counts bytes, not
        ' characters. Text in a double-byte code page takes two bytes per such character, and a
        ' section larger than the buffer comes back truncated.
        length = GetPrivateProfileSection(Me._applicationName, buffer, buffer.Length, Me._filePath)
        ' A missing or empty section gives length 0, so the method returns Nothing rather than an
        ' empty array, and callers must check for it.
        If length <> 0 Then
            ' Each key=value entry in the buffer ends with a null, and length stops before the
            ' final terminator. Entries a=1 and b=2 therefore split into {"a=1", "b=2", ""}, with
            ' a trailing empty element. Encoding.Default decodes with the same code page the ANSI
            ' call used.
            result = System.Text.Encoding.Default.GetString(buffer, 0, length).Split(ControlChars.NullChar)
        End If

        Return result
    End Function

    ''' <summary>
    ''' 指定したセクションにキーと値を書き込む
    ''' </summary>
    ''' <param name="Value">書き込むキーと値のStringの入った配列</param>
    Public Function SetSectionValues(ByVal Value As String()) As Integer
        'パラメータのチェック
        If _filePath.Length <= 0 OrElse _
            _applicationName.Length <= 0 Then
            Throw New ArgumentOutOfRangeException("パラメータが不正です。")
        End If

        ' Each element must be a "key=value" string. Joining with nulls, appending one null and
        ' adding the null the marshaller supplies forms the double-null ending the Windows call
        ' expects. The call replaces every existing key in the section with these entries, and its
        ' result, nonzero on success, is returned.
        Return WritePrivateProfileSection(Me._applicationName, String.Join(vbNullChar, Value) & vbNullChar, Me._filePath)
    End Function

#End Region

End Class
''' <summary>
''' Holds JPEG save settings with the defaults below; the setters store any value unchecked, so a
''' JpegQuantum of 500 is kept as is.
''' </summary>
Public Class JpegParam : Implements IDisposable

#Region " 内部コレクション "

#End Region

#Region " コンストラクタ"

#End Region

#Region "Dispose関数"

    Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

    ' このコードは、破棄可能なパターンを実行できるようにするために、Visual Basic によって追加されました。
    ''' <summary>リソースを開放する</summary>
    ''' <remarks>GC.SuppressFinalize()を呼び子クラスから継承されているならば、バックエンドオブジェクトのリソースを開放する</remarks>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Me.disposedValue = False Then

        End If
        ' As in IniProfile, this only sets the flag, since the class holds nothing to release.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップコードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Property"
    ''' <summary>保存優先順位　[画質|ファイルサイズ]</summary>
    Public Enum SavePriority
        Quality = 0                '画質
        FileSize = 1            'ファイルサイズ
    End Enum
    Private _Key As String = String.Empty
    ''' <summary>デフォルトキー</summary>
    Public Property Key() As String
        Get
            Return Me._Key
        End Get
        Set(ByVal Value As String)
            Me._Key = Value
        End Set
    End Property

    Private _Name As String = String.Empty
    ''' <summary>名称</summary>
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal Value As String)
            Me._Name = Value
        End Set
    End Property
    ''' <summary>書き込みの優先項目</summary>

    Private _Priority As SavePriority = SavePriority.FileSize
    ''' <summary>
    ''' Defaults to FileSize, so unless it is changed, a caller reads file size rather than quality
    ''' as the priority.
    ''' </summary>
    Public Property Priority() As SavePriority
        Get
            Return Me._Priority
        End Get
        Set(ByVal Value As SavePriority)
            Me._Priority = Value
        End Set
    End Property

    ''' <summary>画質レベル</summary>
    Private _JpegQuantum As Integer = 75
    Public Property JpegQuantum() As Integer
        Get
            Return Me._JpegQuantum
        End Get
        Set(ByVal Value As Integer)
            Me._JpegQuantum = Value
        End Set
    End Property

    ''' <summary>ファイルサイズ値</summary>
    Private _JpegFileSize As Long = 100
    Public Property JpegFileSize() As Long
        Get
            Return Me._JpegFileSize
        End Get
        Set(ByVal Value As Long)
            Me._JpegFileSize = Value
        End Set
    End Property

    ''' <summary>ファイルサイズ基準値のフラグ</summary>
    ''' <remarks>ファイルサイズの許容基準値</remarks>
    Private _JpegFileSizeUpperLimit As Boolean = False
    Public Property JpegFileSizeUpperLimit() As Boolean
        Get
            Return Me._JpegFileSizeUpperLimit
        End Get
        Set(ByVal Value As Boolean)
            Me._JpegFileSizeUpperLimit = Value
        End Set
    End Property


    ''' <summary>プログレッシブに保存するかのフラグ</summary>
    ''' <value>True=する'False=しない</value>
    ''' <remarks>Websever実行時の表示を連続で行う場合のみにチェックを入れる</remarks>
    Private _JpegProgressive As Boolean = False
    Public Property JpegProgressive() As Boolean
        Get
            Return Me._JpegProgressive
        End Get
        Set(ByVal Value As Boolean)
            Me._JpegProgressive = Value
        End Set
    End Property

    ''' <summary>圧縮率</summary>
    Private _JpegSubsamp As IMAGEKIT7Lib.JpegSubsampConstants = IMAGEKIT7Lib.JpegSubsampConstants.JPSAMP_411
    ''' <summary>
    ''' Defaults to JPSAMP_411 from the imaging library's subsampling constants.
    ''' </summary>
    Public Property JpegSubsamp() As IMAGEKIT7Lib.JpegSubsampConstants
        Get
            Return Me._JpegSubsamp
        End Get
        Set(ByVal Value As IMAGEKIT7Lib.JpegSubsampConstants)
            Me._JpegSubsamp = Value
        End Set
    End Property


#End Region


#Region "Method"

#End Region

End Class

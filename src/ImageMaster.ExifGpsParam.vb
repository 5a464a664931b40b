''' <summary>
''' メインデータを追加
''' </summary>
''' <remarks></remarks>
Public Class ExifGpsParam
    Implements IDisposable

#Region "Mainデータの追加"

#Region "#Mainデータ"

    ''' <summary>
    ''' Main image tag values kept as plain text; the constructor and Clear reset each of these to
    ''' String.Empty, and GetInformation prints them under their own labels.
    ''' </summary>
    Private _MainArtist As String
    Private _MainCopyright As String
    Private _MainDatetime As String
    Private _MainImageDescription As String
    Private _MainMake As String
    Private _MainModel As String
    Private _MainSoftware As String
    Private _MakerNote As String

#End Region

#End Region

#Region "カシオカードの追加"

#Region "#撮影情報"
    ''' <summary>撮像感度</summary>
    Private _ISOSpeedRatings As Integer
#End Region

#Region "#バージョン番号管理"
    ''' <summary>EXIFのバージョン番号を取得します。</summary>
    Private _Version As String
    ''' <summary>GPSのバージョン番号を取得します。</summary>
    Private _GpsVersion As String
#End Region

#Region "#位置情報"
    ''' <summary>使用している測位方式の測地系名を取得する。</summary>
    Private _MapDatumString As String

    ''' <summary>緯度(16進数4byteを2byte分子分母に分割) / 度</summary>
    Private _Latitude As String
    ''' <summary>緯度 度(分子)</summary>
    Private _LatitudeD0 As Integer
    ''' <summary>緯度 度(分母)</summary>
    Private _LatitudeD1 As Integer
    ''' <summary>緯度 分(分子)</summary>
    Private _LatitudeM0 As Integer
    ''' <summary>緯度 分(分母)</summary>
    Private _LatitudeM1 As Integer
    ''' <summary>緯度 秒(分子)</summary>
    Private _LatitudeS0 As Integer
    ''' <summary>緯度 秒(分母)</summary>
    Private _LatitudeS1 As Integer

    ''' <summary>経度(16進数4byteを2byte分子分母に分割) / 度</summary>
    Private _Longitude As String
    ''' <summary>経度 度(分子)</summary>
    Private _LongitudeD0 As Integer
    ''' <summary>経度 度(分母)</summary>
    Private _LongitudeD1 As Integer
    ''' <summary>経度 分(分子)</summary>
    Private _LongitudeM0 As Integer
    ''' <summary>経度 分(分母)</summary>
    Private _LongitudeM1 As Integer
    ''' <summary>経度 秒(分子)</summary>
    Private _LongitudeS0 As Integer
    ''' <summary>経度 秒(分母)</summary>
    Private _LongitudeS1 As Integer
#End Region

#Region "#コメント"
    ''' <summary>コメントを取得します。</summary>
    Private _UserComment As String
    ''' <summary>コメント識別コードを取得します。</summary>
    Private _UserCommentID As String
#End Region

#End Region

    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Sets the main tags, ISO value, version strings and map datum to empty or zero. Latitude,
        ' Longitude, UserComment and UserCommentID are not assigned here and stay Nothing until
        ' they are set or Clear runs. The integer rational parts keep their default of 0, so the
        ' coordinate getters return 0 on a new instance.
        Me.MainArtist = String.Empty
        Me.MainCopyright = String.Empty
        Me.MainDatetime = String.Empty
        Me.MainImageDescription = String.Empty
        Me.MainMake = String.Empty
        Me.MainModel = String.Empty
        Me.MainSoftware = String.Empty
        Me.MakerNote = String.Empty
        Me.ISOSpeedRatings = 0
        Me.Version = String.Empty
        Me.GpsVersion = String.Empty
        Me.MapDatumString = String.Empty
    End Sub

    ''' <summary>
    ''' リソースの破棄
    ''' </summary>
    ''' <remarks></remarks>
    Private disposedValue As Boolean
    ''' <summary>
    ''' Overridable hook called by Dispose. It only records that disposal has happened, so the
    ''' disposing flag does not change behaviour here and repeated calls change nothing further.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Me.disposedValue = False Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' 破棄
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the overridable overload first, so a derived class can release its own resources,
        ' then removes this object from finalization so no finalizer repeats the work.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' 緯度（度）を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLatitudeDeg() As Double
        ' Degrees are stored as a rational: numerator D0 over denominator D1. A positive
        ' denominator gives floating division, e.g. 35/1 = 35.0. A zero or negative denominator,
        ' which is the state after New or Clear, returns the numerator without dividing, so 0 over
        ' 0 yields 0 rather than NaN.
        If _LatitudeD1 > 0 Then
            Return _LatitudeD0 / _LatitudeD1
        Else
            Return _LatitudeD0
        End If
    End Function

    ''' <summary>
    ''' 緯度（分）を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLatitudeMin() As Double
        ' Minutes use the same rule. VB's / on two Integers divides as Double, so 4050/100 gives
        ' 40.5 rather than a truncated 40.
        If _LatitudeM1 > 0 Then
            Return _LatitudeM0 / _LatitudeM1
        Else
            Return _LatitudeM0
        End If
    End Function

    ''' <summary>
    ''' 緯度（秒）を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLatitudeSec() As Double
        ' Seconds follow the same numerator/denominator rule, e.g. 1234/100 = 12.34. The three
        ' parts are returned separately, so with the examples above decimal degrees would be 35 +
        ' 40.5/60 + 12.34/3600, which the caller must compute.
        If _LatitudeS1 > 0 Then
            Return _LatitudeS0 / _LatitudeS1
        Else
            Return _LatitudeS0
        End If
    End Function

    ''' <summary>
    ''' 経度（度）を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLongitudeDeg() As Double
        ' Longitude mirrors the latitude getters on the LongitudeD0/D1 pair. No hemisphere is
        ' applied, so the sign comes only from the stored numerator and denominator.
        If _LongitudeD1 > 0 Then
            Return _LongitudeD0 / _LongitudeD1
        Else
            Return _LongitudeD0
        End If
    End Function


    ''' <summary>
    ''' 経度（分）を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLongitudeMin() As Double
        ' Same rule on the minutes pair: for example, 1530/100 gives 15.3, and a denominator of 0
        ' or below returns LongitudeM0 unchanged.
        If _LongitudeM1 > 0 Then
            Return _LongitudeM0 / _LongitudeM1
        Else
            Return _LongitudeM0
        End If
    End Function

    ''' <summary>
    ''' 経度（秒）を取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLongitudeSec() As Double
        ' Same rule on the seconds pair: a non-positive LongitudeS1 returns LongitudeS0 as it is.
        If _LongitudeS1 > 0 Then
            Return _LongitudeS0 / _LongitudeS1
        Else
            Return _LongitudeS0
        End If
    End Function

    ''' <summary>
    ''' Getする情報の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInformation() As String
        ' Builds a multi-line dump with one "Label：value" line per item, joined by vbNewLine. It
        ' mixes the raw strings with the values computed by the six coordinate getters and
        ' MapDatum, e.g. "MapDatum：TOKYO (1)". Strings that are still Nothing concatenate as empty
        ' text with &, so a fresh instance does not throw here. Numbers are formatted by ToString
        ' with the current culture.
        Return "GpsVersion：" & Me.GpsVersion & _
        vbNewLine & "ISOSpeedRatings：" & Me.ISOSpeedRatings.ToString() & _
        vbNewLine & "Latitude：" & Me.Latitude & _
        vbNewLine & "LatitudeD：" & Me.GetLatitudeDeg().ToString() & _
        vbNewLine & "LatitudeM：" & Me.GetLatitudeMin().ToString() & _
        vbNewLine & "LatitudeS：" & Me.GetLatitudeSec().ToString() & _
        vbNewLine & "Longitude：" & Me.Longitude & _
        vbNewLine & "LongitudeD：" & Me.GetLongitudeDeg().ToString() & _
        vbNewLine & "LongitudeM：" & Me.GetLongitudeMin().ToString() & _
        vbNewLine & "LongitudeS：" & Me.GetLongitudeSec().ToString() & _
        vbNewLine & "MainArtist：" & Me.MainArtist & _
        vbNewLine & "MainCopyright：" & Me.MainCopyright & _
        vbNewLine & "MainDatetime：" & Me.MainDatetime & _
        vbNewLine & "MainImageDescription：" & Me.MainImageDescription & _
        vbNewLine & "MainMake：" & Me.MainMake & _
        vbNewLine & "MainModel：" & Me.MainModel & _
        vbNewLine & "MainSoftware：" & Me.MainSoftware & _
        vbNewLine & "MakerNote：" & Me.MakerNote & _
        vbNewLine & "MapDatum：" & Me.MapDatumString & " (" & Me.MapDatum.ToString() & ")" & _
        vbNewLine & "UserComment：" & Me.UserComment & _
        vbNewLine & "UserCommentID：" & Me.UserCommentID & _
        vbNewLine & "Version：" & Me.Version
    End Function

    ''' <summary>
    ''' タグ情報の内容を初期化する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear()
        ' Resets every stored value, including the coordinate strings, rational parts and comment
        ' fields that the constructor leaves unassigned. After Clear every string is empty and
        ' every coordinate getter returns 0.
        Me.GpsVersion = String.Empty
        Me.ISOSpeedRatings = 0
        Me.Latitude = String.Empty
        Me.LatitudeD0 = 0
        Me.LatitudeD1 = 0
        Me.LatitudeM0 = 0
        Me.LatitudeM1 = 0
        Me.LatitudeS0 = 0
        Me.LatitudeS1 = 0
        Me.Longitude = String.Empty
        Me.LongitudeD0 = 0
        Me.LongitudeD1 = 0
        Me.LongitudeM0 = 0
        Me.LongitudeM1 = 0
        Me.LongitudeS0 = 0
        Me.LongitudeS1 = 0

        Me.MainArtist = String.Empty
        Me.MainCopyright = String.Empty
        Me.MainDatetime = String.Empty
        Me.MainImageDescription = String.Empty
        Me.MainMake = String.Empty
        Me.MainModel = String.Empty
        Me.MainSoftware = String.Empty
        Me.MakerNote = String.Empty
        Me.MapDatumString = String.Empty
        Me.UserComment = String.Empty
        Me.UserCommentID = String.Empty
        Me.Version = String.Empty

    End Sub

    ''' <summary>
    ''' This and the following read-write properties, through UserCommentID, only store and return
    ''' their backing field, with no validation or change notification. MapDatum is the only
    ''' computed one.
    ''' </summary>
    Public Property MainArtist() As String
        Get
            Return _MainArtist
        End Get
        Set(ByVal value As String)
            _MainArtist = value
        End Set
    End Property
    Public Property MainCopyright() As String
        Get
            Return _MainCopyright
        End Get
        Set(ByVal value As String)
            _MainCopyright = value
        End Set
    End Property
    Public Property MainDatetime() As String
        Get
            Return _MainDatetime
        End Get
        Set(ByVal value As String)
            _MainDatetime = value
        End Set
    End Property
    Public Property MainImageDescription() As String
        Get
            Return _MainImageDescription
        End Get
        Set(ByVal value As String)
            _MainImageDescription = value
        End Set
    End Property
    Public Property MainMake() As String
        Get
            Return _MainMake
        End Get
        Set(ByVal value As String)
            _MainMake = value
        End Set
    End Property
    Public Property MainModel() As String
        Get
            Return _MainModel
        End Get
        Set(ByVal value As String)
            _MainModel = value
        End Set
    End Property
    Public Property MainSoftware() As String
        Get
            Return _MainSoftware
        End Get
        Set(ByVal value As String)
            _MainSoftware = value
        End Set
    End Property
    Public Property MakerNote() As String
        Get
            Return _MakerNote
        End Get
        Set(ByVal value As String)
            _MakerNote = value
        End Set
    End Property

    ''' <summary>
    ''' Held as a single Integer. New and Clear leave it at 0, and GetInformation prints that as 0.
    ''' </summary>
    Public Property ISOSpeedRatings() As Integer
        Get
            Return _ISOSpeedRatings
        End Get
        Set(ByVal value As Integer)
            _ISOSpeedRatings = value
        End Set
    End Property

    Public Property Version() As String
        Get
            Return _Version
        End Get
        Set(ByVal value As String)
            _Version = value
        End Set
    End Property

    Public Property GpsVersion() As String
        Get
            Return _GpsVersion
        End Get
        Set(ByVal value As String)
            _GpsVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Free-text datum name. MapDatum derives its numeric code from this string on each read, so
    ''' setting this is enough to change MapDatum.
    ''' </summary>
    Public Property MapDatumString() As String
        Get
            Return _MapDatumString
        End Get
        Set(ByVal value As String)
            _MapDatumString = value
        End Set
    End Property

    ''' <summary>
    ''' Computed on every read rather than stored. It returns 1 when the datum name contains TOKYO
    ''' in any letter case, e.g. "Tokyo" or "TOKYO DATUM", and 0 otherwise, e.g. "WGS-84". In VB,
    ''' comparing Nothing with String.Empty using &lt;&gt; gives False, so a Nothing name takes the
    ''' 0 path and ToUpper is never called on it.
    ''' </summary>
    Public ReadOnly Property MapDatum() As Integer
        Get
            Dim res As Integer = 0
            If Me.MapDatumString <> String.Empty AndAlso Me.MapDatumString.ToUpper().Contains("TOKYO") Then
                res = 1
            End If
            Return res
        End Get
    End Property

    ''' <summary>
    ''' Raw text form of the latitude. It is independent of LatitudeD0 through LatitudeS1, so
    ''' setting one does not update the other and callers must keep them consistent.
    ''' </summary>
    Public Property Latitude() As String
        Get
            Return _Latitude
        End Get
        Set(ByVal value As String)
            _Latitude = value
        End Set
    End Property

    ''' <summary>
    ''' Numerator of the degrees rational read by GetLatitudeDeg.
    ''' </summary>
    Public Property LatitudeD0() As Integer
        Get
            Return _LatitudeD0
        End Get
        Set(ByVal value As Integer)
            _LatitudeD0 = value
        End Set
    End Property

    ''' <summary>
    ''' Denominator paired with LatitudeD0. Any value of 0 or below makes GetLatitudeDeg return the
    ''' numerator without dividing.
    ''' </summary>
    Public Property LatitudeD1() As Integer
        Get
            Return _LatitudeD1
        End Get
        Set(ByVal value As Integer)
            _LatitudeD1 = value
        End Set
    End Property

    Public Property LatitudeM0() As Integer
        Get
            Return _LatitudeM0
        End Get
        Set(ByVal value As Integer)
            _LatitudeM0 = value
        End Set
    End Property

    ''' <summary>
    ''' Denominator for the minutes. It has the same non-positive rule as LatitudeD1, applied in
    ''' GetLatitudeMin.
    ''' </summary>
    Public Property LatitudeM1() As Integer
        Get
            Return _LatitudeM1
        End Get
        Set(ByVal value As Integer)
            _LatitudeM1 = value
        End Set
    End Property

    Public Property LatitudeS0() As Integer
        Get
            Return _LatitudeS0
        End Get
        Set(ByVal value As Integer)
            _LatitudeS0 = value
        End Set
    End Property

    ''' <summary>
    ''' Denominator for the seconds, read by GetLatitudeSec with the same rule.
    ''' </summary>
    Public Property LatitudeS1() As Integer
        Get
            Return _LatitudeS1
        End Get
        Set(ByVal value As Integer)
            _LatitudeS1 = value
        End Set
    End Property

    ''' <summary>
    ''' Text form of the longitude. Like Latitude, it is not linked to the LongitudeD0 through
    ''' LongitudeS1 parts.
    ''' </summary>
    Public Property Longitude() As String
        Get
            Return _Longitude
        End Get
        Set(ByVal value As String)
            _Longitude = value
        End Set
    End Property

    Public Property LongitudeD0() As Integer
        Get
            Return _LongitudeD0
        End Get
        Set(ByVal value As Integer)
            _LongitudeD0 = value
        End Set
    End Property

    ''' <summary>
    ''' Denominator for LongitudeD0. A value of 0 or below means GetLongitudeDeg returns the
    ''' numerator unchanged.
    ''' </summary>
    Public Property LongitudeD1() As Integer
        Get
            Return _LongitudeD1
        End Get
        Set(ByVal value As Integer)
            _LongitudeD1 = value
        End Set
    End Property

    Public Property LongitudeM0() As Integer
        Get
            Return _LongitudeM0
        End Get
        Set(ByVal value As Integer)
            _LongitudeM0 = value
        End Set
    End Property

    Public Property LongitudeM1() As Integer
        Get
            Return _LongitudeM1
        End Get
        Set(ByVal value As Integer)
            _LongitudeM1 = value
        End Set
    End Property

    Public Property LongitudeS0() As Integer
        Get
            Return _LongitudeS0
        End Get
        Set(ByVal value As Integer)
            _LongitudeS0 = value
        End Set
    End Property

    Public Property LongitudeS1() As Integer
        Get
            Return _LongitudeS1
        End Get
        Set(ByVal value As Integer)
            _LongitudeS1 = value
        End Set
    End Property

    ''' <summary>
    ''' Not assigned by the constructor, so it reads Nothing on a new instance until it is set or
    ''' cleared. In that case GetInformation prints it as empty.
    ''' </summary>
    Public Property UserComment() As String
        Get
            Return _UserComment
        End Get
        Set(ByVal value As String)
            _UserComment = value
        End Set
    End Property

    ''' <summary>
    ''' Like UserComment, it starts as Nothing and becomes empty only through Clear or an explicit
    ''' set.
    ''' </summary>
    Public Property UserCommentID() As String
        Get
            Return _UserCommentID
        End Get
        Set(ByVal value As String)
            _UserCommentID = value
        End Set
    End Property
End Class

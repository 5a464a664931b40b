''' <summary>
''' Holds one 画像マスタ row. ImagePathString reads only ImageMastHpOpen and ImageMastMember.
''' </summary>
Public Class MstImageInfo

    ''' <summary>
    ''' Each backing field is read and written only through its matching property, which stores and
    ''' returns the value unchanged with no range or null check.
    ''' </summary>
    Private _ImageMastID As Long
    Private _ImageMastBukkenNo As Long
    Private _ImageMastSyurui As Integer
    Private _ImageMastOrder As Long
    ''' <summary>
    ''' Starts at 0, so a row whose flag is never assigned is not counted as published.
    ''' </summary>
    Private _ImageMastHpOpen As Integer
    ''' <summary>
    ''' Defaults to 0, so a row where this is never assigned does not select the member folder.
    ''' </summary>
    Private _ImageMastMember As Integer
    ''' <summary>
    ''' Both comment fields stay Nothing until assigned, so reading them before a row is filled
    ''' gives Nothing rather than an empty string.
    ''' </summary>
    Private _ImageMastComment As String
    Private _ImageMastEasyComment As String
    ''' <summary>
    ''' Unlike the other values, this is a public field with no property around it, and it is set
    ''' explicitly to 0.
    ''' </summary>
    Public ImageEOF As Integer = 0

    Public Property ImageMastID() As Long
        Get
            Return _ImageMastID
        End Get
        Set(ByVal Value As Long)
            _ImageMastID = Value
        End Set
    End Property

    Public Property ImageMastBukkenNo() As Long
        Get
            Return _ImageMastBukkenNo
        End Get
        Set(ByVal Value As Long)
            _ImageMastBukkenNo = Value
        End Set
    End Property

    Public Property ImageMastSyurui() As Integer
        Get
            Return _ImageMastSyurui
        End Get
        Set(ByVal Value As Integer)
            _ImageMastSyurui = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as given, so nothing here keeps order values unique or contiguous across rows.
    ''' </summary>
    Public Property ImageMastOrder() As Long
        Get
            Return _ImageMastOrder
        End Get
        Set(ByVal Value As Long)
            _ImageMastOrder = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the value 1 counts as published in ImagePathString. Any other value, including 2, does
    ''' not.
    ''' </summary>
    Public Property ImageMastHpOpen() As Integer
        Get
            Return _ImageMastHpOpen
        End Get
        Set(ByVal Value As Integer)
            _ImageMastHpOpen = Value
        End Set
    End Property

    ''' <summary>
    ''' Passed unchanged to SetPath, where any nonzero value selects the member folder.
    ''' </summary>
    Public Property ImageMastMember() As Integer
        Get
            Return _ImageMastMember
        End Get
        Set(ByVal Value As Integer)
            _ImageMastMember = Value
        End Set
    End Property

    Public Property ImageMastComment() As String
        Get
            Return _ImageMastComment
        End Get
        Set(ByVal Value As String)
            _ImageMastComment = Value
        End Set
    End Property

    Public Property ImageMastEasyComment() As String
        Get
            Return _ImageMastEasyComment
        End Get
        Set(ByVal Value As String)
            _ImageMastEasyComment = Value
        End Set
    End Property


End Class

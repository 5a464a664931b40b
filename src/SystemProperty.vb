''' <summary>
''' Process-wide settings. The shared constructor fills AppPath, ComputerName and UserName on
''' first access to any member.
''' </summary>
Public Class SystemProperty
    ''' <summary>
    ''' Runs once per application domain, so the three values are snapshots taken at that moment and
    ''' are never refreshed unless code assigns them.
    ''' </summary>
    Shared Sub New()
        ' Application.StartupPath is the folder of the executable that started the application,
        ' not the current working directory, so paths built from it do not depend on where the
        ' process was launched.
        AppPath = Application.StartupPath
        ComputerName = System.Environment.MachineName
        UserName = System.Environment.UserName
    End Sub
    ''' <summary>
    ''' Each getter and setter here just reads or writes its backing field, with no validation,
    ''' trimming or locking; whatever is assigned, including Nothing, is stored as given.
    ''' </summary>
    Private Shared _AppPath As String
    Public Shared Property AppPath() As String
        Get
            Return _AppPath
        End Get
        Set(ByVal value As String)
            _AppPath = value
        End Set
    End Property
    Private Shared _ComputerName As String
    Public Shared Property ComputerName() As String
        Get
            Return _ComputerName
        End Get
        Set(ByVal value As String)
            _ComputerName = value
        End Set
    End Property
    ''' <summary>
    ''' Environment.UserName is the name of the account the process runs under, read once at
    ''' startup.
    ''' </summary>
    Private Shared _UserName As String
    Public Shared Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(ByVal value As String)
            _UserName = value
        End Set
    End Property
    ''' <summary>
    ''' The remaining paths stay Nothing until assigned. All setters are public, so any code can
    ''' overwrite any value, including the three set at startup.
    ''' </summary>
    Private Shared _MapConfigPath As String
    ''' <summary>
    ''' Nothing in this class derives the path properties from AppPath or the SystemDefine names, so
    ''' reassigning AppPath later leaves values already stored here unchanged.
    ''' </summary>
    Public Shared Property MapConfigPath() As String
        Get
            Return _MapConfigPath
        End Get
        Set(ByVal value As String)
            _MapConfigPath = value
        End Set
    End Property
    Private Shared _WinPosPath As String
    Public Shared Property WinPosPath() As String
        Get
            Return _WinPosPath
        End Get
        Set(ByVal value As String)
            _WinPosPath = value
        End Set
    End Property
    Private Shared _MapImageDir As String
    Public Shared Property MapImageDir() As String
        Get
            Return _MapImageDir
        End Get
        Set(ByVal value As String)
            _MapImageDir = value
        End Set
    End Property
    Private Shared _MapIconDir As String
    Public Shared Property MapIconDir() As String
        Get
            Return _MapIconDir
        End Get
        Set(ByVal value As String)
            _MapIconDir = value
        End Set
    End Property
    Private Shared _LocalInfoImageDir As String
    Public Shared Property LocalInfoImageDir() As String
        Get
            Return _LocalInfoImageDir
        End Get
        Set(ByVal value As String)
            _LocalInfoImageDir = value
        End Set
    End Property
    Private Shared _LocalInfoIconDir As String
    Public Shared Property LocalInfoIconDir() As String
        Get
            Return _LocalInfoIconDir
        End Get
        Set(ByVal value As String)
            _LocalInfoIconDir = value
        End Set
    End Property
    Private Shared _TempDir As String
    ''' <summary>
    ''' Assigning TempDir neither creates nor checks the directory; the string is only stored.
    ''' </summary>
    Public Shared Property TempDir() As String
        Get
            Return _TempDir
        End Get
        Set(ByVal value As String)
            _TempDir = value
        End Set
    End Property
End Class

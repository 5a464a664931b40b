''' <summary>
''' Holds a folder, a search text and a file path, which must be set before use. Find returns the
''' first file directly in FolderDirectry whose contents contain SrchFileName, and TimeStumpChange
''' sets the file at filepath to the current time.
''' </summary>
Public Class FileOperation

    Private _Directry As String
    Private _FileName As String
    Private _FilePath As String

    Property FolderDirectry() As String
        Get
            Return _Directry
        End Get
        Set(ByVal value As String)
            _Directry = value
        End Set
    End Property

    Property SrchFileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
        End Set
    End Property

    Property filepath() As String
        Get
            Return _FilePath
        End Get
        Set(ByVal value As String)
            _FilePath = value
        End Set
    End Property


    Function Find() As String

        ' FindInFiles matches text inside the files, case-sensitively, not their names.
        Dim collection As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Computer.FileSystem.FindInFiles( _
        _Directry, _FileName, False, FileIO.SearchOption.SearchTopLevelOnly)

        Dim path As String = ""
        ' Only the first match is kept; with no match, path stays empty.
        For Each foundFile As String In collection
            path = foundFile.ToString()
            Exit For
        Next

        Return path
    End Function
    Public Sub TimeStumpChange()
        Dim fi As System.IO.FileInfo = New System.IO.FileInfo(_FilePath)

        With fi
            ' Each DateTime.Now is read separately, so the three stamps may differ by a few ticks.
            .CreationTime = DateTime.Now
            .LastAccessTime = DateTime.Now
            .LastWriteTime = DateTime.Now
        End With
    End Sub
End Class

' Shared helpers that are used independently of one another: adding or removing a separator at the
' start or end of a string, a single-byte character test, clearing the read-only attribute,
' releasing COM objects, removing quote and semicolon characters, truncating strings, and opening
' a file with its associated program.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text.RegularExpressions
Public Class Utils
    Public Shared Function AddBackslashStartsWith(ByVal str As String, ByVal separator As String) As String
        If Not str.StartsWith(separator) Then
            str = separator & str
        End If
        Return str
    End Function
    Public Shared Function RemoveBackslashStartsWith(ByVal str As String, ByVal separator As String) As String
        If str.StartsWith(separator) Then
            ' Remove(0,1) drops exactly one character, so it undoes the check only when the
            ' separator is one character long.
            str = str.Remove(0, 1)
        End If
        Return str
    End Function
    Public Shared Function AddBackslashEndsWith(ByVal str As String, ByVal separator As String) As String
        If Not str.EndsWith(separator) Then
            str = str & separator
        End If
        Return str
    End Function
    Public Shared Function RemoveBackslashEndsWith(ByVal str As String, ByVal separator As String) As String
        If str.EndsWith(separator) Then
            ' This also drops only the last character.
            str = str.Substring(0, str.Length - 1)
        End If
        Return str
    End Function

    Public Shared Function IsHalf(ByVal str As String) As Boolean
        ' Accepts one or more ASCII letters, digits, the punctuation ranges !-/, :-@, [-` and {-~,
        ' or the yen sign. An empty string or a space does not match.
        Return Regex.IsMatch(str, "^[a-zA-Z0-9!-/:-@¥[-`{-~]+$")
    End Function

    Public Shared Function CheckReadOnlyFile(ByVal path As String) As Boolean
        Try
            ' Returns True once the file is no longer read-only, and False if getting or setting
            ' the attributes throws, for example when the path does not exist.
            If ((File.GetAttributes(path) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly) Then
                File.SetAttributes(path, File.GetAttributes(path) And Not FileAttributes.ReadOnly)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    '''COMオブジェクトの解放
    ''' </summary>
    Public Shared Sub ReleaseComObject(ByVal obj As Object)
        If Not (obj Is Nothing) AndAlso System.Runtime.InteropServices.Marshal.IsComObject(obj) Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
        End If
        obj = Nothing
    End Sub


    Public Shared Function ReplaceString(ByVal str As String) As String
        str = System.Text.RegularExpressions.Regex.Replace(str, "[\'\;]", "")
        Return str
    End Function

    Public Shared Function ShortenString(ByVal str As String, ByVal maxLength As Integer) As String
        If str.Length > maxLength Then
            str = str.Substring(0, maxLength)
        End If
        Return str
    End Function

    ''' <summary>
    ''' Opens the file in the program associated with it. Mono's shell execute gives up before it
    ''' hands a document to xdg-open, so there xdg-open itself is started with the file.
    ''' </summary>
    Public Shared Sub OpenWithAssociatedProgram(ByVal fileName As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' Backslashes become forward slashes, and the path is quoted so that any spaces stay
            ' inside one argument.
            Process.Start("xdg-open", """" & fileName.Replace("\", "/") & """")
        Else
            Process.Start(fileName)
        End If
    End Sub

End Class

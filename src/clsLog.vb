' Keeps a Shift_JIS text log in a file under the startup folder, with the file's whole text
' mirrored in LogText. The constructor creates the file if it is missing, or recreates it when
' Delete is True, then loads it into LogText. WriteLog puts each new timestamped entry at the top,
' trims the text and rewrites the file from LogText. WriteResult appends a line at the end of the
' file and leaves LogText as it is.
Option Strict Off
Option Explicit On

Public Class clsLog : Implements IDisposable

    Private LogFile As String
    Public LogText As String

    ''' <summary>
    ''' Every failure here is swallowed; if reading fails, LogText keeps its prior value, Nothing
    ''' for a new instance.
    ''' </summary>
    Public Sub New(ByVal FileName As String, Optional ByVal Delete As Boolean = False)
        Try
            LogFile = FileName

            If Not LogFileExists() Then
                LogFileCreate()
            ElseIf Delete Then
                LogFileDelete()
                LogFileCreate()
            End If

            LogFileRead()
        Catch ex As Exception

        End Try

    End Sub

    Public Sub WriteLog(ByVal strLog As String)
        Dim MaxLine As Integer = 999
        ' Splitting on CR leaves each later segment starting with its LF, so rejoining the
        ' segments with CR below restores the CRLF breaks.
        Dim StrPart() As String = LogText.Split(CChar(vbCr)) : Dim LogValue As String

        ' At 1000 or more segments the text becomes the new entry plus segments 0-998, dropping
        ' the oldest lines at the bottom; 1005 segments keep 999 of them.
        If StrPart.Length >= 1000 Then

            LogValue = strLog & vbCrLf

            For nCou As Integer = 0 To MaxLine - 1
                If nCou > 0 Then LogValue &= vbCr
                LogValue &= StrPart(nCou)
            Next
        Else
            LogValue = strLog & vbCrLf & LogText
        End If

        ' The timestamp is added after assembly, so it lands only in front of the new entry.
        LogValue = Now & " " & LogValue

        ' The file is overwritten rather than appended, so anything WriteResult added since
        ' LogText was last set is replaced by LogText's contents.
        LogFileWrite(LogValue)
        LogText = LogValue

    End Sub

    Private Function LogFileExists() As Boolean
        Return System.IO.File.Exists(Application.StartupPath & "\" & LogFile)
    End Function

    Private Function LogFileCreate() As Boolean
        Dim sw As System.IO.FileStream
        'filestreamだけdispose外すと警告
        Dim Flag As Boolean = True
        Try
            sw = System.IO.File.Create(Application.StartupPath & "\" & LogFile)

            If Not sw Is Nothing Then
                sw.Close()
                CType(sw, IDisposable).Dispose()
            End If
        Catch ex As Exception
            Flag = False

        End Try
        Return Flag
    End Function

    Private Function LogFileRead() As Boolean

        Try
            Using sr As System.IO.StreamReader = New System.IO.StreamReader(Application.StartupPath & "\" & LogFile, System.Text.Encoding.GetEncoding("shift_jis"))
                Try
                    LogText = sr.ReadToEnd
                Catch ex As Exception
                    Return False
                Finally
                    If Not sr Is Nothing Then
                        sr.Close()
                        CType(sr, IDisposable).Dispose()
                    End If
                End Try
            End Using

            Return True
        Catch ex As Exception
            Return False
        Finally

        End Try

    End Function

    Private Function LogFileWrite(ByVal strWrite As String) As Boolean
        'Microsoftが推奨する Using内で開放を行うように変更2012/06/13
        Dim Flag As Boolean = True

        Try
            Using sr As System.IO.StreamWriter = New System.IO.StreamWriter(Application.StartupPath & "\" & LogFile, False, System.Text.Encoding.GetEncoding("shift_jis"))
                Try
                    sr.Write(strWrite)
                Catch ex As Exception
                    Flag = False
                Finally
                    If Not sr Is Nothing Then
                        sr.Close()
                        CType(sr, IDisposable).Dispose()
                    End If
                End Try
            End Using
        Catch ex As Exception
            Flag = False
        End Try

        Return Flag

    End Function

    ''' <summary>
    ''' Appends at the end of the file, while WriteLog prepends; LogText is not updated here.
    ''' </summary>
    Public Function WriteResult(ByVal strWrite As String, Optional ByVal ClockingOn As Boolean = True) As Boolean
        Dim Flag As Boolean = True

        Try
            Using sw As System.IO.StreamWriter = New System.IO.StreamWriter(Application.StartupPath & "\" & LogFile, True, System.Text.Encoding.GetEncoding("shift_jis"))
                Try
                    If ClockingOn Then
                        sw.Write(Now & " " & strWrite & vbCrLf)
                    Else
                        sw.Write(strWrite & vbCrLf)
                    End If
                Catch ex As Exception
                    Flag = False
                Finally

                End Try
            End Using
        Catch ex As Exception
            Flag = False
        End Try

        Return Flag
    End Function

    Private Sub LogFileDelete()

        Try
            System.IO.File.Delete(Application.StartupPath & "\" & LogFile)
        Catch ex As Exception
            ' After a failed delete the constructor still calls LogFileCreate, and File.Create
            ' empties the existing file.
            MessageBox.Show("ログ", "ログ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' No resources are held between calls, so disposing only records that it happened.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されたものです。
    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region

End Class

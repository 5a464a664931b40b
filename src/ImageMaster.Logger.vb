''' <summary>
''' Writes timestamped log lines to a per-day text file under the application path. LogWrite is the
''' shared entry point: it filters by MessageType and builds the text, adding the exception message
''' and stack trace for Warn, Err and Fatal. It then hands that text to FileLogWrite, which opens,
''' appends to and closes the file on every call. Debug messages produce no output.
''' </summary>
Public Class Logger

    ''' <summary>
    ''' メッセージタイプ
    ''' </summary>
    ''' <remarks>番号と名前は外部データと整合を取ること</remarks>
    Public Enum MessageType As Integer
        ''' <summary>
        ''' デバッグ情報
        ''' </summary>
        ''' <remarks></remarks>
        Debug = 0
        ''' <summary>
        ''' 警告情報
        ''' </summary>
        ''' <remarks></remarks>
        Warn = 1
        ''' <summary>
        ''' エラー情報
        ''' </summary>
        ''' <remarks></remarks>
        Err = 2
        ''' <summary>
        ''' 致命的情報
        ''' </summary>
        ''' <remarks></remarks>
        Fatal = 3
        ''' <summary>
        ''' ログ情報
        ''' </summary>
        ''' <remarks></remarks>
        Log = 4
    End Enum

    ''' <summary>
    ''' ログ出力
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <param name="mtype"></param>
    ''' <remarks></remarks>
    Public Shared Sub LogWrite(ByVal msg As String, ByVal mtype As MessageType, Optional ByVal ex As System.Exception = Nothing)
        ' Any exception raised while creating the file or writing is caught below and discarded,
        ' so logging never passes an error to the caller.
        Try
            Dim log As Logger = New Logger()
            ' Debug falls through both branches and writes nothing. Log is written without
            ' exception details even if ex is supplied.
            If mtype = MessageType.Err OrElse mtype = MessageType.Warn OrElse mtype = MessageType.Fatal Then
                If ex IsNot Nothing Then
                    log.FileLogWrite(msg & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, mtype.ToString())
                Else
                    log.FileLogWrite(msg, mtype.ToString())
                End If
            Else
                If mtype = MessageType.Log Then
                    log.FileLogWrite(msg, mtype.ToString())
                End If
            End If
        Catch ex2 As System.Exception
            ' 握りつぶす
        End Try
    End Sub

    Private Sub ConsoleLogWrite(ByVal msg As String, ByVal mtype As String)
        System.Console.WriteLine(String.Format("{0} 【ログタイプ：{1}】{2}", Format(Now, "yyyy/MM/dd HH:mm:ss"), mtype, msg))
    End Sub

    ''' <summary>
    ''' ファイル出力
    ''' </summary>
    ''' <param name="msg"></param>
    ''' <param name="mtype"></param>
    ''' <remarks></remarks>
    Private Sub FileLogWrite(ByVal msg As String, ByVal mtype As String)

        ' Formats today's date and replaces slashes with underscores, so each calendar day gets
        ' its own file named in yyyy_MM_dd form.
        Dim logfileName As String = Replace(Format(Now.Date, "yyyy/MM/dd"), "/", "_")
        ' ログファイル名 ("システムで設定されたログディレクトリパス/YYYY_MM_DD_ImageMast.log")
        Dim logfilePath As String = Utils.AddBackslashEndsWith(SystemProperty.AppPath, "\") & logfileName & "_ImageMast.log"

        ' Opened in append mode, so earlier lines from the same day are kept. The text is encoded
        ' with code page 932.
        Dim sw As New System.IO.StreamWriter(logfilePath, True, System.Text.Encoding.GetEncoding(932))
        Try
            sw.WriteLine(String.Format("{0} 【ログタイプ：{1}】{2}", Format(Now, "yyyy/MM/dd HH:mm:ss"), mtype, msg))
            ' Flush, followed by Dispose in Finally, releases the file handle even when WriteLine
            ' fails.
            sw.Flush()
        Finally
            If Not sw Is Nothing Then sw.Dispose()
        End Try
    End Sub

End Class

' Base class that owns or borrows one OleDbConnection and runs SQL text on it for derived data
' classes. The constructor either opens a new connection from the settings string or adopts one
' passed in. An ownership flag then decides what Dispose closes. Commands attach the current
' transaction when BeginTransaction or the constructor has set one. ExecuteReader leaves a reader
' in a field, which Read and the Get*Field helpers consume until ReaderClose or AllClose. Most
' helpers log errors through Logger and rethrow, leaving recovery to the derived class.
Imports System.Data.OleDb

''' <summary>
''' DB操作クラス
''' </summary>
''' <remarks></remarks>
Public MustInherit Class DBWrapper
    Implements IDisposable


    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        ' Runs cleanup at most once. A connection this instance opened is fully closed; a borrowed
        ' one is left open for its owner, and only an open reader is closed.
        If Not Me.disposedValue Then
            If disposing Then
                If _isNewConn Then
                    AllClose()
                ElseIf _oleDbReader IsNot Nothing Then
                    ReaderClose()
                End If
            End If
        End If
        ' Set even when disposing is False, so a later Dispose(True) does nothing.
        Me.disposedValue = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Cleanup has already run, so finalization is skipped.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' オープン済みのコネクションが渡された場合
    ''' </summary>
    ''' <param name="oleConn">接続インスタンス</param>
    ''' <param name="oleTran">トランザクションインスタンス</param>
    ''' <remarks></remarks>
    Protected Sub New(oleConn As OleDbConnection, Optional oleTran As OleDbTransaction = Nothing)
        ' Nothing means this instance opens and owns the connection. ConnOpen throws if opening
        ' fails, so _isNewConn is only set for an open connection.
        If oleConn Is Nothing Then
            ConnOpen()
            _isNewConn = True
        Else
            _conn = oleConn
            _isNewConn = False
        End If

        If oleTran IsNot Nothing Then
            ' A caller's transaction makes every command here join the caller's unit of work; a
            ' later BeginTransaction replaces it.
            _oleDbTran = oleTran
        End If
    End Sub

    ''' <summary>
    ''' Guards Dispose against running its cleanup twice.
    ''' </summary>
    Private disposedValue As Boolean        ' 重複する呼び出しを検出するには

#Region "メンバ変数定義"

    'コネクション
    Private _conn As OleDbConnection
    Protected ReadOnly Property Conn() As OleDbConnection
        Get
            Return _conn
        End Get
    End Property

    '新規コネクション作成フラグ
    'Trueなら新規生成されたコネクション
    Private _isNewConn As Boolean

    'オールドデータベーストランザクション
    Private _oleDbTran As OleDbTransaction
    ''' <summary>
    ''' Lets derived classes read or replace the transaction that ExecuteScalar, ExecuteReader and
    ''' ExecuteNonQuery attach to their commands.
    ''' </summary>
    Protected Property Transaction() As OleDbTransaction
        Get
            Return _oleDbTran
        End Get
        Set(ByVal value As OleDbTransaction)
            _oleDbTran = value
        End Set
    End Property

    '読込データーリーダー
    Private _oleDbReader As OleDbDataReader

    'データーセットデータアダプター
    Private _oleDbAdapter As OleDbDataAdapter

#End Region

#Region "トランザクション"

    ''' <summary>
    ''' トランザクション開始
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub BeginTransaction()
        ' Stores the new transaction so later commands on this instance attach it; the connection
        ' must already be open.
        _oleDbTran = _conn.BeginTransaction()
    End Sub

    ''' <summary>
    ''' ロールバック
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub RollBack()
        Try
            ' Does nothing when no transaction was started, so callers can call it on any failure
            ' path.
            If _oleDbTran IsNot Nothing Then
                _oleDbTran.Rollback()
            End If
        Catch ex As Exception
            Logger.LogWrite(ex.Message, Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' コミット
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub Comit()
        Try
            ' Likewise a no-op without a transaction; a failed commit is logged and rethrown to
            ' the caller.
            If _oleDbTran IsNot Nothing Then
                _oleDbTran.Commit()
            End If
        Catch ex As Exception
            Logger.LogWrite(ex.Message, Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

#End Region

#Region "データーリーダーを使用しての操作"

    ''' <summary>
    ''' レコードを読み込む
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function Read() As Boolean
        Try
            ' Requires a prior ExecuteReader; otherwise _oleDbReader is Nothing and the call
            ' throws, which is logged and rethrown.
            Return _oleDbReader.Read()
        Catch ex As Exception
            Logger.LogWrite(ex.Message, Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' DataReaderを閉じる
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub ReaderClose()
        Try
            ' Clearing the field after Close lets Dispose and AllClose skip a reader that is
            ' already closed.
            _oleDbReader.Close()
            _oleDbReader = Nothing
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' フィールドから取得
    ''' </summary>
    ''' <param name="i">順番</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetField(ByVal i As Integer) As Object
        Try
            Dim ret As Object = _oleDbReader(i)
            ' DBNull is mapped to Nothing so the typed getters below can substitute their own
            ' defaults.
            If IsDBNull(ret) Then
                Return Nothing
            Else
                Return ret
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' フィールドから整数値にて取得
    ''' </summary>
    ''' <param name="i">順番</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetIntegerField(ByRef i As Integer) As Integer
        Try
            Dim ret As Object = GetField(i)
            If ret Is Nothing Then
                Return 0
            End If
            ' Null or non-numeric values read as 0; a numeric value converts implicitly to
            ' Integer, e.g. "12" gives 12, "abc" gives 0, and 2.5 gives 2 under
            ' round-half-to-even. i is ByRef but never changed.
            If IsNumeric(ret) = True Then
                Return ret
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' フィールドから取得
    ''' </summary>
    ''' <param name="str">フィールド名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetField(ByVal str As String) As Object
        Try
            ' Looks the column up by name instead of position; a name not in the result set
            ' throws.
            Dim ret As Object = _oleDbReader(str)
            If IsDBNull(ret) Then
                Return Nothing
            Else
                Return ret
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' フィールドから整数値にて取得
    ''' </summary>
    ''' <param name="str">フィールド名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetLongField(ByVal str As String) As Long
        Try
            Dim ret As Object = GetField(str)
            If ret Is Nothing Then
                Return 0
            End If
            ' Same defaults as the Integer getter, but the value converts to Long, so values
            ' beyond the Integer range fit.
            If IsNumeric(ret) = True Then
                Return ret
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' フィールドから整数値にて取得
    ''' </summary>
    ''' <param name="str">フィールド名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetIntegerField(ByVal str As String) As Integer
        Try
            Dim ret As Object = GetField(str)
            If ret Is Nothing Then
                Return 0
            End If
            If IsNumeric(ret) = True Then
                Return ret
            Else
                Return 0
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' フィールドから文字列として取得
    ''' </summary>
    ''' <param name="str">フィールド名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetStringField(ByVal str As String) As String
        Try
            Dim ret As Object = GetField(str)
            ' A null column gives an empty string rather than Nothing.
            If ret Is Nothing Then
                Return ""
            Else
                Return ret.ToString()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' フィールドから日付として取得
    ''' </summary>
    ''' <param name="str">フィールド名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetDateField(ByVal str As String) As Date
        Try
            Dim ret As Object = GetField(str)
            If ret Is Nothing Then
                Return Date.MinValue
            Else
                ' Null or non-date values yield Date.MinValue, which callers can test for as no
                ' date.
                If IsDate(ret) = True Then
                    Return CDate(ret)
                Else
                    Return Date.MinValue
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' 日付として取得し、指定フォーマットにて文字列に変換して取得する
    ''' </summary>
    ''' <param name="str">フィールド名</param>
    ''' <param name="strFormat">フォーマット</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function GetStringDateField(ByVal str As String, strFormat As String) As String
        Try
            Dim ret As Object = GetField(str)
            If ret Is Nothing Then
                ' Unlike GetStringField, a null or non-date value returns Nothing rather than an
                ' empty string; strFormat is a Visual Basic Format pattern such as "yyyy/MM/dd".
                Return Nothing
            Else
                If IsDate(ret) = True Then
                    Return Format(CDate(ret), strFormat)
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function


#End Region

#Region "検索実行"

    ''' <summary>
    ''' スカラー値チェック関数 (一件のみ返る為)
    ''' </summary>
    ''' <param name="sql">SQL文</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function ExecuteScalar(sql As String) As Integer
        Dim ret As Integer = 0
        Try
            Using cmd As New OleDbCommand()
                ' Joining the current transaction lets the scalar see rows written in it but not
                ' yet committed.
                If _oleDbTran IsNot Nothing Then
                    cmd.Transaction = _oleDbTran
                End If
                cmd.Connection = _conn

                cmd.CommandText = sql
                ' CInt turns a missing result (no row) into 0. It throws for DBNull or for a value
                ' outside the Integer range, so Long callers still get at most an Integer.
                ret = CInt(cmd.ExecuteScalar())
            End Using
            Return ret

        Catch ex As Exception
            Logger.LogWrite(ex.Message, Logger.MessageType.Err, ex)
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' リーダー実行
    ''' </summary>
    ''' <param name="sql">SQL文</param>
    ''' <remarks></remarks>
    Protected Sub ExecuteReader(sql As String)
        Try
            Using cmd As New OleDbCommand()
                If _oleDbTran IsNot Nothing Then
                    cmd.Transaction = _oleDbTran
                End If
                cmd.Connection = _conn

                cmd.CommandText = sql
                ' The Using block disposes only the command; the reader stays open in _oleDbReader
                ' until ReaderClose or AllClose closes it.
                _oleDbReader = cmd.ExecuteReader()
            End Using
        Catch ex As Exception
            Logger.LogWrite(ex.Message, Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' データテーブル取得
    ''' </summary>
    ''' <param name="sql">SQL文</param>
    ''' <remarks></remarks>
    Protected Function AdapterFill(sql As String) As DataTable
        Dim dt As New DataTable
        Try
            ' Fills a new DataTable on each call; the connection is already open, so Fill leaves
            ' it open afterwards.
            Using cmd As New OleDbCommand(sql, _conn)
                Using oda As New OleDbDataAdapter(cmd)
                    Try
                        oda.Fill(dt)
                    Catch ex As Exception
                        Throw ex
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Logger.LogWrite(ex.Message, Logger.MessageType.Err, ex)
            Throw ex
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' データテーブル取得
    ''' </summary>
    ''' <param name="sql">SQL文</param>
    ''' <param name="datatable">データテーブル</param>
    ''' <remarks></remarks>
    Protected Sub AdapterFill(sql As String, ByRef datatable As DataTable)
        Try
            Using cmd As New OleDbCommand(sql, _conn)
                Using oda As New OleDbDataAdapter(cmd)
                    Try
                        ' Fills the caller's table, so rows are added to any it already holds.
                        oda.Fill(datatable)
                    Catch ex As Exception
                        Throw ex
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Logger.LogWrite(ex.Message, Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 更新ＳＱＬ実行
    ''' </summary>
    ''' <param name="sql">SQL文</param>
    ''' <remarks></remarks>
    Protected Sub ExecuteNonQuery(sql As String)
        Try
            Using cmd As New OleDbCommand
                cmd.Connection = _conn
                ' Attaching the transaction makes BeginTransaction, these commands, and Comit or
                ' RollBack one unit.
                If _oleDbTran IsNot Nothing Then
                    cmd.Transaction = _oleDbTran
                End If
                cmd.CommandText = sql
                cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Logger.LogWrite(ex.Message, Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

#End Region

#Region "コネクションのオープン クローズ"

    ''' <summary>
    ''' コネクションのオープン
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ConnOpen()
        Dim databasePath As String
        Dim dbPassword As String
        Dim connString As String = ""
        Try
            ' The database file path is built under the application path.
            databasePath = Utils.AddBackslashEndsWith(SystemProperty.AppPath, "\") & "B_db\B8ProDB.mdb"
            dbPassword = "YOUR_DB_PASSWORD"

            '' コネクションストリングを取得する
            connString = My.Settings.OleDbConnection
            ' The settings connection string holds placeholders that are replaced with the file
            ' path and password before use.
            connString = connString.Replace("@DataSource@", databasePath)
            connString = connString.Replace("@Password@", dbPassword)

            '' コネクションを生成する
            _conn = New OleDbConnection
            _conn.ConnectionString = connString

            '' 接続を試みる
            _conn.Open()
        Catch ex As Exception
            ' Disposes the partly built connection before rethrowing, so a failed open leaves
            ' _conn as Nothing.
            ConnClose()
            Logger.LogWrite(ex.Message, Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' 全てクローズ
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub AllClose()
        Try
            If _oleDbTran IsNot Nothing Then
                ' Disposes the transaction, closes the reader, then releases the connection last;
                ' the fields are cleared so a later call finds nothing to close.
                _oleDbTran.Dispose()
            End If

            If _oleDbReader IsNot Nothing Then
                _oleDbReader.Close()
            End If

            If _oleDbAdapter IsNot Nothing Then
                _oleDbAdapter.Dispose()
            End If

            _oleDbTran = Nothing
            _oleDbReader = Nothing
            _oleDbAdapter = Nothing

            ' Runs whether the connection was opened here or passed in.
            ConnClose()

        Catch ex As Exception
            Logger.LogWrite(ex.Message, Logger.MessageType.Err, ex)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' コネクションクローズ
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ConnClose()
        If _conn IsNot Nothing Then
            ' Close is skipped for an already closed connection; disposing and clearing the field
            ' make repeated calls no-ops.
            If _conn.State <> ConnectionState.Closed Then
                _conn.Close()
            End If
            _conn.Dispose()
            _conn = Nothing
        End If
    End Sub

#End Region

End Class

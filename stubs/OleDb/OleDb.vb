' Stand-in for System.Data.OleDb and the Access (Jet) database engine, a Windows DLL that cannot be
' had here (Mono's OleDbConnection throws NotImplementedException). Compiled into the program when
' not building on Windows, it gives the OleDb classes and members that DBWrapper, DBImage and DBRank
' call, and hands them on to SQLite through Mono.Data.Sqlite: the file named by Data Source in the
' connection string is the SQLite database (stubs/database/B8ProDB.sql makes it).
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend Inner As SqliteConnection

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(AccessSwitchFunction))
        End Sub

        Public Property ConnectionString As String

        Public ReadOnly Property State As ConnectionState
            Get
                If Inner Is Nothing Then Return ConnectionState.Closed
                Return Inner.State
            End Get
        End Property

        Public Sub Open()
            ' The Access string also names a provider and a database password, which SQLite has no use for.
            Dim builder As New Common.DbConnectionStringBuilder()
            builder.ConnectionString = ConnectionString
            Dim path As String = CStr(builder("Data Source")).Replace("\"c, IO.Path.DirectorySeparatorChar)
            If Not IO.File.Exists(path) Then
                Throw New IO.FileNotFoundException("Could not find file '" & path & "'.", path)
            End If
            Inner = New SqliteConnection("Data Source=" & path)
            Inner.Open()
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Inner.BeginTransaction())
        End Function

        Public Sub Close()
            If Inner IsNot Nothing Then Inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Inner IsNot Nothing Then Inner.Dispose()
            Inner = Nothing
        End Sub
    End Class

    Public Class OleDbTransaction
        Implements IDisposable

        Friend Inner As SqliteTransaction

        Friend Sub New(tran As SqliteTransaction)
            Inner = tran
        End Sub

        Public Sub Commit()
            Inner.Commit()
        End Sub

        Public Sub Rollback()
            Inner.Rollback()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly _inner As New SqliteCommand()

        Public Sub New()
        End Sub

        Public Sub New(sql As String, conn As OleDbConnection)
            CommandText = sql
            Connection = conn
        End Sub

        Public Property Connection As OleDbConnection
        Public Property Transaction As OleDbTransaction
        Public Property CommandText As String

        ' Binds the command to the SQLite connection; a transaction that has ended is left out, as the
        ' connection then commits each statement on its own.
        Friend Function Prepared() As SqliteCommand
            _inner.Connection = Connection.Inner
            _inner.CommandText = CommandText
            If Transaction IsNot Nothing AndAlso Transaction.Inner.Connection IsNot Nothing Then
                _inner.Transaction = Transaction.Inner
            End If
            Return _inner
        End Function

        Public Function ExecuteScalar() As Object
            Return Prepared().ExecuteScalar()
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return Prepared().ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Prepared().ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _inner.Dispose()
        End Sub
    End Class

    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly _inner As SqliteDataReader

        Friend Sub New(reader As SqliteDataReader)
            _inner = reader
        End Sub

        Default Public ReadOnly Property Item(i As Integer) As Object
            Get
                Return _inner(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Return _inner(name)
            End Get
        End Property

        Public Function Read() As Boolean
            Return _inner.Read()
        End Function

        Public Sub Close()
            _inner.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _inner.Dispose()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly _command As OleDbCommand

        Public Sub New(cmd As OleDbCommand)
            _command = cmd
        End Sub

        Public Function Fill(table As DataTable) As Integer
            Using adapter As New SqliteDataAdapter(_command.Prepared())
                Return adapter.Fill(table)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Access の SWITCH(条件1, 値1, 条件2, 値2, …): 最初に真となる条件の値、どれも偽なら NULL
    ''' </summary>
    <SqliteFunction(Name:="SWITCH", Arguments:=-1, FuncType:=FunctionType.Scalar)>
    Friend Class AccessSwitchFunction
        Inherits SqliteFunction

        Public Overrides Function Invoke(args() As Object) As Object
            For i As Integer = 0 To args.Length - 2 Step 2
                If Not IsDBNull(args(i)) AndAlso CDbl(args(i)) <> 0 Then Return args(i + 1)
            Next
            Return DBNull.Value
        End Function
    End Class

End Namespace

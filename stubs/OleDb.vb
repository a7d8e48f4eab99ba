' Stand-in for System.Data.OleDb with the Jet 4.0 provider, which Mono does not implement and
' which exists only on Windows. It declares only the members that MDB.vb and My/MyApplication.vb
' call, and hands the work to SQLite through Mono.Data.Sqlite: the file named by Data Source is a
' SQLite database, created from DataBase.sql in the same folder when it does not exist yet.
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Connection As New SqliteConnection
        Private _connectionString As String
        Private _path As String

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(NowFunction))
        End Sub

        ' "Provider = ...;Data Source = <path>;" with backslashes turned into the platform's separator.
        Public Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(ByVal value As String)
                _connectionString = value
                _path = Nothing
                For Each part As String In value.Split(";"c)
                    Dim pair As String() = part.Split(New Char() {"="c}, 2)
                    ' Every key except Data Source, Provider included, is dropped here, whereas
                    ' the real OleDbConnection hands the string to the provider it names.
                    If pair.Length = 2 AndAlso String.Equals(pair(0).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) Then
                        _path = pair(1).Trim().Replace("\"c, Path.DirectorySeparatorChar)
                    End If
                Next
                Connection.ConnectionString = "Data Source=" & _path
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return Connection.State
            End Get
        End Property

        Public Sub Open()
            ' A missing file is created and filled from DataBase.sql, whereas the Jet provider
            ' fails to open a database file that does not exist.
            Dim isNew As Boolean = Not File.Exists(_path)
            Connection.Open()
            If isNew Then
                Using command As New SqliteCommand(File.ReadAllText(Path.Combine(Path.GetDirectoryName(_path), "DataBase.sql")), Connection)
                    command.ExecuteNonQuery()
                End Using
            End If
        End Sub

        Public Sub Close()
            Connection.Close()
        End Sub

        Public Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Connection.BeginTransaction())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Connection.Dispose()
        End Sub

        ' Jet's NOW(): the current date and time.
        <SqliteFunction(Name:="NOW", Arguments:=0, FuncType:=FunctionType.Scalar)>
        Private Class NowFunction
            Inherits SqliteFunction

            Public Overrides Function Invoke(ByVal args() As Object) As Object
                Return DateTime.Now
            End Function
        End Class
    End Class

    Public Class OleDbTransaction
        Implements IDisposable

        Friend ReadOnly Transaction As SqliteTransaction

        Friend Sub New(ByVal transaction As SqliteTransaction)
            Me.Transaction = transaction
        End Sub

        Public Sub Commit()
            Transaction.Commit()
        End Sub

        Public Sub Rollback()
            Transaction.Rollback()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Transaction.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Friend ReadOnly Command As SqliteCommand

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            Command = New SqliteCommand(sql, connection.Connection)
        End Sub

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection, ByVal transaction As OleDbTransaction)
            Command = New SqliteCommand(sql, connection.Connection, transaction.Transaction)
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return Command.ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Command.Dispose()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Private ReadOnly _adapter As SqliteDataAdapter

        Public Sub New(ByVal command As OleDbCommand)
            _adapter = New SqliteDataAdapter(command.Command)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Return _adapter.Fill(dataSet)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            _adapter.Dispose()
        End Sub
    End Class

End Namespace

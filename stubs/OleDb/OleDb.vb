' Stand-in for System.Data.OleDb, which Mono does not implement: only the members that the designer
' page calls, each handing the work on to SQLite through Mono's own Mono.Data.Sqlite. The connection
' string goes to SQLite as it is, e.g. "Data Source=/tmp/menus.db". Compiled into the designer's own
' source, where it takes precedence over System.Data's OleDb types.
Namespace Global.System.Data.OleDb

    ' Inside an ambient transaction (TransactionScope) the connections to one database share one SQLite
    ' connection, which enlists in that transaction when it opens and ends with it: their work commits or
    ' rolls back together, as OLE DB connections that enlist in it do.
    Public Class OleDbConnection
        Friend ReadOnly Connection As Mono.Data.Sqlite.SqliteConnection
        Private Shared ReadOnly enlisted As New Dictionary(Of String, Mono.Data.Sqlite.SqliteConnection)
        Private ReadOnly inTransaction As Boolean

        Public Sub New(ByVal connectionString As String)
            Dim scope As Transactions.Transaction = Transactions.Transaction.Current
            If scope Is Nothing Then
                Connection = New Mono.Data.Sqlite.SqliteConnection(connectionString)
                Return
            End If
            inTransaction = True
            Dim key As String = scope.TransactionInformation.LocalIdentifier & vbLf & connectionString
            SyncLock enlisted
                If Not enlisted.TryGetValue(key, Connection) Then
                    Dim opened As New Mono.Data.Sqlite.SqliteConnection(connectionString)
                    enlisted.Add(key, opened)
                    AddHandler scope.TransactionCompleted, Sub(sender, e)
                                                               SyncLock enlisted
                                                                   enlisted.Remove(key)
                                                               End SyncLock
                                                               opened.Dispose()
                                                           End Sub
                    Connection = opened
                End If
            End SyncLock
        End Sub

        Public Sub Open()
            If Connection.State <> ConnectionState.Open Then
                Connection.Open()
            End If
        End Sub

        Public Sub Close()
            If Not inTransaction Then
                Connection.Close()
            End If
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly command As Mono.Data.Sqlite.SqliteCommand

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            command = New Mono.Data.Sqlite.SqliteCommand(sql, connection.Connection)
        End Sub

        Friend Sub New(ByVal command As Mono.Data.Sqlite.SqliteCommand)
            Me.command = command
        End Sub

        ' SQLite binds the SQL's ? placeholders to these in the order they are added
        Public ReadOnly Property Parameters() As Mono.Data.Sqlite.SqliteParameterCollection
            Get
                Return command.Parameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return command.ExecuteNonQuery()
        End Function
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly adapter As Mono.Data.Sqlite.SqliteDataAdapter

        Public Sub New(ByVal sql As String, ByVal connectionString As String)
            adapter = New Mono.Data.Sqlite.SqliteDataAdapter(sql, connectionString)
        End Sub

        Public ReadOnly Property SelectCommand() As OleDbCommand
            Get
                Return New OleDbCommand(adapter.SelectCommand)
            End Get
        End Property

        Public Function Fill(ByVal dataSet As DataSet, ByVal tableName As String) As Integer
            Return adapter.Fill(dataSet, tableName)
        End Function
    End Class

End Namespace

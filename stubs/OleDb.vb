' Stand-in for System.Data.OleDb off Windows. clsDbmOleDb reaches its database through the Jet
' (Access) OLE DB provider, which can't be had under Mono, whose own OleDb classes throw
' NotImplementedException. These classes do the same work on Mono.Data.Sqlite, with the connection
' string's Data Source as the database file; only the members clsDbmOleDb calls are here.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Connection As SqliteConnection

        ''' <summary>
        ''' Takes the Data Source out of an OLE DB connection string; its backslashes are read as
        ''' path separators.
        ''' </summary>
        Public Sub New(ByVal connectionString As String)
            Dim builder As New Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
            Connection = New SqliteConnection("Data Source=" & builder("Data Source").ToString().Replace("\"c, IO.Path.DirectorySeparatorChar))
        End Sub

        Public Sub Open()
            Connection.Open()
        End Sub

        Public Sub Close()
            Connection.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Connection.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly myCommand As SqliteCommand

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            myCommand = New SqliteCommand(sql, connection.Connection)
        End Sub

        Public Function ExecuteScalar() As Object
            Return myCommand.ExecuteScalar()
        End Function

        Public Function ExecuteNonQuery() As Integer
            Return myCommand.ExecuteNonQuery()
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(myCommand.ExecuteReader())
        End Function
    End Class

    ''' <summary>
    ''' What ExecuteReader hands back: the open reader, which nothing in the program reads yet.
    ''' </summary>
    Public Class OleDbDataReader
        Friend ReadOnly Reader As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            Me.Reader = reader
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Private ReadOnly myAdapter As SqliteDataAdapter

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            myAdapter = New SqliteDataAdapter(sql, connection.Connection)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Return myAdapter.Fill(dataSet)
        End Function
    End Class
End Namespace

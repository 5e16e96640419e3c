' Stand-in for the OleDb classes that 002 calls (System.Data.OleDb, whose Jet provider is a Windows
' DLL): compiled into 002 from this source, it hands on to SQLite through Mono.Data.Sqlite. The
' connection string's Data Source names a SQLite database file; "?" parameters are bound by
' position, as Jet binds them. Not part of OfficeStubs.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>A connection to the SQLite file that the connection string's Data Source names.</summary>
    Public Class OleDbConnection
        Friend ReadOnly Connection As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim keys As New Common.DbConnectionStringBuilder With {.ConnectionString = connectionString}
            Dim file As String = CStr(keys("Data Source")).Replace("\"c, "/"c)
            Connection = New SqliteConnection("Data Source=" & file & ";FailIfMissing=True")
        End Sub

        Public Sub Close()
            Connection.Close()
        End Sub
    End Class

    ''' <summary>A command on a connection, with its parameters.</summary>
    Public Class OleDbCommand
        Friend ReadOnly Command As SqliteCommand
        Public ReadOnly Property Parameters As OleDbParameterCollection

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            Command = New SqliteCommand(cmdText, connection.Connection)
            Parameters = New OleDbParameterCollection(Command)
        End Sub
    End Class

    ''' <summary>The parameters of a command, bound by position: the names are not used.</summary>
    Public Class OleDbParameterCollection
        Private ReadOnly command As SqliteCommand

        Friend Sub New(ByVal command As SqliteCommand)
            Me.command = command
        End Sub

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As SqliteParameter
            Dim p As New SqliteParameter With {.Value = value}
            command.Parameters.Add(p)
            Return p
        End Function
    End Class

    ''' <summary>Fills a DataSet from a command, opening and closing its connection as needed.</summary>
    Public Class OleDbDataAdapter
        Private ReadOnly adapter As SqliteDataAdapter

        Public Sub New(ByVal selectCommand As OleDbCommand)
            adapter = New SqliteDataAdapter(selectCommand.Command)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Return adapter.Fill(dataSet, srcTable)
        End Function
    End Class

End Namespace

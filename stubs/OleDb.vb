' Stand-in for the Access engine (Provider=Microsoft.ACE.OLEDB.12.0), which can't be had here: the
' System.Data.OleDb members that the site calls, handing the work to SQLite through Mono.Data.Sqlite
' on the file that the connection string's Data Source names.
Namespace System.Data.OleDb

    Public Class OleDbConnection
        Friend ReadOnly Sqlite As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim settings As New Common.DbConnectionStringBuilder()
            settings.ConnectionString = connectionString
            Sqlite = New SqliteConnection("Data Source=" & settings("Data Source").ToString())
        End Sub

        Public Sub Open()
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Friend ReadOnly Sqlite As SqliteCommand
        Public ReadOnly Property Parameters As OleDbParameterCollection

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
            ' Access takes SELECT TOP n and SQLite a LIMIT n at the end.
            Dim top As Match = Regex.Match(commandText, "^\s*SELECT\s+TOP\s+(\d+)\s+(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If top.Success Then commandText = "SELECT " & top.Groups(2).Value & " LIMIT " & top.Groups(1).Value
            Sqlite = New SqliteCommand(commandText, connection.Sqlite)
            Parameters = New OleDbParameterCollection(Sqlite.Parameters)
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return Sqlite.ExecuteNonQuery()
        End Function
    End Class

    Public Class OleDbParameterCollection
        Private ReadOnly sqliteParameters As SqliteParameterCollection

        Friend Sub New(ByVal sqliteParameters As SqliteParameterCollection)
            Me.sqliteParameters = sqliteParameters
        End Sub

        ' OLE DB binds parameters to the ? marks by position and passes over their names.
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            sqliteParameters.Add(New SqliteParameter() With {.Value = value})
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Public ReadOnly Property SelectCommand As OleDbCommand

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            Return New SqliteDataAdapter(SelectCommand.Sqlite).Fill(dataSet, srcTable)
        End Function
    End Class
End Namespace

Namespace Passwordstate

    ' Runs SQL through the ADO.NET provider that web.config's "Database" connection string names.
    ' Values are passed as parameters named @p0, @p1, ... in the order given.
    Friend Class Database

        ''' <summary>
        ''' Each call opens a fresh connection through the provider factory that the entry's
        ''' ProviderName selects. The caller owns the connection and must dispose it, as Query and
        ''' Execute do with Using.
        ''' </summary>
        Private Shared Function Open() As DbConnection
            Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("Database")
            Dim connection As DbConnection = DbProviderFactories.GetFactory(settings.ProviderName).CreateConnection()
            connection.ConnectionString = settings.ConnectionString
            connection.Open()
            Return connection
        End Function

        Private Shared Function CreateCommand(connection As DbConnection, sql As String, values() As Object) As DbCommand
            Dim command As DbCommand = connection.CreateCommand()
            command.CommandText = sql
            For i As Integer = 0 To values.Length - 1
                Dim parameter As DbParameter = command.CreateParameter()
                parameter.ParameterName = "@p" & i
                parameter.Value = values(i)
                command.Parameters.Add(parameter)
            Next
            Return command
        End Function

        ''' <summary>
        ''' The table is filled before the Using block ends, so its rows outlive the reader, command
        ''' and connection. A query that matches nothing returns a table with no rows, which callers
        ''' check with Rows.Count.
        ''' </summary>
        Public Shared Function Query(sql As String, ParamArray values() As Object) As DataTable
            Using connection As DbConnection = Open(), command As DbCommand = CreateCommand(connection, sql, values), reader As DbDataReader = command.ExecuteReader()
                Dim table As New DataTable
                table.Load(reader)
                Return table
            End Using
        End Function

        ''' <summary>
        ''' Each call gets its own connection and no transaction, so two Execute calls in a row
        ''' commit separately.
        ''' </summary>
        Public Shared Sub Execute(sql As String, ParamArray values() As Object)
            Using connection As DbConnection = Open(), command As DbCommand = CreateCommand(connection, sql, values)
                command.ExecuteNonQuery()
            End Using
        End Sub

    End Class

End Namespace

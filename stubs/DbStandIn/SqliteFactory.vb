' Stand-in for the SQL Server (SqlClient) and Access (Jet, OleDb) providers: the factory that
' stubs/App.config registers as "OCDb.StandIn.Sqlite"; it hands out SQLite-backed objects.
Public NotInheritable Class SqliteFactory
    Inherits DbProviderFactory

    ' DbProviderFactories looks for this field.
    Public Shared ReadOnly Instance As New SqliteFactory

    Public Overrides Function CreateConnection() As DbConnection
        Return New StandInConnection
    End Function

    Public Overrides Function CreateCommand() As DbCommand
        Return New StandInCommand
    End Function

    Public Overrides Function CreateParameter() As DbParameter
        Return New Mono.Data.Sqlite.SqliteParameter
    End Function

    Public Overrides ReadOnly Property CanCreateDataSourceEnumerator As Boolean
        Get
            Return False
        End Get
    End Property
End Class

' Stand-in for a SQL Server / Access (Jet) connection: opens a SQLite file in their place.
' Access "Provider=...;Data Source=<file>" opens <file>; SQL Server "Data Source=<server>;
' Initial Catalog=<db>;..." opens <server>/<db>.sqlite (the server is a folder here; credentials
' are accepted and not checked). A missing file fails, as a missing database would.
Imports System.IO
Imports Mono.Data.Sqlite

Public NotInheritable Class StandInConnection
    Inherits DbConnection

    Friend ReadOnly Inner As New SqliteConnection
    Private cnString As String = ""

    ''' <summary>The SQLite file a connection string names.</summary>
    Public Shared Function FileOf(ByVal connectionString As String) As String
        Dim b As New DbConnectionStringBuilder With {.ConnectionString = connectionString}
        Dim file = CStr(b("Data Source"))
        If Not b.ContainsKey("Provider") Then file = Path.Combine(file, CStr(b("Initial Catalog")) & ".sqlite")
        If Path.DirectorySeparatorChar <> "\"c Then file = file.Replace("\"c, "/"c)
        Return file
    End Function

    Friend ReadOnly Property FilePath As String
        Get
            Return FileOf(cnString)
        End Get
    End Property

    Public Overrides Property ConnectionString As String
        Get
            Return cnString
        End Get
        Set(ByVal value As String)
            ' Stored without parsing, so a malformed string fails only at Open; SqlConnection and
            ' OleDbConnection parse it on assignment and throw ArgumentException.
            cnString = value
        End Set
    End Property

    Public Overrides Sub Open()
        Inner.ConnectionString = New SqliteConnectionStringBuilder With {.DataSource = FilePath, .FailIfMissing = True}.ConnectionString
        Inner.Open()
    End Sub

    Public Overrides Sub Close()
        Inner.Close()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then Inner.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return New StandInCommand With {.Connection = Me}
    End Function

    Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
        Return If(isolationLevel = IsolationLevel.Unspecified, Inner.BeginTransaction(), Inner.BeginTransaction(isolationLevel))
    End Function

    Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
        Inner.ChangeDatabase(databaseName)
    End Sub

    Public Overrides Function GetSchema() As DataTable
        Return Inner.GetSchema()
    End Function

    Public Overrides Function GetSchema(ByVal collectionName As String) As DataTable
        Return Inner.GetSchema(collectionName)
    End Function

    Public Overrides Function GetSchema(ByVal collectionName As String, ByVal restrictionValues() As String) As DataTable
        Return Inner.GetSchema(collectionName, restrictionValues)
    End Function

    ''' <summary>
    ''' Gives SQLite's name for the open database, not the Initial Catalog name that SqlConnection
    ''' returns.
    ''' </summary>
    Public Overrides ReadOnly Property Database As String
        Get
            Return Inner.Database
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return Inner.DataSource
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            Return Inner.ServerVersion
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            Return Inner.State
        End Get
    End Property
End Class

' Stand-in for a SQL Server / Access (Jet) command: runs on SQLite after rewriting the few
' T-SQL / Jet constructs that the data layer sends and SQLite lacks (Rewrite, below).
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public NotInheritable Class StandInCommand
    Inherits DbCommand

    Private ReadOnly inner As New SqliteCommand
    Private cn As StandInConnection
    Private sqlText As String = ""
    Private Const Opts As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

    ''' <summary>The SQL as SQLite must see it. Each rewrite is here because the data layer sends it.</summary>
    Public Shared Function Rewrite(ByVal sql As String, ByVal file As String) As String
        ' Identity / autonumber keys: SQLite's own is INTEGER PRIMARY KEY AUTOINCREMENT.
        sql = Regex.Replace(sql, "\bINT\s+IDENTITY\s*\(\s*1\s*,\s*1\s*\)\s+PRIMARY\s+KEY\b", "INTEGER PRIMARY KEY AUTOINCREMENT", Opts)
        sql = Regex.Replace(sql, "\bCOUNTER\s+PRIMARY\s+KEY\b", "INTEGER PRIMARY KEY AUTOINCREMENT", Opts)
        ' NVARCHAR(MAX) / VARBINARY(MAX): SQLite takes no MAX length.
        sql = Regex.Replace(sql, "\b(NVARCHAR|VARBINARY)\s*\(\s*MAX\s*\)", "$1", Opts)
        ' The last identity value.
        sql = Regex.Replace(sql, "@@IDENTITY\b", "last_insert_rowid()", Opts)
        ' SELECT ... INTO [t] FROM: SQLite makes a table from a query with CREATE TABLE ... AS SELECT.
        sql = Regex.Replace(sql, "(^|;)(\s*)SELECT\s+(.+?)\s+INTO\s+(\[[^\]]+\]|\w+)\s+FROM\b", "$1$2CREATE TABLE $4 AS SELECT $3 FROM", Opts)
        ' May the login update the database? Here: is the database file writable.
        If Regex.IsMatch(sql, "HAS_PERMS_BY_NAME", Opts) Then
            Dim canWrite = file IsNot Nothing AndAlso Not New FileInfo(file).IsReadOnly
            sql = Regex.Replace(sql, "HAS_PERMS_BY_NAME\s*\(\s*NULL\s*,\s*'DATABASE'\s*,\s*'UPDATE'\s*\)", If(canWrite, "1", "0"), Opts)
        End If
        ' Access DDL types (only in CREATE / ALTER TABLE, and not a [bracketed] name): MEMO, YESNO, LONGBINARY.
        ' ALTER TABLE [t] ADD COLUMN needs nothing: SQLite takes it as it is.
        If Regex.IsMatch(sql, "\b(CREATE|ALTER)\s+TABLE\b", Opts) Then
            sql = Regex.Replace(sql, "(?<![\[\w])MEMO(?![\]\w])", "TEXT", Opts)
            sql = Regex.Replace(sql, "(?<![\[\w])YESNO(?![\]\w])", "BIT", Opts)
            sql = Regex.Replace(sql, "(?<![\[\w])LONGBINARY(?![\]\w])", "BLOB", Opts)
        End If
        Return sql
    End Function

    Private Sub ToSqlite()
        inner.CommandText = Rewrite(sqlText, If(cn Is Nothing, Nothing, cn.FilePath))
    End Sub

    Public Overrides Property CommandText As String
        Get
            Return sqlText
        End Get
        Set(ByVal value As String)
            sqlText = value
        End Set
    End Property

    Public Overrides Function ExecuteNonQuery() As Integer
        ToSqlite()
        Return inner.ExecuteNonQuery()
    End Function

    Public Overrides Function ExecuteScalar() As Object
        ToSqlite()
        Return inner.ExecuteScalar()
    End Function

    Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
        ToSqlite()
        Return inner.ExecuteReader(behavior)
    End Function

    Protected Overrides Property DbConnection As DbConnection
        Get
            Return cn
        End Get
        Set(ByVal value As DbConnection)
            cn = CType(value, StandInConnection)
            inner.Connection = If(cn Is Nothing, Nothing, cn.Inner)
        End Set
    End Property

    Protected Overrides Property DbTransaction As DbTransaction
        Get
            Return inner.Transaction
        End Get
        Set(ByVal value As DbTransaction)
            inner.Transaction = CType(value, SqliteTransaction)
        End Set
    End Property

    Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
        Get
            Return inner.Parameters
        End Get
    End Property

    Protected Overrides Function CreateDbParameter() As DbParameter
        Return inner.CreateParameter()
    End Function

    Public Overrides Property CommandTimeout As Integer
        Get
            Return inner.CommandTimeout
        End Get
        Set(ByVal value As Integer)
            inner.CommandTimeout = value
        End Set
    End Property

    Public Overrides Property CommandType As CommandType
        Get
            Return inner.CommandType
        End Get
        Set(ByVal value As CommandType)
            inner.CommandType = value
        End Set
    End Property

    Public Overrides Property DesignTimeVisible As Boolean
        Get
            Return inner.DesignTimeVisible
        End Get
        Set(ByVal value As Boolean)
            inner.DesignTimeVisible = value
        End Set
    End Property

    Public Overrides Property UpdatedRowSource As UpdateRowSource
        Get
            Return inner.UpdatedRowSource
        End Get
        Set(ByVal value As UpdateRowSource)
            inner.UpdatedRowSource = value
        End Set
    End Property

    Public Overrides Sub Cancel()
        inner.Cancel()
    End Sub

    Public Overrides Sub Prepare()
        inner.Prepare()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then inner.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class

' Stand-in for SQL Server / Access (Jet): creates a project database here, a SQLite file made
' from a T-SQL script (BO/Database.sql) run through the stand-in's own command.
'   StandIn.exe <database file> <schema.sql>
Imports System.IO
Imports System.Text.RegularExpressions

Public Module CreateDatabase
    Public Function Main(ByVal args() As String) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: StandIn.exe <database file> <schema.sql>")
            Return 2
        End If
        Try
            Create(args(0), args(1))
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>Creates the SQLite file (it must not exist) and runs the script's batches (split on GO lines).</summary>
    Public Sub Create(ByVal file As String, ByVal sqlFile As String)
        If System.IO.File.Exists(file) Then Throw New IOException("The database file already exists: " & file)
        Dim script = System.IO.File.ReadAllText(sqlFile)
        Mono.Data.Sqlite.SqliteConnection.CreateFile(file)
        Dim b As New DbConnectionStringBuilder From {{"Provider", "StandIn"}, {"Data Source", file}}
        Using cn As New StandInConnection With {.ConnectionString = b.ConnectionString}
            cn.Open()
            For Each batch In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                If batch.Trim() = "" Then Continue For
                Using cmd = cn.CreateCommand()
                    cmd.CommandText = batch
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub
End Module

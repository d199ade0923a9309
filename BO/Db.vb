Imports System.Configuration

''' <summary>The one place that picks the ADO.NET provider: an OLE DB connection string
''' (Provider=...) is an Access database, any other is SQL Server. The provider's invariant
''' name comes from appSettings AccessProvider / SQLServerProvider.</summary>
Friend Module Db

    Friend Function IsAccess(ByVal cnString As String) As Boolean
        Return cnString IsNot Nothing AndAlso cnString.TrimStart().StartsWith("Provider=", StringComparison.OrdinalIgnoreCase)
    End Function

    Friend Function GetFactory(ByVal cnString As String) As DbProviderFactory
        Dim key = If(IsAccess(cnString), "AccessProvider", "SQLServerProvider")
        Dim name = ConfigurationManager.AppSettings(key)
        If String.IsNullOrEmpty(name) Then name = If(IsAccess(cnString), "System.Data.OleDb", "System.Data.SqlClient")
        Return DbProviderFactories.GetFactory(name)
    End Function

    Friend Function Open(ByVal cnString As String) As DbConnection
        Dim cn = GetFactory(cnString).CreateConnection()
        cn.ConnectionString = cnString
        cn.Open()
        Return cn
    End Function

    ''' <summary>A command on an open connection; args are name, value pairs ("@x", 1, ...).</summary>
    Friend Function Command(ByVal cn As DbConnection, ByVal sql As String, ByVal ParamArray args() As Object) As DbCommand
        Dim cmd = cn.CreateCommand()
        cmd.CommandText = sql
        For i = 0 To args.Length - 2 Step 2
            Dim p = cmd.CreateParameter()
            p.ParameterName = CStr(args(i))
            p.Value = If(args(i + 1), DBNull.Value)
            cmd.Parameters.Add(p)
        Next
        Return cmd
    End Function

    Friend Function Execute(ByVal cnString As String, ByVal sql As String, ByVal ParamArray args() As Object) As Integer
        Using cn = Open(cnString), cmd = Command(cn, sql, args)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Friend Function Scalar(ByVal cnString As String, ByVal sql As String, ByVal ParamArray args() As Object) As Object
        Using cn = Open(cnString), cmd = Command(cn, sql, args)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Friend Function Table(ByVal cnString As String, ByVal sql As String, ByVal ParamArray args() As Object) As DataTable
        Using cn = Open(cnString), cmd = Command(cn, sql, args)
            ' Rows are copied one by one: DataTable.Load would take a key column as the primary key
            ' and merge the rows of a join (or of a later DataTable.Merge) that repeat it.
            Dim dt As New DataTable
            Using rd = cmd.ExecuteReader()
                For i = 0 To rd.FieldCount - 1
                    Dim name = rd.GetName(i)
                    If dt.Columns.Contains(name) Then name &= CStr(i)
                    dt.Columns.Add(name, rd.GetFieldType(i))
                Next
                Dim values(rd.FieldCount - 1) As Object
                While rd.Read()
                    rd.GetValues(values)
                    dt.Rows.Add(values)
                End While
            End Using
            Return dt
        End Using
    End Function

End Module

''' <summary>One schema row of a category as the program sees it (BO-SPEC §1.9): the display
''' key shown on the property page and the tag that names the relationship everywhere else.</summary>
Friend Class RelationRow
    Public ID As Integer
    Public Category As String
    Public Relationship As String
    Public Child As String
    Public Reverse As String
    Public Tag As String
    Public Key As String
End Class

Friend Module Relations

    ''' <summary>The schema rows of a category in schema-ID order, with their tags and display keys.</summary>
    Friend Function LoadRelations(ByVal cnString As String, ByVal category As String) As List(Of RelationRow)
        Dim dt = Table(cnString, "SELECT [ID], [Category], [Relationship], [Child], [Reverse] FROM [Relationships] WHERE [Category] = @c ORDER BY [ID]", "@c", category)
        Dim rows As New List(Of RelationRow)
        For Each r As DataRow In dt.Rows
            rows.Add(New RelationRow With {.ID = CInt(r("ID")), .Category = CStr(r("Category")), .Relationship = CStr(r("Relationship")),
                                           .Child = CStr(r("Child")), .Reverse = CStr(r("Reverse"))})
        Next
        For Each row In rows
            Dim r = row
            If r.Relationship = "Input" OrElse r.Reverse = "Input" Then
                r.Tag = "Input"
            ElseIf r.Relationship = "Output" OrElse r.Reverse = "Output" Then
                r.Tag = "Output"
            ElseIf r.Child = r.Category OrElse rows.Any(Function(o) o IsNot r AndAlso o.Child = r.Child) Then
                r.Tag = r.Relationship
            Else
                r.Tag = r.Child
            End If
            r.Key = If(rows.Any(Function(o) o IsNot r AndAlso o.Relationship = r.Relationship), r.Relationship & CStr(r.ID), r.Relationship)
        Next
        Return rows
    End Function

    ''' <summary>Display key -> tag, in schema order (Entity.relationships, Schema.relations).</summary>
    Friend Function RelationMap(ByVal rows As List(Of RelationRow)) As Dictionary(Of String, String)
        Dim map As New Dictionary(Of String, String)
        For Each r In rows
            map(r.Key) = r.Tag
        Next
        Return map
    End Function

    ''' <summary>The child category of a category for a tag, a relationship name or a child category; Nothing if none.</summary>
    Friend Function ChildOf(ByVal rows As List(Of RelationRow), ByVal tag As String) As String
        If tag Is Nothing Then Return Nothing
        Dim hit = rows.FirstOrDefault(Function(r) r.Tag = tag)
        If hit Is Nothing Then hit = rows.FirstOrDefault(Function(r) r.Relationship = tag)
        If hit Is Nothing Then hit = rows.FirstOrDefault(Function(r) r.Child = tag)
        Return If(hit Is Nothing, Nothing, hit.Child)
    End Function

End Module

''' <summary>Class versions (BO-SPEC §1.8): every write that other users should see bumps them.</summary>
Friend Module Versions

    Friend Function ReadVersion(ByVal cnString As String, ByVal category As String) As Integer
        Dim v = Scalar(cnString, "SELECT [Version] FROM [Categories] WHERE [Name] = @n", "@n", category)
        Return If(v Is Nothing OrElse IsDBNull(v), 0, CInt(v))
    End Function

    Friend Sub BumpVersion(ByVal cnString As String, ByVal category As String)
        Execute(cnString, "UPDATE [Categories] SET [Version] = [Version] + 1 WHERE [Name] = @n", "@n", category)
    End Sub

End Module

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
            Dim dt As New DataTable
            Using rd = cmd.ExecuteReader()
                dt.Load(rd)
            End Using
            Return dt
        End Using
    End Function

End Module

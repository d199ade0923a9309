''' <summary>The project database chosen in ProjectSelect: how to reach it and what the user may do there.</summary>
Public Class ProjectInfo
    Public cnString As String
    Public writePerm As Boolean
    Public dbType As String     '"SQLServer" or "Access"
    Public login As String      'the SQL Server login, "" for a Windows login or Access
    Public DBName As String     'SQL Server: the database name; Access: the full path of the file
End Class

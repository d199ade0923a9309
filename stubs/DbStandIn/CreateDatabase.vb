' Stand-in for SQL Server / Access: creates a project database here (placeholder until the stand-in lands).
Public Module CreateDatabase
    Public Function Main(ByVal args() As String) As Integer
        Return 0
    End Function
End Module

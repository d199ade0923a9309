Public Class myDatabase
    Private ReadOnly cnString As String

    Public Sub New(ByVal cnString As String)
        Me.cnString = cnString
    End Sub

    Public Sub AddUserName(ByVal userName As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub Copy(ByVal category As String, ByVal baselineName As String)
        Throw New NotImplementedException()
    End Sub
    Public Sub GetAllocatedBaseline(ByVal parentCategory As String, ByVal childCategory As String, ByVal baselineName As String)
        Throw New NotImplementedException()
    End Sub
    Public Function GetClassVersion(ByVal category As String) As Integer
        Throw New NotImplementedException()
    End Function
    Public Sub SetClassVersion(ByVal category As String)
        Throw New NotImplementedException()
    End Sub
    Public Function SearchDb(ByVal category As String, ByVal searchTerm As String, ByVal columns As String, ByVal orderBy As String) As DataTable
        Throw New NotImplementedException()
    End Function
    Public Function SelectDb(ByVal tableName As String, ByVal selectClause As String, ByVal whereClause As String, ByVal orderByClause As String) As DataTable
        Throw New NotImplementedException()
    End Function
    Public Function UnlockDiagram(ByVal diagramType As String, ByVal entityID As Object, ByVal category As Object) As Boolean
        Throw New NotImplementedException()
    End Function
    Public Function orphanQuery(ByVal parentCategory As String, ByVal child1 As String, ByVal child2 As String, ByVal child3 As String, ByVal child4 As String, ByVal orphansOnly As Boolean) As DataTable
        Throw New NotImplementedException()
    End Function
End Class
